Imports BIPRINTLib
Imports BITWAINLib
Imports BIDISPLib
Imports System.Runtime.InteropServices
Imports System.IO
Imports System.Drawing.Printing

Partial Public Class Form1
    Inherits System.Windows.Forms.Form
#Region " Windows Form Designer generated code "

    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Form1))
        Me.MainMenu1 = New System.Windows.Forms.MainMenu(Me.components)
        Me.MenuFile = New System.Windows.Forms.MenuItem
        Me.MenuOpen = New System.Windows.Forms.MenuItem
        Me.MenuClose = New System.Windows.Forms.MenuItem
        Me.MenuSave = New System.Windows.Forms.MenuItem
        Me.MenuSaveAs = New System.Windows.Forms.MenuItem
        Me.MenuItem5 = New System.Windows.Forms.MenuItem
        Me.MenuPrinterSetup = New System.Windows.Forms.MenuItem
        Me.MenuPrint = New System.Windows.Forms.MenuItem
        Me.MenuItem8 = New System.Windows.Forms.MenuItem
        Me.MenuAcquire = New System.Windows.Forms.MenuItem
        Me.MenuSelectTWAIN = New System.Windows.Forms.MenuItem
        Me.MenuItem3 = New System.Windows.Forms.MenuItem
        Me.MenuExit = New System.Windows.Forms.MenuItem
        Me.MenuViewImage = New System.Windows.Forms.MenuItem
        Me.MenuVNormal = New System.Windows.Forms.MenuItem
        Me.MenuVFittoWindow = New System.Windows.Forms.MenuItem
        Me.MenuVFittoWidth = New System.Windows.Forms.MenuItem
        Me.MenuVScaleDPI = New System.Windows.Forms.MenuItem
        Me.MenuVCenter = New System.Windows.Forms.MenuItem
        Me.MenuItem7 = New System.Windows.Forms.MenuItem
        Me.MenuVZoom = New System.Windows.Forms.MenuItem
        Me.MenuVZoomIn = New System.Windows.Forms.MenuItem
        Me.MenuVZoomOut = New System.Windows.Forms.MenuItem
        Me.MenuItem13 = New System.Windows.Forms.MenuItem
        Me.MenuIRotate = New System.Windows.Forms.MenuItem
        Me.MenuIR90 = New System.Windows.Forms.MenuItem
        Me.MenuIR180 = New System.Windows.Forms.MenuItem
        Me.MenuIR270 = New System.Windows.Forms.MenuItem
        Me.MenuIFlip = New System.Windows.Forms.MenuItem
        Me.MenuIFHoriz = New System.Windows.Forms.MenuItem
        Me.MenuIFVert = New System.Windows.Forms.MenuItem
        Me.MenuIInvert = New System.Windows.Forms.MenuItem
        Me.MenuItem17 = New System.Windows.Forms.MenuItem
        Me.MenuVRulers = New System.Windows.Forms.MenuItem
        Me.MenuItem16 = New System.Windows.Forms.MenuItem
        Me.MenuVToolBar = New System.Windows.Forms.MenuItem
        Me.MenuItem19 = New System.Windows.Forms.MenuItem
        Me.MenuVMagnify = New System.Windows.Forms.MenuItem
        Me.MenuView = New System.Windows.Forms.MenuItem
        Me.MenuVToolBar1 = New System.Windows.Forms.MenuItem
        Me.MenuImage = New System.Windows.Forms.MenuItem
        Me.MenuIDitherImage = New System.Windows.Forms.MenuItem
        Me.MenuIDither = New System.Windows.Forms.MenuItem
        Me.MenuItem2 = New System.Windows.Forms.MenuItem
        Me.MenuClustered = New System.Windows.Forms.MenuItem
        Me.MenuDispersed = New System.Windows.Forms.MenuItem
        Me.MenuIHalftone = New System.Windows.Forms.MenuItem
        Me.MenuIScale = New System.Windows.Forms.MenuItem
        Me.MenuItem1 = New System.Windows.Forms.MenuItem
        Me.MenuIConvert = New System.Windows.Forms.MenuItem
        Me.MenuICMonotoGray = New System.Windows.Forms.MenuItem
        Me.MenuIC8to24 = New System.Windows.Forms.MenuItem
        Me.MenuIC32to24 = New System.Windows.Forms.MenuItem
        Me.MenuItem4 = New System.Windows.Forms.MenuItem
        Me.MenuVDimension = New System.Windows.Forms.MenuItem
        Me.MenuItem21 = New System.Windows.Forms.MenuItem
        Me.MenuIBriContrast = New System.Windows.Forms.MenuItem
        Me.MenuIDesaturate = New System.Windows.Forms.MenuItem
        Me.MenuIGammaCorrection = New System.Windows.Forms.MenuItem
        Me.MenuIHSI = New System.Windows.Forms.MenuItem
        Me.MenuIReplaceColor = New System.Windows.Forms.MenuItem
        Me.MenuISelectiveColor = New System.Windows.Forms.MenuItem
        Me.MenuIBlast = New System.Windows.Forms.MenuItem
        Me.menuImageSplitCMY = New System.Windows.Forms.MenuItem
        Me.menuImageSplitCMYK = New System.Windows.Forms.MenuItem
        Me.menuImageSplitHSI = New System.Windows.Forms.MenuItem
        Me.menuImageSplitHSV = New System.Windows.Forms.MenuItem
        Me.menuImageSplitLAB = New System.Windows.Forms.MenuItem
        Me.menuImageSplitRGB = New System.Windows.Forms.MenuItem
        Me.menuImageSplitYIQ = New System.Windows.Forms.MenuItem
        Me.menuImageSplitYUV = New System.Windows.Forms.MenuItem
        Me.menuImageSplitXYZ = New System.Windows.Forms.MenuItem
        Me.MenuTools = New System.Windows.Forms.MenuItem
        Me.MenuInsertImage = New System.Windows.Forms.MenuItem
        Me.MenuDeleteImage = New System.Windows.Forms.MenuItem
        Me.MenuInsertMove = New System.Windows.Forms.MenuItem
        Me.MenuReorder = New System.Windows.Forms.MenuItem
        Me.MenuItem9 = New System.Windows.Forms.MenuItem
        Me.MenuVPageNext = New System.Windows.Forms.MenuItem
        Me.MenuVPagePrev = New System.Windows.Forms.MenuItem
        Me.MenuItem11 = New System.Windows.Forms.MenuItem
        Me.MenuISkew = New System.Windows.Forms.MenuItem
        Me.MenuWindow = New System.Windows.Forms.MenuItem
        Me.MenuCascade = New System.Windows.Forms.MenuItem
        Me.MenuTile = New System.Windows.Forms.MenuItem
        Me.MenuHelp = New System.Windows.Forms.MenuItem
        Me.MenuOnlineHelp = New System.Windows.Forms.MenuItem
        Me.MenuAbout = New System.Windows.Forms.MenuItem
        Me.MenuItem18 = New System.Windows.Forms.MenuItem
        Me.MenuItem22 = New System.Windows.Forms.MenuItem
        Me.ImageList = New System.Windows.Forms.ImageList(Me.components)
        Me.ToolBar = New System.Windows.Forms.ToolBar
        Me.openButton = New System.Windows.Forms.ToolBarButton
        Me.saveButton = New System.Windows.Forms.ToolBarButton
        Me.printButton = New System.Windows.Forms.ToolBarButton
        Me.Sep1 = New System.Windows.Forms.ToolBarButton
        Me.ShowNormalButton = New System.Windows.Forms.ToolBarButton
        Me.ShowDPIButton = New System.Windows.Forms.ToolBarButton
        Me.ShowWidthButton = New System.Windows.Forms.ToolBarButton
        Me.ShowWindowButton = New System.Windows.Forms.ToolBarButton
        Me.ShowCenterButton = New System.Windows.Forms.ToolBarButton
        Me.Sep2 = New System.Windows.Forms.ToolBarButton
        Me.ZoomInButton = New System.Windows.Forms.ToolBarButton
        Me.ZoomoutButton = New System.Windows.Forms.ToolBarButton
        Me.ZoomButton = New System.Windows.Forms.ToolBarButton
        Me.MagnifyButton = New System.Windows.Forms.ToolBarButton
        Me.Sep3 = New System.Windows.Forms.ToolBarButton
        Me.PageNextButton = New System.Windows.Forms.ToolBarButton
        Me.PagePrevButton = New System.Windows.Forms.ToolBarButton
        Me.Sep4 = New System.Windows.Forms.ToolBarButton
        Me.Rotate90Button = New System.Windows.Forms.ToolBarButton
        Me.Rotate270Button = New System.Windows.Forms.ToolBarButton
        Me.FlipHorButton = New System.Windows.Forms.ToolBarButton
        Me.FlipVertButton = New System.Windows.Forms.ToolBarButton
        Me.InvertButton = New System.Windows.Forms.ToolBarButton
        Me.Sep5 = New System.Windows.Forms.ToolBarButton
        Me.DimensionButton = New System.Windows.Forms.ToolBarButton
        Me.AboutButton = New System.Windows.Forms.ToolBarButton
        Me.Sep6 = New System.Windows.Forms.ToolBarButton
        Me.ExitButton = New System.Windows.Forms.ToolBarButton
        Me.printDialog = New System.Windows.Forms.PrintDialog
        Me.fontDialog = New System.Windows.Forms.FontDialog
        Me.AnnoImageList = New System.Windows.Forms.ImageList(Me.components)
        Me.BiTwain = New AxBITWAINLib.AxBiTwain
        CType(Me.BiTwain, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'MainMenu1
        '
        Me.MainMenu1.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.MenuFile, Me.MenuViewImage, Me.MenuView, Me.MenuImage, Me.MenuTools, Me.MenuWindow, Me.MenuHelp})
        '
        'MenuFile
        '
        Me.MenuFile.Index = 0
        Me.MenuFile.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.MenuOpen, Me.MenuClose, Me.MenuSave, Me.MenuSaveAs, Me.MenuItem5, Me.MenuPrinterSetup, Me.MenuPrint, Me.MenuItem8, Me.MenuAcquire, Me.MenuSelectTWAIN, Me.MenuItem3, Me.MenuExit})
        Me.MenuFile.Text = "&File"
        '
        'MenuOpen
        '
        Me.MenuOpen.Index = 0
        Me.MenuOpen.Text = "&Open..."
        '
        'MenuClose
        '
        Me.MenuClose.Index = 1
        Me.MenuClose.Text = "&Close"
        '
        'MenuSave
        '
        Me.MenuSave.Index = 2
        Me.MenuSave.Text = "&Save"
        '
        'MenuSaveAs
        '
        Me.MenuSaveAs.Index = 3
        Me.MenuSaveAs.Text = "Save &As..."
        '
        'MenuItem5
        '
        Me.MenuItem5.Index = 4
        Me.MenuItem5.Text = "-"
        '
        'MenuPrinterSetup
        '
        Me.MenuPrinterSetup.Index = 5
        Me.MenuPrinterSetup.Text = "Printer Setup"
        '
        'MenuPrint
        '
        Me.MenuPrint.Index = 6
        Me.MenuPrint.Text = "&Print..."
        '
        'MenuItem8
        '
        Me.MenuItem8.Index = 7
        Me.MenuItem8.Text = "-"
        '
        'MenuAcquire
        '
        Me.MenuAcquire.Index = 8
        Me.MenuAcquire.Text = "Ac&quire"
        '
        'MenuSelectTWAIN
        '
        Me.MenuSelectTWAIN.Index = 9
        Me.MenuSelectTWAIN.Text = "Select &TWAIN Source"
        '
        'MenuItem3
        '
        Me.MenuItem3.Index = 10
        Me.MenuItem3.Text = "-"
        '
        'MenuExit
        '
        Me.MenuExit.Index = 11
        Me.MenuExit.Text = "E&xit"
        '
        'MenuViewImage
        '
        Me.MenuViewImage.Index = 1
        Me.MenuViewImage.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.MenuVNormal, Me.MenuVFittoWindow, Me.MenuVFittoWidth, Me.MenuVScaleDPI, Me.MenuVCenter, Me.MenuItem7, Me.MenuVZoom, Me.MenuVZoomIn, Me.MenuVZoomOut, Me.MenuItem13, Me.MenuIRotate, Me.MenuIFlip, Me.MenuIInvert, Me.MenuItem17, Me.MenuVRulers, Me.MenuItem16, Me.MenuVToolBar, Me.MenuItem19, Me.MenuVMagnify})
        Me.MenuViewImage.Text = "&View"
        '
        'MenuVNormal
        '
        Me.MenuVNormal.Index = 0
        Me.MenuVNormal.Text = "Show &Normal"
        '
        'MenuVFittoWindow
        '
        Me.MenuVFittoWindow.Index = 1
        Me.MenuVFittoWindow.Text = "Fit to &Window"
        '
        'MenuVFittoWidth
        '
        Me.MenuVFittoWidth.Index = 2
        Me.MenuVFittoWidth.Text = "Fit into W&idth"
        '
        'MenuVScaleDPI
        '
        Me.MenuVScaleDPI.Index = 3
        Me.MenuVScaleDPI.Text = "Scale &DPI"
        '
        'MenuVCenter
        '
        Me.MenuVCenter.Index = 4
        Me.MenuVCenter.Text = "&Center Image"
        '
        'MenuItem7
        '
        Me.MenuItem7.Index = 5
        Me.MenuItem7.Text = "-"
        '
        'MenuVZoom
        '
        Me.MenuVZoom.Index = 6
        Me.MenuVZoom.Text = "&Zoom"
        '
        'MenuVZoomIn
        '
        Me.MenuVZoomIn.Index = 7
        Me.MenuVZoomIn.Text = "Zoom &In"
        '
        'MenuVZoomOut
        '
        Me.MenuVZoomOut.Index = 8
        Me.MenuVZoomOut.Text = "Zoom &Out"
        '
        'MenuItem13
        '
        Me.MenuItem13.Index = 9
        Me.MenuItem13.Text = "-"
        '
        'MenuIRotate
        '
        Me.MenuIRotate.Index = 10
        Me.MenuIRotate.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.MenuIR90, Me.MenuIR180, Me.MenuIR270})
        Me.MenuIRotate.Text = "&Rotate"
        '
        'MenuIR90
        '
        Me.MenuIR90.Index = 0
        Me.MenuIR90.Text = "&90"
        '
        'MenuIR180
        '
        Me.MenuIR180.Index = 1
        Me.MenuIR180.Text = "&180"
        '
        'MenuIR270
        '
        Me.MenuIR270.Index = 2
        Me.MenuIR270.Text = "&270"
        '
        'MenuIFlip
        '
        Me.MenuIFlip.Index = 11
        Me.MenuIFlip.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.MenuIFHoriz, Me.MenuIFVert})
        Me.MenuIFlip.Text = "&Flip"
        '
        'MenuIFHoriz
        '
        Me.MenuIFHoriz.Index = 0
        Me.MenuIFHoriz.Text = "&Horizontal"
        '
        'MenuIFVert
        '
        Me.MenuIFVert.Index = 1
        Me.MenuIFVert.Text = "&Vertical"
        '
        'MenuIInvert
        '
        Me.MenuIInvert.Index = 12
        Me.MenuIInvert.Text = "&Invert"
        '
        'MenuItem17
        '
        Me.MenuItem17.Index = 13
        Me.MenuItem17.Text = "-"
        '
        'MenuVRulers
        '
        Me.MenuVRulers.Index = 14
        Me.MenuVRulers.Text = "&Rulers"
        '
        'MenuItem16
        '
        Me.MenuItem16.Index = 15
        Me.MenuItem16.Text = "-"
        '
        'MenuVToolBar
        '
        Me.MenuVToolBar.Checked = True
        Me.MenuVToolBar.Index = 16
        Me.MenuVToolBar.Text = "&Toolbar"
        '
        'MenuItem19
        '
        Me.MenuItem19.Index = 17
        Me.MenuItem19.Text = "-"
        '
        'MenuVMagnify
        '
        Me.MenuVMagnify.Index = 18
        Me.MenuVMagnify.Text = "Magnify &Glass"
        '
        'MenuView
        '
        Me.MenuView.Index = 2
        Me.MenuView.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.MenuVToolBar1})
        Me.MenuView.Text = "&View"
        '
        'MenuVToolBar1
        '
        Me.MenuVToolBar1.Checked = True
        Me.MenuVToolBar1.Index = 0
        Me.MenuVToolBar1.Text = "&Toolbar"
        '
        'MenuImage
        '
        Me.MenuImage.Index = 3
        Me.MenuImage.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.MenuIDitherImage, Me.MenuIHalftone, Me.MenuIScale, Me.MenuItem1, Me.MenuIConvert, Me.MenuItem4, Me.MenuVDimension, Me.MenuItem21, Me.MenuIBriContrast, Me.MenuIDesaturate, Me.MenuIGammaCorrection, Me.MenuIHSI, Me.MenuIReplaceColor, Me.MenuISelectiveColor, Me.MenuIBlast})
        Me.MenuImage.Text = "&Image"
        '
        'MenuIDitherImage
        '
        Me.MenuIDitherImage.Index = 0
        Me.MenuIDitherImage.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.MenuIDither, Me.MenuItem2})
        Me.MenuIDitherImage.Text = "Dither Image"
        '
        'MenuIDither
        '
        Me.MenuIDither.Index = 0
        Me.MenuIDither.Text = "&Dithering With Error Diffusion"
        '
        'MenuItem2
        '
        Me.MenuItem2.Index = 1
        Me.MenuItem2.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.MenuClustered, Me.MenuDispersed})
        Me.MenuItem2.Text = "&Ordered Dithering"
        '
        'MenuClustered
        '
        Me.MenuClustered.Index = 0
        Me.MenuClustered.Text = "Clustered-Dot Dithering"
        '
        'MenuDispersed
        '
        Me.MenuDispersed.Index = 1
        Me.MenuDispersed.Text = "Dispersed-Dot Dithering"
        '
        'MenuIHalftone
        '
        Me.MenuIHalftone.Index = 1
        Me.MenuIHalftone.Text = "&Halftoning Image"
        '
        'MenuIScale
        '
        Me.MenuIScale.Index = 2
        Me.MenuIScale.Text = "Sc&aling Image"
        '
        'MenuItem1
        '
        Me.MenuItem1.Index = 3
        Me.MenuItem1.Text = "-"
        '
        'MenuIConvert
        '
        Me.MenuIConvert.Index = 4
        Me.MenuIConvert.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.MenuICMonotoGray, Me.MenuIC8to24, Me.MenuIC32to24})
        Me.MenuIConvert.Text = "&Convert to"
        '
        'MenuICMonotoGray
        '
        Me.MenuICMonotoGray.Index = 0
        Me.MenuICMonotoGray.Text = "&Monochrome to Grayscale"
        '
        'MenuIC8to24
        '
        Me.MenuIC8to24.Index = 1
        Me.MenuIC8to24.Text = "8 &Bit Per Pixel Image to 24"
        '
        'MenuIC32to24
        '
        Me.MenuIC32to24.Index = 2
        Me.MenuIC32to24.Text = "32 Bit &Per Pixel Image to 24"
        '
        'MenuItem4
        '
        Me.MenuItem4.Index = 5
        Me.MenuItem4.Text = "-"
        '
        'MenuVDimension
        '
        Me.MenuVDimension.Index = 6
        Me.MenuVDimension.Text = "Dim&ensions"
        '
        'MenuItem21
        '
        Me.MenuItem21.Index = 7
        Me.MenuItem21.Text = "-"
        '
        'MenuIBriContrast
        '
        Me.MenuIBriContrast.Index = 8
        Me.MenuIBriContrast.Text = "&Brightness && Contrast"
        '
        'MenuIDesaturate
        '
        Me.MenuIDesaturate.Index = 9
        Me.MenuIDesaturate.Text = "D&esaturate"
        '
        'MenuIGammaCorrection
        '
        Me.MenuIGammaCorrection.Index = 10
        Me.MenuIGammaCorrection.Text = "&Gamma Correction"
        '
        'MenuIHSI
        '
        Me.MenuIHSI.Index = 11
        Me.MenuIHSI.Text = "Hue Sat&uration Intensity"
        '
        'MenuIReplaceColor
        '
        Me.MenuIReplaceColor.Index = 12
        Me.MenuIReplaceColor.Text = "Rep&lace Color"
        '
        'MenuISelectiveColor
        '
        Me.MenuISelectiveColor.Index = 13
        Me.MenuISelectiveColor.Text = "Selective C&olor"
        '
        'MenuIBlast
        '
        Me.MenuIBlast.Index = 14
        Me.MenuIBlast.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.menuImageSplitCMY, Me.menuImageSplitCMYK, Me.menuImageSplitHSI, Me.menuImageSplitHSV, Me.menuImageSplitLAB, Me.menuImageSplitRGB, Me.menuImageSplitYIQ, Me.menuImageSplitYUV, Me.menuImageSplitXYZ})
        Me.MenuIBlast.Text = "Spli&t Color Channels"
        '
        'menuImageSplitCMY
        '
        Me.menuImageSplitCMY.Index = 0
        Me.menuImageSplitCMY.Text = "&CMY"
        '
        'menuImageSplitCMYK
        '
        Me.menuImageSplitCMYK.Index = 1
        Me.menuImageSplitCMYK.Text = "CMY&K"
        '
        'menuImageSplitHSI
        '
        Me.menuImageSplitHSI.Index = 2
        Me.menuImageSplitHSI.Text = "HS&I"
        '
        'menuImageSplitHSV
        '
        Me.menuImageSplitHSV.Index = 3
        Me.menuImageSplitHSV.Text = "&HSV"
        '
        'menuImageSplitLAB
        '
        Me.menuImageSplitLAB.Index = 4
        Me.menuImageSplitLAB.Text = "&LAB"
        '
        'menuImageSplitRGB
        '
        Me.menuImageSplitRGB.Index = 5
        Me.menuImageSplitRGB.Text = "&RGB"
        '
        'menuImageSplitYIQ
        '
        Me.menuImageSplitYIQ.Index = 6
        Me.menuImageSplitYIQ.Text = "YI&Q"
        '
        'menuImageSplitYUV
        '
        Me.menuImageSplitYUV.Index = 7
        Me.menuImageSplitYUV.Text = "&YUV"
        '
        'menuImageSplitXYZ
        '
        Me.menuImageSplitXYZ.Index = 8
        Me.menuImageSplitXYZ.Text = "&XYZ"
        '
        'MenuTools
        '
        Me.MenuTools.Index = 4
        Me.MenuTools.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.MenuInsertImage, Me.MenuDeleteImage, Me.MenuInsertMove, Me.MenuReorder, Me.MenuItem9, Me.MenuVPageNext, Me.MenuVPagePrev, Me.MenuItem11, Me.MenuISkew})
        Me.MenuTools.Text = "&Tools"
        '
        'MenuInsertImage
        '
        Me.MenuInsertImage.Index = 0
        Me.MenuInsertImage.Text = "&Insert Image"
        '
        'MenuDeleteImage
        '
        Me.MenuDeleteImage.Index = 1
        Me.MenuDeleteImage.Text = "&Delete Image"
        '
        'MenuInsertMove
        '
        Me.MenuInsertMove.Index = 2
        Me.MenuInsertMove.Text = "Insert/&Move Image"
        '
        'MenuReorder
        '
        Me.MenuReorder.Index = 3
        Me.MenuReorder.Text = "&Reordering Changes"
        '
        'MenuItem9
        '
        Me.MenuItem9.Index = 4
        Me.MenuItem9.Text = "-"
        '
        'MenuVPageNext
        '
        Me.MenuVPageNext.Index = 5
        Me.MenuVPageNext.Text = "Page &Forward"
        '
        'MenuVPagePrev
        '
        Me.MenuVPagePrev.Index = 6
        Me.MenuVPagePrev.Text = "Page &Backward"
        '
        'MenuItem11
        '
        Me.MenuItem11.Index = 7
        Me.MenuItem11.Text = "-"
        '
        'MenuISkew
        '
        Me.MenuISkew.Index = 8
        Me.MenuISkew.Text = "&Skew Image"
        '
        'MenuWindow
        '
        Me.MenuWindow.Index = 5
        Me.MenuWindow.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.MenuCascade, Me.MenuTile})
        Me.MenuWindow.Text = "&Window"
        '
        'MenuCascade
        '
        Me.MenuCascade.Index = 0
        Me.MenuCascade.Text = "&Cascade"
        '
        'MenuTile
        '
        Me.MenuTile.Index = 1
        Me.MenuTile.Text = "&Tile"
        '
        'MenuHelp
        '
        Me.MenuHelp.Index = 6
        Me.MenuHelp.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.MenuOnlineHelp, Me.MenuAbout})
        Me.MenuHelp.Text = "&Help"
        '
        'MenuOnlineHelp
        '
        Me.MenuOnlineHelp.Index = 0
        Me.MenuOnlineHelp.Text = "&Online Help"
        '
        'MenuAbout
        '
        Me.MenuAbout.Index = 1
        Me.MenuAbout.Text = "&About"
        '
        'MenuItem18
        '
        Me.MenuItem18.Index = -1
        Me.MenuItem18.Text = "-"
        '
        'MenuItem22
        '
        Me.MenuItem22.Index = -1
        Me.MenuItem22.Text = ""
        '
        'ImageList
        '
        Me.ImageList.ImageStream = CType(resources.GetObject("ImageList.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ImageList.TransparentColor = System.Drawing.Color.Silver
        Me.ImageList.Images.SetKeyName(0, "")
        Me.ImageList.Images.SetKeyName(1, "")
        Me.ImageList.Images.SetKeyName(2, "")
        Me.ImageList.Images.SetKeyName(3, "")
        Me.ImageList.Images.SetKeyName(4, "")
        Me.ImageList.Images.SetKeyName(5, "")
        Me.ImageList.Images.SetKeyName(6, "")
        Me.ImageList.Images.SetKeyName(7, "")
        Me.ImageList.Images.SetKeyName(8, "")
        Me.ImageList.Images.SetKeyName(9, "")
        Me.ImageList.Images.SetKeyName(10, "")
        Me.ImageList.Images.SetKeyName(11, "")
        Me.ImageList.Images.SetKeyName(12, "")
        Me.ImageList.Images.SetKeyName(13, "")
        Me.ImageList.Images.SetKeyName(14, "")
        Me.ImageList.Images.SetKeyName(15, "")
        Me.ImageList.Images.SetKeyName(16, "")
        Me.ImageList.Images.SetKeyName(17, "")
        Me.ImageList.Images.SetKeyName(18, "")
        Me.ImageList.Images.SetKeyName(19, "")
        Me.ImageList.Images.SetKeyName(20, "")
        Me.ImageList.Images.SetKeyName(21, "")
        Me.ImageList.Images.SetKeyName(22, "")
        Me.ImageList.Images.SetKeyName(23, "")
        Me.ImageList.Images.SetKeyName(24, "")
        '
        'ToolBar
        '
        Me.ToolBar.Appearance = System.Windows.Forms.ToolBarAppearance.Flat
        Me.ToolBar.Buttons.AddRange(New System.Windows.Forms.ToolBarButton() {Me.openButton, Me.saveButton, Me.printButton, Me.Sep1, Me.ShowNormalButton, Me.ShowDPIButton, Me.ShowWidthButton, Me.ShowWindowButton, Me.ShowCenterButton, Me.Sep2, Me.ZoomInButton, Me.ZoomoutButton, Me.ZoomButton, Me.MagnifyButton, Me.Sep3, Me.PageNextButton, Me.PagePrevButton, Me.Sep4, Me.Rotate90Button, Me.Rotate270Button, Me.FlipHorButton, Me.FlipVertButton, Me.InvertButton, Me.Sep5, Me.DimensionButton, Me.AboutButton, Me.Sep6, Me.ExitButton})
        Me.ToolBar.DropDownArrows = True
        Me.ToolBar.ImageList = Me.ImageList
        Me.ToolBar.Location = New System.Drawing.Point(0, 0)
        Me.ToolBar.Name = "ToolBar"
        Me.ToolBar.ShowToolTips = True
        Me.ToolBar.Size = New System.Drawing.Size(656, 28)
        Me.ToolBar.TabIndex = 1
        '
        'openButton
        '
        Me.openButton.ImageIndex = 11
        Me.openButton.Name = "openButton"
        Me.openButton.ToolTipText = "Open Image"
        '
        'saveButton
        '
        Me.saveButton.ImageIndex = 16
        Me.saveButton.Name = "saveButton"
        Me.saveButton.ToolTipText = "Save Image"
        '
        'printButton
        '
        Me.printButton.ImageIndex = 13
        Me.printButton.Name = "printButton"
        Me.printButton.ToolTipText = "Print"
        '
        'Sep1
        '
        Me.Sep1.Name = "Sep1"
        Me.Sep1.Style = System.Windows.Forms.ToolBarButtonStyle.Separator
        '
        'ShowNormalButton
        '
        Me.ShowNormalButton.ImageIndex = 19
        Me.ShowNormalButton.Name = "ShowNormalButton"
        Me.ShowNormalButton.Style = System.Windows.Forms.ToolBarButtonStyle.ToggleButton
        Me.ShowNormalButton.ToolTipText = "Pixel to Pixel View"
        '
        'ShowDPIButton
        '
        Me.ShowDPIButton.ImageIndex = 18
        Me.ShowDPIButton.Name = "ShowDPIButton"
        Me.ShowDPIButton.Style = System.Windows.Forms.ToolBarButtonStyle.ToggleButton
        Me.ShowDPIButton.ToolTipText = "Scale the Image to DPI"
        '
        'ShowWidthButton
        '
        Me.ShowWidthButton.ImageIndex = 20
        Me.ShowWidthButton.Name = "ShowWidthButton"
        Me.ShowWidthButton.Style = System.Windows.Forms.ToolBarButtonStyle.ToggleButton
        Me.ShowWidthButton.ToolTipText = "Fit the Image to Width"
        '
        'ShowWindowButton
        '
        Me.ShowWindowButton.ImageIndex = 21
        Me.ShowWindowButton.Name = "ShowWindowButton"
        Me.ShowWindowButton.Style = System.Windows.Forms.ToolBarButtonStyle.ToggleButton
        Me.ShowWindowButton.ToolTipText = "Show Image to Fit to th Window Proportionally"
        '
        'ShowCenterButton
        '
        Me.ShowCenterButton.ImageIndex = 17
        Me.ShowCenterButton.Name = "ShowCenterButton"
        Me.ShowCenterButton.Style = System.Windows.Forms.ToolBarButtonStyle.ToggleButton
        Me.ShowCenterButton.ToolTipText = "Show Image on Center of the Window"
        '
        'Sep2
        '
        Me.Sep2.Name = "Sep2"
        Me.Sep2.Style = System.Windows.Forms.ToolBarButtonStyle.Separator
        '
        'ZoomInButton
        '
        Me.ZoomInButton.ImageIndex = 23
        Me.ZoomInButton.Name = "ZoomInButton"
        Me.ZoomInButton.ToolTipText = "Increase Image Size"
        '
        'ZoomoutButton
        '
        Me.ZoomoutButton.ImageIndex = 24
        Me.ZoomoutButton.Name = "ZoomoutButton"
        Me.ZoomoutButton.ToolTipText = "Decrease Image Size"
        '
        'ZoomButton
        '
        Me.ZoomButton.ImageIndex = 22
        Me.ZoomButton.Name = "ZoomButton"
        Me.ZoomButton.Style = System.Windows.Forms.ToolBarButtonStyle.ToggleButton
        Me.ZoomButton.ToolTipText = "Toogle Zoom Mode"
        '
        'MagnifyButton
        '
        Me.MagnifyButton.ImageIndex = 9
        Me.MagnifyButton.Name = "MagnifyButton"
        Me.MagnifyButton.Style = System.Windows.Forms.ToolBarButtonStyle.ToggleButton
        Me.MagnifyButton.ToolTipText = "show/Hide Magnify Glass"
        '
        'Sep3
        '
        Me.Sep3.Name = "Sep3"
        Me.Sep3.Style = System.Windows.Forms.ToolBarButtonStyle.Separator
        '
        'PageNextButton
        '
        Me.PageNextButton.ImageIndex = 10
        Me.PageNextButton.Name = "PageNextButton"
        Me.PageNextButton.ToolTipText = "View Next Image"
        '
        'PagePrevButton
        '
        Me.PagePrevButton.ImageIndex = 12
        Me.PagePrevButton.Name = "PagePrevButton"
        Me.PagePrevButton.ToolTipText = "View Previous Image"
        '
        'Sep4
        '
        Me.Sep4.Name = "Sep4"
        Me.Sep4.Style = System.Windows.Forms.ToolBarButtonStyle.Separator
        '
        'Rotate90Button
        '
        Me.Rotate90Button.ImageIndex = 15
        Me.Rotate90Button.Name = "Rotate90Button"
        Me.Rotate90Button.ToolTipText = "Rotate Image by 90 Degree"
        '
        'Rotate270Button
        '
        Me.Rotate270Button.ImageIndex = 14
        Me.Rotate270Button.Name = "Rotate270Button"
        Me.Rotate270Button.ToolTipText = "Rotate Image by 270 Degree"
        '
        'FlipHorButton
        '
        Me.FlipHorButton.ImageIndex = 6
        Me.FlipHorButton.Name = "FlipHorButton"
        Me.FlipHorButton.ToolTipText = "Flip Image Horizontally"
        '
        'FlipVertButton
        '
        Me.FlipVertButton.ImageIndex = 5
        Me.FlipVertButton.Name = "FlipVertButton"
        Me.FlipVertButton.ToolTipText = "Flip Image Vertically"
        '
        'InvertButton
        '
        Me.InvertButton.ImageIndex = 8
        Me.InvertButton.Name = "InvertButton"
        Me.InvertButton.ToolTipText = "Invert Image Bit by Bit"
        '
        'Sep5
        '
        Me.Sep5.Name = "Sep5"
        Me.Sep5.Style = System.Windows.Forms.ToolBarButtonStyle.Separator
        '
        'DimensionButton
        '
        Me.DimensionButton.ImageIndex = 3
        Me.DimensionButton.Name = "DimensionButton"
        Me.DimensionButton.ToolTipText = "View Color, Dimension and Resolution Information About the Current Image"
        '
        'AboutButton
        '
        Me.AboutButton.ImageIndex = 0
        Me.AboutButton.Name = "AboutButton"
        Me.AboutButton.ToolTipText = "About"
        '
        'Sep6
        '
        Me.Sep6.Name = "Sep6"
        Me.Sep6.Style = System.Windows.Forms.ToolBarButtonStyle.Separator
        '
        'ExitButton
        '
        Me.ExitButton.ImageIndex = 4
        Me.ExitButton.Name = "ExitButton"
        Me.ExitButton.ToolTipText = "Quit the Application"
        '
        'AnnoImageList
        '
        Me.AnnoImageList.ImageStream = CType(resources.GetObject("AnnoImageList.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.AnnoImageList.TransparentColor = System.Drawing.Color.Transparent
        Me.AnnoImageList.Images.SetKeyName(0, "")
        Me.AnnoImageList.Images.SetKeyName(1, "")
        Me.AnnoImageList.Images.SetKeyName(2, "")
        Me.AnnoImageList.Images.SetKeyName(3, "")
        Me.AnnoImageList.Images.SetKeyName(4, "")
        Me.AnnoImageList.Images.SetKeyName(5, "")
        Me.AnnoImageList.Images.SetKeyName(6, "")
        Me.AnnoImageList.Images.SetKeyName(7, "")
        Me.AnnoImageList.Images.SetKeyName(8, "")
        Me.AnnoImageList.Images.SetKeyName(9, "")
        Me.AnnoImageList.Images.SetKeyName(10, "")
        Me.AnnoImageList.Images.SetKeyName(11, "")
        Me.AnnoImageList.Images.SetKeyName(12, "")
        Me.AnnoImageList.Images.SetKeyName(13, "")
        Me.AnnoImageList.Images.SetKeyName(14, "")
        Me.AnnoImageList.Images.SetKeyName(15, "")
        Me.AnnoImageList.Images.SetKeyName(16, "")
        Me.AnnoImageList.Images.SetKeyName(17, "")
        Me.AnnoImageList.Images.SetKeyName(18, "")
        Me.AnnoImageList.Images.SetKeyName(19, "")
        Me.AnnoImageList.Images.SetKeyName(20, "")
        Me.AnnoImageList.Images.SetKeyName(21, "")
        Me.AnnoImageList.Images.SetKeyName(22, "")
        Me.AnnoImageList.Images.SetKeyName(23, "")
        Me.AnnoImageList.Images.SetKeyName(24, "")
        Me.AnnoImageList.Images.SetKeyName(25, "")
        '
        'BiTwain
        '
        Me.BiTwain.Enabled = True
        Me.BiTwain.Location = New System.Drawing.Point(472, 56)
        Me.BiTwain.Name = "BiTwain"
        Me.BiTwain.OcxState = CType(resources.GetObject("BiTwain.OcxState"), System.Windows.Forms.AxHost.State)
        Me.BiTwain.Size = New System.Drawing.Size(64, 16)
        Me.BiTwain.TabIndex = 7
        '
        'Form1
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(656, 381)
        Me.Controls.Add(Me.BiTwain)
        Me.Controls.Add(Me.ToolBar)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.IsMdiContainer = True
        Me.Menu = Me.MainMenu1
        Me.Name = "Form1"
        Me.Text = "Image SDK VB.NET Sample"
        Me.WindowState = System.Windows.Forms.FormWindowState.Maximized
        CType(Me.BiTwain, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

#End Region
End Class
