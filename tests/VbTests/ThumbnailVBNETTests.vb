Imports System.Reflection

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>001: the thumbnail dialog of the current directory, through MainModule.Main.</summary>
Public Class ThumbnailVBNETTests
    Private Shared Sub RunMain()
        ' Main is found in the loaded ThumbnailVBNET assembly whether it is public or not.
        Dim main As MethodInfo = Assembly.Load("ThumbnailVBNET").GetType("ThumbnailVBNET.MainModule").GetMethod("Main", BindingFlags.Static Or BindingFlags.Public Or BindingFlags.NonPublic)
        ' Nothing is passed as the target because Main is static; the call returns only when the
        ' program's windows are closed.
        main.Invoke(Nothing, Nothing)
    End Sub

    Private Shared Function Choose(first As Boolean, button As String) As Func(Of Form, Boolean)
        Return Function(f)
                   Dim list As ListView = FindControl(Of ListView)(f)
                   ' Returning False lets Drive try again on a later tick until the form with the
                   ' list shows.
                   If list Is Nothing Then Return False
                   Assert.Equal("My Thumbnail Window", f.Text)
                   ' Only the two images are listed; notes.dat is left out.
                   Assert.Equal(2, list.Items.Count)
                   Assert.False(list.MultiSelect)
                   ' With first False nothing is selected, which is the no-selection case.
                   If first Then list.Items(0).Selected = True
                   FindButton(f, button).PerformClick()
                   Return True
               End Function
    End Function

    <Fact>
    Public Sub OkWithASelectionListsItsPathOkWithNoneSaysSoCancelSaysNothing()
        ' The current directory is saved here and restored in Finally, because Main lists the
        ' current directory.
        Dim old As String = Directory.GetCurrentDirectory()
        Dim dir As String = ImageFolder("one.png", "two.bmp")
        File.WriteAllText(Path.Combine(dir, "notes.dat"), "not an image")
        Try
            Directory.SetCurrentDirectory(dir)
            Dim chosen As String = Nothing
            Drive(AddressOf RunMain, Choose(True, "OK"),
                  Function(f)
                      chosen = MessageText(f)
                      ' Returning False makes Drive wait until a message box appears.
                      If chosen Is Nothing Then Return False
                      f.Close()
                      Return True
                  End Function)
            Assert.StartsWith("Selected image(s):", chosen)
            ' Either image path is accepted in the message.
            Assert.True(chosen.Contains(Path.Combine(dir, "one.png")) Or chosen.Contains(Path.Combine(dir, "two.bmp")))

            Drive(AddressOf RunMain, Choose(False, "OK"), Answer("There are no selected images.", DialogResult.OK))
            Drive(AddressOf RunMain, Choose(True, "Cancel"))
            ' After Cancel no visible form is left.
            Assert.Null(TopForm())
        Finally
            Directory.SetCurrentDirectory(old)
        End Try
    End Sub
End Class
