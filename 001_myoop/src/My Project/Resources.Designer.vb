Namespace My.Resources

    ''' <summary>
    ''' The resources of My Project/Resources.resx.
    ''' </summary>
    <Global.Microsoft.VisualBasic.HideModuleNameAttribute()>
    Friend Module Resources

        Private resourceMan As Global.System.Resources.ResourceManager

        Friend ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
            Get
                If resourceMan Is Nothing Then
                    resourceMan = New Global.System.Resources.ResourceManager("myoop.Resources", GetType(Resources).Assembly)
                End If
                Return resourceMan
            End Get
        End Property

        ''' <summary>
        ''' The language texts: one line a text, "German;English;French".
        ''' </summary>
        Friend ReadOnly Property sprachtexte() As Byte()
            Get
                Return CType(ResourceManager.GetObject("sprachtexte"), Byte())
            End Get
        End Property
    End Module
End Namespace
