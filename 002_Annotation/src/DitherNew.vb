''' <summary>
''' Ordered dithering of the active image to black and white; mode True uses a clustered-dot matrix,
''' False a dispersed-dot one.
''' </summary>
Public Class DitherNew
    Inherits System.Windows.Forms.Form
    Public pparent As Form1 'the parent window
    Public mode As Boolean

    Public Sub New()
        MyBase.New()
        InitializeComponent()
    End Sub

    Private Sub DitherNew_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Me.Text = If(mode, "Clustered-Dot Dithering", "Dispersed-Dot Dithering")
        comboMatrix.Items.AddRange(If(mode, New Object() {"4 x 4", "6 x 6", "8 x 8"}, New Object() {"2 x 2", "4 x 4", "8 x 8"}))
        comboMatrix.SelectedIndex = 1
    End Sub

    Private Sub ButtonOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonOK.Click
        Dim view As AnnoView = pparent.ActiveMdiChild
        ' Matrices 0 to 2 are the clustered-dot ones, 3 to 5 the dispersed-dot ones, smallest first.
        ReplaceDib(pparent, CreateObject("BIIMAGE.BIImageCtrl.1").DitherOrdered(view.Tiff.hDib, CShort(If(mode, 0, 3) + comboMatrix.SelectedIndex)))
        Me.Close()
    End Sub
End Class
