Imports Annotation

''' <summary>002: documents, views, pages and the View menu, through Form1's own menus and toolbar.</summary>
Public MustInherit Class AnnotationTests
    Implements IDisposable

    ''' <summary>
    ''' Each test class instance gets its own empty, uniquely named folder under the temp folder, so
    ''' files written by one test never meet another's.
    ''' </summary>
    Protected ReadOnly dir As String = ImageFolder()
    ''' <summary>
    ''' Each test instance gets a fresh main window, which Dispose tears down.
    ''' </summary>
    Protected ReadOnly main As New Form1

    Public Sub New()
        ' DoEvents handles the messages queued by Show, so the window is shown and laid out before
        ' a test clicks anything.
        main.Show()
        Application.DoEvents()
    End Sub

    ''' <summary>
    ''' Every MDI child is cast to AnnoView, so a child of any other type would throw here.
    ''' </summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        For Each child As Form In main.MdiChildren
            ' Marking every document clean before disposing keeps teardown from stopping at a
            ' "save changes" prompt, since no step is driving dialogs at this point.
            CType(child, AnnoView).GetDocument().isDirty = False
        Next
        main.Dispose()
    End Sub

    Protected ReadOnly Property View As AnnoView
        Get
            ' This is Nothing when no view is open, because CType of Nothing gives Nothing.
            Return CType(main.ActiveMdiChild, AnnoView)
        End Get
    End Property

    ''' <summary>Writes a test image as name (TIFF, BMP, JPEG, GIF or PNG by its extension): a red disc on white, 1, 8 (gray), 24 or 32 bits.</summary>
    Protected Function MakeImage(name As String, Optional depth As Integer = 24, Optional width As Integer = 120, Optional height As Integer = 80) As String
        ' Writing the image inside dir keeps it with the test's own files; calling again with the
        ' same name writes to the same path.
        Dim path As String = IO.Path.Combine(dir, name)
        ' Only depth 32 starts as ARGB; every other depth is drawn in 24 bits, and the 1- and
        ' 8-bit images are derived from that drawing afterwards.
        Dim bmp As New Bitmap(width, height, If(depth = 32, Imaging.PixelFormat.Format32bppArgb, Imaging.PixelFormat.Format24bppRgb))
        Using g As Graphics = Graphics.FromImage(bmp)
            g.Clear(Color.White)
            ' With the default 120 by 80 the disc's box is x 10 to 70 and y 10 to 50, centred at
            ' 40, 30, so pixel 30, 20 is red: ((30-40)/30)² + ((20-30)/20)² = 0.36, which is below
            ' 1.
            g.FillEllipse(Brushes.Red, 10, 10, width \ 2, height \ 2)
        End Using
        If depth = 1 Then bmp = ImagingSdkStubs.ImageOps.ToMono(bmp)
        ' This keeps the byte at index 2 of every group of three that GetBgr returns, so one byte
        ' per pixel goes to an 8-bit DIB at 96 by 96 dpi.
        If depth = 8 Then bmp = ImagingSdkStubs.DibTable.FromIndexes(Array.ConvertAll(ImagingSdkStubs.DibTable.GetBgr(bmp), Function(b) b).Where(Function(b, i) i Mod 3 = 2).ToArray(), width, height, 8, Nothing, 96, 96)
        ' The extension match is exact and case-sensitive, so ".bmp" and any unlisted or
        ' upper-case extension are written as BMP by the Else branch.
        Select Case IO.Path.GetExtension(name)
            ' The TIFF goes through the COM control by its ProgID; the last argument is True here,
            ' so three calls with "pages.tif" leave one file with three pages, 120, 60 and 30
            ' wide.
            Case ".tif" : CreateObject("BITIFF.BITiffCtrl.1").SaveDIBInTiffFormat(path, ImagingSdkStubs.DibTable.Add(bmp), 0, True)
            Case ".jpg" : bmp.Save(path, Imaging.ImageFormat.Jpeg)
            Case ".gif" : bmp.Save(path, Imaging.ImageFormat.Gif)
            Case ".png" : bmp.Save(path, Imaging.ImageFormat.Png)
            Case Else : bmp.Save(path, Imaging.ImageFormat.Bmp)
        End Select
        Return path
    End Function

    Protected Sub Open(path As String, Optional filterIndex As Integer = 0)
        ' MenuOpen's handler shows the open dialog, which ChooseFile answers; filterIndex counts
        ' from 1 and 0 keeps the dialog's current filter.
        Drive(AddressOf main.MenuOpen.PerformClick, ChooseFile(path, filterIndex))
        Application.DoEvents()
    End Sub

    ''' <summary>Clicks a menu item whose handler opens modal windows, which the steps answer.</summary>
    Protected Sub Menu(item As MenuItem, ParamArray steps As Func(Of Form, Boolean)())
        ' The steps run in order against the newest form, and Drive fails the test unless every
        ' step was used.
        Drive(AddressOf item.PerformClick, steps)
        Application.DoEvents()
    End Sub

    Protected Sub Press(button As ToolBarButton)
        ' The protected ToolBar.OnButtonClick is invoked by reflection on main.ToolBar, which
        ' raises ButtonClick with this button as a user's click would.
        GetType(ToolBar).GetMethod("OnButtonClick", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(main.ToolBar, New Object() {New ToolBarButtonClickEventArgs(button)})
        Application.DoEvents()
    End Sub

    ''' <summary>The colour of the shown DIB at x, y.</summary>
    Protected Function Pixel(x As Integer, y As Integer) As Color
        ' The colour is read from the bitmap that DibTable holds for the view's hDib, so it
        ' reflects the image data and not what is painted on screen.
        Return ImagingSdkStubs.DibTable.Get(View.Tiff.hDib).GetPixel(x, y)
    End Function
End Class

Public Class AnnotationDocumentTests
    Inherits AnnotationTests

    <Fact>
    Public Sub PagesMoveForwardAndBackAskingToSaveAChangedPage()
        Dim path As String = MakeImage("pages.tif")
        MakeImage("pages.tif", 24, 60, 40)
        MakeImage("pages.tif", 24, 30, 20)
        ' The third filter of the open dialog is used, and the title then reads "path -
        ' pages:current".
        Open(path, 3)
        Assert.False(main.MenuVPagePrev.Enabled)
        Press(main.PageNextButton)
        Assert.Equal(path & " - 3:2", View.Text)
        ' Page 2 is the second MakeImage call, so it is 60 wide.
        Assert.Equal(60, View.Tiff.ImageWidth)
        Assert.True(main.MenuVPagePrev.Enabled)

        ' A 90-degree rotation marks the shown page as changed, so leaving the page asks to save
        ' it.
        main.MenuIR90.PerformClick()
        ' Cancel keeps page 2 shown, and the rotation is kept.
        Menu(main.MenuVPageNext, Answer("Do you want to save the modified picture?", DialogResult.Cancel))
        Assert.Equal(path & " - 3:2", View.Text)
        Menu(main.MenuVPageNext, Answer("Do you want to save the modified picture?", DialogResult.Yes))
        Assert.Equal(path & " - 3:3", View.Text)
        Assert.False(main.MenuVPageNext.Enabled)
        ' Load's index counts from 0, so index 1 is page 2: 60 by 40 rotated by 90 degrees is
        ' saved 40 wide.
        Assert.Equal(40, ImagingSdkStubs.ImageIO.Load(path, 1).Width)

        main.MenuIR90.PerformClick()
        ' No leaves the page unsaved, so page 3 (index 2) keeps its 30-pixel width instead of
        ' becoming 20.
        Menu(main.MenuVPagePrev, Answer("Do you want to save the modified picture?", DialogResult.No))
        Assert.Equal(path & " - 3:2", View.Text)
        Assert.Equal(30, ImagingSdkStubs.ImageIO.Load(path, 2).Width)

        ' A page whose save fails (a folder has taken the file's place) stays shown and changed.
        main.MenuIR90.PerformClick()
        File.Delete(path)
        ' A folder under the file's name makes every write to path fail.
        Directory.CreateDirectory(path)
        Menu(main.MenuVPageNext, Answer("Do you want to save the modified picture?", DialogResult.Yes))
        Assert.Equal(path & " - 3:2", View.Text)
        Assert.True(View.GetDocument().isDirty)
    End Sub

    <Fact>
    Public Sub CloseAsksToSaveAChangedImageAndTheLastCloseHidesTheImageMenus()
        Dim path As String = MakeImage("close.bmp")
        Open(path, 4)
        ' A horizontal flip marks the image changed.
        main.MenuIFHoriz.PerformClick()
        ' A Save that can't write (a folder has taken the file's place) leaves the image changed.
        File.Delete(path)
        Directory.CreateDirectory(path)
        main.MenuSave.PerformClick()
        ' Cancel on the exit prompt stops the exit, so the main window stays visible.
        Menu(main.MenuExit, Answer("Do you want to Save changes ?", DialogResult.Cancel))
        Assert.True(main.Visible)
        Menu(main.MenuClose, Answer("Do you want to Save changes ?", DialogResult.Cancel))
        ' Yes opens a save dialog; the fourth filter with "no.cal" gets the monochrome message,
        ' then an error message, and the view stays open.
        Menu(main.MenuClose, Answer("Do you want to Save changes ?", DialogResult.Yes), ChooseFile(IO.Path.Combine(dir, "no.cal"), 4),
             Answer("The image must be Monochrome.", DialogResult.No), Answer("Error saving file.", DialogResult.OK))
        Assert.Single(main.MdiChildren)
        Dim saved As String = IO.Path.Combine(dir, "closed.jpg")
        ' The third filter saves a JPEG, after which the view closes.
        Menu(main.MenuClose, Answer("Do you want to Save changes ?", DialogResult.Yes), ChooseFile(saved, 3))
        Assert.Empty(main.MdiChildren)
        Assert.False(main.MenuClose.Visible)
        Assert.False(main.MenuImage.Visible)
        ' A JPEG file starts with the bytes FF D8.
        Assert.Equal(New Byte() {&HFF, &HD8}, File.ReadAllBytes(saved).Take(2))
        ' The horizontal flip moves the disc's pixel at x 30 to 120 - 1 - 30 = 89.
        Dim flipped As Color = ImagingSdkStubs.ImageIO.Load(saved, 0).GetPixel(120 - 1 - 30, 30)
        ' JPEG is lossy, so the test checks ranges instead of an exact red.
        Assert.True(flipped.R > 200 And flipped.G < 60)
    End Sub

    <Fact>
    Public Sub AcquireOpensTheScannedPageAsANewUntitledDocument()
        main.MenuAcquire.PerformClick()
        Application.DoEvents()
        Assert.Equal("Untitled - 1:1", View.Text)
        ' The test expects an acquired page to be 850 pixels wide.
        Assert.Equal(850, View.Tiff.ImageWidth)
        Assert.True(main.MenuClose.Visible)
        ' A second acquire adds a view instead of replacing the first.
        main.MenuAcquire.PerformClick()
        Assert.Equal(2, main.MdiChildren.Length)
    End Sub

    <Fact>
    Public Sub SelectTwainSourceShowsTheSourceDialog()
        ' Before Select is clicked, the source dialog's list box must have AxBiTwain.SourceName
        ' selected.
        Menu(main.MenuSelectTWAIN, Click(Of Form)("Select", Sub(f) Assert.Equal(AxBITWAINLib.AxBiTwain.SourceName, FindControl(Of ListBox)(f).SelectedItem)))
    End Sub
End Class

Public Class AnnotationViewTests
    Inherits AnnotationTests

    <Fact>
    Public Sub ScaleModesCheckTheirMenuItemAndButton()
        ' The image is opened with the open dialog's twentieth filter.
        Open(MakeImage("modes.png", 24, 400, 300), 20)
        main.MenuVFittoWindow.PerformClick()
        ' Fit to window checks its item and button, enables Center and turns Normal and Zoom In
        ' off.
        Assert.True(main.MenuVFittoWindow.Checked And main.ShowWindowButton.Pushed And main.MenuVCenter.Enabled)
        Assert.False(main.MenuVNormal.Checked Or main.MenuVZoomIn.Enabled)
        main.MenuVCenter.PerformClick()
        Assert.True(main.MenuVCenter.Checked And main.ShowCenterButton.Pushed)
        Press(main.ShowWidthButton)
        Assert.True(main.MenuVFittoWidth.Checked And main.ShowWidthButton.Pushed)
        ' Fit to width disables Center and clears both Center and Fit to window.
        Assert.False(main.MenuVCenter.Checked Or main.MenuVCenter.Enabled Or main.MenuVFittoWindow.Checked)
        main.MenuVScaleDPI.PerformClick()
        Assert.True(main.MenuVScaleDPI.Checked And main.ShowDPIButton.Pushed)
        ' A 48-dpi BMP (pixels per metre in its header) shows twice the size of a 96-dpi one.
        Dim size As Size = View.Tiff.AutoScrollMinSize
        Dim header As Byte() = File.ReadAllBytes(MakeImage("half.bmp", 24, 400, 300))
        ' Offsets 38 and 42 hold the horizontal and vertical pixels per metre of the BMP info
        ' header, which follows the 14-byte file header; 1890 per metre is 1890 × 0.0254 ≈ 48 dpi.
        BitConverter.GetBytes(1890).CopyTo(header, 38)
        BitConverter.GetBytes(1890).CopyTo(header, 42)
        File.WriteAllBytes(IO.Path.Combine(dir, "half.bmp"), header)
        Open(IO.Path.Combine(dir, "half.bmp"), 4)
        main.MenuVScaleDPI.PerformClick()
        ' Half the dpi means twice the shown size in both directions.
        Assert.Equal(size + size, View.Tiff.AutoScrollMinSize)
        Press(main.ShowWidthButton)
        Press(main.ShowNormalButton)
        Assert.True(main.MenuVNormal.Checked And main.MenuVZoomIn.Enabled)
        ' Normal scaling sets the control's ScaleMode to DISPSCALE_NORMAL.
        Assert.Equal(BIDISPLib.enumScaleMode.DISPSCALE_NORMAL, View.Tiff.ScaleMode)
    End Sub

    <Fact>
    Public Sub ZoomAndMagnifyExcludeEachOtherRulersAndToolbarToggle()
        Open(MakeImage("zoom.bmp"), 4)
        main.MenuVZoom.PerformClick()
        Assert.True(main.MenuVZoom.Checked And main.ZoomButton.Pushed)
        ' Magnify takes over from Zoom, so Zoom's check goes off.
        Press(main.MagnifyButton)
        Assert.True(main.MenuVMagnify.Checked)
        Assert.False(main.MenuVZoom.Checked)
        Assert.Equal(BIDISPLib.enumMousePointer.MOUSEPTR_MAGNIFY, View.Tiff.MousePointer)
        ' A second click on a checked Magnify turns it off and gives back the normal pointer.
        main.MenuVMagnify.PerformClick()
        Assert.Equal(BIDISPLib.enumMousePointer.MOUSEPTR_NORMAL, View.Tiff.MousePointer)

        main.MenuVRulers.PerformClick()
        Assert.True(main.MenuVRulers.Checked)
        main.MenuVRulers.PerformClick()
        Assert.False(main.MenuVRulers.Checked)

        main.MenuVToolBar.PerformClick()
        ' Hiding the toolbar clears both toolbar menu items.
        Assert.False(main.ToolBar.Visible Or main.MenuVToolBar.Checked Or main.MenuVToolBar1.Checked)
        ' MenuVToolBar1 shows the toolbar again and checks MenuVToolBar.
        main.MenuVToolBar1.PerformClick()
        Assert.True(main.ToolBar.Visible And main.MenuVToolBar.Checked)
    End Sub

    <Fact>
    Public Sub RotateFlipAndInvertChangeThePicture()
        Open(MakeImage("turn.bmp"), 4)
        Assert.Equal(Color.FromArgb(255, 0, 0), Pixel(30, 20))
        ' Rotating by 90 degrees turns 120 by 80 into 80 by 120, and pixel x, y goes to 80 - 1 -
        ' y, x, so 30, 20 becomes 59, 30.
        Press(main.Rotate90Button)
        Assert.Equal(80, View.Tiff.ImageWidth)
        Assert.Equal(Color.FromArgb(255, 0, 0), Pixel(80 - 1 - 20, 30))
        ' Rotating by 270 degrees undoes the 90, so the red pixel is back at 30, 20.
        main.MenuIR270.PerformClick()
        Assert.Equal(Color.FromArgb(255, 0, 0), Pixel(30, 20))
        main.MenuIR180.PerformClick()
        ' A 180-degree turn sends 30, 20 to 120 - 1 - 30, 80 - 1 - 20, which is 89, 59.
        Assert.Equal(Color.FromArgb(255, 0, 0), Pixel(120 - 1 - 30, 80 - 1 - 20))
        Press(main.FlipHorButton)
        ' Flipping both ways equals a 180-degree turn, so the disc returns to 30, 20.
        Press(main.FlipVertButton)
        Assert.Equal(Color.FromArgb(255, 0, 0), Pixel(30, 20))
        Assert.True(View.GetDocument().isDirty)
        main.MenuIInvert.PerformClick()
        ' Invert is checked as the control's Invert property, not in the pixels.
        Assert.True(View.Tiff.Invert)

        ' A 1-bit image whose sides are no multiple of 8 keeps its black pixels.
        Dim path As String = MakeImage("mono.bmp", 1, 203, 150)
        ' This counts pixels whose red is 0 over 203 × 150 = 30450 positions; rotation swaps width
        ' and height but keeps the product, and the index is split by the bitmap's own Width.
        Dim black = Function(b As Bitmap) Enumerable.Range(0, 203 * 150).Count(Function(i) b.GetPixel(i Mod b.Width, i \ b.Width).R = 0)
        Dim count As Integer = black(New Bitmap(path))
        Open(path, 4)
        ' Nothing comes first so the count is checked right after opening, before any turn or
        ' flip.
        For Each item As MenuItem In {Nothing, main.MenuIR90, main.MenuIR90, main.MenuIR270, main.MenuIFHoriz, main.MenuIFVert}
            If item IsNot Nothing Then item.PerformClick()
            Assert.Equal(count, black(ImagingSdkStubs.DibTable.Get(View.Tiff.hDib)))
        Next
    End Sub

    <Fact>
    Public Sub ConvertTo24BitsIsOfferedForEightAndThirtyTwoBitImages()
        Open(MakeImage("gray.tif", 8), 3)
        ' An 8-bit image offers 8-to-24 only.
        Assert.True(main.MenuIC8to24.Enabled)
        Assert.False(main.MenuIC32to24.Enabled)
        main.MenuIC8to24.PerformClick()
        Assert.Equal(24, View.Tiff.ColorDepth)
        Assert.False(main.MenuIC8to24.Enabled)

        Open(MakeImage("deep.tif", 32), 3)
        ' The test expects a 32-bit image to offer 32-to-24 while Rotate is disabled.
        Assert.True(main.MenuIC32to24.Enabled And Not main.MenuIRotate.Enabled)
        main.MenuIC32to24.PerformClick()
        Assert.Equal(24, View.Tiff.ColorDepth)
        Assert.True(View.GetDocument().isDirty)
        ' The conversion keeps the disc's red at 30, 20.
        Assert.Equal(Color.FromArgb(255, 0, 0), Pixel(30, 20))

        ' A click on another view (Mono's MdiClient.ActivateChild, which raises no MdiChildActivate) brings its menu states.
        Dim deep As Form = View
        Open(MakeImage("gray2.tif", 8), 3)
        Dim gray As Form = View
        Dim client As MdiClient = main.Controls.OfType(Of MdiClient)().Single()
        For Each pair In {Tuple.Create(deep, False), Tuple.Create(gray, True)}
            ' ActivateChild is non-public, so it is invoked by reflection on the window's
            ' MdiClient.
            GetType(MdiClient).GetMethod("ActivateChild", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(client, {pair.Item1})
            Application.DoEvents()
            ' The converted view is 24-bit, so 8-to-24 is off there and on again for the 8-bit
            ' view.
            Assert.Equal(pair.Item2, main.MenuIC8to24.Enabled)
        Next
    End Sub

    <Fact>
    Public Sub DimensionsShowTheFileSizeAndDepth()
        Dim path As String = MakeImage("info.bmp", 1, 90, 70)
        Open(path, 4)
        Menu(main.MenuVDimension, Function(f)
                                       ' Returning False lets Drive retry on later ticks until
                                       ' FormInfo is the newest form.
                                       If Not TypeOf f Is FormInfo Then Return False
                                       Dim info As FormInfo = CType(f, FormInfo)
                                       ' The expected values are the full path, 90 by 70 and 1
                                       ' bit.
                                       Assert.Equal({path, "90", "70", "1"}, {info.fileName.Text, info.Lwidth.Text, info.Lheight.Text, info.bit.Text})
                                       info.buttonClose.PerformClick()
                                       Return True
                                   End Function)
    End Sub

    <Fact>
    Public Sub CascadeAndTileArrangeTheViewsAndExitClosesThem()
        Open(MakeImage("a.bmp"), 4)
        Open(MakeImage("b.bmp"), 4)
        main.MenuTile.PerformClick()
        ' Tile stacks the two views: same left edge, different tops.
        Assert.NotEqual(main.MdiChildren(0).Top, main.MdiChildren(1).Top)
        Assert.Equal(main.MdiChildren(0).Left, main.MdiChildren(1).Left)
        main.MenuCascade.PerformClick()
        Assert.NotEqual(main.MdiChildren(0).Left, main.MdiChildren(1).Left)
        ' Exit closes every view.
        main.MenuExit.PerformClick()
        Application.DoEvents()
        Assert.Empty(main.MdiChildren)
    End Sub
End Class

''' <summary>
''' This class does not inherit AnnotationTests, because that base constructor shows a Form1 before
''' a test body runs, and test.tif must exist before Form1 starts.
''' </summary>
Public Class AnnotationStartTests
    ''' <summary>The item as the window shows it (Mono's internal ActiveMenu: a copy of the menu under a maximized child).</summary>
    Private Shared Function Shown(main As Form1, item As MenuItem) As MenuItem
        ' A stack gives the item texts back from the top-level menu down to the item.
        Dim path As New Stack(Of String)
        Dim at As Menu = item
        ' The climb stops at the first parent that is not a MenuItem.
        While TypeOf at Is MenuItem
            path.Push(CType(at, MenuItem).Text)
            at = CType(at, MenuItem).Parent
        End While
        ' ActiveMenu is read by reflection because it is not public.
        Dim shownMenu As Menu = CType(GetType(Form).GetProperty("ActiveMenu", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).GetValue(main), Menu)
        For Each text As String In path
            ' Items are matched by text, and First takes the first match, throwing if none
            ' matches.
            shownMenu = shownMenu.MenuItems.Cast(Of MenuItem)().First(Function(m) m.Text = text)
        Next
        Return CType(shownMenu, MenuItem)
    End Function

    <Fact>
    Public Sub StartOpensTestTifBesideTheProgramWithMenusThatFollowIt()
        Dim testTif As String = IO.Path.Combine(Application.StartupPath, "test.tif")
        Dim tiff As Object = CreateObject("BITIFF.BITiffCtrl.1")
        For i As Integer = 1 To 3
            ' The first call passes False and the later ones True, so the file is made anew with
            ' three 50 by 40 pages.
            tiff.SaveDIBInTiffFormat(testTif, ImagingSdkStubs.DibTable.Add(New Bitmap(50, 40, Imaging.PixelFormat.Format24bppRgb)), 0, i > 1)
        Next
        Try
            Using main As New Form1
                main.Show()
                Application.DoEvents()
                Dim view As AnnoView = CType(main.ActiveMdiChild, AnnoView)
                Assert.Equal(Application.StartupPath & "\test.tif - 3:1", view.Text)
                Assert.True(main.MenuClose.Visible)
                ' Enabled states are checked on the menu the window shows, through Shown.
                Assert.True(Shown(main, main.MenuVPageNext).Enabled And Shown(main, main.MenuIRotate).Enabled And Shown(main, main.MenuIHalftone).Enabled)
                main.MenuVPageNext.PerformClick()
                main.MenuVPageNext.PerformClick()
                Assert.Equal(Application.StartupPath & "\test.tif - 3:3", view.Text)
                Assert.False(Shown(main, main.MenuVPageNext).Enabled)
                ' Clearing isDirty lets End Using dispose the window without a save prompt.
                view.GetDocument().isDirty = False
            End Using
        Finally
            ' Deleting in Finally keeps later Form1 instances from opening this file at start.
            File.Delete(testTif)
        End Try
    End Sub
End Class

Public Class AnnotationPrintTests
    Inherits AnnotationTests

    ''' <summary>Sets the CUPS server this thread asks; Nothing goes back to the machine's own.</summary>
    <Runtime.InteropServices.DllImport("libcups.so.2")>
    Private Shared Sub cupsSetServer(server As String)
    End Sub

    <Fact>
    Public Sub PrinterSetupListsTheInstalledPrintersAndPrintWithoutOneSaysHowToInstallIt()
        ' The machine's printers are hidden: CUPS is asked at a socket that doesn't exist.
        cupsSetServer(IO.Path.Combine(dir, "cups.sock"))
        Try
            Open(MakeImage("print.bmp"), 4)
            ' The printer list must hold as many entries as InstalledPrinters reports.
            Menu(main.MenuPrinterSetup, Ui.Click(Of frmPrinterChoose)("OK", Sub(f) Assert.Equal(Printing.PrinterSettings.InstalledPrinters.Count, f.comboBox1.Items.Count)))
            Menu(main.MenuPrint, Answer("Before you can print, you need to install a printer.", DialogResult.OK))
        Finally
            ' Passing Nothing restores the default server even when an assertion fails.
            cupsSetServer(Nothing)
        End Try
    End Sub
End Class
