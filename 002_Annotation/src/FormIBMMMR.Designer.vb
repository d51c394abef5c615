Partial Class FormIBMMMR
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub
    Friend WithEvents RBGroup31D As System.Windows.Forms.RadioButton
    Friend WithEvents RBGroup32D As System.Windows.Forms.RadioButton
    Friend WithEvents RBGroup4 As System.Windows.Forms.RadioButton
    Friend WithEvents ButtonOK As System.Windows.Forms.Button
    Friend WithEvents ButtonCancel As System.Windows.Forms.Button

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.RBGroup31D = New System.Windows.Forms.RadioButton
        Me.RBGroup32D = New System.Windows.Forms.RadioButton
        Me.RBGroup4 = New System.Windows.Forms.RadioButton
        Me.ButtonOK = New System.Windows.Forms.Button
        Me.ButtonCancel = New System.Windows.Forms.Button
        Me.SuspendLayout()
        '
        'RBGroup31D
        '
        Me.RBGroup31D.Location = New System.Drawing.Point(16, 12)
        Me.RBGroup31D.Size = New System.Drawing.Size(180, 20)
        Me.RBGroup31D.Text = "Modified Huffman (1D)"
        Me.RBGroup31D.Name = "RBGroup31D"
        Me.RBGroup31D.TabIndex = 0
        '
        'RBGroup32D
        '
        Me.RBGroup32D.Location = New System.Drawing.Point(16, 36)
        Me.RBGroup32D.Size = New System.Drawing.Size(180, 20)
        Me.RBGroup32D.Text = "Modified READ (2D)"
        Me.RBGroup32D.Name = "RBGroup32D"
        Me.RBGroup32D.TabIndex = 1
        '
        'RBGroup4
        '
        Me.RBGroup4.Location = New System.Drawing.Point(16, 60)
        Me.RBGroup4.Size = New System.Drawing.Size(180, 20)
        Me.RBGroup4.Text = "Modified Modified READ"
        Me.RBGroup4.Checked = True
        Me.RBGroup4.Name = "RBGroup4"
        Me.RBGroup4.TabIndex = 2
        '
        'ButtonOK
        '
        Me.ButtonOK.Location = New System.Drawing.Point(36, 88)
        Me.ButtonOK.Size = New System.Drawing.Size(75, 23)
        Me.ButtonOK.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.ButtonOK.Text = "OK"
        Me.ButtonOK.Name = "ButtonOK"
        Me.ButtonOK.TabIndex = 3
        '
        'ButtonCancel
        '
        Me.ButtonCancel.Location = New System.Drawing.Point(124, 88)
        Me.ButtonCancel.Size = New System.Drawing.Size(75, 23)
        Me.ButtonCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.ButtonCancel.Text = "&Cancel"
        Me.ButtonCancel.Name = "ButtonCancel"
        Me.ButtonCancel.TabIndex = 4
        '
        'FormIBMMMR
        '
        Me.AcceptButton = Me.ButtonOK
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.CancelButton = Me.ButtonCancel
        Me.ClientSize = New System.Drawing.Size(240, 120)
        Me.Controls.AddRange(New System.Windows.Forms.Control() {Me.RBGroup31D, Me.RBGroup32D, Me.RBGroup4, Me.ButtonOK, Me.ButtonCancel})
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "FormIBMMMR"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "IBM MMR Compression"
        Me.ResumeLayout(False)

    End Sub
End Class
