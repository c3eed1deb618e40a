Imports System.IO

' Form1's menus, buttons and settings, each as a user reaches it from the window.
Public Class Form1Tests
    Inherits WithServer

    <Fact>
    Sub WithoutServerShowsGermanStatusOnRed()
        ' Nothing is expected to listen on port 1 of the loopback address, so the server check
        ' fails; the status is German because fresh settings start Form1 in German.
        Using form = StartForm1("http://127.0.0.1:1/")
            Assert.True(WaitFor(Function() form.LStatus.BackColor = Color.Red))
            Assert.Equal("Kein Server verfügbar. Nächster Version wird in 10 Sekunden gestartet", form.LStatus.Text)
        End Using
    End Sub

    <Fact>
    Sub LanguageMenuSwitchesTaggedTextsAndStatus()
        Using form = Started()
            ' The tagged labels are asserted right after the click, with no waiting, while LStatus
            ' gets WaitFor because it takes the new language only on a later step of the receive
            ' loop.
            form.EnglishToolStripMenuItem.PerformClick()
            Assert.Equal("Please choose a storage location on this computer.", form.Label1.Text)
            Assert.Equal("Choose folder", form.Button1.Text)
            Assert.Equal("Language", form.SpracheToolStripMenuItem.Text)
            Assert.Equal("About myoop", form.InfoÜberMediaTransporterToolStripMenuItem.Text)
            Assert.True(WaitFor(Function() form.LStatus.Text = "nothing to receive"))
            form.FrenchToolStripMenuItem.PerformClick()
            Assert.Equal("Choisir le dossier", form.Button1.Text)
            Assert.Equal("Ouvrir le dossier", form.BOrdnerOeffnen.Text)
            Assert.Equal("Langue", form.SpracheToolStripMenuItem.Text)
            Assert.True(WaitFor(Function() form.LStatus.Text = "rien à recevoir"))
        End Using
    End Sub

    <Fact>
    Sub IdsFolderAndLanguageSurviveARestart()
        Dim qrcode As String
        Using form = Started()
            form.EnglishToolStripMenuItem.PerformClick()
            ' Pfad is set on appdata directly rather than through the dialog; the restart below
            ' still expects it back in TB_Path.
            form.appdata.Pfad = Folder
            ' The code's text is deviceguid/secureguid/third field, and the restart must show the
            ' same ids rather than new ones.
            qrcode = Decode(form.PictureBox1.Image, 5, 5)
        End Using
        ' freshSettings False keeps the data file that the first form left behind.
        Using form = Started(freshSettings:=False)
            Assert.Equal(qrcode, Decode(form.PictureBox1.Image, 5, 5))
            Assert.Equal(qrcode, form.appdata.deviceguid & "/" & form.appdata.secureguid & "/" & qrcode.Split("/"c)(2))
            Assert.Equal(Folder, form.TB_Path.Text)
            Assert.Equal("Choose folder", form.Button1.Text)
        End Using
    End Sub

    <Fact>
    Sub DataFileOfAnotherTypeMakesNoObjectAndGivesNewIds()
        ' The file holds a serialized OtherData; Made staying False shows that Form1 builds no
        ' object from it, since the OnDeserialized hook would set Made during deserialization.
        StoreSettings(New OtherData)
        Using form = Started(freshSettings:=False)
            Assert.False(OtherData.Made)
            Assert.StartsWith(form.appdata.deviceguid & "/" & form.appdata.secureguid & "/", Decode(form.PictureBox1.Image, 5, 5))
        End Using
    End Sub

    ' What another program could have stored in the data file; records when one is made from it.
    <Serializable>
    Public Class OtherData
        ''' <summary>
        ''' Shared, so the test can read it without an instance, and nothing resets it once set.
        ''' </summary>
        Public Shared Made As Boolean

        <Runtime.Serialization.OnDeserialized>
        Private Sub Deserialized(context As Runtime.Serialization.StreamingContext)
            Made = True
        End Sub
    End Class

    <Fact>
    Sub ChooseFolderTakesTheDialogsChoiceAndCancelKeepsThePath()
        Using form = Started()
            Dim before As String = form.TB_Path.Text
            ' Preset so that an OK answer yields exactly Folder, while the Cancel before it must
            ' leave the old path.
            form.FolderBrowserDialog1.SelectedPath = Folder
            ' The answer must be armed before the click, because PerformClick stays in the modal
            ' dialog until the timer clicks its button.
            AnswerDialog(form, "Cancel")
            form.Button1.PerformClick()
            Assert.Equal(before, form.TB_Path.Text)
            Assert.Equal(before, form.appdata.Pfad)
            AnswerDialog(form, "OK")
            form.Button1.PerformClick()
            Assert.Equal(Folder, form.TB_Path.Text)
            Assert.Equal(Folder, form.appdata.Pfad)
        End Using
    End Sub

    <Fact>
    Sub OpenFolderRunsExplorerWithTheFolder()
        ' The recorder echoes its arguments followed by a line feed, so Folder plus vbLf means
        ' Explorer got the folder as its only argument.
        Assert.Equal(Folder & vbLf, Recorded("explorer",
            Sub(form)
                form.TB_Path.Text = Folder
                form.BOrdnerOeffnen.PerformClick()
            End Sub))
    End Sub

    <Fact>
    Sub VendorMenuRunsTheBrowserAndMyoopGoesOn()
        ' A record of just a line feed means the recorder ran with no arguments; Recorded also
        ' asserts that Form1 is still visible afterwards.
        Assert.Equal(vbLf, Recorded("https:/www.vendor.example", Sub(form) form.WwwitcodedeToolStripMenuItem.PerformClick()))
    End Sub

    ' Puts a program that records its arguments at Folder/program, with Folder first on the PATH,
    ' clicks, and returns the record once the program has run and while Form1 is still open.
    Private Function Recorded(program As String, click As Action(Of myoop.Form1)) As String
        Dim record As String = Path.Combine(Folder, "record.txt")
        Dim recorder As String = Path.Combine(Folder, program)
        Directory.CreateDirectory(Path.GetDirectoryName(recorder))
        ' echo "$*" joins all arguments with spaces and ends the line, and that line feed is what
        ' the WaitFor below looks for to know the write has finished.
        File.WriteAllText(recorder, "#!/bin/sh" & vbLf & "echo ""$*"" > '" & record & "'" & vbLf)
        ' Without the execute bit the script could not run; WaitForExit keeps the click from
        ' racing the chmod.
        Process.Start("chmod", "+x " & recorder).WaitForExit()
        Dim searchPath As String = Environment.GetEnvironmentVariable("PATH")
        ' The colon is the Unix PATH separator; putting Folder first makes the recorder win over
        ' any real program of that name.
        Environment.SetEnvironmentVariable("PATH", Folder & ":" & searchPath)
        Try
            Using form = Started()
                click(form)
                Assert.True(WaitFor(Function() File.Exists(record) AndAlso File.ReadAllText(record).EndsWith(vbLf)))
                Assert.True(form.Visible)
                Return File.ReadAllText(record)
            End Using
        Finally
            ' Restored in Finally, so a failing assertion does not leave the recorder on the PATH
            ' for later tests.
            Environment.SetEnvironmentVariable("PATH", searchPath)
        End Try
    End Function

    <Fact>
    Sub NewQRCodeMakesStoresAndUsesNewIdsAndCancelKeepsThem()
        Using form = Started()
            Dim old As String = Decode(form.PictureBox1.Image, 5, 5)
            ' Cancel must leave both the picture and the ids untouched.
            AnswerDialog(form, "Cancel")
            form.NeuenQRCodeErzeugenToolStripMenuItem.PerformClick()
            Assert.Equal(old, Decode(form.PictureBox1.Image, 5, 5))
            Assert.StartsWith(form.appdata.deviceguid & "/", old)

            AnswerDialog(form, "OK")
            form.NeuenQRCodeErzeugenToolStripMenuItem.PerformClick()
            Dim ids As String = form.appdata.deviceguid & "/" & form.appdata.secureguid
            Assert.False(old.StartsWith(ids))
            Assert.StartsWith(ids & "/", Decode(form.PictureBox1.Image, 5, 5))
            Dim stored As myoop.CAppData
            ' The settings file is read back while the form is still open, so the new ids must
            ' already be written by the time the menu click returns.
            Using stream As New FileStream(SettingsFile, FileMode.Open)
                stored = CType(New Runtime.Serialization.Formatters.Binary.BinaryFormatter().Deserialize(stream), myoop.CAppData)
            End Using
            Assert.Equal(ids, stored.deviceguid & "/" & stored.secureguid)
            ' WaitFor gives the receive loop time to redraw the code; the ids are compared in
            ' lower case.
            Assert.True(WaitFor(Function() Decode(form.PictureBox1.Image, 5, 5).StartsWith(ids.ToLower() & "/")))
            Assert.True(WaitFor(Function() form.LStatus.Text = "nichts zu empfangen"))
        End Using
    End Sub

    <Fact>
    Sub InfoMenuOpensAndClosesForm2()
        Using form = Started()
            Dim answered = AnswerDialog(form, "OK")
            form.InfoÜberMediaTransporterToolStripMenuItem.PerformClick()
            ' Single makes sure exactly one dialog was answered and that it was a Form2; Visible
            ' False shows that OK closed it.
            Assert.IsType(Of myoop.Form2)(Assert.Single(answered))
            Assert.False(answered(0).Visible)
        End Using
    End Sub
End Class
