Imports System.IO

' The receive loop of Form1 against the transfer server stand-in.
Public Class ReceiveTests
    Inherits WithServer

    <Fact>
    Sub StartShowsTheQRCodeOfTheIdsThenNothingToReceive()
        Using form = Started()
            ' The status is already green, because Started waited until it read OK.
            Assert.Equal(Color.Green, form.LStatus.BackColor)
            Dim ids As String = form.appdata.deviceguid & form.appdata.secureguid
            ' The third field is the sum of the character codes of both ids run together; "ab"
            ' alone would give 97 + 98 = 195.
            Dim sum As Integer = ids.Sum(Function(c) AscW(c))
            Assert.Equal(form.appdata.deviceguid & "/" & form.appdata.secureguid & "/" & sum, Decode(form.PictureBox1.Image, 5, 5))
            Assert.True(WaitFor(Function() form.LStatus.Text = "nichts zu empfangen"))
            Assert.Equal(Color.Green, form.LStatus.BackColor)
        End Using
    End Sub

    <Fact>
    Sub UploadedFileArrivesInTheFolderByteForByte()
        Dim file(4000) As Byte
        For i As Integer = 0 To file.Length - 1
            file(i) = CByte((i * 7) Mod 256)
        Next
        Using form = Started()
            form.appdata.Pfad = Folder
            Dim ids As String() = Decode(form.PictureBox1.Image, 5, 5).Split("/"c)
            Upload(Url, file, "photo.jpg", ids(0), ids(1), 3)
            Dim target As String = Path.Combine(Folder, "photo.jpg")
            ' Both conditions must hold: the queue is empty, which means every part was deleted,
            ' and the file has been written.
            Assert.True(WaitFor(Function() Ask(Url & "download2.php?deviceguid=" & ids(0)) = "nothing" AndAlso IO.File.Exists(target)))
            Assert.Equal(file, IO.File.ReadAllBytes(target))
            ' GetFiles throws if Folder/temp is missing, so this also requires Form1 to have
            ' created that folder.
            Assert.Empty(Directory.GetFiles(Path.Combine(Folder, "temp")))
        End Using
    End Sub

    <Fact>
    Sub UploadedFileArrivesByteForByteUnderAUtf8CodePage()
        ' myoop as its own program, where Encoding.Default is UTF-8, as on a Windows set to UTF-8.
        StoreSettings(New myoop.CAppData With {.deviceguid = "device-1", .secureguid = "secret-1-secret-1", .Pfad = Folder}, Folder)
        ' A separate process is needed because the default encoding is fixed for each process; the
        ' working directory Folder is where the relative settings path resolves.
        Dim start As New ProcessStartInfo("mono", Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "myoop.exe")) With {.UseShellExecute = False, .WorkingDirectory = Folder}
        start.EnvironmentVariables("LC_ALL") = "C.UTF-8"
        start.EnvironmentVariables("MYOOP_SERVER") = Url
        Dim file As Byte() = {0, 128, 255, 195, 40, 13, 10, 26}
        Using program As Process = Process.Start(start)
            Try
                Upload(Url, file, "photo.jpg", "device-1", "secret-1-secret-1", 1)
                ' 60 seconds, because a freshly started process must first load and reach the
                ' server.
                Assert.True(WaitFor(Function() Ask(Url & "download2.php?deviceguid=device-1") = "nothing", 60))
                Assert.Equal(file, IO.File.ReadAllBytes(Path.Combine(Folder, "photo.jpg")))
            Finally
                ' Killed in Finally, so the program does not outlive a failing test.
                program.Kill()
            End Try
        End Using
    End Sub

    <Fact>
    Sub PartThatDoesNotDecryptIsRetriedAndStaysQueued()
        StoreSettings(New myoop.CAppData With {.deviceguid = "device-1", .secureguid = "secret-1-secret-1", .Pfad = Folder})
        Using form = Started(freshSettings:=False)
            Upload(Url, {1, 2, 3}, "photo.jpg", "device-1", "another-secret-2", 1)
            Assert.True(WaitFor(Function() form.LStatus.BackColor = Color.Red))
            Assert.Equal("Schritt 2 muss in 10 Sekunden wiederholt werden", form.LStatus.Text)
            Assert.NotEqual("nothing", Ask(Url & "download2.php?deviceguid=device-1"))
            Assert.False(IO.File.Exists(Path.Combine(Folder, "photo.jpg")))
        End Using
    End Sub
End Class
