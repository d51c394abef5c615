''' <summary>
''' The document behind an AnnoView: the file it came from, whether it changed, and its view.
''' </summary>
Public Class AnnoDoc
    Public szFileName As String = ""
    Public isDirty As Boolean
    Public viewList As New ArrayList
    Public CurrentView As AnnoView
    Private parentWindow As Form1

    Public Sub New(ByVal parent As Form1)
        parentWindow = parent
    End Sub

    ''' <summary>
    ''' Opens page 1 of the file in a new view. The image type is the Open dialog's filter index less
    ''' 2, the numbering AnnoView.Save switches on; for All Image Formats (1) and All Files (2) the
    ''' file's extension picks it.
    ''' </summary>
    Public Sub OpenDocument(ByVal fileName As String, ByVal filterIndex As Integer)
        Dim view As AnnoView = NewView()
        Dim bitiff As Object = CreateObject("BITIFF.BITiffCtrl.1")

        szFileName = fileName
        view.Tiff.FileName = fileName
        view.m_nNumOfPages = Math.Max(1, bitiff.GetNumberOfImagesInTiffFile(fileName))
        view.m_nCurrentImage = 0
        If filterIndex > 2 Then
            view.m_ImageType = filterIndex - 2
        Else
            view.m_ImageType = Array.IndexOf(New String() {".tif", ".bmp", ".jpg", ".cal", ".raw", ".ica", ".txt", "", "", "", ".dcx", ".gif", ".pcx", ".tga", ".wmf", ".emf", ".clp", ".png", ".fax"}, _
                                             IO.Path.GetExtension(fileName).ToLower().Replace(".tiff", ".tif").Replace(".jpeg", ".jpg")) + 1
        End If
        view.SetTitle()
    End Sub

    ''' <summary>Shows an image in memory in a new one-page view titled title.</summary>
    Public Sub SetDIB(ByVal hDib As Long, ByVal title As String)
        Dim view As AnnoView = NewView()

        szFileName = title
        view.Tiff.hDib = hDib
        view.m_nNumOfPages = 1
        view.m_nCurrentImage = 0
        view.SetTitle()
    End Sub

    ''' <summary>Shows page n (0-based) of the document's file.</summary>
    Public Sub LoadPage(ByVal n As Integer)
        CurrentView.Tiff.ImageNumber = n
        CurrentView.m_nCurrentImage = n
        CurrentView.SetTitle()
    End Sub

    Private Function NewView() As AnnoView
        CurrentView = New AnnoView(Me, parentWindow)
        viewList.Add(CurrentView)
        CurrentView.Show()
        CurrentView.Activate()
        Return CurrentView
    End Function
End Class
