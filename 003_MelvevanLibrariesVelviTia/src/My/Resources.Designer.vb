Namespace My.Resources
    ''' <summary>
    ''' My.Resources of this library (My/Resources.resx).
    ''' </summary>
    <Global.Microsoft.VisualBasic.HideModuleNameAttribute()>
    Friend Module Resources
        Private resourceMan As Global.System.Resources.ResourceManager

        Friend ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
            Get
                If resourceMan Is Nothing Then
                    resourceMan = New Global.System.Resources.ResourceManager("Resources", GetType(Resources).Assembly)
                End If
                Return resourceMan
            End Get
        End Property

        ''' <summary>
        ''' The colour palettes read by PaletteManager (XML: /Palettes/Palette[@Name]/Colour).
        ''' </summary>
        Friend ReadOnly Property Palettes() As String
            Get
                Return ResourceManager.GetString("Palettes")
            End Get
        End Property
    End Module
End Namespace
