Imports System
Imports System.ComponentModel
Imports System.Windows
Imports System.Windows.Forms

Public Class FormInsert

    Inherits System.Windows.Forms.Form

    Private Const TCOMP_NOCOMP As Integer = 201     '     /* No compression.                              */
    Private Const NORM_BIT_ORDER As Integer = 1
    Public pparent As Form1 'the parent window

#Region " Windows Form Designer generated code "

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call

    End Sub

#End Region '=============================Windows Form Designer generated code================================================
    ''' <summary>
    ''' Defaults to Fast and After the last page, so pressing OK alone appends the image to the end
    ''' of the file.
    ''' </summary>
    Private Sub FormInsert_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim x As AnnoView

        x = pparent.ActiveMdiChild

        RBFast.Checked = True
        RBAfter.Checked = True
        labInsIndex.Text = "(1.." + Trim(x.m_nNumOfPages) + ")"
        editInsIndex.Text = Trim(x.m_nNumOfPages)
    End Sub

    Private Sub ButtonOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonOK.Click

        Dim x As AnnoView

        Dim hdib As Long
        Dim Prefix As Boolean
        Dim fast_insert As Boolean
        Dim nIndex As Integer
        Dim res As Boolean
        Dim szTip As String

        x = pparent.ActiveMdiChild
        hdib = x.Tiff.hDib

        ' Text that is not a whole number, or is too large for Integer, lands here; the dialog
        ' stays open for another try.
        Try
            nIndex = Convert.ToInt32(editInsIndex.Text, 10)
        Catch
            szTip = "Please enter an integer between 1 and " + Convert.ToString(x.m_nNumOfPages) + "."
            MessageBox.Show(szTip, "Image SDK", MessageBoxButtons.OK)
            editInsIndex.Focus()
            Return
        End Try

        If (nIndex < 1) Or (nIndex > x.m_nNumOfPages) Then
            szTip = "Please enter an integer between 1 and " + Convert.ToString(x.m_nNumOfPages) + "."
            MessageBox.Show(szTip, "Image SDK", MessageBoxButtons.OK)
            editInsIndex.Focus()
            Return
        End If

        ' Keeps a second OK from starting another insert; the form closes afterwards either way.
        ButtonOK.Enabled = False
        ButtonCancel.Enabled = False

        If RBFast.Checked Then
            fast_insert = True
        Else
            fast_insert = False
        End If

        If RBBefore.Checked Then
            Prefix = True
        Else
            Prefix = False
        End If

        ' Turns the choice into the count of pages ahead of the new image: with 5 pages, Before 1
        ' gives 0 and After 5 gives 5.
        If Prefix Then
            nIndex = nIndex - 1
        End If

        Me.Cursor = Cursors.WaitCursor

        '/* NOTE: if you want to use this control in your VB 6 application, please change
        '   "BITIFF.BITiffCtrl.1" below to Bitiff Control version 4.5 or later.  */
        Dim obj As Object
        obj = CreateObject("BITIFF.BITiffCtrl.1")

        res = obj.InsertTiffImage(x.GetDocument.szFileName, hdib, TCOMP_NOCOMP, _
                                  True, NORM_BIT_ORDER, nIndex, fast_insert, _
                                  False)
        obj = Nothing
        Me.Cursor = Cursors.Default

        If res Then
            ' The page count grows only when the insert reports success; the new image, at index
            ' nIndex, becomes the current page.
            x.m_nNumOfPages = x.m_nNumOfPages + 1
            x.Tiff.ImageNumber = nIndex
            x.m_nCurrentImage = nIndex
        Else
            MessageBox.Show("Insert Image aborted or error!", "Image SDK", MessageBoxButtons.OK)
        End If

        Me.Close()
    End Sub
End Class
