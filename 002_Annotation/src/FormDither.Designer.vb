Partial Class FormDither
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents comboMethod As System.Windows.Forms.ComboBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents comboBits As System.Windows.Forms.ComboBox
    Friend WithEvents ButtonOK As System.Windows.Forms.Button
    Friend WithEvents ButtonCancel As System.Windows.Forms.Button

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.Label1 = New System.Windows.Forms.Label
        Me.comboMethod = New System.Windows.Forms.ComboBox
        Me.Label2 = New System.Windows.Forms.Label
        Me.comboBits = New System.Windows.Forms.ComboBox
        Me.ButtonOK = New System.Windows.Forms.Button
        Me.ButtonCancel = New System.Windows.Forms.Button
        Me.SuspendLayout()
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(16, 18)
        Me.Label1.Size = New System.Drawing.Size(80, 20)
        Me.Label1.Text = "Method:"
        Me.Label1.Name = "Label1"
        Me.Label1.TabIndex = 0
        '
        'comboMethod
        '
        Me.comboMethod.Location = New System.Drawing.Point(100, 16)
        Me.comboMethod.Size = New System.Drawing.Size(180, 21)
        Me.comboMethod.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.comboMethod.Items.AddRange(New Object() {"Floyd-Steinberg", "Jarvis, Judice, Ninke", "Stucki", "Burkes", "Sierra", "Stevenson-Arce", "Smooth", "Sharp"})
        Me.comboMethod.Name = "comboMethod"
        Me.comboMethod.TabIndex = 1
        '
        'Label2
        '
        Me.Label2.Location = New System.Drawing.Point(16, 46)
        Me.Label2.Size = New System.Drawing.Size(80, 20)
        Me.Label2.Text = "Bits per pixel:"
        Me.Label2.Name = "Label2"
        Me.Label2.TabIndex = 2
        '
        'comboBits
        '
        Me.comboBits.Location = New System.Drawing.Point(100, 44)
        Me.comboBits.Size = New System.Drawing.Size(180, 21)
        Me.comboBits.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.comboBits.Items.AddRange(New Object() {"1", "4", "8"})
        Me.comboBits.Name = "comboBits"
        Me.comboBits.TabIndex = 3
        '
        'ButtonOK
        '
        Me.ButtonOK.Location = New System.Drawing.Point(64, 80)
        Me.ButtonOK.Size = New System.Drawing.Size(75, 23)
        Me.ButtonOK.Text = "OK"
        Me.ButtonOK.Name = "ButtonOK"
        Me.ButtonOK.TabIndex = 4
        '
        'ButtonCancel
        '
        Me.ButtonCancel.Location = New System.Drawing.Point(152, 80)
        Me.ButtonCancel.Size = New System.Drawing.Size(75, 23)
        Me.ButtonCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.ButtonCancel.Text = "&Cancel"
        Me.ButtonCancel.Name = "ButtonCancel"
        Me.ButtonCancel.TabIndex = 5
        '
        'FormDither
        '
        Me.AcceptButton = Me.ButtonOK
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.CancelButton = Me.ButtonCancel
        Me.ClientSize = New System.Drawing.Size(300, 116)
        Me.Controls.AddRange(New System.Windows.Forms.Control() {Me.Label1, Me.comboMethod, Me.Label2, Me.comboBits, Me.ButtonOK, Me.ButtonCancel})
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "FormDither"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Dithering With Error Diffusion"
        Me.ResumeLayout(False)

    End Sub
End Class
