Imports AxBiThumbnailLib
Imports System.Drawing.Imaging

Public Class Form1
    Dim Path As String
    Dim Counter As Integer       'Number of Source Images in the given Directory 
    Dim ImgWidth = 80           'Image Width
    Dim ImgHeight = 80           'Image Height

    Dim ThumbBrowserHandler As Integer       'Browser Handler (it is returned by the InitThumbnailBrowser Function)

    Dim ImageArray As Array 'Array stores the 10 preview image object
    Private Declare Function DeleteObject Lib "gdi32" (ByVal hObject As IntPtr) As Boolean
    Sub New()
        MyBase.New()

        ' Slot 0 stays empty; previews go in slots 1 to 10, so the array needs 11 entries.
        ImageArray = Array.CreateInstance(GetType(Bitmap), 11) 'Initial array values to 10


        InitializeComponent()       'Add  initialization after this line
    End Sub

    Private Sub Form1_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        Counter = 0 'Set the Counter to 0

        'Initialize Browser 
        ThumbBrowserHandler = ThumbBrowser.InitThumbnailBrowser(GroupBox1.Handle)

        'Browse the subdirectories too
        ThumbBrowser.SetBrowserRecursiveBrowsing(ThumbBrowserHandler, True)

        'Expand multipage images
        ThumbBrowser.SetBrowserMultipageExpanding(ThumbBrowserHandler, True)

        ThumbBrowser.SetBrowserSelectionOptions(ThumbBrowserHandler, 2)

        'Set the maximum size of Events in order to prevent too much callback.
        ThumbBrowser.SetBrowserMaxSize(ThumbBrowserHandler, 0)

        'Set Resize algoritm type in function of Image Width
        ThumbBrowser.SetBrowserScalingMethod(ThumbBrowserHandler, 0)

        'Set maximum size (Width; Height) of the preview (integer) image
        ThumbBrowser.SetBrowserImageSize(ThumbBrowserHandler, ImgWidth, ImgHeight)

        'Disable image magnification
        ThumbBrowser.SetBrowserEnableMagnification(ThumbBrowserHandler, False)

        'Keep aspect ratio of preview images
        ThumbBrowser.SetBrowserAspectFixation(ThumbBrowserHandler, True)

        ThumbBrowser.SetBrowserBorderSize(ThumbBrowserHandler, 5)
        ThumbBrowser.SetBrowserBgColor(ThumbBrowserHandler, 255, 255, 255)
        ThumbBrowser.SetBrowserBorderLine(ThumbBrowserHandler, 1, 0, 0, 0)

    End Sub

    ''' <summary>
    ''' Uses the handler returned in Form1_Load.
    ''' </summary>
    Private Sub Form1_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        'Delete Thumbnail Browser
        ThumbBrowser.DeleteThumbnailBrowser(ThumbBrowserHandler)
    End Sub

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        'Open FolderBrowser for image source selection
        Dim BrowseFolder As New FolderBrowserDialog
        Dim Result As System.Windows.Forms.DialogResult

        'Set FolderBrowser options
        BrowseFolder.Description = "Choose a folder"
        BrowseFolder.ShowNewFolderButton = False

        'Show FolderBrowserWindow
        Result = BrowseFolder.ShowDialog

        'If OK push, then start Browse
        Me.Refresh()

        ' On Cancel the counter and path stay as they were, so the previous previews keep
        ' repainting.
        If Result = Windows.Forms.DialogResult.OK Then
            'Reset Counter
            Counter = 0

            'Source Path
            Path = BrowseFolder.SelectedPath

            'Browse folder
            ThumbBrowser.BrowseInDirectory(ThumbBrowserHandler, Path)
        End If
    End Sub

    Private Sub ThumbBrowser_ThumbnailLoadingEvent(ByVal sender As Object, ByVal e As AxBiThumbnailLib._DBiThumbnailEvents_ThumbnailLoadingEventEvent) Handles ThumbBrowser.ThumbnailLoadingEvent

        ' Only image events add a preview; errors, warnings and empty events leave Counter
        ' unchanged.
        Select Case ThumbBrowser.GetEventType(e.thumbnailBrowserHandler)

            Case 0                 'Any error. (for example "File format is not supported")
                Exit Select

            Case 1        'no meaningly(no image information)
                Exit Select

            Case 2               'Warning (for example "Enhanced browser feature is not licensed.")
                Exit Select

            Case 3             'Image event (preview image of the next file is ready to display)

                Dim BmpHandler = CLng(ThumbBrowser.GetEventBitmapHandler(e.thumbnailBrowserHandler))

                Dim bmp As Bitmap = Bitmap.FromHbitmap((New IntPtr(BmpHandler)))

                ' Stored at Counter + 1 before the increment, matching the 1-based loop in
                ' GroupBox1_Paint.
                ImageArray.SetValue(bmp, Counter + 1)

                ' Grid slot comes from the count so far: column is Counter Mod 5, row is Counter \
                ' 5. For Counter = 7, x = 20 + 100 * 2 = 220 and y = 35 + 100 * 1 = 135 with
                ' 80-pixel images.
                ThumbBrowser.DisplayThumbnail(e.thumbnailBrowserHandler, GroupBox1.Handle, 20 + (ImgWidth + 20) * (Counter Mod 5), 35 + (ImgHeight + 20) * (Counter \ 5), BmpHandler)

                'Increment counter
                Counter = Counter + 1

                'Each browser in this sample will scan up to 10 files in each directory
                If Counter = 10 Then
                    ' Stopping at 10 keeps Counter within the array, and the caption relies on
                    ' Counter being exactly 10.
                    ThumbBrowser.FinishBrowsing(e.thumbnailBrowserHandler)               'Break browsing
                End If

            Case 4             'Skip file. (if the file is modified, renamed or deleted after BrowseInDirectory, then Thumbnail Browser skips it.)
                ThumbBrowser.SkipFile(e.thumbnailBrowserHandler)                         'This function tells to browser that don't get back the last file’s information.

        End Select

    End Sub

    Private Sub ThumbBrowser_ThumbnailFinishBrowsingEvent(ByVal sender As Object, ByVal e As AxBiThumbnailLib._DBiThumbnailEvents_ThumbnailFinishBrowsingEventEvent) Handles ThumbBrowser.ThumbnailFinishBrowsingEvent
        'Browsing finalized
        If Counter = 10 Then
            ' Counter reaches 10 only when the limit stopped browsing; any lower count means the
            ' folder held fewer images.
            GroupBox1.Text = "The first " + Convert.ToString(Counter) + " images in the '" + Path + "' directory"
        Else
            GroupBox1.Text = "Image(s) in the '" + Path + "' directory"
        End If
    End Sub

    Private Sub GroupBox1_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles GroupBox1.Paint
        'Display thumbnail (Example)
        Dim pHandle As IntPtr

        ' Runs from 1 so slot 0 is never read; with Counter = 0 nothing is drawn.
        For i As Integer = 1 To Counter 'De jó a kezdõérték!
            Dim bmp As Bitmap = CType(ImageArray.GetValue(i), Bitmap)
            pHandle = bmp.GetHbitmap
            ' Uses i - 1 so each bitmap lands in the same cell it was first drawn in when the
            ' event arrived.
            ThumbBrowser.DisplayThumbnail(ThumbBrowserHandler, GroupBox1.Handle, 20 + (ImgWidth + 20) * ((i - 1) Mod 5), 35 + (ImgHeight + 20) * ((i - 1) \ 5), pHandle)
            ' The GDI bitmap made for this paint is released once drawn.
            DeleteObject(pHandle)
        Next

    End Sub

    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        Me.Close()
    End Sub
End Class
