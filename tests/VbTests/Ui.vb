Imports System.Reflection

''' <summary>
''' Drives modal windows as a user would: a timer on the test's thread hands each step the newest
''' open form; a step returns True once it has done its part. Forms still open after the time
''' limit are closed so that a broken job fails instead of hanging.
''' </summary>
Public Module Ui
    Public Sub Drive(start As Action, ParamArray steps As Func(Of Form, Boolean)())
        Dim done As Integer = 0
        Dim began As DateTime = DateTime.Now
        Dim t As New Timer With {.Interval = 100}
        AddHandler t.Tick,
            Sub()
                Dim f As Form = TopForm()
                If done < steps.Length AndAlso f IsNot Nothing AndAlso steps(done)(f) Then
                    done += 1
                ElseIf (DateTime.Now - began).TotalSeconds > 30 AndAlso f IsNot Nothing Then
                    f.Close()
                End If
            End Sub
        t.Start()
        Try
            start()
        Finally
            t.Stop()
            t.Dispose()
        End Try
        Assert.Equal(steps.Length, done)
    End Sub

    ''' <summary>The newest visible form, message boxes included.</summary>
    Public Function TopForm() As Form
        For i As Integer = Application.OpenForms.Count - 1 To 0 Step -1
            If Application.OpenForms(i).Visible Then
                Return Application.OpenForms(i)
            End If
        Next
        Return Nothing
    End Function

    ''' <summary>The text of a message box, or Nothing for any other form.</summary>
    Public Function MessageText(f As Form) As String
        Dim field As FieldInfo = f.GetType().GetField("msgbox_text", BindingFlags.NonPublic Or BindingFlags.Instance)
        Return If(field Is Nothing, Nothing, CStr(field.GetValue(f)))
    End Function

    ''' <summary>A step that answers a message box whose text holds the given words.</summary>
    Public Function Answer(words As String, result As DialogResult) As Func(Of Form, Boolean)
        Return Function(f)
                   Dim text As String = MessageText(f)
                   If text Is Nothing Then Return False
                   Assert.Contains(words, text)
                   f.DialogResult = result
                   Return True
               End Function
    End Function

    ''' <summary>A step that clicks the button with that text on a form of type T.</summary>
    Public Function Click(Of T As Form)(buttonText As String, Optional prepare As Action(Of T) = Nothing) As Func(Of Form, Boolean)
        Return Function(f)
                   If Not TypeOf f Is T Then Return False
                   If prepare IsNot Nothing Then prepare(CType(f, T))
                   FindButton(f, buttonText).PerformClick()
                   Return True
               End Function
    End Function

    Public Function FindButton(parent As Control, text As String) As Button
        For Each c As Control In parent.Controls
            If TypeOf c Is Button AndAlso c.Text.Replace("&", "") = text Then Return CType(c, Button)
            Dim inner As Button = FindButton(c, text)
            If inner IsNot Nothing Then Return inner
        Next
        Return Nothing
    End Function

    Public Function FindControl(Of T As Control)(parent As Control) As T
        For Each c As Control In parent.Controls
            If TypeOf c Is T Then Return CType(c, T)
            Dim inner As T = FindControl(Of T)(c)
            If inner IsNot Nothing Then Return inner
        Next
        Return Nothing
    End Function

    ''' <summary>A step that answers a file dialog: the filter (counted from 1, 0 keeps it), the path, then Open or Save.</summary>
    Public Function ChooseFile(path As String, Optional filterIndex As Integer = 0) As Func(Of Form, Boolean)
        Return Function(f)
                   Dim owner As FieldInfo = f.GetType().GetField("owner", BindingFlags.NonPublic Or BindingFlags.Instance)
                   Dim dialog As FileDialog = If(owner Is Nothing, Nothing, TryCast(owner.GetValue(f), FileDialog))
                   If dialog Is Nothing Then Return False
                   If filterIndex > 0 Then Field(Of ComboBox)(dialog, "fileTypeComboBox").SelectedIndex = filterIndex - 1
                   Field(Of ComboBox)(dialog, "fileNameComboBox").Text = path
                   Field(Of Button)(dialog, "openSaveButton").PerformClick()
                   Return True
               End Function
    End Function

    Public Function Field(Of T)(owner As Object, name As String) As T
        Dim type As Type = owner.GetType()
        While type.GetField(name, BindingFlags.NonPublic Or BindingFlags.Instance) Is Nothing
            type = type.BaseType
        End While
        Return CType(type.GetField(name, BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(owner), T)
    End Function

    ''' <summary>A new folder under the temp folder holding the given test images.</summary>
    Public Function ImageFolder(ParamArray names As String()) As String
        Dim dir As String = Path.Combine(Path.GetTempPath(), "imgtest_" & Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(dir)
        For Each name As String In names
            Using bmp As New Bitmap(64, 48)
                Using g As Graphics = Graphics.FromImage(bmp)
                    g.Clear(Color.White)
                    g.FillEllipse(Brushes.Red, 8, 8, 40, 30)
                End Using
                Dim format As Imaging.ImageFormat = If(name.EndsWith(".png"), Imaging.ImageFormat.Png, Imaging.ImageFormat.Bmp)
                bmp.Save(Path.Combine(dir, name), format)
            End Using
        Next
        Return dir
    End Function
End Module
