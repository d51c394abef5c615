''' <summary>Skews the active image horizontally by the angle given.</summary>
Public Class FormSkew
    Inherits System.Windows.Forms.Form
    Public pparent As Form1 'the parent window

    Public Sub New()
        MyBase.New()
        InitializeComponent()
    End Sub

    Private Sub ButtonOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonOK.Click
        Dim view As AnnoView = pparent.ActiveMdiChild
        ReplaceDib(pparent, CreateObject("BIDIB.BIDIBCtrl.1").SkewDIB(view.Tiff.hDib, CShort(editAngle.Value)))
        Me.Close()
    End Sub
End Class
