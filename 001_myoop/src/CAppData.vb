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

''' <summary>
''' Lets Form1 read a CAppData from its data file and no other type, so that a data file written by
''' someone else makes no object of theirs and runs none of its code.
''' </summary>
Friend Class CAppDataBinder
    Inherits System.Runtime.Serialization.SerializationBinder

    Public Overrides Function BindToType(assemblyName As String, typeName As String) As Type
        If typeName <> GetType(CAppData).FullName Then Throw New System.Runtime.Serialization.SerializationException(typeName)
        Return GetType(CAppData)
    End Function
End Class
