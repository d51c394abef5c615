''' <summary>Asks for the CCITT compression of a saved file; nCompType is the TIFF compression code.</summary>
Public Class FormCCITT
    Inherits System.Windows.Forms.Form
    Public nCompType As Short

    Public Sub New()
        MyBase.New()
        InitializeComponent()
    End Sub

    Private Sub ButtonOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonOK.Click
        nCompType = If(RBGroup31D.Checked, 206, If(RBGroup32D.Checked, 207, 208))
    End Sub
End Class
