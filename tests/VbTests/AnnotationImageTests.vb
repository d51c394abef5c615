Imports Annotation
Imports ImagingSdkStubs

''' <summary>002: the Image menu, its dialogs and the adjustments, through Form1's own menus.</summary>
Public Class AnnotationImageTests
    Inherits AnnotationTests

    ''' <summary>A step that types values into the adjustment dialog and confirms them.</summary>
    Private Shared Function Values(ParamArray numbers As Integer()) As Func(Of Form, Boolean)
        ' The step types values into the dialog's NumericUpDown fields in the order the Controls
        ' collection lists them. With no numbers it confirms the defaults.
        Return Click(Of ValuesDialog)("OK", Sub(d)
                                                Dim fields As NumericUpDown() = d.Controls.OfType(Of NumericUpDown)().ToArray()
                                                For i As Integer = 0 To numbers.Length - 1
                                                    fields(i).Value = numbers(i)
                                                Next
                                            End Sub)
    End Function

    <Fact>
    Public Sub DitherHalftoneScaleSkewAndGrayDialogsReplaceThePictureOnOk()
        Open(MakeImage("photo.bmp"), 4)
        Dim before As Long = View.Tiff.hDib
        ' Cancel keeps the same handle and leaves the document clean.
        Menu(main.MenuIDither, Click(Of FormDither)("Cancel"))
        Assert.Equal(before, View.Tiff.hDib)
        Assert.False(View.GetDocument().isDirty)
        ' Index 2 selects DitherStucki from FormDither's table. With the bit list left on its
        ' first item, the result is 1 bit deep.
        Menu(main.MenuIDither, Click(Of FormDither)("OK", Sub(d) d.comboMethod.SelectedIndex = 2))
        Assert.Equal(1, View.Tiff.ColorDepth)
        Assert.True(View.GetDocument().isDirty)
        Assert.Equal(Color.FromArgb(255, 255, 255), Pixel(110, 70))
        ' The white area stays white, and more than 10 of the 20 sampled pixels in the dark area
        ' turn black.
        Assert.True(Enumerable.Range(20, 20).Count(Function(x) Pixel(x, 20).R = 0) > 10)

        For Each item As MenuItem In {main.MenuClustered, main.MenuDispersed}
            Open(MakeImage("gray.tif", 8), 3)
            ' Both menus go through the DitherNew dialog on an 8-bit gray TIFF.
            Menu(item, Click(Of DitherNew)("OK"))
            Assert.Equal(1, View.Tiff.ColorDepth)
        Next
        Menu(main.MenuICMonotoGray, Click(Of FormConvert)("OK"))
        Assert.Equal(8, View.Tiff.ColorDepth)
        ' The default factor turns 120 pixels into 60, so 2 by 2 blocks became one gray pixel
        ' each.
        Assert.Equal(60, View.Tiff.ImageWidth)

        Open(MakeImage("halftone.png"), 20)
        Menu(main.MenuIHalftone, Click(Of FormHalftone)("OK"))
        Assert.Equal(1, View.Tiff.ColorDepth)
        Menu(main.MenuIScale, Click(Of FormScale)("OK", Sub(d) d.editWidth.Value = 240))
        ' The Scale dialog starts with the image's own size. Only the width is changed, so 120 by
        ' 80 becomes 240 by 80.
        Assert.Equal(240, View.Tiff.ImageWidth)
        Assert.Equal(80, View.Tiff.ImageHeight)
        Menu(main.MenuISkew, Click(Of FormSkew)("OK", Sub(d) d.editAngle.Value = 45))
        ' A 45 degree skew moves the bottom row sideways by the full height, so the width grows by
        ' 80: 240 + 80 = 320.
        Assert.Equal(320, View.Tiff.ImageWidth)

        ' One side kept: the whole picture squeezed or stretched, not cropped or padded.
        For Each size As Size In {New Size(200, 75), New Size(400, 150)}
            Open(MakeImage("wide.bmp", 24, 200, 150), 4)
            Menu(main.MenuIScale, Click(Of FormScale)("OK", Sub(d)
                                                                d.editWidth.Value = size.Width
                                                                d.editHeight.Value = size.Height
                                                            End Sub))
            Assert.Equal(size, New Size(View.Tiff.ImageWidth, View.Tiff.ImageHeight))
            For Each p As Point In {New Point(100, 46), New Point(60, 14)}
                ' Sample points follow the scale. For example, (100, 46) is read at (100, 23) for
                ' 200 by 75 and at (200, 46) for 400 by 150. Red there shows the whole picture was
                ' resized rather than cut.
                Dim c As Color = Pixel(p.X * size.Width \ 200, p.Y * size.Height \ 150)
                Assert.True(c.R > 200 And c.G < 60)
            Next
        Next
    End Sub

    <Fact>
    Public Sub AdjustmentsApplyTheValuesConfirmedInTheirDialog()
        Open(MakeImage("adjust.bmp"), 4)
        Menu(main.MenuIBriContrast, Click(Of ValuesDialog)("Cancel"))
        Assert.False(View.GetDocument().isDirty)
        ' Brightness 50 lifts the green of the red area while red stays at 255.
        Menu(main.MenuIBriContrast, Values(50, 0))
        Assert.True(Pixel(30, 20).G > 0 And Pixel(30, 20).R = 255)
        Assert.True(View.GetDocument().isDirty)
        Menu(main.MenuIDesaturate, Values())
        ' After desaturation the red and blue channels are equal.
        Assert.Equal(Pixel(30, 20).R, Pixel(30, 20).B)
        Dim gray As Integer = Pixel(30, 20).R
        Menu(main.MenuIGammaCorrection, Values(200, 200, 200))
        ' Gamma values of 200 brighten the gray that desaturation left.
        Assert.True(Pixel(30, 20).R > gray)

        Open(MakeImage("colour.bmp"), 4)
        ' A hue shift of 120 turns the red area green.
        Menu(main.MenuIHSI, Values(120, 0, 0, 0, 0))
        Assert.True(Pixel(30, 20).G > Pixel(30, 20).R)
        Menu(main.MenuIReplaceColor, Values(255, 255, 255, 0, 0, 0, 0, 0, -100))
        ' Values of 255, 255, 255 with -100 last darken the white area.
        Assert.True(Pixel(110, 70).GetBrightness() < 0.5)
        ' 100 in the fourth field darkens the red area.
        Menu(main.MenuISelectiveColor, Values(0, 0, 0, 100))
        Assert.True(Pixel(30, 20).GetBrightness() < 0.2)
    End Sub

    <Fact>
    Public Sub SplitColorChannelsOpensOneDocumentPerPlaneNamedAfterIt()
        Dim path As String = MakeImage("split.bmp")
        Dim spaces = {Tuple.Create(main.menuImageSplitRGB, "Red,Green,Blue"), Tuple.Create(main.menuImageSplitYUV, "YUV_Y,YUV_U,YUV_V"),
                      Tuple.Create(main.menuImageSplitCMY, "CMY_C,CMY_M,CMY_Y"), Tuple.Create(main.menuImageSplitCMYK, "CMYK_C,CMYK_M,CMYK_Y,CMYK_K"),
                      Tuple.Create(main.menuImageSplitYIQ, "YIQ_Y,YIQ_I,YIQ_Q"), Tuple.Create(main.menuImageSplitHSV, "HSV_H,HSV_S,HSV_V"),
                      Tuple.Create(main.menuImageSplitHSI, "HSI_H,HSI_S,HSI_I"), Tuple.Create(main.menuImageSplitXYZ, "XYZ_X,XYZ_Y,XYZ_Z"),
                      Tuple.Create(main.menuImageSplitLAB, "LAB_L,LAB_A,LAB_B")}
        For Each sp In spaces
            Open(path, 4)
            Dim source As AnnoView = View
            Dim count As Integer = main.MdiChildren.Length
            sp.Item1.PerformClick()
            Application.DoEvents()
            Dim names As String() = sp.Item2.Split(","c)
            ' Each split adds one view per plane, appended after the existing children.
            Assert.Equal(count + names.Length, main.MdiChildren.Length)
            Dim planes = main.MdiChildren.Skip(count).Cast(Of AnnoView)().ToArray()
            ' Titles are the path, the plane's name and "1:1", in plane order.
            Assert.Equal(names.Select(Function(n) path & " - " & n & " - 1:1"), planes.Select(Function(v) v.Text))
            Assert.All(planes, Sub(v) Assert.Equal(8, v.Tiff.ColorDepth))
            ' Magenta is full where the red disc is and none on white.
            Dim magenta As Bitmap = DibTable.Get(planes(1).Tiff.hDib)
            ' Only the CMYK split has a magenta plane to check.
            If names(1) = "CMYK_M" Then Assert.True(magenta.GetPixel(30, 20).R > 200 And magenta.GetPixel(110, 70).R < 50)
        Next

        ' Moves the active picture out of RGB. UpdateMenu then brings the menus up to date with
        ' the new color format.
        View.Tiff.hDib = CreateObject("BIIMAGE.BIImageCtrl.1").ConvertDIBColorSpace(View.Tiff.hDib, 1, 2, False, 0)
        main.UpdateMenu()
        Dim children As Integer = main.MdiChildren.Length
        Menu(main.menuImageSplitHSV, Answer("The image must be in RGB color format.", DialogResult.OK))
        ' The split is refused with a message, and no view is added.
        Assert.Equal(children, main.MdiChildren.Length)
    End Sub

    <Fact>
    Public Sub AboutShowsTheProgramFromTheMenuAndTheToolbar()
        ' The step checks the name label and closes the box with OK. It serves both the menu and
        ' the toolbar button.
        Dim about As Func(Of Form, Boolean) = Function(f)
                                                  If Not TypeOf f Is FormAbout Then Return False
                                                  Assert.Equal("Image SDK VB.NET Sample", CType(f, FormAbout).labelName.Text)
                                                  CType(f, FormAbout).ButtonOK.PerformClick()
                                                  Return True
                                              End Function
        Menu(main.MenuAbout, about)
        Drive(Sub() Press(main.AboutButton), about)
    End Sub
End Class
