' Declares the main window of an image-viewing application that uses menus and a toolbar, and sets
' up its starting state. The constructor points parentWindow at the form itself, builds the
' controls through InitializeComponent, sets the loaded flag, sets documentCount to zero and then
' calls UpdateMenu. The EXT_ and FIL_ constants hold file patterns and the descriptions that go
' with them. Two Win32 functions are declared for direct calls. Most of the remaining fields are
' WithEvents menu items and toolbar buttons, so that handlers in other parts of the partial class
' can attach to them with Handles clauses.
Imports System.IO
Imports System.Runtime.InteropServices
Imports System.Drawing.Printing

Partial Public Class Form1
    Inherits System.Windows.Forms.Form

#Region " Windows Form Designer generated code "
    ''' <summary>
    ''' Goes True at the end of the constructor, after InitializeComponent returns, so it reads
    ''' False for as long as the designer code is running.
    ''' </summary>
    Dim m_bLoaded As Boolean
    Dim pDev As Long
    Dim PrinterName As String
    Friend WithEvents MenuOnlineHelp As System.Windows.Forms.MenuItem
    ''' <summary>
    ''' The order of steps matters here: the self-reference and the controls are in place before the
    ''' flag and the counter are set, and UpdateMenu runs last.
    ''' </summary>
    Public Sub New()
        MyBase.New()
        ' Assigned before InitializeComponent, so any code that runs while the controls are being
        ' built already sees a non-Nothing parentWindow.
        parentWindow = Me
        'This call is required by the Windows Form Designer.
        InitializeComponent()
        m_bLoaded = True
        documentCount = 0
        ' Runs after documentCount has been reset, so UpdateMenu sees a count of zero when the
        ' form first appears.
        UpdateMenu()
    End Sub

    'Form overrides dispose to clean up the component list.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        ' The component container is disposed only when disposing is True, meaning the call came
        ' from Dispose and not from finalization. The Nothing check covers forms whose designer
        ' code never created the container.
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        ' Always called, in both paths, so the base Form can release its own window resources.
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' Each item is declared WithEvents, so its Click handler can be bound with a Handles clause
    ''' rather than wired up by hand with AddHandler.
    ''' </summary>
    Friend WithEvents MainMenu1 As System.Windows.Forms.MainMenu
    Friend WithEvents MenuFile As System.Windows.Forms.MenuItem
    Friend WithEvents MenuImage As System.Windows.Forms.MenuItem
    Friend WithEvents MenuWindow As System.Windows.Forms.MenuItem
    Friend WithEvents MenuHelp As System.Windows.Forms.MenuItem
    Friend WithEvents MenuAbout As System.Windows.Forms.MenuItem
    Friend WithEvents MenuCascade As System.Windows.Forms.MenuItem
    Friend WithEvents MenuTile As System.Windows.Forms.MenuItem
    Friend WithEvents MenuOpen As System.Windows.Forms.MenuItem
    Friend WithEvents MenuClose As System.Windows.Forms.MenuItem
    Friend WithEvents MenuSave As System.Windows.Forms.MenuItem
    Friend WithEvents MenuSaveAs As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem5 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuPrint As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem8 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuExit As System.Windows.Forms.MenuItem
    Friend WithEvents MenuViewImage As System.Windows.Forms.MenuItem
    Friend WithEvents MenuVNormal As System.Windows.Forms.MenuItem
    Friend WithEvents MenuVFittoWindow As System.Windows.Forms.MenuItem
    Friend WithEvents MenuVFittoWidth As System.Windows.Forms.MenuItem
    Friend WithEvents MenuVScaleDPI As System.Windows.Forms.MenuItem
    Friend WithEvents MenuVCenter As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem7 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuVZoom As System.Windows.Forms.MenuItem
    Friend WithEvents MenuVZoomIn As System.Windows.Forms.MenuItem
    Friend WithEvents MenuVZoomOut As System.Windows.Forms.MenuItem
    Friend WithEvents MenuVMagnify As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem13 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem16 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuVRulers As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem19 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuVToolBar As System.Windows.Forms.MenuItem
    Friend WithEvents MenuView As System.Windows.Forms.MenuItem
    Friend WithEvents MenuVToolBar1 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuIConvert As System.Windows.Forms.MenuItem
    Friend WithEvents MenuICMonotoGray As System.Windows.Forms.MenuItem
    Friend WithEvents MenuIC8to24 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem4 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuIHalftone As System.Windows.Forms.MenuItem
    Friend WithEvents MenuIDither As System.Windows.Forms.MenuItem
    Friend WithEvents MenuIScale As System.Windows.Forms.MenuItem
    Friend WithEvents ImageList As System.Windows.Forms.ImageList
    Friend WithEvents ToolBar As System.Windows.Forms.ToolBar
    Friend WithEvents printDialog As System.Windows.Forms.PrintDialog
    Friend WithEvents fontDialog As System.Windows.Forms.FontDialog
#End Region
#Region "File Extension"
    ''' <summary>
    ''' One semicolon-separated list that joins the per-format patterns, for use in a single
    ''' all-images choice. Its three string pieces are concatenated at compile time, because &amp;
    ''' between constants yields a constant.
    ''' </summary>
    Const EXT_ALLIMG = "*.TIF;*.TIFF;*.BMP;*.JPG;*.JPEG;" & _
                       "*.CAL;*ICA;*.TXT;*.DCX;*.GIF;*.PCX;" & _
                       "*.TGA;*.WMF;*.EMF;*.CLP;*.PNG;*.FAX"
    Const EXT_TIFF = "*.TIF;*.TIFF"
    Const EXT_ALL = "*.*"
    Const EXT_BMP = "*.BMP"
    Const EXT_JPG = "*.JPG;*.JPEG"
    Const EXT_CALS = "*.CAL"
    Const EXT_CCITT = "*.RAW"
    Const EXT_MMR = "*.ICA"
    Const EXT_TXT = "*.TXT"
    ''' <summary>
    ''' The GammaLink, Bicom and Dialogic entries use the same pattern as EXT_TIFF. In a filter they
    ''' differ only by the description text in the matching FIL_ constant.
    ''' </summary>
    Const EXT_GAMMA = "*.TIF;*.TIFF"
    Const EXT_BICOM = "*.TIF;*.TIFF"
    Const EXT_DIALOGIC = "*.TIF;*.TIFF"
    Const EXT_DCX = "*.DCX"
    Const EXT_GIF = "*.GIF"
    Const EXT_PCX = "*.PCX"
    Const EXT_TGA = "*.TGA"
    Const EXT_WMF = "*.WMF"
    Const EXT_EMF = "*.EMF"
    Const EXT_CLP = "*.CLP"
    Const EXT_PNG = "*.PNG"
    Const EXT_FAX = "*.FAX"
#End Region
#Region "File Filter"
    ''' <summary>
    ''' Human-readable filter descriptions. Most of them build the pattern into the text from the
    ''' EXT_ constants; for example, FIL_BMP evaluates to "Bitmap File (*.BMP)" and FIL_PCX to
    ''' "Paintbrush PCX File (*.PCX)".
    ''' </summary>
    Const FIL_ALLIMG = "All Image Formats"
    Const FIL_ALL = "All Files"
    ''' <summary>
    ''' Written out by hand rather than built from EXT_TIFF, so the text shows the two patterns
    ''' separated by a space instead of the semicolon that EXT_TIFF contains. FIL_JPG is written the
    ''' same way.
    ''' </summary>
    Const FIL_TIFF = "TIFF File (*.TIF *.TIFF)"
    Const FIL_BMP = "Bitmap File (" & EXT_BMP & ")"
    ''' <summary>
    ''' Uses the same pattern as FIL_BMP, so the two entries differ only in their description, which
    ''' marks the 32-bit variant.
    ''' </summary>
    Const FIL_BMP32 = "Bitmap File (32 bit) (" & EXT_BMP & ")"
    Const FIL_JPG = "JPEG File (*.JPG *.JPEG)"
    Const FIL_CALS = "CALS File (" & EXT_CALS & ")"
    Const FIL_CCITT = "CCITT File (" & EXT_CCITT & ")"
    Const FIL_MMR = "IBM MMR File (" & EXT_MMR & ")"
    Const FIL_TXT = "Text File (" & EXT_TXT & ")"
    Const FIL_GAMMA = "GammaLink TIFF File (*.TIF *.TIFF)"
    Const FIL_BICOM = "Bicom/NMS TIFF File (*.TIF *.TIFF)"
    Const FIL_DIALOGIC = "Dialogic TIFF File (*.TIF *.TIFF)"
    Const FIL_DCX = "DCX File (" & EXT_DCX & ")"
    Const FIL_GIF = "GIF File (" & EXT_GIF & ")"
    Const FIL_PCX = "Paintbrush PCX File (" & EXT_PCX & ")"
    Const FIL_TGA = "TGA File (" & EXT_TGA & ")"
    Const FIL_WMF = "Windows Meta File (" & EXT_WMF & ")"
    Const FIL_EMF = "Enhanced Meta File (" & EXT_EMF & ")"
    Const FIL_CLP = "Clipboard File (" & EXT_CLP & ")"
    Const FIL_PNG = "PNG File (" & EXT_PNG & ")"
    Const FIL_FAX = "ColorFax File (" & EXT_FAX & ")"
#End Region
#Region "Window API Declare Statements"
    ''' <summary>
    ''' Binds to the ANSI entry point SendMessageA in user32. Every argument and the result are
    ''' VB.NET Integer, which is 32 bits wide.
    ''' </summary>
    Private Declare Function SendMessage Lib "user32" _
         Alias "SendMessageA" ( _
               ByVal hwnd As Integer, _
               ByVal message As Integer, _
               ByVal lParam As Integer, _
               ByVal wParam As Integer) As Integer

    ''' <summary>
    ''' Binds to kernel32 GlobalFree, which releases a global memory handle; the Integer it returns
    ''' comes straight from the Win32 call.
    ''' </summary>
    Private Declare Function GlobalFree Lib "kernel32" ( _
               ByVal handle As Long) As Integer

#End Region
#Region "Variables"
    ''' <summary>
    ''' Public, so code outside this class can read and update the count. The constructor sets it to
    ''' zero before the first UpdateMenu call.
    ''' </summary>
    Public documentCount As Long
    ''' <summary>
    ''' Holds a reference to this same form. It is assigned in the constructor, so other classes
    ''' given the field can reach the main window's members.
    ''' </summary>
    Public parentWindow As Form1
#End Region
#Region "Form(Load,Resize,Activate..ETC events )"
    Friend WithEvents MenuItem1 As System.Windows.Forms.MenuItem
    ''' <summary>
    ''' Toolbar buttons are separate ToolBarButton objects. The ones named Sep are spacer entries
    ''' between groups of buttons.
    ''' </summary>
    Friend WithEvents openButton As System.Windows.Forms.ToolBarButton
    Friend WithEvents saveButton As System.Windows.Forms.ToolBarButton
    Friend WithEvents printButton As System.Windows.Forms.ToolBarButton
    Friend WithEvents Sep1 As System.Windows.Forms.ToolBarButton
    Friend WithEvents ShowNormalButton As System.Windows.Forms.ToolBarButton
    Friend WithEvents ShowDPIButton As System.Windows.Forms.ToolBarButton
    Friend WithEvents ShowWidthButton As System.Windows.Forms.ToolBarButton
    Friend WithEvents ShowWindowButton As System.Windows.Forms.ToolBarButton
    Friend WithEvents ShowCenterButton As System.Windows.Forms.ToolBarButton
    Friend WithEvents Sep2 As System.Windows.Forms.ToolBarButton
    Friend WithEvents ZoomInButton As System.Windows.Forms.ToolBarButton
    Friend WithEvents ZoomoutButton As System.Windows.Forms.ToolBarButton
    Friend WithEvents ZoomButton As System.Windows.Forms.ToolBarButton
    Friend WithEvents MagnifyButton As System.Windows.Forms.ToolBarButton
    Friend WithEvents Sep3 As System.Windows.Forms.ToolBarButton
    Friend WithEvents PageNextButton As System.Windows.Forms.ToolBarButton
    Friend WithEvents PagePrevButton As System.Windows.Forms.ToolBarButton
    Friend WithEvents Sep4 As System.Windows.Forms.ToolBarButton
    Friend WithEvents Rotate90Button As System.Windows.Forms.ToolBarButton
    Friend WithEvents Rotate270Button As System.Windows.Forms.ToolBarButton
    Friend WithEvents FlipHorButton As System.Windows.Forms.ToolBarButton
    Friend WithEvents FlipVertButton As System.Windows.Forms.ToolBarButton
    Friend WithEvents InvertButton As System.Windows.Forms.ToolBarButton
    Friend WithEvents Sep5 As System.Windows.Forms.ToolBarButton
    Friend WithEvents Sep6 As System.Windows.Forms.ToolBarButton
    Friend WithEvents DimensionButton As System.Windows.Forms.ToolBarButton
    Friend WithEvents AboutButton As System.Windows.Forms.ToolBarButton
    Friend WithEvents ExitButton As System.Windows.Forms.ToolBarButton
    Friend WithEvents AnnoImageList As System.Windows.Forms.ImageList
    ''' <summary>
    ''' An ActiveX control hosted through its generated Ax wrapper class. It is declared WithEvents,
    ''' so the control's events can be handled with Handles clauses like those of the menu items.
    ''' </summary>
    Friend WithEvents BiTwain As AxBITWAINLib.AxBiTwain
    Friend WithEvents MenuAcquire As System.Windows.Forms.MenuItem
    Friend WithEvents MenuSelectTWAIN As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem3 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuVDimension As System.Windows.Forms.MenuItem
    Friend WithEvents MenuIRotate As System.Windows.Forms.MenuItem
    Friend WithEvents MenuIFlip As System.Windows.Forms.MenuItem
    Friend WithEvents MenuIInvert As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem2 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuClustered As System.Windows.Forms.MenuItem
    Friend WithEvents MenuDispersed As System.Windows.Forms.MenuItem
    Friend WithEvents MenuReorder As System.Windows.Forms.MenuItem
    Friend WithEvents MenuPrinterSetup As System.Windows.Forms.MenuItem
    Friend WithEvents MenuTools As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem21 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem18 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem17 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuIR270 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuIR180 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuIR90 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuIFVert As System.Windows.Forms.MenuItem
    Friend WithEvents MenuIFHoriz As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem22 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuIDitherImage As System.Windows.Forms.MenuItem
    Friend WithEvents MenuIC32to24 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuIBlast As System.Windows.Forms.MenuItem
    Friend WithEvents MenuISelectiveColor As System.Windows.Forms.MenuItem
    Friend WithEvents MenuIReplaceColor As System.Windows.Forms.MenuItem
    Friend WithEvents MenuIHSI As System.Windows.Forms.MenuItem
    Friend WithEvents MenuIGammaCorrection As System.Windows.Forms.MenuItem
    Friend WithEvents MenuIDesaturate As System.Windows.Forms.MenuItem
    Friend WithEvents MenuIBriContrast As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem11 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuVPagePrev As System.Windows.Forms.MenuItem
    Friend WithEvents MenuVPageNext As System.Windows.Forms.MenuItem
    Friend WithEvents MenuISkew As System.Windows.Forms.MenuItem
    ''' <summary>
    ''' The split items come in one per colour model: XYZ, YUV, YIQ, RGB, LAB, HSV, HSI, CMYK and
    ''' CMY.
    ''' </summary>
    Friend WithEvents menuImageSplitXYZ As System.Windows.Forms.MenuItem
    Friend WithEvents menuImageSplitYUV As System.Windows.Forms.MenuItem
    Friend WithEvents menuImageSplitYIQ As System.Windows.Forms.MenuItem
    Friend WithEvents menuImageSplitRGB As System.Windows.Forms.MenuItem
    Friend WithEvents menuImageSplitLAB As System.Windows.Forms.MenuItem
    Friend WithEvents menuImageSplitHSV As System.Windows.Forms.MenuItem
    Friend WithEvents menuImageSplitHSI As System.Windows.Forms.MenuItem
    Friend WithEvents menuImageSplitCMYK As System.Windows.Forms.MenuItem
    Friend WithEvents menuImageSplitCMY As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem9 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuInsertImage As System.Windows.Forms.MenuItem
    Friend WithEvents MenuInsertMove As System.Windows.Forms.MenuItem
    Friend WithEvents MenuDeleteImage As System.Windows.Forms.MenuItem
#End Region
End Class
