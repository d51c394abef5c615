' Dialog that deletes one page from the TIFF file behind the active MDI child view. On load it
' shows the valid 1-based range and proposes the current page. On OK it validates the entry,
' deletes the page through a late-bound COM control, then updates the view's page count and
' current page. pparent must be set before the form loads.
Option Strict Off
Option Explicit On
Public Class FormDeleteImage
	Inherits System.Windows.Forms.Form
    Public pparent As Form1
    Public DeletedImage As Integer
	
	
	Private Sub FormDeleteImage_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        Dim pView As AnnoView
        ' The active child is assumed to be an AnnoView.
        pView = pparent.ActiveMdiChild
        RBFast.Checked = True
        labInsIndex.Text = "(1.." + Trim(pView.m_nNumOfPages) + ")"
        ' The current image is zero-based but shown one-based.
        editInsIndex.Text = Trim(pView.m_nCurrentImage + 1)
	End Sub
	
	Private Sub ButtonOK_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles ButtonOK.Click
		Dim bIsFast As Boolean
		Dim BITiffCtrl As Object
        Dim iOK As Boolean
		Dim hDib As Long
		Dim str As String
		Dim pView As AnnoView
		
		pView = pparent.ActiveMdiChild
		hDib = pView.Tiff.hDib
		
        Dim it As Integer
		Try 
			' Non-numeric text gets the same range message as an out-of-range number.
			it = Convert.ToInt32(editInsIndex.Text, 10)
		Catch 
            str = "Please enter an integer between 1 and " + Convert.ToString(pView.m_nNumOfPages) + "."
			MessageBox.Show(str, "Image SDK", MessageBoxButtons.OK)
			editInsIndex.Focus()
			Exit Sub
		End Try
		
		If it < 1 Or it > pView.m_nNumOfPages Then
            str = "Please enter an integer between 1 and " + Convert.ToString(pView.m_nNumOfPages) + "."
			MessageBox.Show(str, "Image SDK", MessageBoxButtons.OK)
			editInsIndex.Focus()
			Exit Sub
		End If
		
		If RBFast.Checked Then
			bIsFast = True
		Else
			bIsFast = False
		End If
		
		Me.Cursor = System.Windows.Forms.Cursors.WaitCursor
		
		BITiffCtrl = CreateObject("BITIFF.BITiffCtrl.1")
        ' The control takes a zero-based index, so entry 3 deletes index 2.
        iOK = BITiffCtrl.DeleteTiffImage(pView.GetDocument().szFileName, it - 1, bIsFast)
		'UPGRADE_NOTE: Object BITiffCtrl may not be destroyed until it is garbage collected.
        BITiffCtrl = Nothing
		
		Me.Cursor = System.Windows.Forms.Cursors.Default
		
		' This is set even when the delete fails.
		DeletedImage = it - 1
        ' The page count and current page change only when the delete reports success.
        If iOK Then
            pView.m_nNumOfPages = pView.m_nNumOfPages - 1
            ' Deleting page 5 of 5 leaves 4 pages, so the current page becomes 4.
            If it > pView.m_nNumOfPages Then
                it = pView.m_nNumOfPages
            End If
            pView.m_nCurrentImage = it - 1
        Else
            MessageBox.Show("Delete Image aborted or error!", "Image SDK", MessageBoxButtons.OK)
        End If
		Me.Close()
		
	End Sub
End Class
