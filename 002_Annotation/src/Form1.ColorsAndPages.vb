' Colour and page commands for the MDI main form. Most handlers read the active AnnoView's Tiff
' DIB handle and pass it to a late-bound image control created by ProgID. When a positive handle
' comes back, they either swap it into the view or open each result in a new document. The channel
' splits share one path: check the colour space through GetFormatFromFlag, call
' SplitColorChannels, then name and open one document per channel. Page, dimension and skew
' commands delegate to form methods, and insert, delete and reorder go through dialogs or the TIFF
' control before UpdateMenu refreshes the menus.
Imports System.Drawing.Printing
Imports System.Runtime.InteropServices
Imports System.IO

Partial Public Class Form1
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Runs ReplaceColor on the active view's DIB and adopts the handle it returns. A handle of
    ''' zero or less, from the view or from the call, leaves the view, menus and dirty flag
    ''' untouched.
    ''' </summary>
    Private Sub MenuIReplaceColor_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuIReplaceColor.Click
        Dim bimage As Object
        Dim iDestHandle As Long

        Dim anView As AnnoView
        anView = ActiveMdiChild
        iDestHandle = anView.Tiff.hDib
        If iDestHandle > 0 Then
            bimage = CreateObject("BIIMAGE.BIImageCtrl.1")
            ' The returned handle overwrites iDestHandle, so the second If below acts only on the
            ' call's own result and not on the original handle.
            iDestHandle = bimage.ReplaceColor(iDestHandle, 255, 255, 255, 0, 0, 0, 0, 0, 0, CType(3, BIIMAGELib.enumDisplayModes), Me.Handle.ToInt32)
            ' The display error is the case the message below reports as a missing BIDlgs.dll.
            If bimage.GetLastColorConvertError = BIIMAGELib.ColorConvertErrors.hscDisplayError Then
                MsgBox("The BIDlgs.dll does not exists.", _
                  MsgBoxStyle.Exclamation)
            End If
            ' Releasing the late-bound control right after one call means each click creates a
            ' fresh instance.
            bimage = Nothing
        End If
        'assign Dib to old dib
        If iDestHandle > 0 Then
            ' Only a positive handle from ReplaceColor reaches this point, and it replaces the
            ' view's DIB before the menus refresh and the document is marked dirty.
            anView.Tiff.hDib = iDestHandle
            UpdateMenu()
            anView.GetDocument().isDirty = True
        End If


    End Sub

    ''' <summary>
    ''' Follows the same steps as MenuIReplaceColor_Click, but calls ColorCMYKLevels. The new handle
    ''' reaches the view only when it is greater than zero.
    ''' </summary>
    Private Sub MenuISelectiveColor_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuISelectiveColor.Click
        Dim bimage As Object
        Dim iDestHandle As Long

        Dim anView As AnnoView
        anView = ActiveMdiChild
        iDestHandle = anView.Tiff.hDib
        If iDestHandle > 0 Then
            bimage = CreateObject("BIIMAGE.BIImageCtrl.1")
            iDestHandle = bimage.ColorCMYKLevels(iDestHandle, 0, 0, 0, 0, CType(3, BIIMAGELib.enumDisplayModes), Me.Handle.ToInt32)
            If bimage.GetLastColorConvertError = BIIMAGELib.ColorConvertErrors.hscDisplayError Then
                MsgBox("The BIDlgs.dll does not exists.", _
                  MsgBoxStyle.Exclamation)
            End If
            bimage = Nothing
        End If
        'assign Dib to old dib
        If iDestHandle > 0 Then
            anView.Tiff.hDib = iDestHandle
            UpdateMenu()
            anView.GetDocument().isDirty = True
        End If
    End Sub

    Private Sub MenuVDimension_Click_1(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuVDimension.Click
        Dimension()

    End Sub

    Private Sub MenuVPageNext_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuVPageNext.Click
        PageForward()
    End Sub

    Private Sub MenuVPagePrev_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuVPagePrev.Click
        PageBackWard()
    End Sub

    Private Sub MenuISkew_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuISkew.Click
        Skew()
    End Sub
    ''' <summary>
    ''' Builds a candidate folder by lower-casing the startup path and replacing every "bin" in it
    ''' with "images". For example, "C:\App\Bin\Debug" becomes "c:\app\images\debug". Returns an
    ''' empty string when that folder does not exist.
    ''' </summary>
    Private Function GetInitialOpenDir() As String
        Dim TestDir As String
        TestDir = System.Windows.Forms.Application.StartupPath
        TestDir = TestDir.ToLower.Replace("bin", "images")
        If Directory.Exists(TestDir) Then
            Return TestDir
        Else
            Return ""
        End If
    End Function

    ''' <summary>
    ''' On a Layout event, opens test.tif from the startup folder as the first page of a new
    ''' document. This happens only while m_bLoaded is True and the file exists.
    ''' </summary>
    Private Sub Form1_Layout(ByVal sender As Object, ByVal e As System.Windows.Forms.LayoutEventArgs) Handles Me.Layout
        Dim MyDoc As AnnoDoc
        Dim szFileName As String = System.Windows.Forms.Application.StartupPath & "\test.tif"
        ' m_bLoaded is cleared before the document opens, so any Layout event raised while it
        ' opens cannot open test.tif a second time.
        If m_bLoaded And File.Exists(szFileName) Then
            m_bLoaded = False
            If ActiveMdiChild Is Nothing Then
                ' Items are enabled only when no child window is open yet, before the new document
                ' creates one.
                EnableItems()
            End If
            MyDoc = CreateDocument()
            MyDoc.OpenDocument(szFileName, 1)
            UpdateMenu()
        End If
    End Sub

    ''' <summary>
    ''' Splits an RGB image into one new document per channel and names them Red, Green, Blue and
    ''' Black by output index. Format 1 is handled here rather than through SplitRGBImage because
    ''' that method has no suffixes for format 1.
    ''' </summary>
    Private Sub menuImageSplitRGB_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles menuImageSplitRGB.Click


        Dim bimage As Object
        Dim bidib As Object
        Dim iDestHandle As Long
        Dim lChannel1 As Long
        Dim lChannel2 As Long
        Dim lChannel3 As Long
        Dim lChannel4 As Long

        Dim fileName As String
        Dim colorSpace As Integer
        Dim nNewDimPage As Integer
        Dim i As Integer
        Dim formatName As String = ""
        Dim myDoc As AnnoDoc
        Dim myView As AnnoView
        Dim bInvert As Boolean

        myView = ActiveMdiChild
        lChannel1 = 0
        lChannel2 = 0
        lChannel3 = 0
        lChannel4 = 0
        iDestHandle = myView.Tiff.hDib
        fileName = myView.Tiff.FileName
        If iDestHandle > 0 Then
            'get format of the dib
            bidib = CreateObject("BIDIB.BIDIBCtrl.1")
            ' The colour space is read through a separate DIB control, which is released at once.
            ' Its value is passed to GetFormatFromFlag, and only a result of 1 lets the split go
            ' ahead.
            colorSpace = bidib.GetDIBColorSpace(iDestHandle)
            bidib = Nothing
            'only 24 bit dib is accepted.
            If GetFormatFromFlag(colorSpace) <> 1 Then
                MessageBox.Show("The image must be in RGB color format.", "Image SDK", MessageBoxButtons.OK)
                Exit Sub
            End If
            'Set the cursor
            Cursor = Cursors.WaitCursor
            'create image object
            bimage = CreateObject("BIIMAGE.BIImageCtrl.1")
            ' SplitColorChannels fills lChannel1 to lChannel4 with new handles and returns how
            ' many pages it produced. A zero return shows the error message instead.
            nNewDimPage = bimage.SplitColorChannels(iDestHandle, lChannel1, lChannel2, lChannel3, lChannel4, CType(1, BIIMAGELib.ColorFormats))
            bimage = Nothing
            Cursor = Cursors.Default
            If nNewDimPage Then
                'If the image is inverted, use it to decide the inverted bit
                'in new image.
                bInvert = myView.Tiff.Invert

                For i = 0 To nNewDimPage - 1
                    Select Case i
                        Case 0
                            formatName = fileName + " - Red"
                        Case 1
                            formatName = fileName + " - Green"
                        Case 2
                            formatName = fileName + " - Blue"
                        Case 3
                            formatName = fileName + " - Black"
                    End Select
                    ' Each channel gets its own document. It is marked dirty because its DIB
                    ' exists only in memory under a name built from the source file name.
                    myDoc = CreateDocument()
                    myDoc.isDirty = True
                    Select Case i
                        Case 0
                            myDoc.SetDIB(lChannel1, formatName)
                        Case 1
                            myDoc.SetDIB(lChannel2, formatName)
                        Case 2
                            myDoc.SetDIB(lChannel3, formatName)
                        Case 3
                            myDoc.SetDIB(lChannel4, formatName)
                    End Select
                Next
                UpdateMenu()
            Else
                MessageBox.Show("Error splitting the image.", "Image SDK", MessageBoxButtons.OK)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Maps flags 10 to 17 onto 2 to 9 by subtracting 8; for example, 12 becomes 4, the CMYK case
    ''' in SplitRGBImage. Every other flag, including zero or negative values, maps to 1.
    ''' </summary>
    Private Function GetFormatFromFlag(ByVal flag As Long) As Long

        Select Case flag
            Case 10 To 17
                Return (flag - 10 + 2)
            Case Else
                Return (1)
        End Select

    End Function
    ''' <summary>
    ''' Shared body of the non-RGB split commands. iFormat is passed straight to SplitColorChannels
    ''' and also picks the suffixes used to name each resulting document.
    ''' </summary>
    Private Sub SplitRGBImage(ByVal iFormat As Integer)

        Dim bimage As Object
        Dim bidib As Object
        Dim iDestHandle As Long
        Dim lChannel1 As Long
        Dim lChannel2 As Long
        Dim lChannel3 As Long
        Dim lChannel4 As Long

        Dim fileName As String
        Dim colorSpace As Integer
        Dim nNewDimPage As Integer
        Dim i As Integer
        Dim formatName As String = ""
        Dim myDoc As AnnoDoc
        Dim myView As AnnoView
        Dim bInvert As Boolean
        Dim suffix1 As String = ""
        Dim suffix2 As String = ""
        Dim suffix3 As String = ""

        Dim suffix4 As String = ""
        Dim pageName As String = ""

        myView = ActiveMdiChild
        lChannel1 = 0
        lChannel2 = 0
        lChannel3 = 0
        lChannel4 = 0
        iDestHandle = myView.Tiff.hDib
        fileName = myView.Tiff.FileName
        If iDestHandle > 0 Then
            'get format of the dib
            bidib = CreateObject("BIDIB.BIDIBCtrl.1")
            ' An RGB image is required here too, whatever target format iFormat asks for.
            colorSpace = bidib.GetDIBColorSpace(iDestHandle)
            bidib = Nothing
            'only 24 bit dib is accepted.
            If GetFormatFromFlag(colorSpace) <> 1 Then
                MessageBox.Show("The image must be in RGB color format.", "Image SDK", MessageBoxButtons.OK)
                Exit Sub
            End If
            'Set the cursor
            Cursor = Cursors.WaitCursor
            'create image object
            bimage = CreateObject("BIIMAGE.BIImageCtrl.1")
            nNewDimPage = bimage.SplitColorChannels(iDestHandle, lChannel1, lChannel2, lChannel3, lChannel4, iFormat)
            bimage = Nothing
            Cursor = Cursors.Default
            If nNewDimPage Then
                'If the image is inverted, use it to decide the inverted bit
                'in new image.
                bInvert = myView.Tiff.Invert

                ' Picks the page-name suffix for each output channel; iFormat uses the same
                ' numbers GetFormatFromFlag returns for 10 to 17. Only format 4 sets suffix4, so a
                ' fourth page in any other format is named with the file name alone.
                Select Case iFormat
                    Case 2
                        suffix1 = " - YUV_Y"
                        suffix2 = " - YUV_U"
                        suffix3 = " - YUV_V"
                    Case 3
                        suffix1 = " - CMY_C"
                        suffix2 = " - CMY_M"
                        suffix3 = " - CMY_Y"
                    Case 4
                        suffix1 = " - CMYK_C"
                        suffix2 = " - CMYK_M"
                        suffix3 = " - CMYK_Y"
                        suffix4 = " - CMYK_K"
                    Case 5
                        suffix1 = " - YIQ_Y"
                        suffix2 = " - YIQ_I"
                        suffix3 = " - YIQ_Q"
                    Case 6
                        suffix1 = " - HSV_H"
                        suffix2 = " - HSV_S"
                        suffix3 = " - HSV_V"
                    Case 7
                        suffix1 = " - HSI_H"
                        suffix2 = " - HSI_S"
                        suffix3 = " - HSI_I"
                    Case 8
                        suffix1 = " - XYZ_X"
                        suffix2 = " - XYZ_Y"
                        suffix3 = " - XYZ_Z"
                    Case 9
                        suffix1 = " - LAB_L"
                        suffix2 = " - LAB_A"
                        suffix3 = " - LAB_B"

                End Select

                ' Page i is named with the i-th suffix. For example, with iFormat 6 and file
                ' "a.tif", page 1 becomes "a.tif - HSV_S".
                For i = 0 To nNewDimPage - 1
                    Select Case i
                        Case 0
                            pageName = fileName + suffix1
                        Case 1
                            pageName = fileName + suffix2
                        Case 2
                            pageName = fileName + suffix3
                        Case 3
                            pageName = fileName + suffix4
                    End Select
                    ' As in the RGB split, each channel handle goes into its own new dirty
                    ' document.
                    myDoc = CreateDocument()
                    myDoc.isDirty = True
                    Select Case i
                        Case 0
                            myDoc.SetDIB(lChannel1, pageName)
                        Case 1
                            myDoc.SetDIB(lChannel2, pageName)
                        Case 2
                            myDoc.SetDIB(lChannel3, pageName)
                        Case 3
                            myDoc.SetDIB(lChannel4, pageName)

                    End Select
                Next
                UpdateMenu()
            Else
                MessageBox.Show("Error splitting the image.", "Image SDK", MessageBoxButtons.OK)
            End If
        End If
    End Sub


    ''' <summary>
    ''' Each split menu passes its format number: 2 YUV, 3 CMY, 4 CMYK, 5 YIQ, 6 HSV, 7 HSI, 8 XYZ
    ''' and 9 LAB, matching the suffix table in SplitRGBImage.
    ''' </summary>
    Private Sub menuImageSplitCMY_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles menuImageSplitCMY.Click
        SplitRGBImage(3)
    End Sub

    Private Sub menuImageSplitCMYK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles menuImageSplitCMYK.Click
        SplitRGBImage(4)
    End Sub

    Private Sub menuImageSplitHSI_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles menuImageSplitHSI.Click
        SplitRGBImage(7)
    End Sub

    Private Sub menuImageSplitHSV_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles menuImageSplitHSV.Click
        SplitRGBImage(6)
    End Sub

    Private Sub menuImageSplitLAB_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles menuImageSplitLAB.Click
        SplitRGBImage(9)
    End Sub

    Private Sub menuImageSplitYIQ_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles menuImageSplitYIQ.Click
        SplitRGBImage(5)
    End Sub

    Private Sub menuImageSplitYUV_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles menuImageSplitYUV.Click
        SplitRGBImage(2)
    End Sub

    Private Sub menuImageSplitXYZ_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles menuImageSplitXYZ.Click
        SplitRGBImage(8)
    End Sub

    ''' <summary>
    ''' FormInsert gets this form through pparent and runs modally. After it closes, the view's
    ''' title and menus are refreshed and the document's dirty flag is cleared.
    ''' </summary>
    Private Sub MenuInsertImage_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuInsertImage.Click
        Dim MyView As AnnoView
        MyView = ActiveMdiChild
        Dim fmInsert As FormInsert
        fmInsert = New FormInsert
        fmInsert.pparent = Me
        fmInsert.ShowDialog()
        UpdateMenu()
        MyView.SetTitle()
        MyView.GetDocument().isDirty = False

    End Sub

    ''' <summary>
    ''' Passes the document's file path, not its in-memory DIB, to the TIFF control's
    ''' ReorderTiffFile. The wait cursor stays up for the duration of the call.
    ''' </summary>
    Private Sub MenuReorder_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuReorder.Click
        Dim bitiff As Object
        Dim anView As AnnoView
        anView = ActiveMdiChild
        Cursor = Cursors.WaitCursor
        bitiff = CreateObject("BITIFF.BITiffCtrl.1")
        bitiff.ReorderTiffFile(anView.GetDocument().szFileName)
        bitiff = Nothing
        Cursor = Cursors.Default
    End Sub

    ''' <summary>
    ''' Runs the delete dialog, then moves the view off a page that may no longer exist. The page
    ''' count read beforehand tells whether a deletion took place.
    ''' </summary>
    Private Sub MenuDeleteImage_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuDeleteImage.Click
        Dim MyView As AnnoView
        MyView = ActiveMdiChild
        Dim OldNumpages As Integer
        OldNumpages = MyView.m_nNumOfPages
        Dim fmDeleteImg As FormDeleteImage
        fmDeleteImg = New FormDeleteImage
        fmDeleteImg.pparent = Me
        fmDeleteImg.ShowDialog()
        ' When a page was removed and it was the one on screen, page 0 is handled by setting the
        ' index to -1 and paging forward; any other page steps back one. Both sides of And are
        ' evaluated.
        If Not OldNumpages = MyView.m_nNumOfPages And MyView.m_nCurrentImage = fmDeleteImg.DeletedImage Then
            If MyView.m_nCurrentImage = 0 Then
                MyView.m_nCurrentImage = -1
                PageForward()
            Else
                PageBackWard()
            End If
        End If
        ' This check uses the current index after any move above. When the deleted index differs
        ' from it, the index is reset to -1 and PageForward runs again, so the view reloads after
        ' the page list changes.
        If Not fmDeleteImg.DeletedImage = MyView.m_nCurrentImage Then
            MyView.m_nCurrentImage = -1
            PageForward()
        End If
        UpdateMenu()
    End Sub

End Class
