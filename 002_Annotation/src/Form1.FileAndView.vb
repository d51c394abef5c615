' Runs the main MDI window's file, view, page and help commands for image documents. Each click
' handler calls a private routine that works on the active child AnnoView and its Tiff display
' control. Most routines change one property of that control and then call UpdateMenu, which
' rebuilds every check mark, pushed button and enabled item from the control's scale mode,
' alignment, zoom, magnify, rulers, page position and colour depth. EnableItems and DisableItems
' switch between the layouts for an open document and for no document. Printing and the page-count
' query use late-bound COM objects created by ProgID.
Imports System.Drawing.Printing

Partial Public Class Form1
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Shows the about box modally, so the main window stays blocked until the box is closed.
    ''' </summary>
    Private Sub AboutHelp()
        Dim a As New FormAbout
        a.ShowDialog()
    End Sub

    Private Sub MenuAbout_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuAbout.Click
        AboutHelp()
    End Sub

    Private Sub MenuExit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuExit.Click
        ExitApp()
    End Sub

    Private Sub ExitApp()
        Dim I As Long

        ' The upper bound is fixed at the starting child count. Index 0 is closed on each pass
        ' because a closed child leaves the collection and the next one moves to the front. With
        ' three children the loop runs three times, each time closing whichever child is first at
        ' that moment.
        For I = 0 To MdiChildren.Length - 1
            MdiChildren(0).Close()
        Next I

        ' A child still open cancelled its closing; Mono's Application.Exit would close it anyway.
        If MdiChildren.Length > 0 Then Return
        Application.Exit()

    End Sub

    ' ****************************************
    ' PURPOSE: Tiles the MDI window
    ' ****************************************
    Private Sub Tile()
        Me.LayoutMdi(MdiLayout.TileHorizontal)
    End Sub

    Private Sub Cascade()
        Me.LayoutMdi(MdiLayout.Cascade)
    End Sub

    Private Sub MenuTile_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuTile.Click
        Tile()
    End Sub

    Private Sub MenuCascade_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuCascade.Click
        Cascade()
    End Sub

    ''' <summary>
    ''' Builds a new document bound to parentWindow and counts it in documentCount. Open then loads
    ''' a file into it with OpenDocument.
    ''' </summary>
    Private Function CreateDocument() As AnnoDoc
        Dim doc As New AnnoDoc(parentWindow)

        documentCount += 1

        Return doc
    End Function

    ''' <summary>
    ''' Puts the window in its no-document state. Window, Close, Save, Save As and Print are hidden,
    ''' the view and image commands and their toolbar buttons are disabled, and MenuView is shown in
    ''' place of MenuViewImage, MenuImage and MenuTools. UpdateMenu calls this when no child is
    ''' active.
    ''' </summary>
    Public Sub DisableItems()
        MenuWindow.Visible = False
        MenuClose.Visible = False
        MenuSave.Visible = False
        MenuSaveAs.Visible = False
        MenuPrint.Visible = False
        MenuVNormal.Enabled = False
        ShowNormalButton.Enabled = False
        MenuVFittoWindow.Enabled = False
        ShowWindowButton.Enabled = False
        MenuVFittoWidth.Enabled = False
        ShowWidthButton.Enabled = False
        MenuVScaleDPI.Enabled = False
        ShowDPIButton.Enabled = False
        MenuVCenter.Enabled = False
        ShowCenterButton.Enabled = False
        MenuVZoom.Enabled = False
        ZoomButton.Enabled = False
        MenuVZoomIn.Enabled = False
        ZoomInButton.Enabled = False
        MenuVZoomOut.Enabled = False
        ZoomoutButton.Enabled = False
        MenuVPageNext.Enabled = False
        PageNextButton.Enabled = False
        MenuVPagePrev.Enabled = False
        PagePrevButton.Enabled = False
        MenuVDimension.Enabled = False
        DimensionButton.Enabled = False
        MenuVRulers.Enabled = False
        MenuVMagnify.Enabled = False
        MagnifyButton.Enabled = False
        MenuIConvert.Enabled = False
        MenuIC8to24.Enabled = False
        MenuICMonotoGray.Enabled = False
        MenuIHalftone.Enabled = False
        MenuISkew.Enabled = False
        MenuImage.Visible = False
        MenuTools.Visible = False
        MenuViewImage.Visible = False
        MenuView.Visible = True
        MenuItem5.Visible = False
        saveButton.Enabled = False
        printButton.Enabled = False

        FlipHorButton.Enabled = False
        FlipVertButton.Enabled = False
        Rotate270Button.Enabled = False
        Rotate90Button.Enabled = False
        InvertButton.Enabled = False

    End Sub

    ''' <summary>
    ''' Reverses DisableItems when the first document opens, showing MenuViewImage, MenuImage and
    ''' MenuTools instead of MenuView and enabling the commands broadly. UpdateMenu runs after the
    ''' document loads and narrows them to what the active image allows, so this must run before it.
    ''' </summary>
    Public Sub EnableItems()
        MenuWindow.Visible = True
        MenuClose.Visible = True
        MenuSave.Visible = True
        MenuSaveAs.Visible = True
        MenuPrint.Visible = True

        MenuVNormal.Visible = True
        ShowNormalButton.Enabled = True

        MenuVFittoWindow.Visible = True
        ShowDPIButton.Enabled = True
        ShowCenterButton.Enabled = True
        ShowWidthButton.Enabled = True
        ShowWindowButton.Enabled = True

        MenuVFittoWidth.Visible = True
        MenuVScaleDPI.Visible = True
        MenuVCenter.Visible = True
        MenuVZoom.Visible = True
        MenuImage.Visible = True
        MenuTools.Visible = True
        MenuViewImage.Visible = True
        MenuView.Visible = False

        ZoomButton.Enabled = True
        ZoomInButton.Enabled = True
        ZoomoutButton.Enabled = True
        MagnifyButton.Enabled = True

        Rotate270Button.Enabled = True
        Rotate90Button.Enabled = True
        InvertButton.Enabled = True
        FlipHorButton.Enabled = True
        FlipVertButton.Enabled = True

        DimensionButton.Enabled = True
        PageNextButton.Enabled = True
        PagePrevButton.Enabled = True
        MenuItem5.Visible = True
        saveButton.Enabled = True
        printButton.Enabled = True

        MenuVNormal.Enabled = True
        MenuVFittoWindow.Enabled = True
        MenuVFittoWidth.Enabled = True
        MenuVScaleDPI.Enabled = True
        MenuVCenter.Enabled = True
        MenuVZoom.Enabled = True
        MenuVZoomIn.Enabled = True
        MenuVZoomOut.Enabled = True
        MenuVPageNext.Enabled = True
        MenuVPagePrev.Enabled = True
        MenuVDimension.Enabled = True
        MenuVRulers.Enabled = True
        MenuVMagnify.Enabled = True
        MenuIConvert.Enabled = True
        MenuIC8to24.Enabled = True
        MenuICMonotoGray.Enabled = True
        MenuIHalftone.Enabled = True
        MenuISkew.Enabled = True


    End Sub
    ''' <summary>
    ''' Rebuilds the whole command state from the active view's control each time something changes.
    ''' Later blocks deliberately overwrite earlier ones, so the order of the blocks decides the
    ''' final state.
    ''' </summary>
    Public Sub UpdateMenu()
        Dim view As AnnoView = CType(Me.ActiveMdiChild, AnnoView)

        Dim ImageCount As Integer
        Dim objTiffFile As Object

        ' With no active child, for example after the last view closes, the window reverts to the
        ' no-document layout. Nothing below runs, since every later step reads from view.
        If view Is Nothing Then
            DisableItems()
            Exit Sub
        End If

        ' Zoom in/out and center start enabled here and are switched off below for the scale modes
        ' that do not allow them.
        MenuVZoomIn.Enabled = True
        MenuVZoomOut.Enabled = True
        ZoomInButton.Enabled = True
        ZoomoutButton.Enabled = True
        MenuVCenter.Enabled = True
        ShowCenterButton.Enabled = True

        ' Any mode other than normal first gets the fit-to-window state here, with zoom in/out
        ' disabled. The DPI and fit-to-width blocks that follow overwrite the check marks but
        ' never re-enable zoom in/out. As a result, only normal mode allows stepping the zoom, and
        ' only fit-to-window keeps centering enabled. Normal mode also forces top-left alignment.
        If view.Tiff.ScaleMode = BIDISPLib.enumScaleMode.DISPSCALE_NORMAL Then
            MenuVScaleDPI.Checked = False
            MenuVNormal.Checked = True
            MenuVFittoWidth.Checked = False
            MenuVFittoWindow.Checked = False
            ShowDPIButton.Pushed = False
            ShowNormalButton.Pushed = True
            ShowWidthButton.Pushed = False
            ShowWindowButton.Pushed = False
            MenuVCenter.Enabled = False
            ShowCenterButton.Enabled = False
            view.Tiff.Alignment = BIDISPLib.enumAlignment.DISPALIGN_TOP_LEFT
        Else
            MenuVScaleDPI.Checked = False
            MenuVNormal.Checked = False
            MenuVFittoWidth.Checked = False
            MenuVFittoWindow.Checked = True
            ShowDPIButton.Pushed = False
            ShowNormalButton.Pushed = False
            ShowWidthButton.Pushed = False
            ShowWindowButton.Pushed = True
            MenuVZoomIn.Enabled = False
            MenuVZoomOut.Enabled = False

            ZoomInButton.Enabled = False
            ZoomoutButton.Enabled = False

        End If

        ' In DPI mode the else branch above has already checked fit-to-window. This block corrects
        ' the checks to DPI and forces top-left alignment, so a centered image does not stay
        ' centered after leaving fit-to-window.
        If view.Tiff.ScaleMode = BIDISPLib.enumScaleMode.DISPSCALE_DPI Then
            MenuVScaleDPI.Checked = True
            MenuVNormal.Checked = False
            MenuVFittoWidth.Checked = False
            MenuVFittoWindow.Checked = False
            ShowDPIButton.Pushed = True
            ShowNormalButton.Pushed = False
            ShowWidthButton.Pushed = False
            ShowWindowButton.Pushed = False
            MenuVCenter.Enabled = False
            ShowCenterButton.Enabled = False
            view.Tiff.Alignment = BIDISPLib.enumAlignment.DISPALIGN_TOP_LEFT
        End If
        If view.Tiff.ScaleMode = BIDISPLib.enumScaleMode.DISPSCALE_FITIN_WIDTH Then
            MenuVScaleDPI.Checked = False
            MenuVNormal.Checked = False
            MenuVFittoWidth.Checked = True
            MenuVFittoWindow.Checked = False
            ShowDPIButton.Pushed = False
            ShowNormalButton.Pushed = False
            ShowWidthButton.Pushed = True
            ShowWindowButton.Pushed = False
            MenuVCenter.Enabled = False
            ShowCenterButton.Enabled = False
            view.Tiff.Alignment = BIDISPLib.enumAlignment.DISPALIGN_TOP_LEFT
        End If

        ' This is read after the alignment may have been forced above, so the center check shows
        ' the value actually kept.
        If view.Tiff.Alignment = BIDISPLib.enumAlignment.DISPALIGN_CENTER Then
            MenuVCenter.Checked = True
            ShowCenterButton.Pushed = True
        Else
            MenuVCenter.Checked = False
            ShowCenterButton.Pushed = False
        End If
        If view.Tiff.Zoom = BIDISPLib.enum2State.STATE_ON Then
            MenuVZoom.Checked = True
            ZoomButton.Pushed = True
        Else
            MenuVZoom.Checked = False
            ZoomButton.Pushed = False
        End If
        If view.Tiff.Magnify = BIDISPLib.enum2State.STATE_ON Then
            MenuVMagnify.Checked = True
            MagnifyButton.Pushed = True
        Else
            MenuVMagnify.Checked = False
            MagnifyButton.Pushed = False
        End If

        ' m_nCurrentImage is used as a zero-based index. With m_nNumOfPages 3, index 2 disables
        ' next and index 0 disables previous, and a single page disables both. PageForward and
        ' PageBackWard rely on these limits because they do not bound the index themselves.
        If view.m_nCurrentImage < view.m_nNumOfPages - 1 Then
            MenuVPageNext.Enabled = True
            PageNextButton.Enabled = True
        Else
            MenuVPageNext.Enabled = False
            PageNextButton.Enabled = False
        End If
        If view.m_nCurrentImage > 0 Then
            MenuVPagePrev.Enabled = True
            PagePrevButton.Enabled = True
        Else
            MenuVPagePrev.Enabled = False
            PagePrevButton.Enabled = False
        End If

        If view.Tiff.Rulers = BIDISPLib.enumRulers.DISPRULER_BOTH Then
            MenuVRulers.Checked = True
        Else
            MenuVRulers.Checked = False
        End If

        ' Every image command is disabled first and then re-enabled below by colour depth, so no
        ' item keeps a state left over from a previously active image.
        MenuIC8to24.Enabled = False
        MenuICMonotoGray.Enabled = False
        MenuIHalftone.Enabled = False
        MenuIDither.Enabled = False
        MenuIRotate.Enabled = False
        Rotate90Button.Enabled = False
        Rotate270Button.Enabled = False
        FlipVertButton.Enabled = False
        FlipHorButton.Enabled = False
        MenuIFlip.Enabled = False
        MenuIInvert.Enabled = False
        InvertButton.Enabled = False
        MenuIScale.Enabled = False
        MenuISkew.Enabled = False
        MenuClustered.Enabled = False
        MenuDispersed.Enabled = False
        MenuIC32to24.Enabled = False
        MenuIBriContrast.Enabled = False
        MenuIDesaturate.Enabled = False
        MenuIGammaCorrection.Enabled = False
        MenuIHSI.Enabled = False
        MenuIReplaceColor.Enabled = False
        MenuISelectiveColor.Enabled = False
        menuImageSplitRGB.Enabled = False
        menuImageSplitCMY.Enabled = False
        menuImageSplitCMYK.Enabled = False
        menuImageSplitLAB.Enabled = False
        menuImageSplitHSI.Enabled = False
        menuImageSplitHSV.Enabled = False
        menuImageSplitYUV.Enabled = False
        menuImageSplitYIQ.Enabled = False
        menuImageSplitXYZ.Enabled = False

        MenuInsertImage.Enabled = False
        MenuDeleteImage.Enabled = False
        MenuInsertMove.Enabled = False
        MenuReorder.Enabled = False

        ' Worked cases: depth 1 gets mono-to-gray and the rotate/flip/invert/scale/skew group, but
        ' not halftone, dither or brightness. Depth 8 adds 8-to-24, clustered and dispersed to
        ' that group, plus halftone, dither and brightness. Depth 24 gets the group, halftone,
        ' dither, brightness, RGB split and all 24-bit colour commands. Depth 32 gets only
        ' 32-to-24, RGB split and brightness.
        Dim depth As Short = view.Tiff.ColorDepth

        If depth = 8 Then
            MenuIC8to24.Enabled = True
            MenuClustered.Enabled = True
            MenuDispersed.Enabled = True
        End If
        If depth = 1 Then
            MenuICMonotoGray.Enabled = True
        End If
        If depth >= 1 And depth <= 24 Then
            MenuIRotate.Enabled = True
            Rotate90Button.Enabled = True
            Rotate270Button.Enabled = True
            FlipVertButton.Enabled = True
            FlipHorButton.Enabled = True
            MenuIFlip.Enabled = True
            MenuIInvert.Enabled = True
            InvertButton.Enabled = True
            MenuIScale.Enabled = True
            MenuISkew.Enabled = True

            ' The insert, delete, move and reorder page commands are enabled only when the TIFF
            ' object reports more than zero images in the document's file. A new COM object is
            ' created for this count on every refresh, and only for depths 1 to 24.
            objTiffFile = CreateObject("BITIFF.BITiffCtrl.1")
            ImageCount = objTiffFile.GetNumberOfImagesInTiffFile(view.GetDocument().szFileName)
            If ImageCount > 0 Then
                MenuInsertImage.Enabled = True
                MenuDeleteImage.Enabled = True
                MenuInsertMove.Enabled = True
                MenuReorder.Enabled = True
            End If
            objTiffFile = Nothing
        End If

        If depth > 1 And depth <= 24 Then
            MenuIHalftone.Enabled = True
            MenuIDither.Enabled = True
        End If

        If depth = 32 Then
            MenuIC32to24.Enabled = True
        End If

        If depth = 24 Or depth = 32 Then
            menuImageSplitRGB.Enabled = True
        End If

        If depth <> 1 Then
            MenuIBriContrast.Enabled = True        'Don't display on monochrome images
        End If

        If depth = 24 Then
            MenuIDesaturate.Enabled = True
            MenuIGammaCorrection.Enabled = True
            MenuIHSI.Enabled = True
            MenuIReplaceColor.Enabled = True
            MenuISelectiveColor.Enabled = True
            menuImageSplitCMY.Enabled = True
            menuImageSplitCMYK.Enabled = True
            menuImageSplitLAB.Enabled = True
            menuImageSplitHSI.Enabled = True
            menuImageSplitHSV.Enabled = True
            menuImageSplitYUV.Enabled = True
            menuImageSplitYIQ.Enabled = True
            menuImageSplitXYZ.Enabled = True
        End If

    End Sub

    ''' <summary>
    ''' Asks for a file, opens it as a new document, picks normal scale for images that nearly fit
    ''' the control, and then refreshes the menus.
    ''' </summary>
    Private Sub Open()

        ' Each pattern is listed in both upper and lower case. An entry's position in this string
        ' becomes the 1-based ofile.FilterIndex passed to OpenDocument. Inserting or reordering
        ' entries therefore changes the index delivered by every entry after it.
        Dim filters As String = "All Image Formats|*.TIF;*.TIFF;*.BMP;*.JPG;*.JPEG;*.CAL;*ICA;*.TXT;*.DCX;*.GIF;*.PCX;*.TGA;*.WMF;*.EMF;*.CLP;*.PNG;*.FAX;*.tif;*.tiff;*.bmp;*.jpg;*.jpeg;*.cal;*ica;*.txt;*.dcx;*.gif;*.pcx;*.tga;*.wmf;*.emf;*.clp;*.png;*.fax|"
        filters += "All Files|*.*|"
        filters += "TIFF File (*.TIF *.TIFF)|*.TIF;*.TIFF;*.tif;*.tiff|"
        filters += "Bitmap File (*.BMP)|*.BMP;*.bmp|"
        filters += "JPEG File (*.JPG *.JPEG)|*.JPG;*.JPEG;*.jpg;*.jpeg|"
        filters += "CALS File (*.CAL)|*.CAL;*.cal|"
        filters += "CCITT File (*.RAW)|*.RAW;*.raw|"
        filters += "IBM MMR File (*.ICA)|*.ICA;*.ica|"
        filters += "Text File (*.TXT)|*.TXT;*.txt|"
        filters += "GammaLink TIFF File (*.TIF *.TIFF)|*.TIF;*.TIFF;*.tif;*.tiff|"
        filters += "Bicom/NMS TIFF File (*.TIF *.TIFF)|*.TIF;*.TIFF;*.tif;*.tiff|"
        filters += "Dialogic TIFF File (*.TIF *.TIFF)|*.TIF;*.TIFF;*.tif;*.tiff|"
        filters += "DCX File (*.DCX)|*.DCX;*.dcx|"
        filters += "GIF File (*.GIF)|*.GIF;*.gif|"
        filters += "Paintbrush PCX File (*.PCX)|*.PCX;*.pcx|"
        filters += "TGA File (*.TGA)|*.TGA;*.tga|"
        filters += "Windows Meta File (*.WMF)|*.WMF;*.wmf|"
        filters += "Enhanced Meta File (*.EMF)|*.EMF;*.emf|"
        filters += "Clipboard File (*.CLP)|*.CLP;*.clp|"
        filters += "PNG File (*.PNG)|*.PNG;*.png|"
        filters += "ColorFax File (*.FAX)|*.FAX;*.fax"
        Dim ofile As New OpenFileDialog()
        ofile.Filter = filters
        ofile.FileName = ""
        ofile.DefaultExt = ".tif"
        ofile.CheckFileExists = True
        ofile.CheckPathExists = True
        ' CheckFileExists and CheckPathExists make the dialog refuse names that do not exist, so
        ' OpenDocument receives an existing path.
        ofile.InitialDirectory = GetInitialOpenDir()

        Dim result As DialogResult = ofile.ShowDialog()


        If result = DialogResult.OK Then
            ' EnableItems runs only when no document was open, because DisableItems is then in
            ' effect. With documents already open, the layout is already enabled.
            If ActiveMdiChild Is Nothing Then
                EnableItems()
            End If

            Dim Doc As AnnoDoc = CreateDocument()
            Doc.OpenDocument(ofile.FileName, ofile.FilterIndex)

            ' Relies on the newly opened document's view being the active MDI child once
            ' OpenDocument returns.
            Dim view As AnnoView = CType(Me.ActiveMdiChild, AnnoView)

            ' Doubles keep the ratios from truncating. Example: a control 600 high and 800 wide
            ' showing a 1000×1200 image gives 0.6 and about 0.67. Both are above 0.5, so normal
            ' scale is used. A 3000-pixel-high image gives 0.2, and the control keeps its current
            ' scale mode.
            Dim controlHeight As Double = view.Tiff.Height
            Dim imageHeight As Double = view.Tiff.ImageHeight
            Dim HeightRatio As Double = controlHeight / imageHeight
            Dim controlWidth As Double = view.Tiff.Width
            Dim imageWidth As Double = view.Tiff.ImageWidth
            Dim WidthRatio As Double = controlWidth / imageWidth

            If (HeightRatio > 0.5) And (WidthRatio > 0.5) Then
                ShowNormal()
            End If
            ' Called in both cases so the menus match the new document even when ShowNormal was
            ' skipped.
            UpdateMenu()
        End If

    End Sub

    ''' <summary>
    ''' Closes the active view and then refreshes. If it was the last view, UpdateMenu finds no
    ''' active child and switches to the no-document layout. This needs an active child; the Close
    ''' item is visible only in the document layout.
    ''' </summary>
    Private Sub CloseView()

        Dim view As AnnoView = CType(Me.ActiveMdiChild, AnnoView)

        view.Close()
        UpdateMenu()
    End Sub

    Private Sub MenuOpen_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuOpen.Click
        Open()
    End Sub

    Private Sub MenuClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuClose.Click
        CloseView()
    End Sub


    ''' <summary>
    ''' Saves only when the control holds an image handle. With hDib 0 nothing happens and the menus
    ''' are left as they are.
    ''' </summary>
    Private Sub Save()
        Dim view As AnnoView = CType(Me.ActiveMdiChild, AnnoView)
        If (view.Tiff.hDib <> 0) Then
            view.Save()
            UpdateMenu()
            Return
        End If
    End Sub

    Private Sub MenuSave_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuSave.Click
        Save()
    End Sub

    ''' <summary>
    ''' Unlike Open, patterns here are upper case only, and there are two BMP entries, one of them
    ''' for 32-bit output. The 1-based FilterIndex of the chosen entry goes to view.SaveAs, so the
    ''' entry order is what ties each index to a format.
    ''' </summary>
    Private Sub SaveAs()
        Dim filters As String = "TIFF File (*.TIF *.TIFF)|*.TIF;*.TIFF|"
        filters += "Bitmap File (*.BMP)|*.BMP|"
        filters += "Bitmap File (32 bit) (*.BMP)|*.BMP|"
        filters += "JPEG File (*.JPG *.JPEG)|*.JPG;*.JPEG|"
        filters += "CALS File (*.CAL)|*.CAL|"
        filters += "CCITT File (*.RAW)|*.RAW|"
        filters += "IBM MMR File (*.ICA)|*.ICA|"
        filters += "GammaLink TIFF File (*.TIF *.TIFF)|*.TIF;*.TIFF|"
        filters += "Bicom/NMS TIFF File (*.TIF *.TIFF)|*.TIF;*.TIFF|"
        filters += "Dialogic TIFF File (*.TIF *.TIFF)|*.TIF;*.TIFF|"
        filters += "DCX File (*.DCX)|*.DCX|"
        filters += "GIF File (*.GIF)|*.GIF|"
        filters += "Paintbrush PCX File (*.PCX)|*.PCX|"
        filters += "TGA File (*.TGA)|*.TGA|"
        filters += "Windows Meta File (*.WMF)|*.WMF|"
        filters += "Enhanced Meta File (*.EMF)|*.EMF|"
        filters += "Clipboard File (*.CLP)|*.CLP|"
        filters += "PNG File (*.PNG)|*.PNG|"
        filters += "ColorFax File (*.FAX)|*.FAX"

        Dim view As AnnoView = CType(Me.ActiveMdiChild, AnnoView)

        Dim ofile As New SaveFileDialog()
        ofile.Filter = filters
        Dim result As DialogResult = ofile.ShowDialog()

        If result = DialogResult.OK Then
            view.SaveAs(ofile.FileName, ofile.FilterIndex)
            UpdateMenu()
        End If

    End Sub
    Private Sub MenuSaveAs_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuSaveAs.Click
        SaveAs()
    End Sub

    ''' <summary>
    ''' Passes the form-level pDev. Inside PrintCommand, the parameter of the same name shadows that
    ''' field.
    ''' </summary>
    Private Sub Print()
        PrintCommand(pDev)
    End Sub
    ''' <summary>
    ''' Prints through a late-bound COM object, so its method calls are resolved at run time and not
    ''' checked by the compiler.
    ''' </summary>
    Private Sub PrintCommand(ByVal pDev As Integer)
        Dim objPrint As Object

        Dim ghDIB As Long
        Dim ghWndImage As Long
        Dim gnNumOfPages As Int16
        Dim gnPageList(4) As Integer

        Dim view As AnnoView = CType(Me.ActiveMdiChild, AnnoView)

        ghDIB = view.Tiff.hDib
        ghWndImage = view.Tiff.hWnd
        ' Only the first entry of the page list is read below, where it is passed to PrintDIBPage
        ' with the image handle.
        gnPageList(0) = 1
        gnPageList(1) = 1
        gnPageList(2) = 1
        gnPageList(3) = 1

        gnNumOfPages = view.m_nNumOfPages

        ' With no printer installed, a message is shown. With a printer but no image handle (hDib
        ' 0), nothing is printed and nothing is shown.
        If (PrinterSettings.InstalledPrinters.Count > 0) Then
            If (ghDIB <> 0) Then
                objPrint = CreateObject("BIPRINT.BIPrintCtrl.1")
                ' PrepareToPrintEx receives the device, PrinterName, the control's window handle,
                ' the file name and the page count. PrintDIBPage and EndPrint then follow in that
                ' order on the same object before it is released.
                objPrint.PrepareToPrintEx(pDev, PrinterName, ghWndImage, _
                view.GetDocument().szFileName, gnNumOfPages, _
                1, True, False, False, _
                False, False, False, False, _
                True, False)
                objPrint.PrintDIBPage(ghDIB, _
                gnPageList(0), 1, 0, 0)
                objPrint.EndPrint()
                objPrint = Nothing

            End If
        Else
            MessageBox.Show("Before you can print, you need to install a printer." &
                    vbCrLf & "To do this, click Start, point to Settings, click Printers, " &
                    "and then double-click Add Printer.", "Image Sample")
        End If

    End Sub
    Private Sub MenuPrint_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuPrint.Click
        Print()
    End Sub

    ''' <summary>
    ''' ShowNormal, ShowFittoWindow, ShowFittoWidth and ScaletoDPI share one pattern: call
    ''' UpdateControl with zeros, set the scale mode, then call UpdateMenu. UpdateMenu may then
    ''' reset the alignment to top-left for the new mode.
    ''' </summary>
    Private Sub ShowNormal()
        Dim view As AnnoView = CType(Me.ActiveMdiChild, AnnoView)

        view.Tiff.UpdateControl(0, 0, 0, 0)
        view.Tiff.ScaleMode = BIDISPLib.enumScaleMode.DISPSCALE_NORMAL
        UpdateMenu()

    End Sub
    Private Sub MenuVNormal_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuVNormal.Click
        ShowNormal()
    End Sub

    Private Sub ShowFittoWindow()
        Dim view As AnnoView = CType(Me.ActiveMdiChild, AnnoView)

        view.Tiff.UpdateControl(0, 0, 0, 0)
        ' Fit-to-window is the only mode in which UpdateMenu leaves centering enabled and keeps a
        ' centered alignment.
        view.Tiff.ScaleMode = BIDISPLib.enumScaleMode.DISPSCALE_FITIN_WINDOW
        UpdateMenu()

    End Sub
    Private Sub MenuVFittoWindow_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuVFittoWindow.Click
        ShowFittoWindow()
    End Sub

    Private Sub ShowFittoWidth()
        Dim view As AnnoView = CType(Me.ActiveMdiChild, AnnoView)

        view.Tiff.UpdateControl(0, 0, 0, 0)
        view.Tiff.ScaleMode = BIDISPLib.enumScaleMode.DISPSCALE_FITIN_WIDTH
        UpdateMenu()

    End Sub
    Private Sub MenuVFittoWidth_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuVFittoWidth.Click
        ShowFittoWidth()
    End Sub


    Private Sub ScaletoDPI()
        Dim view As AnnoView = CType(Me.ActiveMdiChild, AnnoView)

        view.Tiff.UpdateControl(0, 0, 0, 0)
        view.Tiff.ScaleMode = BIDISPLib.enumScaleMode.DISPSCALE_DPI
        UpdateMenu()

    End Sub
    Private Sub MenuVScaleDPI_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuVScaleDPI.Click
        ScaletoDPI()
    End Sub


    ''' <summary>
    ''' Toggles between centered and top-left alignment. The UpdateMenu call afterwards resets a
    ''' centered image to top-left unless the scale mode is fit-to-window, the only mode where this
    ''' command is enabled.
    ''' </summary>
    Private Sub CenterImage()

        Dim view As AnnoView = CType(Me.ActiveMdiChild, AnnoView)

        view.Tiff.UpdateControl(0, 0, 0, 0)
        If (view.Tiff.Alignment = BIDISPLib.enumAlignment.DISPALIGN_CENTER) Then
            view.Tiff.Alignment = BIDISPLib.enumAlignment.DISPALIGN_TOP_LEFT
        Else
            view.Tiff.Alignment = BIDISPLib.enumAlignment.DISPALIGN_CENTER
        End If
        UpdateMenu()

    End Sub
    Private Sub MenuVCenter_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuVCenter.Click
        CenterImage()
    End Sub


    ''' <summary>
    ''' Keeps zoom and magnify mutually exclusive. Turning zoom on turns magnify off, disables drag
    ''' selection and sets the zoom-in pointer. Turning zoom off restores the magnify pointer if
    ''' magnify is on, and the normal pointer otherwise.
    ''' </summary>
    Private Sub ZoomImage()
        Dim view As AnnoView = CType(Me.ActiveMdiChild, AnnoView)

        If (view.Tiff.Zoom = BIDISPLib.enum2State.STATE_ON) Then
            view.Tiff.Zoom = BIDISPLib.enum2State.STATE_OFF
            If (view.Tiff.Magnify = BIDISPLib.enum2State.STATE_ON) Then
                view.Tiff.MousePointer = BIDISPLib.enumMousePointer.MOUSEPTR_MAGNIFY
            Else
                view.Tiff.MousePointer = BIDISPLib.enumMousePointer.MOUSEPTR_NORMAL
            End If
        Else
            view.Tiff.Magnify = BIDISPLib.enum2State.STATE_OFF
            view.Tiff.Zoom = BIDISPLib.enum2State.STATE_ON
            view.Tiff.SelectImageArea = False 'turn selection off so we can not drag-select
            view.Tiff.MousePointer = BIDISPLib.enumMousePointer.MOUSEPTR_ZOOM_IN
        End If

        UpdateMenu()

    End Sub
    Private Sub MenuVZoom_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuVZoom.Click
        ZoomImage()
    End Sub


    ''' <summary>
    ''' Sends a key-down message to the control's window instead of setting a property, so each call
    ''' steps the zoom the way the control's own keyboard handling does. UpdateMenu enables this
    ''' command only in normal scale mode.
    ''' </summary>
    Private Sub ZoomIn()
        Dim view As AnnoView = CType(Me.ActiveMdiChild, AnnoView)

        ' WM_KEYDOWN, VK_ADD
        SendMessage(view.Tiff.hWnd, 256, 107, 0)
    End Sub
    Private Sub MenuVZoomIn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuVZoomIn.Click

        ZoomIn()

    End Sub


    ''' <summary>
    ''' Works like ZoomIn but sends the subtract key, so the control steps the zoom down by its own
    ''' keyboard handling.
    ''' </summary>
    Private Sub ZoomOut()
        Dim view As AnnoView = CType(Me.ActiveMdiChild, AnnoView)

        ' WM_KEYDOWN, VK_SUBTRACT
        SendMessage(view.Tiff.hWnd, 256, 109, 0)
    End Sub
    Private Sub MenuVZoomOut_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuVZoomOut.Click
        ZoomOut()

    End Sub
    ''' <summary>
    ''' Mirrors ZoomImage with the roles of zoom and magnify swapped. After either routine runs, at
    ''' most one of the two is on.
    ''' </summary>
    Private Sub Magnify()
        Dim view As AnnoView = CType(Me.ActiveMdiChild, AnnoView)

        If (view.Tiff.Magnify = BIDISPLib.enum2State.STATE_ON) Then
            view.Tiff.Magnify = BIDISPLib.enum2State.STATE_OFF
            If (view.Tiff.Zoom = BIDISPLib.enum2State.STATE_ON) Then
                view.Tiff.MousePointer = BIDISPLib.enumMousePointer.MOUSEPTR_ZOOM_IN
            Else
                view.Tiff.MousePointer = BIDISPLib.enumMousePointer.MOUSEPTR_NORMAL
            End If
        Else
            view.Tiff.Zoom = BIDISPLib.enum2State.STATE_OFF
            view.Tiff.Magnify = BIDISPLib.enum2State.STATE_ON
            view.Tiff.SelectImageArea = False 'turn selection off so we can not drag-select
            view.Tiff.MousePointer = BIDISPLib.enumMousePointer.MOUSEPTR_MAGNIFY
        End If

        UpdateMenu()
    End Sub
    Private Sub MenuVMagnify_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuVMagnify.Click
        Magnify()
    End Sub

    ''' <summary>
    ''' A modified page is offered for saving before the page changes: Yes saves, No drops the
    ''' changes, and Cancel, also returned when the box is closed, stays on the current page, as
    ''' does a save that fails.
    ''' </summary>
    Private Sub PageForward()
        Dim view As AnnoView = CType(Me.ActiveMdiChild, AnnoView)

        Dim Doc As AnnoDoc = view.GetDocument()

        If (Doc.isDirty = True) Then
            Me.DialogResult = MessageBox.Show("Do you want to save the modified picture?", "Save", MessageBoxButtons.YesNoCancel, MessageBoxIcon.Question)

            If (Me.DialogResult = DialogResult.Yes) Then
                view.Save()
                ' A flag still set after view.Save is treated as a failed save, so the page does
                ' not change and the changes are kept.
                If (Doc.isDirty = True) Then
                    Exit Sub
                End If
                Doc.isDirty = False
            ElseIf (Me.DialogResult = DialogResult.No) Then
                Doc.isDirty = False
            ElseIf (Me.DialogResult = DialogResult.Cancel) Then
                Exit Sub
            End If
        End If

        ' No upper bound is checked here. UpdateMenu disables the next command on the last page,
        ' which keeps the index below m_nNumOfPages.
        view.GetDocument().LoadPage(view.m_nCurrentImage + 1)
        UpdateMenu()
    End Sub
    ''' <summary>
    ''' Uses the same save prompt as PageForward, then loads the previous page. UpdateMenu disables
    ''' this command at index 0, so the index never goes below zero.
    ''' </summary>
    Private Sub PageBackWard()
        Dim view As AnnoView = CType(Me.ActiveMdiChild, AnnoView)

        Dim Doc As AnnoDoc = view.GetDocument()

        If (Doc.isDirty = True) Then
            Me.DialogResult = MessageBox.Show("Do you want to save the modified picture?", "Save", MessageBoxButtons.YesNoCancel, MessageBoxIcon.Question)

            If (Me.DialogResult = DialogResult.Yes) Then
                view.Save()
                If (Doc.isDirty = True) Then
                    Exit Sub
                End If
                Doc.isDirty = False
            ElseIf (Me.DialogResult = DialogResult.No) Then
                Doc.isDirty = False
            ElseIf (Me.DialogResult = DialogResult.Cancel) Then
                Exit Sub
            End If
        End If

        view.GetDocument().LoadPage(view.m_nCurrentImage - 1)
        UpdateMenu()
    End Sub


    ''' <summary>
    ''' Opens FormInfo modally and gives it a reference back to this form through pparent.
    ''' </summary>
    Private Sub Dimension()
        Dim a As New FormInfo
        a.pparent = Me
        a.ShowDialog()
    End Sub

    Private Sub MenuVDimension_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dimension()
    End Sub

    ''' <summary>
    ''' Any ruler setting other than none, not only both, is turned off here, while UpdateMenu
    ''' checks the item only for both.
    ''' </summary>
    Private Sub Rulers()
        Dim view As AnnoView = CType(Me.ActiveMdiChild, AnnoView)

        If (view.Tiff.Rulers = BIDISPLib.enumRulers.DISPRULER_NONE) Then
            view.Tiff.Rulers = BIDISPLib.enumRulers.DISPRULER_BOTH
        Else
            view.Tiff.Rulers = BIDISPLib.enumRulers.DISPRULER_NONE
        End If

        UpdateMenu()
    End Sub
    Private Sub MenuVRulers_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuVRulers.Click
        Rulers()
    End Sub

    ''' <summary>
    ''' Both check marks are computed from the visibility before it flips, so they end up matching
    ''' the new visibility. The toolbar items in both menus share this one handler.
    ''' </summary>
    Private Sub ProcToolBar()
        MenuVToolBar.Checked = Not (ToolBar.Visible)
        MenuVToolBar1.Checked = Not (ToolBar.Visible)
        ToolBar.Visible = Not (ToolBar.Visible)

    End Sub
    Private Sub MenuVToolBar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuVToolBar.Click, MenuVToolBar1.Click
        ProcToolBar()
    End Sub

End Class
