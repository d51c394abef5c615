Imports System
Imports System.Drawing
Imports System.ComponentModel
Imports System.Windows.Forms

Public Class FormInfo
    Inherits System.Windows.Forms.Form
    ''' <summary>
    ''' Must be set before the form is shown, because Load reads its active MDI child.
    ''' </summary>
    Public pparent As Form1 'the parent window

#Region " Windows Form Designer generated code "

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call

    End Sub

#End Region '=============================Windows Form Designer generated code================================================

    Private Sub buttonClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles buttonClose.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' Requires the active MDI child to be an AnnoView; with none open, x is Nothing and the next
    ''' lines fail.
    ''' </summary>
    Private Sub FormInfo_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim x As AnnoView 'a MDI child window

        x = pparent.ActiveMdiChild
        fileName.Text = x.GetDocument.szFileName
        Lwidth.Text = Convert.ToString(x.Tiff.ImageWidth, 10)
        Lheight.Text = Convert.ToString(x.Tiff.ImageHeight, 10)
        bit.Text = Convert.ToString(x.Tiff.ColorDepth, 10)
    End Sub
End Class
