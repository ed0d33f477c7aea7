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
                    resourceMan = New Global.System.Resources.ResourceManager("Melvevan.Libraries.VelviTia.UI.Resources", GetType(Resources).Assembly)
                End If
                Return resourceMan
            End Get
        End Property

        ''' <summary>
        ''' The small link image beside the about box links (a blank placeholder).
        ''' </summary>
        Friend ReadOnly Property Link_16() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("Link_16"), Global.System.Drawing.Bitmap)
            End Get
        End Property
    End Module
End Namespace
