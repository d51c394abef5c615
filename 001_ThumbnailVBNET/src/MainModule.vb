''' <summary>
''' Creates a late-bound COM thumbnail control, sets up one thumbnail window on the current
''' directory, shows it as a dialog, lists the selected files in a message box, then deletes the
''' instance.
''' </summary>
Module MainModule

    Sub Main()

        Dim win
        win = CreateObject("BITHUMBNAIL.BiThumbnailCtrl.1")

        Dim retVal As Integer
        Dim index As Integer

        Dim nLeft As Integer = 1
        Dim nTop As Integer = 1
        Dim nEnablePopupMenus As Integer = 0
        ' The returned index names this thumbnail instance and must be passed to every later call,
        ' including DeleteThumbnail.
        index = win.InitThumbnail(0, nLeft, nTop, nEnablePopupMenus)

        win.SetCurrDirectory(index, IO.Directory.GetCurrentDirectory())

        win.SetSelectionMode(index, BiThumbnailLib.SelectionMode.Single_Selection)
        win.SetSelectionOptions(index, BiThumbnailLib.SelectionOptions.File_Only)
        win.SetSortBy(index, BiThumbnailLib.SortBy.Unsorted)
        win.SetWindowPosition(index, 10, 10)
        win.SetWindowSize(index, 500, 500)
        win.SetEnablePopupMenu(index, True)
        win.SetImageSize(index, 100, 100)
        win.SetCaptionText(index, "My Thumbnail Window")

        retVal = win.DisplayThumbnailDlg(index)

        ' Only a return of 1 leads to reading the selection; any other value goes straight to
        ' cleanup.
        If retVal = 1 Then
            Dim temp As String = "Selected image(s):" & vbCrLf
            Dim i
            Dim num
            num = win.GetNumOfSelectedItems(index)
            If (num = 0) Then
                MsgBox("There are no selected images.", MsgBoxStyle.Information)
            Else
                ' Items are read by zero-based position, so with num of 3 it reads items 0, 1 and
                ' 2.
                For i = 0 To num - 1
                    temp = temp + win.GetSelectedItem(index, i) + vbCrLf
                Next
                MsgBox(temp, MsgBoxStyle.Information)
            End If
        End If

        win.DeleteThumbnail(index)

        win = Nothing

    End Sub

End Module
