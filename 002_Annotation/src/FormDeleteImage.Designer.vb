Option Strict Off
Option Explicit On
Partial Class FormDeleteImage
#Region "Windows Form Designer generated code "
	Public Sub New()
		MyBase.New()
		'This call is required by the Windows Form Designer.
		InitializeComponent()
	End Sub
	'Required by the Windows Form Designer
	Private components As System.ComponentModel.IContainer
	
	Protected Overloads Overrides Sub Dispose(ByVal Disposing As Boolean)
		If Disposing Then
			If Not components Is Nothing Then
				components.Dispose()
			End If
		End If
		MyBase.Dispose(Disposing)
	End Sub
	'UPGRADE_NOTE: GroupBox (GroupBox2) was upgraded to System.Windows.Forms.GroupBox.
	Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
	'UPGRADE_NOTE: Label (Label4) was upgraded to System.Windows.Forms.Label.
	Friend WithEvents Label4 As System.Windows.Forms.Label
	'UPGRADE_NOTE: Label (Label3) was upgraded to System.Windows.Forms.Label.
	Friend WithEvents Label3 As System.Windows.Forms.Label
	'UPGRADE_NOTE: RadioButton (RBSlow) was upgraded to System.Windows.Forms.RadioButton.
	Friend WithEvents RBSlow As System.Windows.Forms.RadioButton
	'UPGRADE_NOTE: RadioButton (RBFast) was upgraded to System.Windows.Forms.RadioButton.
	Friend WithEvents RBFast As System.Windows.Forms.RadioButton
	'UPGRADE_NOTE: GroupBox (GroupBox1) was upgraded to System.Windows.Forms.GroupBox.
	Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
	'UPGRADE_NOTE: Label (labInsIndex) was upgraded to System.Windows.Forms.Label.
	Friend WithEvents labInsIndex As System.Windows.Forms.Label
	'UPGRADE_NOTE: TextBox (editInsIndex) was upgraded to System.Windows.Forms.TextBox.
	Friend WithEvents editInsIndex As System.Windows.Forms.TextBox
	'UPGRADE_NOTE: Label (Label1) was upgraded to System.Windows.Forms.Label.
	Friend WithEvents Label1 As System.Windows.Forms.Label
	'UPGRADE_NOTE: Button (ButtonCancel) was upgraded to System.Windows.Forms.Button.
	Friend WithEvents ButtonCancel As System.Windows.Forms.Button
	'UPGRADE_NOTE: Button (ButtonOK) was upgraded to System.Windows.Forms.Button.
	Friend WithEvents ButtonOK As System.Windows.Forms.Button
	' NOTE: The following procedure is required by the Windows Form Designer
	' It can be modified using the Windows Form Designer.
	' Do not modify it using the code editor.
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
		Me.GroupBox2 = New System.Windows.Forms.GroupBox
		Me.Label4 = New System.Windows.Forms.Label
		Me.Label3 = New System.Windows.Forms.Label
		Me.RBSlow = New System.Windows.Forms.RadioButton
		Me.RBFast = New System.Windows.Forms.RadioButton
		Me.GroupBox1 = New System.Windows.Forms.GroupBox
		Me.labInsIndex = New System.Windows.Forms.Label
		Me.editInsIndex = New System.Windows.Forms.TextBox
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
		Me.GroupBox1.Controls.AddRange(New System.Windows.Forms.Control() {Me.labInsIndex, Me.editInsIndex, Me.Label1})
		Me.GroupBox1.Location = New System.Drawing.Point(8, 8)
		Me.GroupBox1.Name = "GroupBox1"
		Me.GroupBox1.Size = New System.Drawing.Size(352, 88)
		Me.GroupBox1.TabIndex = 10
		Me.GroupBox1.TabStop = False
		Me.GroupBox1.Text = "Delete an Image from a TIFF File"
		'
		'labInsIndex
		'
		Me.labInsIndex.Location = New System.Drawing.Point(256, 42)
		Me.labInsIndex.Name = "labInsIndex"
		Me.labInsIndex.Size = New System.Drawing.Size(56, 16)
		Me.labInsIndex.TabIndex = 5
		Me.labInsIndex.Text = "(1..32)"
		'
		'editInsIndex
		'
		Me.editInsIndex.Location = New System.Drawing.Point(200, 40)
		Me.editInsIndex.MaxLength = 8
		Me.editInsIndex.Name = "editInsIndex"
		Me.editInsIndex.Size = New System.Drawing.Size(48, 20)
		Me.editInsIndex.TabIndex = 4
		Me.editInsIndex.Text = "TextBox1"
		'
		'Label1
		'
		Me.Label1.Location = New System.Drawing.Point(16, 42)
		Me.Label1.Name = "Label1"
		Me.Label1.Size = New System.Drawing.Size(184, 16)
		Me.Label1.TabIndex = 0
		Me.Label1.Text = "Position of the image to be deleted:"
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
		Me.ButtonOK.Location = New System.Drawing.Point(368, 48)
		Me.ButtonOK.Name = "ButtonOK"
		Me.ButtonOK.TabIndex = 8
		Me.ButtonOK.Text = "&OK"
		'
		'FormDeleteImage
		'
		Me.AcceptButton = Me.ButtonOK
		Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
		Me.CancelButton = Me.ButtonCancel
		Me.ClientSize = New System.Drawing.Size(450, 215)
		Me.Controls.AddRange(New System.Windows.Forms.Control() {Me.GroupBox2, Me.GroupBox1, Me.ButtonCancel, Me.ButtonOK})
		Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
		Me.MaximizeBox = False
		Me.MinimizeBox = False
		Me.Name = "FormDeleteImage"
		Me.ShowInTaskbar = False
		Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
		Me.Text = "Delete Image"
		Me.GroupBox2.ResumeLayout(False)
		Me.GroupBox1.ResumeLayout(False)
		Me.ResumeLayout(False)

	End Sub
#End Region 
End Class
