''' <summary>
''' The settings that Form1 stores in its data file between runs.
''' </summary>
<Serializable>
Public Class CAppData
    Public deviceguid As String
    Public secureguid As String
    Public lasttime As Long
    Public Pfad As String
    ' 0 German, 1 English, 2 French: the offset of a text in each line of the language texts.
    Public SprachID As Int16
End Class
