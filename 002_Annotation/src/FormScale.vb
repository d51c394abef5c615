''' <summary>Scales the active image to the width and height given, prefilled with its own.</summary>
Public Class FormScale
    Inherits System.Windows.Forms.Form
    Public pparent As Form1 'the parent window

    Public Sub New()
        MyBase.New()
        InitializeComponent()
    End Sub

    Private Sub FormScale_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim view As AnnoView = pparent.ActiveMdiChild
        editWidth.Value = view.Tiff.ImageWidth
        editHeight.Value = view.Tiff.ImageHeight
    End Sub

    Private Sub ButtonOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonOK.Click
        Dim view As AnnoView = pparent.ActiveMdiChild
        ReplaceDib(pparent, CreateObject("BIDIB.BIDIBCtrl.1").ScaleDIB(view.Tiff.hDib, 1, CInt(editWidth.Value), CInt(editHeight.Value)))
        Me.Close()
    End Sub
End Class
