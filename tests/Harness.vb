' Runs Form1 as the program does: its Load handler's loop runs while a timer performs the steps.
Module Harness
    ' A Form1 whose keys can be pressed as the keyboard does.
    Class KeyForm
        Inherits Form1
        Sub Press(key As Keys, down As Boolean)
            If down Then OnKeyDown(New KeyEventArgs(key)) Else OnKeyUp(New KeyEventArgs(key))
        End Sub
    End Class

    ' Shows the form and runs one step a tick, 300 ms apart (Nothing lets the time pass), then closes it.
    Sub Drive(form As Form1, ParamArray steps() As Action)
        Dim failure As Exception = Nothing
        Dim n As Integer = 0
        Dim ticker As New Timer With {.Interval = 300}
        AddHandler ticker.Tick,
            Sub()
                ticker.Stop()
                Try
                    If steps(n) IsNot Nothing Then steps(n)()
                    n += 1
                Catch ex As Exception
                    failure = ex
                    n = steps.Length
                End Try
                If n < steps.Length Then ticker.Start() Else form.Close()
            End Sub
        ticker.Start()
        Application.Run(form)
        ticker.Dispose()
        If failure IsNot Nothing Then Runtime.ExceptionServices.ExceptionDispatchInfo.Capture(failure).Throw()
    End Sub

    ' The next modal box that opens is handed to reply from inside its own loop; gives back its title.
    Function Answer(reply As Action(Of Form)) As Func(Of String)
        Dim title As String = Nothing
        Dim watcher As New Timer With {.Interval = 100}
        AddHandler watcher.Tick,
            Sub()
                For Each box As Form In Application.OpenForms
                    If box.Modal Then
                        watcher.Dispose()
                        title = box.Text
                        reply(box)
                        Exit For
                    End If
                Next
            End Sub
        watcher.Start()
        Return Function() title
    End Function

    Function Accept() As Func(Of String)
        Return Answer(Sub(box) box.AcceptButton.PerformClick())
    End Function

    ' File › Open ROM, with the dialog answered by a read-only file that holds the words given. The
    ' file is alone in its folder: Mono's dialog can deadlock when Open is clicked while it still
    ' makes thumbnails of the images beside the file. Root may write to a read-only file, so the
    ' file is also held open by a reader that shares it for reading alone.
    Sub OpenRom(form As Form1, ParamArray words() As Integer)
        Dim folder As IO.DirectoryInfo = IO.Directory.CreateDirectory(IO.Path.Combine(IO.Path.GetTempPath(), IO.Path.GetRandomFileName()))
        Dim path As String = IO.Path.Combine(folder.FullName, "rom.ch8")
        IO.File.WriteAllBytes(path, words.SelectMany(Function(w) {CByte(w >> 8), CByte(w And &HFF)}).ToArray())
        IO.File.SetAttributes(path, IO.FileAttributes.ReadOnly)
        form.OpenFileDialog1.FileName = path
        Accept()
        Using reader As New IO.FileStream(path, IO.FileMode.Open, IO.FileAccess.Read, IO.FileShare.Read)
            form.MenuItem2.PerformClick()
        End Using
    End Sub

    Sub RunSteps(form As Form1, count As Integer)
        For i As Integer = 1 To count
            form.ProcessInstruction2()
        Next
        form.UpdateV()
        form.DrawScreen()
    End Sub

    Function V(form As Form1, register As Integer) As Integer
        Dim box As Control = form.Controls("txtV" & Hex(register))
        Return CInt(box.Text)
    End Function

    ' True where the 64×32 screen's pixel is lit, read from the scaled picture.
    Function Lit(form As Form1, x As Integer, y As Integer) As Boolean
        Return CType(form.PictureBox1.BackgroundImage, Bitmap).GetPixel(x * 4 + 2, y * 4 + 2).R > 128
    End Function
End Module
