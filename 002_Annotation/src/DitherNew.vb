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
        comboMatrix.SelectedIndex = 0
    End Sub

    Private Sub DitherNew_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Me.Text = If(mode, "Clustered-Dot Dithering", "Dispersed-Dot Dithering")
    End Sub

    Private Sub ButtonOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonOK.Click
        Dim view As AnnoView = pparent.ActiveMdiChild
        Dim oBI As Object = CreateObject("BIIMAGE.BIImageCtrl.1")
        ' Matrices 1 and 2 are clustered-dot 4x4 and 8x8, 3 and 4 dispersed-dot 4x4 and 8x8.
        Dim lDIB As Long = oBI.DitherOrdered(view.Tiff.hDib, CShort(If(mode, 1, 3) + comboMatrix.SelectedIndex))
        oBI = Nothing
        If lDIB <> 0 Then
            view.Tiff.hDib = lDIB
            view.GetDocument().isDirty = True
        End If
        Me.Close()
    End Sub
End Class
