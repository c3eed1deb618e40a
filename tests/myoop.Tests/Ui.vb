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

    Function Decode(image As Image) As String
        Return New ZXing.BarcodeReader().Decode(CType(image, Bitmap)).Text
    End Function
End Module
