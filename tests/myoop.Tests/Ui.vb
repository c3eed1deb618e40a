Imports System.IO

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

' Runs Form1 as the program does, under Xvfb, and waits for what it shows.
Module Ui
    ' Where Form1 keeps its settings under MONO_IOMAP=all, relative to the working directory.
    Public ReadOnly SettingsFile As String = "C:/Documents and Settings/All Users/Documents/mYoop/data"

    Function StartForm1(server As String, Optional freshSettings As Boolean = True) As myoop.Form1
        Directory.CreateDirectory(Path.GetDirectoryName(SettingsFile))
        If freshSettings Then File.Delete(SettingsFile)
        Environment.SetEnvironmentVariable("MYOOP_SERVER", server)
        Dim form As New myoop.Form1
        form.Show()
        Return form
    End Function

    ' Writes data as Form1's data file, below folder when one is given.
    Sub StoreSettings(data As Object, Optional folder As String = "")
        Dim file As String = Path.Combine(folder, SettingsFile)
        Directory.CreateDirectory(Path.GetDirectoryName(file))
        Using stream As New FileStream(file, FileMode.Create)
            Call New Runtime.Serialization.Formatters.Binary.BinaryFormatter().Serialize(stream, data)
        End Using
    End Sub

    ' Starts the transfer server stand-in on a free port of 127.0.0.1; returns its URL.
    Function StartServer(ByRef server As Stubs.TransferServer) As String
        Dim probe As New Net.Sockets.TcpListener(Net.IPAddress.Loopback, 0)
        probe.Start()
        Dim port As Integer = CType(probe.LocalEndpoint, Net.IPEndPoint).Port
        probe.Stop()
        server = New Stubs.TransferServer(port)
        server.Start()
        Return "http://127.0.0.1:" & port & "/"
    End Function

    ' Uploads a file to the stand-in as the smartphone app would.
    Sub Upload(server As String, file As Byte(), name As String, deviceguid As String, secureguid As String, parts As Integer)
        Using client As New Net.WebClient()
            client.UploadData(server & "upload.php?name=" & name & "&deviceguid=" & deviceguid & "&secureguid=" & secureguid & "&parts=" & parts, file)
        End Using
    End Sub

    Function Ask(url As String) As String
        Using client As New Net.WebClient()
            Return client.DownloadString(url)
        End Using
    End Function

    ' Pumps the form's messages until the condition holds; False after the time-out.
    Function WaitFor(condition As Func(Of Boolean), Optional seconds As Integer = 20) As Boolean
        Dim until As Date = Now.AddSeconds(seconds)
        Do Until condition()
            If Now > until Then Return False
            Application.DoEvents()
            Threading.Thread.Sleep(20)
        Loop
        Return True
    End Function

    ' Answers the next dialog that opens over main by clicking its button with that text, from a
    ' timer that the dialog's own message loop runs. The list gets the dialog answered.
    Function AnswerDialog(main As Form, buttonText As String) As List(Of Form)
        Dim answered As New List(Of Form)
        Dim timer As New Timer With {.Interval = 100}
        AddHandler timer.Tick,
            Sub()
                For Each dialog As Form In Application.OpenForms
                    Dim button As Button = FindButton(dialog, buttonText)
                    If dialog IsNot main AndAlso dialog.Visible AndAlso button IsNot Nothing Then
                        timer.Stop()
                        answered.Add(dialog)
                        button.PerformClick()
                        Return
                    End If
                Next
            End Sub
        timer.Start()
        Return answered
    End Function

    Private Function FindButton(parent As Control, text As String) As Button
        For Each child As Control In parent.Controls
            If TypeOf child Is Button AndAlso child.Text = text Then Return CType(child, Button)
            Dim inner As Button = FindButton(child, text)
            If inner IsNot Nothing Then Return inner
        Next
        Return Nothing
    End Function

    ' Reads a QR code of tileSize pixels a module inside a border of that many modules: ZXing's
    ' decoder on the modules' centres (ZXing's finder misses some valid codes, its own among them).
    Function Decode(image As Image, tileSize As Integer, border As Integer) As String
        Dim bitmap As Bitmap = CType(image, Bitmap)
        Dim modules As Integer = bitmap.Width \ tileSize - 2 * border
        Dim matrix As New ZXing.Common.BitMatrix(modules)
        For x As Integer = 0 To modules - 1
            For y As Integer = 0 To modules - 1
                matrix(x, y) = bitmap.GetPixel((border + x) * tileSize + tileSize \ 2, (border + y) * tileSize + tileSize \ 2).GetBrightness() < 0.5
            Next
        Next
        Return New ZXing.QrCode.Internal.Decoder().decode(matrix, Nothing).Text
    End Function
End Module

' A transfer server stand-in and an empty folder for each test, both gone after it.
Public MustInherit Class WithServer
    Implements IDisposable

    Protected ReadOnly Server As Stubs.TransferServer
    Protected ReadOnly Url As String = StartServer(Server)
    Protected ReadOnly Folder As String = Directory.CreateDirectory(Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString())).FullName

    Public Sub Dispose() Implements IDisposable.Dispose
        Server.Stop()
        Directory.Delete(Folder, True)
    End Sub

    ' Form1 once the stand-in has answered, its receive loop stepping every 100 ms.
    Protected Function Started(Optional freshSettings As Boolean = True) As myoop.Form1
        Dim form = StartForm1(Url, freshSettings)
        Assert.True(WaitFor(Function() form.LStatus.Text = "OK"))
        form.Timer1.Interval = 100
        Return form
    End Function
End Class
