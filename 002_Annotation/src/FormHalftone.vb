''' <summary>
''' Halftones the active image to black and white: each cell becomes one dot as large as the cell
''' is dark.
''' </summary>
Public Class FormHalftone
    Inherits System.Windows.Forms.Form
    Public pparent As Form1 'the parent window

    Public Sub New()
        MyBase.New()
        InitializeComponent()
    End Sub

    Private Sub ButtonOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonOK.Click
        Dim view As AnnoView = pparent.ActiveMdiChild
        ReplaceDib(pparent, CreateObject("BIDIB.BIDIBCtrl.1").HalftoneDIB(view.Tiff.hDib, CShort(editCell.Value)))
        Me.Close()
    End Sub
End Class
