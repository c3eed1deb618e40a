' STAND-IN, not the real thing: a small transfer server for myoop, written from Form1's calls
' (getdbserver, GetDownloadlink, downloadfile, deletefile), with the smartphone app's upload
' beside it. It keeps its queue in memory and listens on 127.0.0.1 at the port given:
'   mono TransferServer.exe PORT
Imports System.IO
Imports System.Net
Imports System.Net.Sockets
Imports System.Security.Cryptography
Imports System.Text
Imports System.Threading
Imports System.Web

Public Class TransferServer

    Private Class Part
        Public Tmpdlink As String
        Public Medianame As String
        Public Number As Integer
        Public Total As Integer
        Public Deleteguid As String
        Public Typ As String
        Public Bytes As Byte()
    End Class

    Private ReadOnly Listener As TcpListener
    Private ReadOnly BaseUrl As String
    ' The queued parts of each device id, oldest first.
    Private ReadOnly Queues As New Dictionary(Of String, List(Of Part))

    Public Sub New(port As Integer)
        Listener = New TcpListener(IPAddress.Loopback, port)
        BaseUrl = "http://127.0.0.1:" & port & "/"
    End Sub

    Public Shared Sub Main(args As String())
        Dim server As New TransferServer(CInt(args(0)))
        server.Start()
        Console.WriteLine("Transfer server stand-in on " & server.BaseUrl)
        Thread.Sleep(Timeout.Infinite)
    End Sub

    Public Sub Start()
        Listener.Start()
        Dim loopThread As New Thread(AddressOf Serve) With {.IsBackground = True}
        loopThread.Start()
    End Sub

    Public Sub [Stop]()
        Listener.Stop()
    End Sub

    ' One request a connection, HTTP/1.1 as far as Form1 and the upload use it. A POST without
    ' Content-Length, as Form1's checkme.php, has no body.
    Private Sub Serve()
        While True
            Dim client As TcpClient
            Try
                client = Listener.AcceptTcpClient()
            Catch ex As SocketException
                Exit While
            End Try
            Using client
                Dim stream As NetworkStream = client.GetStream()
                Dim head As New StringBuilder()
                Do Until head.ToString().EndsWith(vbCrLf & vbCrLf)
                    Dim b As Integer = stream.ReadByte()
                    If b < 0 Then Exit Do
                    head.Append(ChrW(b))
                Loop
                Dim lines As String() = head.ToString().Split({vbCrLf}, StringSplitOptions.RemoveEmptyEntries)
                If lines.Length = 0 Then Continue While
                Dim length As Integer = 0
                For Each line In lines
                    If line.StartsWith("Content-Length:", StringComparison.OrdinalIgnoreCase) Then length = CInt(line.Substring(15).Trim())
                Next
                Dim body As Byte() = New BinaryReader(stream).ReadBytes(length)
                Dim status As String = "200 OK"
                Dim answerBytes As Byte()
                Try
                    Dim requestLine As String() = lines(0).Split(" "c)
                    answerBytes = Answer(requestLine(0), requestLine(1), body, status)
                Catch ex As Exception
                    status = "400 Bad Request"
                    answerBytes = Text(ex.Message)
                End Try
                Dim header As Byte() = Encoding.ASCII.GetBytes("HTTP/1.1 " & status & vbCrLf & "Content-Length: " & answerBytes.Length & vbCrLf & "Connection: close" & vbCrLf & vbCrLf)
                stream.Write(header, 0, header.Length)
                stream.Write(answerBytes, 0, answerBytes.Length)
            End Using
        End While
    End Sub

    Private Function Answer(method As String, target As String, body As Byte(), ByRef status As String) As Byte()
        Dim pathAndQuery As String() = target.Split({"?"c}, 2)
        Dim name As String = Uri.UnescapeDataString(pathAndQuery(0).TrimStart("/"c))
        Dim query = HttpUtility.ParseQueryString(If(pathAndQuery.Length > 1, pathAndQuery(1), ""))
        SyncLock Queues
            If name = "checkme.php" AndAlso method = "POST" Then Return Text("1")
            If name = "download2.php" Then
                Dim queue = QueueOf(query("deviceguid"))
                If queue.Count = 0 Then Return Text("nothing")
                Dim p As Part = queue(0)
                Return Text(String.Join("@", p.Tmpdlink, p.Medianame, p.Number, p.Total, p.Deleteguid, BaseUrl, p.Typ))
            End If
            If name.StartsWith("uploadspart/") Then
                For Each queue In Queues
                    For Each p In queue.Value
                        If name = "uploadspart/" & queue.Key & p.Tmpdlink & p.Medianame & p.Number Then Return p.Bytes
                    Next
                Next
            End If
            If name = "deleteme2.php" Then
                Dim removed As Integer = QueueOf(query("deviceguid")).RemoveAll(Function(p) p.Deleteguid = query("deleteguid"))
                Return Text(If(removed > 0, "ok", "nok"))
            End If
            If name = "upload.php" AndAlso method = "POST" Then
                Upload(body, query("name"), query("deviceguid"), query("secureguid"), CInt(query("parts")))
                Return Text("ok")
            End If
        End SyncLock
        status = "404 Not Found"
        Return Text("not found")
    End Function

    ' What the smartphone app does: splits the file into parts, encrypts each with the secret id
    ' as Form1.Decrypt2 expects it, and queues them in order.
    Private Sub Upload(file As Byte(), medianame As String, deviceguid As String, secureguid As String, parts As Integer)
        Dim size As Integer = (file.Length + parts - 1) \ parts
        Dim tmpdlink As String = Guid.NewGuid().ToString("N")
        For number As Integer = 1 To parts
            Dim start As Integer = Math.Min(file.Length, (number - 1) * size)
            Dim plain(Math.Min(size, file.Length - start) - 1) As Byte
            Array.Copy(file, start, plain, 0, plain.Length)
            QueueOf(deviceguid).Add(New Part With {
                .Tmpdlink = tmpdlink, .Medianame = medianame, .Number = number, .Total = parts,
                .Deleteguid = Guid.NewGuid().ToString("N"), .Typ = Path.GetExtension(medianame).TrimStart("."c),
                .Bytes = Encrypt(plain, secureguid.Substring(0, 16))})
        Next
    End Sub

    Private Shared Function Encrypt(plain As Byte(), pass As String) As Byte()
        Using aes As New RijndaelManaged With {.Padding = PaddingMode.PKCS7, .Mode = CipherMode.ECB, .KeySize = 128, .BlockSize = 128, .Key = Encoding.ASCII.GetBytes(pass)}
            Using encryptor = aes.CreateEncryptor()
                Return encryptor.TransformFinalBlock(plain, 0, plain.Length)
            End Using
        End Using
    End Function

    Private Function QueueOf(deviceguid As String) As List(Of Part)
        If Not Queues.ContainsKey(deviceguid) Then Queues(deviceguid) = New List(Of Part)
        Return Queues(deviceguid)
    End Function

    Private Shared Function Text(answer As String) As Byte()
        Return Encoding.UTF8.GetBytes(answer)
    End Function
End Class
