<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FormInsertMove
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents RBSlow As System.Windows.Forms.RadioButton
    Friend WithEvents RBFast As System.Windows.Forms.RadioButton
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents editMovFrom As System.Windows.Forms.TextBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents ButtonCancel As System.Windows.Forms.Button
    Friend WithEvents ButtonOK As System.Windows.Forms.Button
    Friend WithEvents labMovFrom As System.Windows.Forms.Label
    Friend WithEvents labMovTo As System.Windows.Forms.Label
    Friend WithEvents editMovTo As System.Windows.Forms.TextBox
    Friend WithEvents Label5 As System.Windows.Forms.Label

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox
        Me.Label4 = New System.Windows.Forms.Label
        Me.Label3 = New System.Windows.Forms.Label
        Me.RBSlow = New System.Windows.Forms.RadioButton
        Me.RBFast = New System.Windows.Forms.RadioButton
        Me.GroupBox1 = New System.Windows.Forms.GroupBox
        Me.labMovTo = New System.Windows.Forms.Label
        Me.editMovTo = New System.Windows.Forms.TextBox
        Me.Label5 = New System.Windows.Forms.Label
        Me.labMovFrom = New System.Windows.Forms.Label
        Me.editMovFrom = New System.Windows.Forms.TextBox
        Me.Label1 = New System.Windows.Forms.Label
        Me.ButtonCancel = New System.Windows.Forms.Button
        Me.ButtonOK = New System.Windows.Forms.Button
        Me.GroupBox2.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        Me.SuspendLayout()
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.AddRange(New System.Windows.Forms.Control() {Me.Label4, Me.Label3, Me.RBSlow, Me.RBFast})
        Me.GroupBox2.Location = New System.Drawing.Point(8, 104)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(352, 100)
        Me.GroupBox2.TabIndex = 11
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "Save Method"
        '
        'Label4
        '
        Me.Label4.Location = New System.Drawing.Point(80, 56)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(264, 32)
        Me.Label4.TabIndex = 3
        Me.Label4.Text = "The 'Slow' method will move and rearange the images in the TIFF file."
        '
        'Label3
        '
        Me.Label3.Location = New System.Drawing.Point(80, 16)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(264, 32)
        Me.Label3.TabIndex = 2
        Me.Label3.Text = "If the 'Fast' method is selected, only the image indexes will be changed.  "
        '
        'RBSlow
        '
        Me.RBSlow.Location = New System.Drawing.Point(16, 64)
        Me.RBSlow.Name = "RBSlow"
        Me.RBSlow.Size = New System.Drawing.Size(48, 16)
        Me.RBSlow.TabIndex = 1
        Me.RBSlow.Text = "&Slow"
        '
        'RBFast
        '
        Me.RBFast.Location = New System.Drawing.Point(16, 24)
        Me.RBFast.Name = "RBFast"
        Me.RBFast.Size = New System.Drawing.Size(56, 16)
        Me.RBFast.TabIndex = 0
        Me.RBFast.Text = "&Fast"
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.AddRange(New System.Windows.Forms.Control() {Me.labMovTo, Me.editMovTo, Me.Label5, Me.labMovFrom, Me.editMovFrom, Me.Label1})
        Me.GroupBox1.Location = New System.Drawing.Point(8, 8)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(352, 88)
        Me.GroupBox1.TabIndex = 10
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Move an Image from one Position to Another Position"
        '
        'labMovTo
        '
        Me.labMovTo.Location = New System.Drawing.Point(208, 56)
        Me.labMovTo.Name = "labMovTo"
        Me.labMovTo.Size = New System.Drawing.Size(56, 16)
        Me.labMovTo.TabIndex = 8
        Me.labMovTo.Text = "(1..32)"
        '
        'editMovTo
        '
        Me.editMovTo.Location = New System.Drawing.Point(152, 56)
        Me.editMovTo.MaxLength = 8
        Me.editMovTo.Name = "editMovTo"
        Me.editMovTo.Size = New System.Drawing.Size(48, 20)
        Me.editMovTo.TabIndex = 7
        Me.editMovTo.Text = "TextBox1"
        '
        'Label5
        '
        Me.Label5.Location = New System.Drawing.Point(16, 56)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(128, 16)
        Me.Label5.TabIndex = 6
        Me.Label5.Text = "Move Image to Position:"
        '
        'labMovFrom
        '
        Me.labMovFrom.Location = New System.Drawing.Point(208, 24)
        Me.labMovFrom.Name = "labMovFrom"
        Me.labMovFrom.Size = New System.Drawing.Size(56, 16)
        Me.labMovFrom.TabIndex = 5
        Me.labMovFrom.Text = "(1..32)"
        '
        'editMovFrom
        '
        Me.editMovFrom.Location = New System.Drawing.Point(152, 22)
        Me.editMovFrom.MaxLength = 8
        Me.editMovFrom.Name = "editMovFrom"
        Me.editMovFrom.Size = New System.Drawing.Size(48, 20)
        Me.editMovFrom.TabIndex = 4
        Me.editMovFrom.Text = "TextBox1"
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(16, 24)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(144, 16)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "Move Image from Position:"
        '
        'ButtonCancel
        '
        Me.ButtonCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.ButtonCancel.Location = New System.Drawing.Point(368, 80)
        Me.ButtonCancel.Name = "ButtonCancel"
        Me.ButtonCancel.TabIndex = 9
        Me.ButtonCancel.Text = "&Cancel"
        '
        'ButtonOK
        '
        Me.ButtonOK.AccessibleRole = System.Windows.Forms.AccessibleRole.None
        Me.ButtonOK.Location = New System.Drawing.Point(368, 48)
        Me.ButtonOK.Name = "ButtonOK"
        Me.ButtonOK.TabIndex = 8
        Me.ButtonOK.Text = "&OK"
        '
        'FormInsertMove
        '
        Me.AcceptButton = Me.ButtonOK
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.CancelButton = Me.ButtonCancel
        Me.ClientSize = New System.Drawing.Size(450, 215)
        Me.Controls.AddRange(New System.Windows.Forms.Control() {Me.GroupBox2, Me.GroupBox1, Me.ButtonCancel, Me.ButtonOK})
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "FormInsertMove"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Insert/Move Image"
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox1.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

End Class
