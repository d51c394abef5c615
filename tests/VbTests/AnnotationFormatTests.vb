Imports Annotation
Imports ImagingSdkStubs

''' <summary>002: Save As and Save in every format, Open by every filter, and the Tools menu's page tools.</summary>
Public Class AnnotationFormatTests
    Inherits AnnotationTests

    ''' <summary>
    ''' An empty step list, for formats whose Save As or Save asks no question.
    ''' </summary>
    Private Shared ReadOnly None As Func(Of Form, Boolean)() = {}

    ''' <summary>Every pixel alike; lossy files may differ a little at up to 2 percent of them.</summary>
    Private Shared Sub AssertSamePicture(expected As Bitmap, actual As Bitmap, lossy As Boolean)
        ' Sizes are checked first, so the pixel loop never reads past either bitmap's edge.
        Assert.Equal(expected.Size, actual.Size)
        Dim bad As Integer = 0
        For y As Integer = 0 To expected.Height - 1
            For x As Integer = 0 To expected.Width - 1
                Dim p As Color = expected.GetPixel(x, y), q As Color = actual.GetPixel(x, y)
                ' Distance is the sum of the three channel differences, from 0 to 765, and alpha
                ' is ignored. Lossy allows 150: R off by 60, G by 50 and B by 40 passes, but one
                ' more fails.
                If Math.Abs(CInt(p.R) - q.R) + Math.Abs(CInt(p.G) - q.G) + Math.Abs(CInt(p.B) - q.B) > If(lossy, 150, 0) Then bad += 1
            Next
        Next
        ' Integer division sets the lossy budget. A 120 by 80 picture allows 9600 \ 50 = 192
        ' differing pixels, and a lossless one allows none.
        Assert.True(bad <= If(lossy, expected.Width * expected.Height \ 50, 0), bad & " pixels differ")
    End Sub

    Private Function Shown() As Bitmap
        ' Reads the picture behind the active view's hDib, so checks compare pixels rather than
        ' handles, which ReplaceDib swaps.
        Return DibTable.Copy(DibTable.Get(View.Tiff.hDib))
    End Function

    <Fact>
    Public Sub EachSaveAsFormatOpensAgainByItsFilterAndSaveWritesItAgain()
        Dim fax As Func(Of Form, Boolean)() = {Answer("The image must be Monochrome and 1728 width.", DialogResult.Yes)}
        ' Choosing the 2D button makes FormCCITT report compression 207.
        Dim ccitt As Func(Of Form, Boolean)() = {Click(Of FormCCITT)("OK", Sub(f) f.RBGroup32D.Checked = True)}
        ' FormIBMMMR's constructor already checks Group 4, so OK alone confirms it.
        Dim mmr As Func(Of Form, Boolean)() = {Click(Of FormIBMMMR)("OK")}
        For Each depth As Integer In {1, 8, 24}
            ' Each row's Item4 picks one of these 1, 8 and 24 bit sources.
            MakeImage("source" & depth & ".tif", depth)
        Next
        ' file, Save As filter, Open filter, depth of the source, depth reopened, steps of Save As and of Save
        For Each c In {("as.tif", 1, 3, 24, 24, None, None), ("as.bmp", 2, 4, 24, 24, None, None), ("as32.bmp", 3, 4, 24, 32, None, None),
                       ("as.jpg", 4, 5, 24, 24, None, None), ("as.cal", 5, 6, 1, 1, None, None), ("as.raw", 6, 7, 1, 1, ccitt, ccitt),
                       ("as.ica", 7, 8, 1, 1, mmr, mmr), ("gamma.tif", 8, 10, 1, 1, fax, None), ("bicom.tif", 9, 11, 1, 1, fax, None),
                       ("dialogic.tif", 10, 12, 1, 1, fax, None), ("as.dcx", 11, 13, 1, 1, None, None), ("as.gif", 12, 14, 8, 8, None, None),
                       ("as.pcx", 13, 15, 24, 24, None, None), ("as.tga", 14, 16, 24, 24, None, None), ("as.wmf", 15, 17, 24, 24, None, None),
                       ("as.emf", 16, 18, 24, 24, None, None), ("as.clp", 17, 19, 24, 24, None, None), ("as.png", 18, 20, 24, 24, None, None),
                       ("as.fax", 19, 21, 24, 24, None, None)}
            Dim path As String = IO.Path.Combine(dir, c.Item1)
            ' Only the JPEG and fax rows, filters 4 and 19, are compared with a tolerance.
            Dim lossy As Boolean = c.Item2 = 4 Or c.Item2 = 19
            Open(IO.Path.Combine(dir, "source" & c.Item4 & ".tif"), 3)
            ' Kept because the Open at 344 makes another view active, and 349 comes back to this
            ' one to test Save.
            Dim saving As AnnoView = View
            ' The file choice comes first, then the format's own dialogs in the order they appear.
            Menu(main.MenuSaveAs, {ChooseFile(path, c.Item2)}.Concat(c.Item6).ToArray())
            Assert.Equal(path & " - 1:1", saving.Text)
            Dim picture As Bitmap = Shown()
            ' Rows with Save As filters 8 to 10 come back 1728 wide; every other row keeps the
            ' source's 120.
            Assert.Equal(If(c.Item2 >= 8 And c.Item2 <= 10, 1728, 120), picture.Width)

            Open(path, c.Item3)
            ' Image type is the Open filter less 2. For example, as.bmp opened by filter 4 gives
            ' type 2.
            Assert.Equal(c.Item3 - 2, View.m_ImageType)
            ' The reopened depth may differ from the source: as32.bmp is saved from 24 bits and
            ' reads back at 32.
            Assert.Equal(c.Item5, CInt(View.Tiff.ColorDepth))
            AssertSamePicture(picture, Shown(), lossy)

            saving.Activate()
            ' Pumping messages makes the saving view the active MDI child before the flip menu
            ' acts on it.
            Application.DoEvents()
            ' Flipping makes Save write a picture that differs from the one Save As wrote, so a
            ' Save that did nothing would fail.
            main.MenuIFHoriz.PerformClick()
            picture = Shown()
            ' CCITT and MMR rows ask their dialog again on Save; the fax rows, with None, do not
            ' repeat the width question.
            Menu(main.MenuSave, c.Item7)
            AssertSamePicture(picture, Shown(), lossy)
            ' The file is read again by filter 1 instead of its own filter, and must still show
            ' the flipped picture.
            Open(path, 1)
            AssertSamePicture(picture, Shown(), lossy)
        Next

        Dim text As String = IO.Path.Combine(dir, "note.txt")
        File.WriteAllText(text, "Text drawn" & vbCrLf & "on a page")
        ' The text file goes through the same rule: filter 9 gives image type 7.
        Open(text, 9)
        Assert.Equal(7, View.m_ImageType)
        ' A dark pixel somewhere on row 55, between x 48 and 147, shows that the text was drawn.
        Assert.True(Enumerable.Range(48, 100).Any(Function(x) Pixel(x, 55).GetBrightness() < 0.5))
    End Sub

    <Fact>
    Public Sub SaveAsAsksForMonochromeFaxWidthAndDeepMetafiles()
        Open(MakeImage("colour.tif"), 3)
        Dim declined As Func(Of Form, Boolean) = Answer("The image must be Monochrome. Do you want to continue?", DialogResult.No)
        Dim failed As Func(Of Form, Boolean) = Answer("Error saving file.", DialogResult.OK)
        ' Declining the monochrome question makes the save fail, so the error message follows.
        Menu(main.MenuSaveAs, ChooseFile(IO.Path.Combine(dir, "no.cal"), 5), declined, failed)
        ' RAW asks for its compression before the monochrome question.
        Menu(main.MenuSaveAs, ChooseFile(IO.Path.Combine(dir, "no.raw"), 6), Click(Of FormCCITT)("OK"), declined, failed)
        ' Cancelling the MMR dialog skips the monochrome question and goes straight to the error.
        Menu(main.MenuSaveAs, ChooseFile(IO.Path.Combine(dir, "no.ica"), 7), Click(Of FormIBMMMR)("Cancel"), failed)
        Assert.Empty(Directory.GetFiles(dir, "no.*"))

        Open(MakeImage("mono.tif", 1), 3)
        ' A 120-wide monochrome image still fails the fax rule, so the width question comes up.
        Menu(main.MenuSaveAs, ChooseFile(IO.Path.Combine(dir, "no.tif"), 9), Answer("The image must be Monochrome and 1728 width.", DialogResult.No), failed)
        ' No step answers an error here: declining the metafile warning ends without one.
        Menu(main.MenuSaveAs, ChooseFile(IO.Path.Combine(dir, "no.emf"), 16), Answer("The saved Windows Metafile will be 24 bit per pixel.", DialogResult.No))
        Assert.Empty(Directory.GetFiles(dir, "no.*"))
        ' None of the declined saves changed the view's picture.
        Assert.Equal(1, CInt(View.Tiff.ColorDepth))

        Dim wmf As String = IO.Path.Combine(dir, "yes.wmf")
        Menu(main.MenuSaveAs, ChooseFile(wmf, 15), Answer("The saved Windows Metafile will be 24 bit per pixel.", DialogResult.Yes))
        ' Accepting converts the view's own picture to 24 bits, and the title moves to the new
        ' file.
        Assert.Equal(24, CInt(View.Tiff.ColorDepth))
        Assert.Equal(wmf & " - 1:1", View.Text)

        Dim gif As String = IO.Path.Combine(dir, "yes.gif")
        Menu(main.MenuSaveAs, ChooseFile(gif, 12), Answer("The image must be Monochrome or 8 bit per pixel.", DialogResult.Yes))
        ' For GIF the 24-bit picture is brought down to 8 bits.
        Assert.Equal(8, CInt(View.Tiff.ColorDepth))
        Assert.Equal(gif & " - 1:1", View.Text)
    End Sub

    ''' <summary>A TIFF of three pages 120, 60 and 30 pixels wide.</summary>
    Private Function ThreePages() As String
        Dim path As String = MakeImage("pages.tif")
        ' Repeating the path builds one file whose page widths of 120, 60 and 30 let Widths tell
        ' the pages apart.
        MakeImage("pages.tif", 24, 60, 40)
        MakeImage("pages.tif", 24, 30, 20)
        Return path
    End Function

    Private Shared Function Widths(path As String) As Integer()
        ' Widths are read from the file itself in page order, so the assertions check what was
        ' written rather than the view.
        Return Enumerable.Range(0, ImageIO.PageCount(path)).Select(Function(i) ImageIO.Load(path, i).Width).ToArray()
    End Function

    ''' <summary>
    ''' Steps that put each wrong entry in the dialog, press OK and answer the message about it. OK is
    ''' pressed after the step returns: the driving timer does not tick while a step runs.
    ''' </summary>
    Private Shared Function Refused(Of T As Form)(message As String, enter As Action(Of T, String), ParamArray entries As String()) As IEnumerable(Of Func(Of Form, Boolean))
        ' Each entry gives two steps: the entry, then the answer to its message. For example,
        ' "two" and "4" make four steps.
        Return entries.SelectMany(Function(entry) New Func(Of Form, Boolean)() {
            Function(f)
                ' A step for another form type reports False and does nothing.
                If Not TypeOf f Is T Then Return False
                enter(CType(f, T), entry)
                ' BeginInvoke posts the click so that it runs only after this step has returned.
                f.BeginInvoke(New Action(AddressOf FindButton(f, "OK").PerformClick))
                Return True
            End Function, Answer(message, DialogResult.OK)})
    End Function

    <Fact>
    Public Sub PageToolsNeedATiffAndReorderKeepsItsPages()
        Open(MakeImage("flat.bmp"), 4)
        ' A BMP view disables all four page tools; a TIFF view enables them.
        Assert.False(main.MenuInsertImage.Enabled Or main.MenuDeleteImage.Enabled Or main.MenuInsertMove.Enabled Or main.MenuReorder.Enabled)
        Dim path As String = ThreePages()
        Open(path, 3)
        Assert.True(main.MenuInsertImage.Enabled And main.MenuDeleteImage.Enabled And main.MenuInsertMove.Enabled And main.MenuReorder.Enabled)
        main.MenuReorder.PerformClick()
        ' Reorder is clicked without answering any dialog, and the file keeps its order.
        Assert.Equal({120, 60, 30}, Widths(path))
    End Sub

    <Fact>
    Public Sub InsertImagePutsTheShownPageWhereAsked()
        Dim path As String = ThreePages()
        Open(path, 3)
        ' Page 2, 60 wide, becomes the shown page that Insert copies.
        Press(main.PageNextButton)
        ' "two" is not an integer and "4" is outside the three pages, so both are refused.
        Dim steps = Refused(Of FormInsert)("Please enter an integer between 1 and 3.", Sub(f, s) f.editInsIndex.Text = s, "two", "4").ToList()
        steps.Add(Click(Of FormInsert)("OK", Sub(f)
                                                 f.editInsIndex.Text = "1"
                                                 f.RBBefore.Checked = True
                                             End Sub))
        Menu(main.MenuInsertImage, steps.ToArray())
        ' Inserting before page 1 gives {60, 120, 60, 30}. The title counts 4 pages, and
        ' ImageNumber 0 is the new first page.
        Assert.Equal({60, 120, 60, 30}, Widths(path))
        Assert.Equal(path & " - 4:1", View.Text)
        Assert.Equal(0, CInt(View.Tiff.ImageNumber))
    End Sub

    <Fact>
    Public Sub DeleteImageRemovesTheAskedPage()
        Dim path As String = ThreePages()
        Open(path, 3)
        Dim steps = Refused(Of FormDeleteImage)("Please enter an integer between 1 and 3.", Sub(f, s) f.editInsIndex.Text = s, "x", "4").ToList()
        steps.Add(Click(Of FormDeleteImage)("OK", Sub(f) f.editInsIndex.Text = "2"))
        Menu(main.MenuDeleteImage, steps.ToArray())
        ' Deleting page 2 removes the 60-wide page.
        Assert.Equal({120, 30}, Widths(path))
        Assert.Equal(path & " - 2:1", View.Text)

        ' A page that another view of the file has deleted is refused; the view keeps its count.
        Dim first As Form = View
        Open(path, 3)
        ' The second view deletes page 2, which leaves a single page in the file.
        Menu(main.MenuDeleteImage, Click(Of FormDeleteImage)("OK", Sub(f) f.editInsIndex.Text = "2"))
        first.Activate()
        Application.DoEvents()
        ' The first view still counts 2 pages, so "2" passes its range check but the delete fails.
        Menu(main.MenuDeleteImage, Refused(Of FormDeleteImage)("Delete Image aborted or error!", Sub(f, s) f.editInsIndex.Text = s, "2").ToArray())
        Assert.Equal(path & " - 2:1", first.Text)
    End Sub

    <Fact>
    Public Sub InsertMoveMovesAPageDownAndUpAndKeepsTheDialogOnAWrongEntry()
        Dim path As String = ThreePages()
        Open(path, 3)
        Dim message As String = "Please enter an integer between 1 and 3."
        ' From stays at 1, so only the To entry is tested.
        Dim enterTo As Action(Of FormInsertMove, String) = Sub(f, s)
                                                                  f.editMovFrom.Text = "1"
                                                                  f.editMovTo.Text = s
                                                              End Sub
        ' "one" and "4" are refused for From, "" and "9" for To, and "1" because it equals From.
        Dim steps = Refused(Of FormInsertMove)(message, Sub(f, s) f.editMovFrom.Text = s, "one", "4").
            Concat(Refused(Of FormInsertMove)(message, enterTo, "", "9")).
            Concat(Refused(Of FormInsertMove)("Image 'from position' and 'to position' must be different !", enterTo, "1")).ToList()
        ' From keeps the 1 from the last refused entry. Moving page 1 down to 3 loads index 0,
        ' inserts at 3 and deletes 0, which gives {60, 30, 120}.
        steps.Add(Click(Of FormInsertMove)("OK", Sub(f) f.editMovTo.Text = "3"))
        Menu(main.MenuInsertMove, steps.ToArray())
        Assert.Equal({60, 30, 120}, Widths(path))

        ' Cancel leaves the file untouched.
        Menu(main.MenuInsertMove, Click(Of FormInsertMove)("Cancel"))
        Assert.Equal({60, 30, 120}, Widths(path))
        Menu(main.MenuInsertMove, Click(Of FormInsertMove)("OK", Sub(f)
                                                                     f.editMovFrom.Text = "3"
                                                                     f.editMovTo.Text = "1"
                                                                 End Sub))
        ' Moving page 3 up to 1 loads index 2, inserts at 0 and deletes index 3, which restores
        ' {120, 60, 30}.
        Assert.Equal({120, 60, 30}, Widths(path))

        ' Moving page 1 behind a page that another view has deleted fails, and page 1 stays.
        Dim first As Form = View
        Open(path, 3)
        Menu(main.MenuDeleteImage, Click(Of FormDeleteImage)("OK", Sub(f) f.editInsIndex.Text = "3"))
        first.Activate()
        Application.DoEvents()
        Menu(main.MenuInsertMove, Click(Of FormInsertMove)("OK"), Answer("Error in 'Insert/Move' method", DialogResult.OK))
        ' Form1 deletes only after a successful insert, so the failed insert leaves both remaining
        ' pages.
        Assert.Equal({120, 60}, Widths(path))
    End Sub
End Class
