' Shows one AnnoDoc image in an MDI child form through the Tiff control, and writes that image to
' disk through late-bound COM objects created by ProgID with CreateObject. Save rewrites the
' document's current file in the format held in m_ImageType. SaveAs writes to a new name chosen by
' a filter number, may first dither the image to 1 or 8 bits or scale it to a width of 1728, and
' can replace Tiff.hDib with the converted image. On success, SaveAs sets m_ImageType, the page
' counters and the title, so a later Save reuses that format. The Closing handler may call SaveAs
' before taking the view out of the document's viewList, and Closed tells the main window when the
' last child goes.
Imports System.ComponentModel


Public Class AnnoView

  ''' <summary>
  ''' Leaves myDoc and mainWin at Nothing; the Closing, Closed and Activated handlers dereference
  ''' them, so working views come from the two-argument constructor.
  ''' </summary>
  Public Sub New()
    MyBase.New()

    'This call is required by the Windows Form Designer.
    InitializeComponent()
  End Sub

  ''' <summary>
  ''' Page count shown in the title; SaveAs sets it to 1 for a new file and adds one when it saves a
  ''' TIFF under the document's current name.
  ''' </summary>
  Public m_nNumOfPages As Short
  ''' <summary>
  ''' Zero-based index of the shown page; the title shows it plus one, and Save and
  ''' ModifyCurrentPage pass it to InsertTiffImage as the page position.
  ''' </summary>
  Public m_nCurrentImage As Short
  ''' <summary>
  ''' Format code that Save and ModifyCurrentPage switch on; SaveAs sets it after a successful save.
  ''' A code with no matching case writes nothing and leaves ok False.
  ''' </summary>
  Public m_ImageType As Short
  Private myDoc As AnnoDoc
  Private mainWin As Form1
  ''' <summary>
  ''' Set on a double-click in the Tiff control and cleared whenever the form is activated.
  ''' </summary>
  Private bDoubleClick As Boolean

  ''' <summary>
  ''' Setting MdiParent opens the form inside the parent window, and mainWin is kept for UpdateMenu
  ''' and DisableItems. Adding the view to myDoc.viewList is left to the caller; the Closing handler
  ''' removes it from that list.
  ''' </summary>
  Public Sub New(ByVal doc As Annotation.AnnoDoc, ByVal parent As Form1)
    MyBase.New()

    InitializeComponent()
    myDoc = doc
    Me.MdiParent = parent
    mainWin = parent

  End Sub

  Public Function GetDocument() As AnnoDoc
    GetDocument = myDoc
  End Function

  Public Sub SetTitle()
    'This function modify the document title bar
    Dim title As String

    ' Without an image handle the title is left as it was. For "a.tif" with 3 pages and
    ' m_nCurrentImage 0, the title becomes "a.tif - 3:1".
    If Tiff.hDib = 0 Then
      Exit Sub
    End If

    title = GetDocument().szFileName & " - " & Convert.ToString(m_nNumOfPages, 10) & ":" & Convert.ToString(m_nCurrentImage + 1, 10)
    Me.Text = title
  End Sub

  ''' <summary>
  ''' Writes to myDoc.szFileName with no extension handling; the only check is the JPEG colour-depth
  ''' test. Types 1 and 8 insert the image as a TIFF page at m_nCurrentImage. Types 5 and 6 first
  ''' ask for a compression type, and Cancel leaves ok False, so the document stays dirty. A failed
  ''' save shows no message here.
  ''' </summary>
  Public Sub Save()
    Dim objJpegFile As Object
    Dim objTiffFile As Object
    Dim objDib As Object
    Dim pgNum As Short
    Dim newDib As Long
    Dim ok As Boolean = False

    newDib = Tiff.hDib

    ' With no image handle nothing is written, and isDirty and the title are unchanged.
    If Not (newDib = 0) Then
      Select Case m_ImageType
        Case 1, 8
          objTiffFile = CreateObject("BITIFF.BITiffCtrl.1")
          ok = objTiffFile.InsertTiffImage(myDoc.szFileName, newDib, 201, False, 1, m_nCurrentImage, False, True)
          objTiffFile = Nothing

        Case 2                          'Windows Bitmap
          objDib = CreateObject("BIDIB.BIDIBCtrl.1")
          ok = objDib.SaveDIB(myDoc.szFileName, newDib)
          objDib = Nothing

        Case 3                          'Jpeg
          ' JPEG takes only 1, 8 or 24 bits per pixel. A 4-bit image gets the message, and the
          ' method returns with the document still dirty.
          If Not (Tiff.ColorDepth = 1) And Not (Tiff.ColorDepth = 8) And Not (Tiff.ColorDepth = 24) Then
            MessageBox.Show("The color depth of the image is invalid." & Chr(13) & Chr(10) & "You can save 1, 8 or 24 bit per pixel images to jpeg file format.", "Image Sample", MessageBoxButtons.OK)

            Exit Sub
          End If

          objJpegFile = CreateObject("BIIMGFRM.BIImgFrmCtrl.1")
          ok = objJpegFile.SaveDIBInJPEGFile(myDoc.szFileName, newDib, 75)
          objJpegFile = Nothing

        Case 4                          'Tiff CALS
          objTiffFile = CreateObject("BITIFF.BITiffCtrl.1")
          ok = objTiffFile.SaveCALS(myDoc.szFileName, newDib, 90, 270, False)
          objTiffFile = Nothing

        Case 5                          'Tiff CCITT
          Dim ccittDlg As FormCCITT = New FormCCITT
          If ccittDlg.ShowDialog() = DialogResult.OK Then
            objTiffFile = CreateObject("BITIFF.BITiffCtrl.1")
            ok = objTiffFile.EncodeCcittImage(myDoc.szFileName, newDib, ccittDlg.nCompType)
            objTiffFile = Nothing
          End If

        Case 6                          'Tiff IBM MMR
          Dim mmrDlg As FormIBMMMR = New FormIBMMMR
          If mmrDlg.ShowDialog() = DialogResult.OK Then
            objTiffFile = CreateObject("BITIFF.BITiffCtrl.1")
            ok = objTiffFile.EncodeMMRImage(myDoc.szFileName, newDib, mmrDlg.nCompType)
            objTiffFile = Nothing
          End If

        Case 9
          objTiffFile = CreateObject("BITIFF.BITiffCtrl.1")
          ok = objTiffFile.SaveDIBInBicomTiffFile(myDoc.szFileName, newDib)
          objTiffFile = Nothing

        Case 10
          objTiffFile = CreateObject("BITIFF.BITiffCtrl.1")
          ok = objTiffFile.SaveDIBInDialogicTiffFile(myDoc.szFileName, newDib, BIDISPLib.enumCompressionModes.COMPTYP_PANASONIC_KXFT12)
          objTiffFile = Nothing

        Case 11                         'DCX
          objJpegFile = CreateObject("BIIMGFRM.BIImgFrmCtrl.1")
          ' The DCX page is written only when MakeDCXFile returns True; otherwise ok stays False.
          If objJpegFile.MakeDCXFile(myDoc.szFileName, pgNum) = True Then
            ok = objJpegFile.SaveDIBInDCXFormat(myDoc.szFileName, newDib, pgNum)
          Else
            ok = False
          End If
          objJpegFile = Nothing

        Case 12                         'Gif
          objJpegFile = CreateObject("BIIMGFRM.BIImgFrmCtrl.1")
          ok = objJpegFile.SaveDIBInGIFFormat(myDoc.szFileName, newDib, 0, pgNum)
          objJpegFile = Nothing

        Case 13                         'PCX
          objJpegFile = CreateObject("BIIMGFRM.BIImgFrmCtrl.1")
          ok = objJpegFile.SaveDIBInPCXFormat(myDoc.szFileName, newDib, pgNum)
          objJpegFile = Nothing

        Case 14                         'TGA
          objJpegFile = CreateObject("BIIMGFRM.BIImgFrmCtrl.1")
          ok = objJpegFile.SaveDIBInTGAFormat(myDoc.szFileName, newDib, False, True)
          objJpegFile = Nothing

        Case 15                         'Microsoft Picture
          objDib = CreateObject("BIDIB.BIDIBCtrl.1")
          ok = objDib.SaveDIBIntoMetaFile(myDoc.szFileName, newDib)
          objDib = Nothing

        Case 16                         'Microsoft Enhanced Metafile
          objDib = CreateObject("BIDIB.BIDIBCtrl.1")
          ok = objDib.SaveDIBIntoEnhMetaFile(myDoc.szFileName, newDib)
          objDib = Nothing

        Case 17                         'Clipboard
          objDib = CreateObject("BIDIB.BIDIBCtrl.1")
          ok = objDib.SaveClipboardFormat(myDoc.szFileName, newDib)
          objDib = Nothing

        Case 18                         'PNG
          objJpegFile = CreateObject("BIIMGFRM.BIImgFrmCtrl.1")
          ok = objJpegFile.SaveDIBInPNGFormat(myDoc.szFileName, newDib, pgNum)
          objJpegFile = Nothing

        Case 19                         'MFX
          objJpegFile = CreateObject("BIIMGFRM.BIImgFrmCtrl.1")
          ok = objJpegFile.SaveDIBInColorFaxJPEG(myDoc.szFileName, newDib, 75)
          objJpegFile = Nothing
      End Select
    Else
      Exit Sub
    End If

    ' Success clears the dirty flag. Only type 1 also moves the control to the current page and
    ' refreshes the title.
    If ok Then
      myDoc.isDirty = False
      If m_ImageType = 1 Then
        Tiff.ImageNumber = m_nCurrentImage
        SetTitle()
      End If
    End If

  End Sub

  ''' <summary>
  ''' The filter numbers 1 to 19 used here are not the same as m_ImageType codes. Filter 3 is a
  ''' 32-bit bitmap and filter 7 is IBM MMR, which shifts Save's numbering for filters 3 to 7.
  ''' </summary>
  Public Sub SaveAs(ByVal fileName As String, ByVal filter As Integer)
    Dim objTiffFile As Object
    Dim objPic As Object
    Dim objJpegFile As Object
    Dim objDib As Object

    Dim ok As Boolean = False
    ' Cleared when the failure has already been reported or must not be reported, which keeps the
    ' final "Error saving file." message from showing.
    Dim saveOK As Boolean = True
    ' convOK marks a dither that produced a new handle, and copyDib marks a scale to width 1728.
    ' Both decide whether newDib24 is saved instead of the original.
    Dim convOK As Boolean = False
    Dim copyDib As Boolean = False
    Dim newDib As Long
    ' Handle of the converted image; it stays 0 unless a dither or scale runs.
    Dim newDib24 As Long
    Dim pgNum As Short
    Dim compType As Short

    newDib = Tiff.hDib
    ' A default extension is added only when the name has none. Filters 2 and 3 both get ".bmp".
    If (System.IO.Path.GetExtension(fileName).Length = 0) Then
      ' Path.GetExtension treats "scan.v2" as having the extension ".v2", so that name is left
      ' alone. An unknown filter number appends nothing.
      Select Case filter
        Case 1
          fileName = fileName & ".tif"
        Case 2
          fileName = fileName & ".bmp"
        Case 3
          fileName = fileName & ".bmp"
        Case 4
          fileName = fileName & ".jpg"
        Case 5
          fileName = fileName & ".cal"
        Case 6
          fileName = fileName & ".raw"
        Case 7
          fileName = fileName & ".ica"
        Case 8
          fileName = fileName & ".tif"
        Case 9
          fileName = fileName & ".tif"
        Case 10
          fileName = fileName & ".tif"
        Case 11
          fileName = fileName & ".dcx"
        Case 12
          fileName = fileName & ".gif"
        Case 13
          fileName = fileName & ".pcx"
        Case 14
          fileName = fileName & ".tga"
        Case 15
          fileName = fileName & ".wmf"
        Case 16
          fileName = fileName & ".emf"
        Case 17
          fileName = fileName & ".clp"
        Case 18
          fileName = fileName & ".png"
        Case 19
          fileName = fileName & ".fax"
      End Select
    End If
    ' With no image handle nothing happens, not even the error message.
    If Not (newDib = 0) Then
      Select Case filter

        Case 1                                        'Tiff
          objTiffFile = CreateObject("BITIFF.BITiffCtrl.1")
          ok = objTiffFile.SaveDIBInTiffFormat(fileName, newDib, 0, True)
          If Not ok Then
            ' When the TIFF write fails and the control's last error is 0, saveOK is cleared, so
            ' no error message follows.
            If (objTiffFile.BiTiffGetLastError() = 0) Then
              saveOK = False
            End If
          End If
          objTiffFile = Nothing

        Case 2                          'Windows Bitmap
          objDib = CreateObject("BIDIB.BIDIBCtrl.1")
          ok = objDib.SaveDIB(fileName, newDib)
          objDib = Nothing

        Case 3                   'Windows Bitmap 24 bit
          objDib = CreateObject("BIDIB.BIDIBCtrl.1")
          ' A positive hDib32 is passed along with the main handle; otherwise 0 goes in its place.
          If (Tiff.hDib32 > 0) Then
            ok = objDib.Save32BitDIB(fileName, newDib, Tiff.hDib32)
          Else
            ok = objDib.Save32BitDIB(fileName, newDib, 0)
          End If
          objDib = Nothing

        Case 4                       'Jpeg
          If Not (Tiff.ColorDepth = 1) And Not (Tiff.ColorDepth = 8) And Not (Tiff.ColorDepth = 24) Then
            MessageBox.Show("The color depth of the image is invalid." & Chr(13) & Chr(10) & "You can save 1, 8 or 24 bit per pixel images to jpeg file format.", "Image Sample", MessageBoxButtons.OK)
            saveOK = False
            Exit Select
          End If

          objJpegFile = CreateObject("BIIMGFRM.BIImgFrmCtrl.1")
          ' For this call a return of 0 counts as success.
          If (objJpegFile.SaveDIBInJPEGFile(fileName, newDib, 75) = 0) Then
            ok = True
          Else
            ok = False
          End If
          objJpegFile = Nothing

        Case 5                       'Tiff CALS
          ' Starts as Yes, so a monochrome image skips the question and goes straight to saving.
          Dim result As DialogResult = DialogResult.Yes
          If Tiff.ColorDepth > 1 Then
            result = MessageBox.Show("The image must be Monochrome. Do you want to continue?", "Image Sample", MessageBoxButtons.YesNo)
          End If
          If result = DialogResult.Yes Then
            Cursor = Cursors.WaitCursor
            If (Tiff.ColorDepth > 1) Then
              objPic = CreateObject("BIIMAGE.BIImageCtrl.1")
              ' DitherFS4 returns a new handle; it is called with 1 for the monochrome formats and
              ' with 8 for GIF, matching the depths the prompts ask for.
              newDib24 = objPic.DitherFS4(newDib, 1)
              objPic = Nothing
              convOK = True
            End If

            ' The converted image is saved only when a dither ran and returned a nonzero handle.
            ' Tiff.hDib is switched to it before the write, so the view shows the dithered image
            ' even if the save then fails.
            If (newDib24 <> 0) And convOK Then
              Tiff.hDib = newDib24

              objTiffFile = CreateObject("BITIFF.BITiffCtrl.1")
              ok = objTiffFile.SaveCALS(fileName, newDib24, 90, 270, False)
              objTiffFile = Nothing
            Else
              objTiffFile = CreateObject("BITIFF.BITiffCtrl.1")
              ok = objTiffFile.SaveCALS(fileName, newDib, 90, 270, False)
              objTiffFile = Nothing
            End If
            Cursor = Cursors.Default
          End If

        Case 6                  'Tiff CCITT
          Dim ccittDlg As FormCCITT = New FormCCITT
          If ccittDlg.ShowDialog() = DialogResult.OK Then
            ' MsgBox returns a MsgBoxResult; comparing it with DialogResult.Yes works because both
            ' enums give Yes the value 6.
            Dim result As DialogResult = DialogResult.Yes
            If Tiff.ColorDepth > 1 Then

              result = MsgBox("The image must be Monochrome. Do you want to continue?", MsgBoxStyle.YesNo, "Saving")
            End If
            If result = DialogResult.Yes Then
              Cursor = Cursors.WaitCursor
              If (Tiff.ColorDepth > 1) Then
                objPic = CreateObject("BIIMAGE.BIImageCtrl.1")
                newDib24 = objPic.DitherFS4(newDib, 1)
                objPic = Nothing
                convOK = True
              End If

              If (newDib24 <> 0) And convOK Then
                Tiff.hDib = newDib24

                objTiffFile = CreateObject("BITIFF.BITiffCtrl.1")
                ok = objTiffFile.EncodeCcittImage(fileName, newDib24, ccittDlg.nCompType)
                objTiffFile = Nothing
              Else
                objTiffFile = CreateObject("BITIFF.BITiffCtrl.1")
                ok = objTiffFile.EncodeCcittImage(fileName, newDib, ccittDlg.nCompType)
                objTiffFile = Nothing
              End If
              Cursor = Cursors.Default
            End If
          End If

        Case 7         'Tiff IBM MMR
          Dim mmrDlg As FormIBMMMR = New FormIBMMMR
          If mmrDlg.ShowDialog() = DialogResult.OK Then
            Dim result As DialogResult = DialogResult.Yes
            If Tiff.ColorDepth > 1 Then

              result = MsgBox("The image must be Monochrome. Do you want to continue?", MsgBoxStyle.YesNo, "Saving")
            End If
            If result = DialogResult.Yes Then
              Cursor = Cursors.WaitCursor
              If (Tiff.ColorDepth > 1) Then
                objPic = CreateObject("BIIMAGE.BIImageCtrl.1")
                newDib24 = objPic.DitherFS4(newDib, 1)
                objPic = Nothing
                convOK = True
              End If

              If (newDib24 <> 0) And convOK Then
                Tiff.hDib = newDib24

                objTiffFile = CreateObject("BITIFF.BITiffCtrl.1")
                ok = objTiffFile.EncodeMMRImage(fileName, newDib24, mmrDlg.nCompType)
                objTiffFile = Nothing
              Else
                objTiffFile = CreateObject("BITIFF.BITiffCtrl.1")
                ok = objTiffFile.EncodeMMRImage(fileName, newDib, mmrDlg.nCompType)
                objTiffFile = Nothing
              End If
              Cursor = Cursors.Default
            End If
          End If

        Case 8
          Dim result As DialogResult = DialogResult.Yes
          ' The three fax-style TIFF writers (filters 8 to 10) need a 1-bit image exactly 1728
          ' pixels wide. Answering Yes converts whichever of the two conditions is not met.
          If (Tiff.ColorDepth > 1) Or Not (Tiff.ImageWidth = 1728) Then

            result = MsgBox("The image must be Monochrome and 1728 width. Do you want to continue?", MsgBoxStyle.YesNo, "Saving")
          End If
          If result = DialogResult.Yes Then
            objTiffFile = CreateObject("BITIFF.BITiffCtrl.1")
            Cursor = Cursors.WaitCursor
            If (Tiff.ColorDepth > 1) Then
              objPic = CreateObject("BIIMAGE.BIImageCtrl.1")
              newDib24 = objPic.DitherFS4(newDib, 1)
              objPic = Nothing
              convOK = True
            End If

            ' Only the width changes and the height is kept. A 2480x3508 image becomes 1728x3508,
            ' taken from the dithered copy when a dither ran.
            If Not (Tiff.ImageWidth = 1728) Then
              Dim oldHeight As Long
              oldHeight = Tiff.ImageHeight
              objDib = CreateObject("BIDIB.BIDIBCtrl.1")
              If (convOK = True) Then
                newDib24 = objDib.ScaleDIB(newDib24, 0, 1728, oldHeight)
              Else
                newDib24 = objDib.ScaleDIB(newDib, 0, 1728, oldHeight)
              End If
              objDib = Nothing
              copyDib = True
            End If

            ' newDib24 is a Long and the flag test is a Boolean, which converts to -1 (all bits
            ' set) or 0. A handle of 5000 with a flag set gives 5000 And -1 = 5000, and with no
            ' flag set gives 0, so the original image is saved instead.
            If (((newDib24 And (convOK Or copyDib)) <> 0)) Then
              Tiff.hDib = newDib24
              ok = objTiffFile.SaveDIBInGammaTiffFile(fileName, newDib24, True)
            Else
              ok = objTiffFile.SaveDIBInGammaTiffFile(fileName, newDib, True)
            End If
            If (ok = True) Then
              ' After a successful write the page numbers in the file are updated, and that result
              ' becomes the final ok.
              ok = objTiffFile.UpdatePageNumbers(fileName)
            End If
            Cursor = Cursors.Default
            objTiffFile = Nothing
          End If

        Case 9
          Dim result As DialogResult = DialogResult.Yes
          If (Tiff.ColorDepth > 1) Or Not (Tiff.ImageWidth = 1728) Then

            result = MsgBox("The image must be Monochrome and 1728 width. Do you want to continue?", MsgBoxStyle.YesNo, "Saving")
          End If
          If result = DialogResult.Yes Then
            objTiffFile = CreateObject("BITIFF.BITiffCtrl.1")
            Cursor = Cursors.WaitCursor
            If (Tiff.ColorDepth > 1) Then
              objPic = CreateObject("BIIMAGE.BIImageCtrl.1")
              newDib24 = objPic.DitherFS4(newDib, 1)
              objPic = Nothing
              convOK = True
            End If

            If Not (Tiff.ImageWidth = 1728) Then
              Dim oldHeight As Long
              oldHeight = Tiff.ImageHeight
              objDib = CreateObject("BIDIB.BIDIBCtrl.1")
              If (convOK = True) Then
                newDib24 = objDib.ScaleDIB(newDib24, 0, 1728, oldHeight)
              Else
                newDib24 = objDib.ScaleDIB(newDib, 0, 1728, oldHeight)
              End If
              objDib = Nothing
              copyDib = True
            End If

            ' Same convert, scale and update steps as filter 8, with a different TIFF writer.
            If (((newDib24 And (convOK Or copyDib)) <> 0)) Then
              Tiff.hDib = newDib24
              ok = objTiffFile.SaveDIBInBicomTiffFile(fileName, newDib24)
            Else
              ok = objTiffFile.SaveDIBInBicomTiffFile(fileName, newDib)
            End If

            If (ok = True) Then
              ok = objTiffFile.UpdatePageNumbers(fileName)
            End If
            Cursor = Cursors.Default
            objTiffFile = Nothing
          End If

        Case 10
          Dim result As DialogResult = DialogResult.Yes
          If (Tiff.ColorDepth > 1) Or Not (Tiff.ImageWidth = 1728) Then

            result = MsgBox("The image must be Monochrome and 1728 width. Do you want to continue?", MsgBoxStyle.YesNo, "Saving")
          End If
          If result = DialogResult.Yes Then
            objTiffFile = CreateObject("BITIFF.BITiffCtrl.1")
            Cursor = Cursors.WaitCursor
            If (Tiff.ColorDepth > 1) Then
              objPic = CreateObject("BIIMAGE.BIImageCtrl.1")
              newDib24 = objPic.DitherFS4(newDib, 1)
              objPic = Nothing
              convOK = True
            End If

            If Not (Tiff.ImageWidth = 1728) Then
              Dim oldHeight As Long
              oldHeight = Tiff.ImageHeight
              objDib = CreateObject("BIDIB.BIDIBCtrl.1")
              If (convOK = True) Then
                newDib24 = objDib.ScaleDIB(newDib24, 0, 1728, oldHeight)
              Else
                newDib24 = objDib.ScaleDIB(newDib, 0, 1728, oldHeight)
              End If
              objDib = Nothing
              copyDib = True
            End If

            ' Same steps as filter 8 again, writing with the fixed compression mode named in the
            ' call.
            If (((newDib24 And (convOK Or copyDib)) <> 0)) Then
              Tiff.hDib = newDib24
              ok = objTiffFile.SaveDIBInDialogicTiffFile(fileName, newDib24, BIDISPLib.enumCompressionModes.COMPTYP_PANASONIC_KXFT12)
            Else
              ok = objTiffFile.SaveDIBInDialogicTiffFile(fileName, newDib, BIDISPLib.enumCompressionModes.COMPTYP_PANASONIC_KXFT12)
            End If
            If (ok = True) Then
              ok = objTiffFile.UpdatePageNumbers(fileName)
            End If
            Cursor = Cursors.Default
            objTiffFile = Nothing
          End If

        Case 11                 'DCX
          objJpegFile = CreateObject("BIIMGFRM.BIImgFrmCtrl.1")
          If (objJpegFile.MakeDCXFile(fileName, pgNum) = True) Then
            ok = objJpegFile.SaveDIBInDCXFormat(fileName, newDib, pgNum)
          Else
            ok = False
          End If
          objJpegFile = Nothing

        Case 12                 'Gif
          ' A 24-bit or deeper image is dithered to 8 bits after a Yes. No returns at once, with
          ' no message and no change to the document. Shallower images are saved as they are.
          If (Tiff.ColorDepth >= 24) Then
            Dim result As MsgBoxResult
            result = MsgBox("The image must be Monochrome or 8 bit per pixel." & Chr(13) & Chr(10) & "Do you want to continue?", MsgBoxStyle.YesNo Or MsgBoxStyle.Question)
            If result = MsgBoxResult.Yes Then
              Cursor = Cursors.WaitCursor
              objPic = CreateObject("BIIMAGE.BIImageCtrl.1")
              newDib24 = objPic.DitherFS4(newDib, 8)
              objPic = Nothing
              convOK = True
              Cursor = Cursors.Default
            Else
              Exit Sub
            End If
          End If
          objJpegFile = CreateObject("BIIMGFRM.BIImgFrmCtrl.1")

          ' Same Long-And-Boolean test as the fax cases: the dithered handle is used only when
          ' convOK is True and the handle is nonzero.
          If (newDib24 And convOK) <> 0 Then
            Tiff.hDib = newDib24
            ok = objJpegFile.SaveDIBInGIFFormat(fileName, newDib24, 0, compType)
          Else
            ok = objJpegFile.SaveDIBInGIFFormat(fileName, newDib, 0, compType)
          End If
          objJpegFile = Nothing

        Case 13                 'PCX
          objJpegFile = CreateObject("BIIMGFRM.BIImgFrmCtrl.1")
          ok = objJpegFile.SaveDIBInPCXFormat(fileName, newDib, compType)
          objJpegFile = Nothing

        Case 14                 'TGA
          objJpegFile = CreateObject("BIIMGFRM.BIImgFrmCtrl.1")
          ok = objJpegFile.SaveDIBInTGAFormat(fileName, newDib, False, True)
          objJpegFile = Nothing

        Case 15                  'Microsoft Picture
          ' A Windows Metafile is written at 24 bits, so a shallower image asks first, and No
          ' returns with nothing saved.
          If (Tiff.ColorDepth < 24) Then
            If (MsgBox("The saved Windows Metafile will be 24 bit per pixel." & Chr(13) & Chr(10) & "Do you want to continue?", MsgBoxStyle.YesNo Or MsgBoxStyle.Question) = MsgBoxResult.No) Then
              Exit Sub
            End If
          End If
          objDib = CreateObject("BIDIB.BIDIBCtrl.1")
          ok = objDib.SaveDIBIntoMetaFile(fileName, newDib)

          ' The file just written is loaded back, and the view switches to that bitmap whatever
          ' the save returned.
          newDib = objDib.LoadMetaFileIntoBitmap(fileName)
          Tiff.hDib = newDib
          objDib = Nothing

        Case 16              'Microsoft Enhanced Metafile
          If (Tiff.ColorDepth < 24) Then
            If (MsgBox("The saved Windows Metafile will be 24 bit per pixel." & Chr(13) & Chr(10) & "Do you want to continue?", MsgBoxStyle.YesNo Or MsgBoxStyle.Question) = MsgBoxResult.No) Then
              Exit Sub
            End If
          End If
          objDib = CreateObject("BIDIB.BIDIBCtrl.1")
          ok = objDib.SaveDIBIntoEnhMetaFile(fileName, newDib)

          newDib = objDib.LoadMetaFileIntoBitmap(fileName)
          Tiff.hDib = newDib
          objDib = Nothing

        Case 17              'Clipboard
          objDib = CreateObject("BIDIB.BIDIBCtrl.1")
          ok = objDib.SaveClipboardFormat(fileName, newDib)
          objDib = Nothing

        Case 18               'PNG
          objJpegFile = CreateObject("BIIMGFRM.BIImgFrmCtrl.1")
          ok = objJpegFile.SaveDIBInPNGFormat(fileName, newDib, compType)
          objJpegFile = Nothing

        Case 19        'MFX
          objJpegFile = CreateObject("BIIMGFRM.BIImgFrmCtrl.1")
          ok = objJpegFile.SaveDIBInColorFaxJPEG(fileName, newDib, 75)
          ' The writer's result is inverted here, so a False return counts as success.
          ok = Not ok
          objJpegFile = Nothing

      End Select
      ' On success m_ImageType takes the type Save switches on: the SaveAs filter number, less one
      ' for filters 3 to 7 (Save has no 32-bit bitmap entry, which becomes a plain bitmap).
      If ok Then
        GetDocument().isDirty = False
        ' For example, JPEG filter 4 gives 3 and fax filter 9 stays 9, matching the cases in Save.
        m_ImageType = If(filter >= 3 And filter <= 7, filter - 1, filter)
        ' A TIFF saved under the document's current name is counted as one more page. With 2 pages
        ' the view moves to index 2, and the title reads "name - 3:3".
        If (filter = 1) And (GetDocument.szFileName = fileName) Then
          m_nNumOfPages = m_nNumOfPages + 1
          m_nCurrentImage = m_nNumOfPages - 1
          SetTitle()
        Else
          ' Any other successful save points the document and the control at the new file as a
          ' single page.
          GetDocument().szFileName = fileName
          Tiff.FileName = fileName
          m_nNumOfPages = 1
          m_nCurrentImage = 0
          SetTitle()
        End If

      ElseIf (saveOK = True) Then
        ' A failed save leaves isDirty, the file name and the page counters unchanged.
        MessageBox.Show("Error saving file.", "Image Sample", MessageBoxButtons.OK)
      End If
    End If

  End Sub

  ''' <summary>
  ''' The prompt appears only when the document is dirty and this is its only view. Other views of
  ''' the same document close without asking.
  ''' </summary>
  Private Sub AnnoView_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing
    Dim result As DialogResult

    If myDoc.isDirty And (myDoc.viewList.Count = 1) Then
      result = MessageBox.Show("Do you want to Save changes ?", "Image Sample", MessageBoxButtons.YesNoCancel)
      If result = DialogResult.Yes Then
        Dim sfd As SaveFileDialog = New SaveFileDialog()
        ' FilterIndex is one-based, and the array below maps it to SaveAs filters 1, 2, 4 and 5,
        ' so Jpeg at index 3 becomes filter 4.
        sfd.Filter = "Tiff Files (*.tif)|*.tif|Bitmap Files (*.bmp)|*.bmp|Jpeg Files (*.jpg)|*.jpg|CALS Files (*.cal)|*.cal"
        sfd.DefaultExt = ".tif"
        result = sfd.ShowDialog()
        If result = DialogResult.OK Then
          ' A save that did not happen keeps the form open, like Cancel.
          SaveAs(sfd.FileName, New Integer() {1, 2, 4, 5}(sfd.FilterIndex - 1))
          ' SaveAs clears isDirty only when the write succeeded.
          If myDoc.isDirty Then
            e.Cancel = True
          Else
            myDoc.viewList.Remove(Me)
          End If
        ElseIf result = DialogResult.Cancel Then
          e.Cancel = True
        End If
      ElseIf result = DialogResult.Cancel Then
        e.Cancel = True
      ElseIf result = DialogResult.No Then
        ' No discards the changes and detaches the view so it can close.
        myDoc.viewList.Remove(Me)
      End If
    Else
      ' A clean document, or one that other views still show, just has this view removed from its
      ' list.
      myDoc.viewList.Remove(Me)
    End If
  End Sub

  Private Sub AnnoView_Closed(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Closed
    ' A count of 1 is taken to mean that only this closing view is left, and the main window then
    ' disables its items.
    If (mainWin.MdiChildren.Length = 1) Then
      mainWin.DisableItems()
    End If
  End Sub

  ''' <summary>
  ''' Gets the control's device context and releases it at once, then calls UpdateControl with four
  ''' bounds that are all 0 here, passed in the order left, right, top, bottom.
  ''' </summary>
  Public Sub SelectObj()
    Dim hDC As Long
    Dim left As Integer
    Dim top As Integer
    Dim right As Integer
    Dim bottom As Integer

    hDC = Tiff.GetDC

    Tiff.ReleaseDC(hDC)
    Tiff.UpdateControl(left, right, top, bottom)

  End Sub

  Private Sub Tiff_DblClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles Tiff.DblClick

    bDoubleClick = True
  End Sub

  Private Sub AnnoView_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
    Dim rect As Rectangle

    ' Makes the control fill the client area when the form first loads; Resize repeats this layout
    ' so the control follows the form's size.
    rect = Me.ClientRectangle()
    Tiff.Height = rect.Height
    Tiff.Width = rect.Width
    Tiff.Left = rect.X
    Tiff.Top = rect.Y
    Tiff.Cut = False
  End Sub

  Private Sub AnnoView_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Activated
    ' Clearing the flag means a double-click counts only until the form is next activated.
    bDoubleClick = False
    ' Mono raises no MdiChildActivate when the user clicks another view.
    mainWin.UpdateMenu()
  End Sub

  Private Sub AnnoView_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Resize
    Dim rect As Rectangle

    rect = Me.ClientRectangle()
    Tiff.Height = rect.Height
    Tiff.Width = rect.Width
    Tiff.Left = rect.X
    Tiff.Top = rect.Y
  End Sub


  ''' <summary>
  ''' Writes newDib to the document's file for format codes 1 to 4 only, with no JPEG depth check.
  ''' It does not touch isDirty, Tiff.hDib or the title. The Boolean result converts to Integer, so
  ''' success returns -1, and failure, an unhandled code or a zero handle returns 0.
  ''' </summary>
  Public Function ModifyCurrentPage(ByVal newDib As Integer) As Integer
    Dim ok As Boolean = False
    Dim objTiffFile As Object
    Dim objJpegFile As Object

    If (newDib <> 0) Then
      Select Case m_ImageType
        Case 1
          objTiffFile = CreateObject("BITIFF.BITiffCtrl.1")
          ok = objTiffFile.InsertTiffImage(myDoc.szFileName, newDib, 201, False, 1, m_nCurrentImage, False, True)
          objTiffFile = Nothing

        Case 2
          Dim objDib As Object
          objDib = CreateObject("BIDIB.BIDIBCtrl.1")
          ok = objDib.SaveDIB(myDoc.szFileName, newDib)
          objDib = Nothing


        Case 3
          objJpegFile = CreateObject("BIIMGFRM.BIImgFrmCtrl.1")
          ok = objJpegFile.SaveDIBInJPEGFile(myDoc.szFileName, newDib, 75)
          objJpegFile = Nothing

        Case 4
          objTiffFile = CreateObject("BITIFF.BITiffCtrl.1")
          ok = objTiffFile.SaveCALS(myDoc.szFileName, newDib, 90, 270, False)
          objTiffFile = Nothing

      End Select
    Else
      Exit Function
    End If
    Return ok
  End Function
End Class
