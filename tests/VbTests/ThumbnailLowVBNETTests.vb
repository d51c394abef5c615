Imports System.Reflection
Imports ThumbnailLowVBNET

''' <summary>004: Browse in Form1, through its own handlers and the modal folder dialog.</summary>
Public Class ThumbnailLowVBNETTests
    ''' <summary>
    ''' A step that picks the folder in Mono's folder dialog (its tree selects only folders under the
    ''' home folder, so the path goes to the dialog it belongs to) and presses the button.
    ''' </summary>
    Private Shared Function Pick(dir As String, button As String) As Func(Of Form, Boolean)
        Return Function(f)
                   Dim tree As TreeView = FindControl(Of TreeView)(f)
                   If tree Is Nothing Then Return False
                   Dim owner As FieldInfo = tree.GetType().GetField("parentDialog", BindingFlags.NonPublic Or BindingFlags.Instance)
                   CType(owner.GetValue(tree), FolderBrowserDialog).SelectedPath = dir
                   FindButton(f, button).PerformClick()
                   Return True
               End Function
    End Function

    ''' <summary>The colour at the centre of thumbnail cell i, read from the screen.</summary>
    Private Shared Function Cell(form As Form1, i As Integer) As Color
        Application.DoEvents()
        Dim p As Point = form.GroupBox1.PointToScreen(New Point(20 + 100 * (i Mod 5) + 45, 35 + 100 * (i \ 5) + 45))
        Using shot As New Bitmap(1, 1)
            Using g As Graphics = Graphics.FromImage(shot)
                g.CopyFromScreen(p, Point.Empty, shot.Size)
            End Using
            Return shot.GetPixel(0, 0)
        End Using
    End Function

    <Fact>
    Public Sub BrowseDrawsUpToTenThumbnailsCancelKeepsThemOkCloses()
        Dim three As String = ImageFolder("a.png", "b.bmp", "c.png")
        File.WriteAllText(Path.Combine(three, "notes.txt"), "not an image")
        Dim twelve As String = ImageFolder("01.png", "02.png", "03.png", "04.png", "05.png", "06.png", "07.png", "08.png", "09.png", "10.png", "11.png", "12.png")
        Dim form As New Form1()
        form.Show()
        Try
            Drive(AddressOf form.Button1.PerformClick, Pick(three, "OK"))
            Assert.Equal("Image(s) in the '" & three & "' directory", form.GroupBox1.Text)
            Assert.Equal(Color.Red.ToArgb(), Cell(form, 2).ToArgb())
            Assert.NotEqual(Color.Red.ToArgb(), Cell(form, 3).ToArgb())

            Drive(AddressOf form.Button1.PerformClick, Pick(twelve, "OK"))
            Assert.Equal("The first 10 images in the '" & twelve & "' directory", form.GroupBox1.Text)
            Assert.Equal(Color.Red.ToArgb(), Cell(form, 9).ToArgb())
            ' Each repaint's GDI bitmaps (libgdiplus images here, 25 KB apiece) are released: 200 repaints would hold 50 MB.
            Dim before As Long = Diagnostics.Process.GetCurrentProcess().WorkingSet64
            For i As Integer = 1 To 200
                form.GroupBox1.Refresh()
            Next
            Assert.InRange(Diagnostics.Process.GetCurrentProcess().WorkingSet64 - before, Long.MinValue, 20000000L)

            Drive(AddressOf form.Button1.PerformClick, Pick(three, "Cancel"))
            form.Refresh()
            Assert.Equal("The first 10 images in the '" & twelve & "' directory", form.GroupBox1.Text)
            Assert.Equal(Color.Red.ToArgb(), Cell(form, 9).ToArgb())

            form.Button2.PerformClick()
            Assert.True(form.IsDisposed)
        Finally
            form.Dispose()
        End Try
    End Sub
End Class
