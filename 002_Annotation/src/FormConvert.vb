''' <summary>
''' Converts the active monochrome image to grayscale; each block of factor x factor pixels becomes
''' one gray pixel.
''' </summary>
Public Class FormConvert
    Inherits System.Windows.Forms.Form
    Public pparent As Form1 'the parent window

    Public Sub New()
        MyBase.New()
        InitializeComponent()
    End Sub

    Private Sub ButtonOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonOK.Click
        Dim view As AnnoView = pparent.ActiveMdiChild
        ReplaceDib(pparent, CreateObject("BIDIB.BIDIBCtrl.1").ConvertMonoToGray(view.Tiff.hDib, CShort(editFactor.Value)))
        Me.Close()
    End Sub
End Class
