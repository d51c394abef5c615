Partial Class FormScale
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents editWidth As System.Windows.Forms.NumericUpDown
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents editHeight As System.Windows.Forms.NumericUpDown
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
        Me.editWidth = New System.Windows.Forms.NumericUpDown
        Me.Label2 = New System.Windows.Forms.Label
        Me.editHeight = New System.Windows.Forms.NumericUpDown
        Me.ButtonOK = New System.Windows.Forms.Button
        Me.ButtonCancel = New System.Windows.Forms.Button
        Me.SuspendLayout()
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(16, 18)
        Me.Label1.Size = New System.Drawing.Size(120, 20)
        Me.Label1.Text = "Width:"
        Me.Label1.Name = "Label1"
        Me.Label1.TabIndex = 0
        '
        'editWidth
        '
        Me.editWidth.Location = New System.Drawing.Point(140, 16)
        Me.editWidth.Size = New System.Drawing.Size(90, 20)
        Me.editWidth.Minimum = New Decimal(1)
        Me.editWidth.Maximum = New Decimal(30000)
        Me.editWidth.Value = New Decimal(1)
        Me.editWidth.Name = "editWidth"
        Me.editWidth.TabIndex = 1
        '
        'Label2
        '
        Me.Label2.Location = New System.Drawing.Point(16, 46)
        Me.Label2.Size = New System.Drawing.Size(120, 20)
        Me.Label2.Text = "Height:"
        Me.Label2.Name = "Label2"
        Me.Label2.TabIndex = 2
        '
        'editHeight
        '
        Me.editHeight.Location = New System.Drawing.Point(140, 44)
        Me.editHeight.Size = New System.Drawing.Size(90, 20)
        Me.editHeight.Minimum = New Decimal(1)
        Me.editHeight.Maximum = New Decimal(30000)
        Me.editHeight.Value = New Decimal(1)
        Me.editHeight.Name = "editHeight"
        Me.editHeight.TabIndex = 3
        '
        'ButtonOK
        '
        Me.ButtonOK.Location = New System.Drawing.Point(44, 80)
        Me.ButtonOK.Size = New System.Drawing.Size(75, 23)
        Me.ButtonOK.Text = "OK"
        Me.ButtonOK.Name = "ButtonOK"
        Me.ButtonOK.TabIndex = 4
        '
        'ButtonCancel
        '
        Me.ButtonCancel.Location = New System.Drawing.Point(132, 80)
        Me.ButtonCancel.Size = New System.Drawing.Size(75, 23)
        Me.ButtonCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.ButtonCancel.Text = "&Cancel"
        Me.ButtonCancel.Name = "ButtonCancel"
        Me.ButtonCancel.TabIndex = 5
        '
        'FormScale
        '
        Me.AcceptButton = Me.ButtonOK
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.CancelButton = Me.ButtonCancel
        Me.ClientSize = New System.Drawing.Size(260, 116)
        Me.Controls.AddRange(New System.Windows.Forms.Control() {Me.Label1, Me.editWidth, Me.Label2, Me.editHeight, Me.ButtonOK, Me.ButtonCancel})
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "FormScale"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Scaling Image"
        Me.ResumeLayout(False)

    End Sub
End Class
