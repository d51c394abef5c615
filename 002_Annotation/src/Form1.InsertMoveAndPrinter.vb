' Moves one page of the active view's multi-page TIFF to a new position, and stores a device and
' printer name picked in a printer dialog. The move dialog gives one-based source and target page
' numbers. The page is loaded into a DIB, a copy is inserted at the target, and then the original
' is deleted, with indices adjusted for the shift the insertion causes.
#Region "Imports"

Imports AxBIPRINTLib
Imports AxBITWAINLib
Imports AxBIDISPLib
Imports BIDISPLib
Imports BIIMAGELib
Imports System.Environment
Imports System.Runtime.InteropServices.Marshal

#End Region

Partial Public Class Form1
    Inherits System.Windows.Forms.Form

#Region " Windows Form Designer generated code "

#Region "Save SubMenu form Selection"
    Private Sub MenuInsertMove_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuInsertMove.Click
        Dim view As AnnoView = ActiveMdiChild
        Dim FormInsMove As FormInsertMove
        Dim pImg As Long
        Dim Cret As Boolean
        FormInsMove = New FormInsertMove()
        FormInsMove.pparent = Me
        Dim result As DialogResult
        result = FormInsMove.ShowDialog()
        If result = DialogResult.OK Then
            Dim ImagOCX As Object
            Me.Cursor = Cursors.WaitCursor
            ImagOCX = CreateObject("BITIFF.BITiffCtrl.1")
            With FormInsMove
                ' Dialog numbers are one-based but file indices are zero-based, so page 2 is index
                ' 1.
                pImg = ImagOCX.LoadTiffIntoDIB(view.GetDocument().szFileName, FormInsMove.m_ImageFrom - 1, False)
                ' Moving forward, e.g. 2 to 5: the copy goes in at index 5, then deleting index 1
                ' shifts it down to index 4, which is page 5.
                If FormInsMove.m_ImageFrom < FormInsMove.m_ImageTo Then
                    Cret = ImagOCX.InsertTiffImage(view.GetDocument().szFileName, pImg, 201, False, 1, FormInsMove.m_ImageTo, FormInsMove.m_bIsFast, False)
                    If Cret = False Then
                        MsgBox("Error in 'Insert/Move' method")
                    Else
                        ' The page is removed only once its copy is in.
                        Cret = ImagOCX.DeleteTiffImage(view.GetDocument().szFileName, FormInsMove.m_ImageFrom - 1, FormInsMove.m_bIsFast)
                        If Cret = False Then
                            MsgBox("Error in 'Insert/Move' method")
                        End If
                    End If
                Else
                    ' Moving backward or in place, e.g. 5 to 2: the copy goes in at index 1,
                    ' pushing the original from index 4 to index 5, which equals m_ImageFrom.
                    Cret = ImagOCX.InsertTiffImage(view.GetDocument().szFileName, pImg, 201, False, 1, FormInsMove.m_ImageTo - 1, FormInsMove.m_bIsFast, False)
                    If Cret = False Then
                        MsgBox("Error in 'Insert/Move' method")
                    Else
                        Cret = ImagOCX.DeleteTiffImage(view.GetDocument().szFileName, FormInsMove.m_ImageFrom, FormInsMove.m_bIsFast)
                        If Cret = False Then
                            MsgBox("Error in 'Insert/Move' method")
                        End If
                    End If
                End If
                ' Runs even when a call failed; index To-1 is where the moved page lands in both
                ' branches.
                view.Tiff.ImageNumber = FormInsMove.m_ImageTo - 1
                ImagOCX = Nothing
                Me.Cursor = Cursors.Default
            End With
        End If
    End Sub

#End Region

#End Region

    Private Sub PrinterSetup()
        Dim f = New frmPrinterChoose()
        f.Shows()
        ' Copies the dialog's choices into this form's fields.
        pDev = f.pDev
        PrinterName = f.comboBox1.Text
        f = Nothing
    End Sub


    Private Sub MenuPrinterSetup_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuPrinterSetup.Click
        PrinterSetup()
    End Sub

    Private Sub MenuOnlineHelp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuOnlineHelp.Click
        Process.Start("http://www.imaging-vendor.example/Help/Tools/Image%20OCX%20webhelp/WebHelp/Image_SDK_VB_Net_Sample.htm")
    End Sub

End Class
