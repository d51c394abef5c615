''' <summary>Dithers the active image with the error-diffusion method and bit count chosen.</summary>
Public Class FormDither
    Inherits System.Windows.Forms.Form
    Public pparent As Form1 'the parent window

    Public Sub New()
        MyBase.New()
        InitializeComponent()
        ' Both lists start on their first item, so OK never indexes methods with -1 or converts an
        ' empty bit count.
        comboMethod.SelectedIndex = 0
        comboBits.SelectedIndex = 0
    End Sub

    Private Sub ButtonOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonOK.Click
        ' Names must follow comboMethod's item order, because the selected index picks which
        ' method CallByName calls late-bound.
        Dim methods() As String = {"DitherFS4", "DitherJJN", "DitherStucki", "DitherBurkes", "DitherSierra", "DitherSA", "DitherSmooth", "DitherSharp"}
        Dim view As AnnoView = pparent.ActiveMdiChild
        ReplaceDib(pparent, CallByName(CreateObject("BIIMAGE.BIImageCtrl.1"), methods(comboMethod.SelectedIndex), CallType.Method, view.Tiff.hDib, CShort(comboBits.Text)))
        Me.Close()
    End Sub
End Class
