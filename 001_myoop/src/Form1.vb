Imports System.Net
Imports System.Text
Imports System.IO
Imports QRCode
Imports System.Security.Cryptography
Imports System.Runtime.Serialization.Formatters.Binary
''' <summary>
''' Drives a polling cycle that picks a responsive server, shows a QR code carrying this device's
''' identifiers, then repeatedly asks for the next encrypted part, downloads it, decrypts it,
''' appends it to a media file and asks the server to delete it.
''' </summary>
Public Class Form1

    ''' <summary>
    ''' Persisted state: identifiers, target folder Pfad and SprachID. It is loaded on the first
    ''' successful server tick and written on Disposed and after a new QR code is made.
    ''' </summary>
    Public appdata As New CAppData
    ''' <summary>
    ''' Candidate base URLs tried in list order; each must end with a slash because script names
    ''' such as checkme.php are appended directly.
    ''' </summary>
    Public orgaserver As List(Of String)
    ''' <summary>
    ''' The first candidate that answered "1". While unset it is Nothing, which VB's = treats as
    ''' equal to "", so the empty check in TimerGetDBServer_Tick also covers the first failed
    ''' lookup.
    ''' </summary>
    Public dbserver As String
    ''' <summary>
    ''' dlink, deleteguid, total, part, medianame and url are all filled from one GetDownloadlink
    ''' reply and read by the later download and delete steps.
    ''' </summary>
    Dim dlink As String
    Dim deleteguid As String
    Dim total As Integer
    Dim part As Integer
    Dim medianame As String
    Dim url As String
    Dim TimerGetDBServer As Timer
    ''' <summary>
    ''' Step selector for Timer1_Tick: 1 asks for a link, 2 downloads, 3 deletes on the server; 4
    ''' also leads to GetDownloadlink.
    ''' </summary>
    Dim DownloadProcessStatus As Integer

    ''' <summary>
    ''' Flat list read in triples: a key, then texts for SprachID 1 and 2. The key itself serves as
    ''' the SprachID 0 text, because lookups read index key+SprachID.
    ''' </summary>
    Dim Sprachtexte As List(Of String)

    ''' <summary>
    ''' Builds an 8-4-4-4-12 string of uppercase hex digits, 36 characters with hyphens, drawing one
    ''' random byte per digit. Because 256 is a multiple of 16, each digit is equally likely.
    ''' Example: byte 171 gives 171 mod 16 = 11, and 11 + &amp;H37 = 66 = "B"; byte 7 gives 7 +
    ''' &amp;H30 = "7".
    ''' </summary>
    Private Function GUID() As String
        Dim guidsections As New List(Of Integer) From {
                8,
                4,
                4,
                4,
                12
                }
        Dim rng As RandomNumberGenerator = RandomNumberGenerator.Create()
        Dim rndbyte(0) As Byte
        GUID = ""
        For Each section As Integer In guidsections
            ' A hyphen goes before every section except the first.
            If GUID.Length > 0 Then GUID &= "-"
            For i = 1 To section
                rng.GetBytes(rndbyte)
                Dim c As Integer = rndbyte(0) Mod 16
                If c < 10 Then
                    c = c + &H30
                Else
                    c = c + &H37
                End If
                GUID &= Chr(c)
            Next i
        Next section
        rng.Dispose()
    End Function

    ''' <summary>
    ''' The timer is stopped first so it cannot fire again while the blocking lookup runs; it is
    ''' restarted only on the retry path.
    ''' </summary>
    Private Sub TimerGetDBServer_Tick(sender As Object, e As EventArgs)
        TimerGetDBServer.Enabled = False
        getdbserver()
        If dbserver = "" Then
            LStatus.Text = GetSprachtext("Kein Server verfügbar. Nächster Version wird in 10 Sekunden gestartet")
            LStatus.BackColor = Color.Red
            ' No server answered: retry the whole lookup after 10000 ms instead of continuing
            ' without dbserver.
            TimerGetDBServer.Interval = 10000
            TimerGetDBServer.Enabled = True
            Exit Sub
        End If
        LStatus.Text = "OK"
        LStatus.BackColor = Color.Green

        ' Any failure in opening or deserializing, such as a missing file on first start, goes to
        ' the Catch. The Catch keeps the current appdata instance and gives it fresh identifiers
        ' and the default folder.
        Dim formatter As New BinaryFormatter With {.Binder = New CAppDataBinder}
        Try
            Using stream As New FileStream("C:\Documents and Settings\All Users\Documents\mYoop\data", FileMode.Open)
                appdata = formatter.Deserialize(stream)
            End Using
        Catch ex As Exception
            appdata.deviceguid = GUID()
            appdata.secureguid = GUID()
            appdata.lasttime = 0
            appdata.Pfad = "H:\Daten\Bilder\Huawei P30Pro"
        End Try
        If appdata.Pfad = "" Then appdata.Pfad = "H:\Daten\Bilder\Huawei P30Pro"
        ' GUID emits uppercase, so both loaded and new identifiers are lower-cased here. The QR
        ' payload, checksum and request URLs then all use one case, and the checksum depends on
        ' it: "A" counts 65, "a" counts 97.
        appdata.deviceguid = appdata.deviceguid.ToLower
        appdata.secureguid = appdata.secureguid.ToLower
        ' Relies on Sprachtexte, which Form1_Load fills before it enables this timer.
        Call ChangeSprache(appdata.SprachID)
        TB_Path.Text = appdata.Pfad
        ' The QR payload is deviceguid/secureguid/checksum, so a scanner can check both
        ' identifiers against the sum.
        Dim qrcdata As New QRCode_encode(appdata.deviceguid & "/" & appdata.secureguid & "/" & GenerateCheckSum, QRCode_encode.QRCodeErrorCorrectionLevel.H, 5, 5, QRCode_encode.QRCodeForce.ForceOwnSettings, QRCode_encode.QRCodeVersion.Version10, QRCode_encode.QRCodeMask.Mask0)
        PictureBox1.Image = qrcdata.Generate()
        ' Hands control to Timer1's state machine, beginning with the link request.
        DownloadProcessStatus = 1
        Timer1.Interval = 5000
        Timer1.Enabled = True
    End Sub

    ''' <summary>
    ''' Sums the character codes of both identifiers and returns the sum as a decimal string.
    ''' Example: identifiers "ab" and "1" give 97+98+49 = 244, returned as "244".
    ''' </summary>
    Private Function GenerateCheckSum() As String
        Dim checksum As Long = 0
        For index = 0 To appdata.deviceguid.Length - 1
            checksum += Asc(appdata.deviceguid(index))
        Next
        For index = 0 To appdata.secureguid.Length - 1
            checksum += Asc(appdata.secureguid(index))
        Next
        GenerateCheckSum = checksum
    End Function

    Private Sub Form1_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Sprachtexte = New List(Of String)
        ' Splits the resource into rows at CR, then each row at ";", all appended to one list. The
        ' Step 3 lookups stay aligned only if every row has exactly three fields.
        Dim returnArray As String() = System.Text.Encoding.UTF8.GetString(My.Resources.sprachtexte).Split(Chr(13))
        For index = 0 To returnArray.Length - 1
            Sprachtexte.AddRange(returnArray(index).Split(";"))
        Next
        For index = 0 To Sprachtexte.Count - 1
            ' With CRLF line endings, each row after the first starts with LF. Example: "a;b;c"
            ' CRLF "d;e;f" yields "\nd", which becomes "d" here.
            Sprachtexte(index) = Sprachtexte(index).Replace(Chr(10), "")
        Next
        LStatus.Text = GetSprachtext("verbinden")
        LStatus.BackColor = Color.Yellow
        orgaserver = New List(Of String)
        orgaserver.Add("https://node1.example/transfer/")
        orgaserver.Add("https://node2.example/")
        orgaserver.Add("https://node3.example/transfer/")
        orgaserver.Add("https://node4.example/transfer/")
        ' A non-empty MYOOP_SERVER replaces the whole candidate list. It needs the same trailing
        ' slash.
        If Environment.GetEnvironmentVariable("MYOOP_SERVER") <> "" Then orgaserver = New List(Of String) From {Environment.GetEnvironmentVariable("MYOOP_SERVER")}
        TimerGetDBServer = New Timer
        ' A short delay lets the form show before the blocking server lookup starts.
        TimerGetDBServer.Interval = 100
        AddHandler TimerGetDBServer.Tick, AddressOf TimerGetDBServer_Tick
        TimerGetDBServer.Enabled = True
    End Sub

    ''' <summary>
    ''' Posts to each candidate's checkme.php in order and stops at the first whose whole body is
    ''' "1". An exception resets dbserver to empty and moves on to the next candidate; any other
    ''' reply leaves dbserver unchanged.
    ''' </summary>
    Sub getdbserver()
        ' Sets TLS 1.2 for the whole process, not just this request.
        ServicePointManager.SecurityProtocol = SecurityProtocolType.Tls12
        For index = 0 To orgaserver.Count - 1
            Try
                Dim request As HttpWebRequest = WebRequest.Create(orgaserver(index) & "checkme.php")
                ' Each candidate may block the calling UI thread for up to 120000 ms.
                request.Timeout = 120000
                request.Method = "POST"
                Dim datastream As Stream = request.GetResponse().GetResponseStream()
                Dim reader As New StreamReader(datastream)
                Dim responseFromServer As String = reader.ReadToEnd
                reader.Close()
                datastream.Close()
                If responseFromServer = "1" Then
                    dbserver = orgaserver(index)
                    Exit For
                End If
            Catch ex As Exception
                dbserver = ""
            End Try
        Next

    End Sub

    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click
        If FolderBrowserDialog1.ShowDialog() <> DialogResult.OK Then Exit Sub
        ' Only stored in memory here; it is persisted when the form is disposed.
        appdata.Pfad = FolderBrowserDialog1.SelectedPath
        TB_Path.Text = appdata.Pfad
    End Sub

    Private Sub Form1_Disposed(sender As Object, e As EventArgs) Handles MyBase.Disposed
        Dim formatter As New BinaryFormatter
        ' CreateDirectory does not fail if the folder already exists.
        My.Computer.FileSystem.CreateDirectory("C:\Documents and Settings\All Users\Documents\mYoop")
        Dim stream As New FileStream("C:\Documents and Settings\All Users\Documents\mYoop\data", FileMode.OpenOrCreate)
        formatter.Serialize(stream, appdata)
        stream.Close()
    End Sub

    ''' <summary>
    ''' Asks download2.php for this device's next part. "nok" and "nothing" keep step 1. Any other
    ''' reply is read as "@"-separated fields: link fragment, media name, part, total, delete id,
    ''' base url, type. Fewer than seven fields or a non-numeric part throws into the Catch. Every
    ''' path re-enables Timer1.
    ''' </summary>
    Private Sub GetDownloadlink()
        Try
            Dim request As HttpWebRequest = WebRequest.Create(dbserver & "download2.php?deviceguid=" & appdata.deviceguid)
            request.Method = "GET"
            request.Timeout = 120000
            Dim response As HttpWebResponse = CType(request.GetResponse(), HttpWebResponse)
            Dim datastream As Stream = response.GetResponseStream()
            Dim reader As New StreamReader(datastream)
            Dim responseFromServer As String = reader.ReadToEnd
            reader.Close()
            datastream.Close()
            response.Dispose()
            datastream.Dispose()
            reader.Dispose()
            If responseFromServer = "nok" Then
                LStatus.Text = GetSprachtext("Schritt 1 muss in 10 Sekunden wiederholt werden")
                LStatus.BackColor = Color.Red
                Timer1.Enabled = True
                Exit Sub
            End If
            If responseFromServer = "nothing" Then
                LStatus.Text = GetSprachtext("nichts zu empfangen")
                LStatus.BackColor = Color.Green
                Timer1.Enabled = True
                Exit Sub
            End If
            Dim tmparray() As String = responseFromServer.Split("@")
            Dim tmpdlink As String = tmparray(0)
            medianame = tmparray(1)
            ' The media name becomes an output file name under Pfad. Names with path separators or
            ' other invalid file-name characters, as well as "." and "..", are rejected.
            If Not IsPlainFileName(medianame) Then Throw New InvalidDataException()
            part = CInt(tmparray(2))
            total = CInt(tmparray(3))
            deleteguid = tmparray(4)
            url = tmparray(5)
            Dim typ = tmparray(6)
            dlink = appdata.deviceguid
            dlink &= tmpdlink
            dlink &= medianame & part
            dlink = url & "uploadspart/" & dlink
            DownloadProcessStatus = 2
            LStatus.Text = "OK"
            LStatus.BackColor = Color.Green
            Timer1.Enabled = True
        Catch ex As Exception
            LStatus.Text = GetSprachtext("Schritt 1 muss in 10 Sekunden wiederholt werden")
            LStatus.BackColor = Color.Red
            Timer1.Enabled = True
        End Try
    End Sub

    ''' <summary>
    ''' GetInvalidFileNameChars includes both slash characters, so a name that passes has no
    ''' directory part.
    ''' </summary>
    Private Shared Function IsPlainFileName(name As String) As Boolean
        Return Not String.IsNullOrEmpty(name) AndAlso name.IndexOfAny(Path.GetInvalidFileNameChars()) < 0 AndAlso name <> "." AndAlso name <> ".."
    End Function

    ''' <summary>
    ''' Rijndael with 128-bit blocks and key is AES-128. The key is the ASCII bytes of pass, so pass
    ''' must be exactly 16 ASCII characters or setting Key throws. Input with a wrong key or bad
    ''' padding throws, and callers turn that into a retry.
    ''' </summary>
    Shared Function Decrypt2(input As Byte(), pass As String) As Byte()

        ' create the object for the RjndaelManaged class
        Dim rijndael As New RijndaelManaged With {
           .Padding = PaddingMode.PKCS7,
           .Mode = CipherMode.ECB,
           .KeySize = 128,
           .BlockSize = 128,
           .Key = ASCIIEncoding.ASCII.GetBytes(pass)
         }


        ' here we declared an another object decryptor 
        Dim decryptor As ICryptoTransform = rijndael.CreateDecryptor()

        ' the result of decryption is stored inside the byte array 
        Dim decryptBytes As Byte() = decryptor.TransformFinalBlock(input, 0, input.Length)

        decryptor.Dispose()
        rijndael.Dispose()
        Return decryptBytes
    End Function

    ''' <summary>
    ''' filename is medianame followed by the part number, such as "clip.mp42". The part is
    ''' downloaded into Pfad\temp, decrypted, appended to Pfad\medianame and the temp file is
    ''' removed. Appending means parts must arrive in order to rebuild the file. On failure the
    ''' status stays 2, so the next tick retries the same part.
    ''' </summary>
    Public Sub downloadfile(filename As String)
        Try
            Using myWebClient As New WebClient
                myWebClient.Proxy = New WebProxy()
                ServicePointManager.SecurityProtocol = SecurityProtocolType.Tls12
                If Not IsPlainFileName(filename) OrElse Not IsPlainFileName(medianame) Then Throw New InvalidDataException()
                ' Windows accepts "/" and "\" alike, so the mixed separators here and below name
                ' the same temp folder.
                If Directory.Exists(appdata.Pfad & "/temp/") = False Then Directory.CreateDirectory(appdata.Pfad & "/temp/")
                myWebClient.DownloadFile(dlink, appdata.Pfad & "\temp\" & filename)
            End Using
            ' WriteAllBytes with True appends. The key is the first 16 characters of secureguid,
            ' which for a GUID-made value includes the first hyphen, for example
            ' "1a2b3c4d-5e6f-7a".
            My.Computer.FileSystem.WriteAllBytes(appdata.Pfad & "\" & medianame, Decrypt2(System.IO.File.ReadAllBytes(appdata.Pfad & "/temp/" & filename), appdata.secureguid.Substring(0, 16)), True)
            System.IO.File.Delete(appdata.Pfad & "/temp/" & filename)
            DownloadProcessStatus = 3
            LStatus.Text = "OK"
            LStatus.BackColor = Color.Green
            Timer1.Enabled = True
        Catch ex As Exception
            LStatus.Text = GetSprachtext("Schritt 2 muss in 10 Sekunden wiederholt werden")
            LStatus.BackColor = Color.Red
            Timer1.Enabled = True
        End Try
    End Sub

    ''' <summary>
    ''' Runs GetResponse on a task, then reads up to 65536 bytes per call until a read returns 0.
    ''' Loop While converts that 0 to False. The bar's maximum is ContentLength. Only the byte count
    ''' is returned; buffer contents are overwritten on each read. The awaits resume on the UI
    ''' context, so Label1 and p can be updated.
    ''' </summary>
    Private Async Function DownloadWithProgress(url As String, p As ProgressBar) As Task(Of Integer)
        Dim total_read As Integer
        Dim webrequester As HttpWebRequest
        webrequester = CType(WebRequest.Create(url), HttpWebRequest)
        Dim resp As WebResponse = Await New TaskFactory(Of WebResponse)().StartNew(AddressOf webrequester.GetResponse)
        p.Value = 0
        p.Maximum = CInt(resp.ContentLength)
        Dim [stream] As Stream = resp.GetResponseStream()
        Dim bufferSize As Integer = 65536
        ' VB array bounds are inclusive, so this holds 65537 bytes; reads use 65536.
        Dim buffer(bufferSize) As Byte
        Dim numread As Integer = 0
        total_read = 0
        Do
            numread = Await New TaskFactory(Of Integer)().FromAsync(Of Byte(), Integer, Integer)(AddressOf [stream].BeginRead, AddressOf [stream].EndRead, buffer, 0, bufferSize, Nothing)
            total_read += numread
            Label1.Text = "got: " & total_read.ToString()
            p.Increment(numread)
        Loop While numread
        Return total_read
    End Function

    ''' <summary>
    ''' Does the same work as downloadfile but chains deletefile and GetDownloadlink directly
    ''' instead of going through Timer1. It does not create the temp folder and does not change
    ''' DownloadProcessStatus itself. With no Await it runs synchronously.
    ''' </summary>
    Async Sub Downloadfile2(filename As String)
        Try
            Using myWebClient As New WebClient
                myWebClient.Proxy = New WebProxy()
                ServicePointManager.SecurityProtocol = SecurityProtocolType.Tls12
                If Not IsPlainFileName(filename) OrElse Not IsPlainFileName(medianame) Then Throw New InvalidDataException()
                myWebClient.DownloadFile(dlink, appdata.Pfad & "\temp\" & filename)
            End Using
            My.Computer.FileSystem.WriteAllBytes(appdata.Pfad & "\" & medianame, Decrypt2(System.IO.File.ReadAllBytes(appdata.Pfad & "/temp/" & filename), appdata.secureguid.Substring(0, 16)), True)
            System.IO.File.Delete(appdata.Pfad & "/temp/" & filename)
            deletefile()
        Catch ex As Exception
            Timer1.Enabled = True
            Exit Sub
        End Try
        GetDownloadlink()
    End Sub


    ''' <summary>
    ''' The delete request goes to url from the link reply, not to dbserver, and sends deviceguid
    ''' and deleteguid. "nok" or an error keeps step 3 so the deletion is retried. Any other reply
    ''' returns to step 1 for the next part.
    ''' </summary>
    Private Sub deletefile()
        Try
            Dim request As HttpWebRequest = WebRequest.Create(url & "deleteme2.php?deviceguid=" & appdata.deviceguid & "&deleteguid=" & deleteguid)
            request.Method = "GET"
            request.Timeout = 120000
            Dim response As HttpWebResponse = CType(request.GetResponse(), HttpWebResponse)
            Dim datastream As Stream = response.GetResponseStream()
            Dim reader As New StreamReader(datastream)
            Dim responseFromServer As String = reader.ReadToEnd
            reader.Close()
            datastream.Close()
            response.Dispose()
            reader.Dispose()
            If responseFromServer = "nok" Then
                LStatus.Text = GetSprachtext("Schritt 3 muss in 10 Sekunden wiederholt werden")
                LStatus.BackColor = Color.Red
                Timer1.Enabled = True
                Exit Sub
            End If
            LStatus.Text = "OK"
            LStatus.BackColor = Color.Green
            DownloadProcessStatus = 1
            Timer1.Enabled = True
        Catch ex As Exception
            LStatus.Text = GetSprachtext("Schritt 3 muss in 10 Sekunden wiederholt werden")
            LStatus.BackColor = Color.Red
            Timer1.Enabled = True
        End Try
    End Sub

    ''' <summary>
    ''' Timer1 is stopped on entry and each step re-enables it when done, so only one step runs at a
    ''' time. The next tick comes 5000 ms after that step finishes. A normal cycle is 1 then 2 then
    ''' 3 then 1 again.
    ''' </summary>
    Private Sub Timer1_Tick(sender As Object, e As EventArgs) Handles Timer1.Tick
        Timer1.Enabled = False
        If DownloadProcessStatus = 1 Then
            Call GetDownloadlink()
            Exit Sub
        End If
        If DownloadProcessStatus = 2 Then
            ' Concatenating the Integer part gives the same name as the dlink suffix, for example
            ' "clip.mp4" & 2 = "clip.mp42".
            Call downloadfile(medianame & (part))
            Exit Sub
        End If
        If DownloadProcessStatus = 3 Then
            Call deletefile()
            Exit Sub
        End If
        If DownloadProcessStatus = 4 Then
            Call GetDownloadlink()
        End If
    End Sub

    Private Sub BOrdnerOeffnen_Click(sender As Object, e As EventArgs) Handles BOrdnerOeffnen.Click
        Process.Start("explorer", TB_Path.Text)
    End Sub

    ''' <summary>
    ''' Checks only the key positions 0, 3, 6 and so on, and returns the entry SprachID places after
    ''' the match. SprachID 0 returns the key itself. With no matching key the result is Nothing.
    ''' </summary>
    Private Function GetSprachtext(pStr As String) As String
        For index = 0 To Sprachtexte.Count - 1 Step 3
            If pStr = Sprachtexte(index) Then
                GetSprachtext = Sprachtexte(index + appdata.SprachID)
                Exit For
            End If
        Next
    End Function

    ''' <summary>
    ''' Stores the choice so GetSprachtext and the saved data use it. It then relabels Labels and
    ''' Buttons placed directly on the form whose Tag equals a key. Controls inside containers are
    ''' not visited.
    ''' </summary>
    Private Sub ChangeSprache(sprachID As Int16)
        appdata.SprachID = sprachID
        For Each ctrl In Me.Controls
            If TypeOf (ctrl) Is Label Then
                Dim tmp As Label = ctrl
                If Not tmp.Tag Is Nothing Then
                    For index2 = 0 To Sprachtexte.Count - 1 Step 3
                        If tmp.Tag.ToString = Sprachtexte(index2) Then
                            tmp.Text = Sprachtexte(index2 + sprachID)
                        End If
                    Next
                End If
            ElseIf TypeOf (ctrl) Is Button Then
                Dim tmp As Button = ctrl
                If Not tmp.Tag Is Nothing Then
                    For index2 = 0 To Sprachtexte.Count - 1 Step 3
                        If tmp.Tag.ToString = Sprachtexte(index2) Then
                            tmp.Text = Sprachtexte(index2 + sprachID)
                        End If
                    Next
                End If
            ElseIf TypeOf (ctrl) Is ToolStripMenuItem Then
                Dim tmp As ToolStripMenuItem = ctrl
                If Not tmp.Tag Is Nothing Then
                    For index2 = 0 To Sprachtexte.Count - 1 Step 3
                        If tmp.Tag.ToString = Sprachtexte(index2) Then
                            tmp.Text = Sprachtexte(index2 + sprachID)
                        End If
                    Next
                End If
            End If
        Next
        ' Menu entries are handled here: the top-level items and one level of their drop-down
        ' items, matched by Tag as above.
        For Each ctrl2 As ToolStripMenuItem In MenuStrip1.Items
            If Not ctrl2.Tag Is Nothing Then
                For index2 = 0 To Sprachtexte.Count - 1 Step 3
                    If ctrl2.Tag.ToString = Sprachtexte(index2) Then
                        ctrl2.Text = Sprachtexte(index2 + sprachID)
                    End If
                Next
            End If
            For Each ctr As ToolStripItem In ctrl2.DropDownItems
                If Not ctr.Tag Is Nothing Then
                    For index2 = 0 To Sprachtexte.Count - 1 Step 3
                        If ctr.Tag.ToString = Sprachtexte(index2) Then
                            ctr.Text = Sprachtexte(index2 + sprachID)
                        End If
                    Next
                End If
            Next
        Next
    End Sub

    ''' <summary>
    ''' IDs 0, 1 and 2 are the column offsets within each triple of Sprachtexte.
    ''' </summary>
    Private Sub DeutschToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles DeutschToolStripMenuItem.Click
        ChangeSprache(0)
    End Sub

    Private Sub EnglishToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles EnglishToolStripMenuItem.Click
        ChangeSprache(1)
    End Sub

    Private Sub FrenchToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles FrenchToolStripMenuItem.Click
        ChangeSprache(2)
    End Sub

    ''' <summary>
    ''' After confirmation, both timers stop and new identifiers are made and saved at once.
    ''' Restarting TimerGetDBServer then repeats the lookup, reloads the saved file, lower-cases the
    ''' identifiers, redraws the QR code and restarts Timer1 at step 1.
    ''' </summary>
    Private Sub NeuenQRCodeErzeugenToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles NeuenQRCodeErzeugenToolStripMenuItem.Click
        If MsgBox(GetSprachtext("Dann kannst du erst wieder Bilder und Videos empfangen, wenn du den neuen QRCode mit deinem Smartphone eingescannt hast."), MsgBoxStyle.OkCancel) = MsgBoxResult.Cancel Then Exit Sub
        Timer1.Enabled = False
        TimerGetDBServer.Enabled = False
        ' Ensures the restarted cycle begins with a link request for the new device id.
        DownloadProcessStatus = 1
        appdata.deviceguid = GUID()
        appdata.secureguid = GUID()
        appdata.lasttime = 0
        Dim qrcdata As New QRCode_encode(appdata.deviceguid & "/" & appdata.secureguid & "/" & GenerateCheckSum, QRCode_encode.QRCodeErrorCorrectionLevel.H, 5, 5, QRCode_encode.QRCodeForce.ForceOwnSettings, QRCode_encode.QRCodeVersion.Version10, QRCode_encode.QRCodeMask.Mask5)
        PictureBox1.Image = qrcdata.Generate()
        Dim formatter As New BinaryFormatter
        My.Computer.FileSystem.CreateDirectory("C:\Documents and Settings\All Users\Documents\mYoop")
        Dim stream As New FileStream("C:\Documents and Settings\All Users\Documents\mYoop\data", FileMode.OpenOrCreate)
        formatter.Serialize(stream, appdata)
        stream.Close()
        TimerGetDBServer.Enabled = True
    End Sub

    Private Sub InfoÜberMediaTransporterToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles InfoÜberMediaTransporterToolStripMenuItem.Click
        Form2.ShowDialog()
    End Sub

    Private Sub WwwitcodedeToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles WwwitcodedeToolStripMenuItem.Click
        Process.Start("https://www.vendor.example")
    End Sub
End Class
