''' <summary>What the Image menu's dialogs share: putting an operation's result in the active view.</summary>
Module ImageDialogs
    ''' <summary>Shows lDIB in the active view and marks its document changed; 0 (a failed operation) changes nothing.</summary>
    Public Sub ReplaceDib(ByVal pparent As Form1, ByVal lDIB As Long)
        Dim view As AnnoView = pparent.ActiveMdiChild
        If lDIB <> 0 Then
            view.Tiff.hDib = lDIB
            view.GetDocument().isDirty = True
        End If
    End Sub
End Module
