Namespace My.Resources
    ''' <summary>
    ''' My.Resources of the VB screens (My/Resources.resx): blank placeholder images and the texts.
    ''' </summary>
    <Global.Microsoft.VisualBasic.HideModuleNameAttribute()>
    Friend Module Resources
        Private resourceMan As Global.System.Resources.ResourceManager

        Friend ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
            Get
                If resourceMan Is Nothing Then
                    resourceMan = New Global.System.Resources.ResourceManager("Obmeno.UI.Resources", GetType(Resources).Assembly)
                End If
                Return resourceMan
            End Get
        End Property

        Friend ReadOnly Property _000_UserTemplate_h32bit_16() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("_000_UserTemplate_h32bit_16"), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property _000_VM_h32bit_16() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("_000_VM_h32bit_16"), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property _default() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("_default"), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property _stop() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("_stop"), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property default1() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("default1"), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property edit16() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("edit16"), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property folder_explore() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("folder_explore"), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property light_bulb() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("light_bulb"), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property SNAPSHOT_DISKONLY() As String
            Get
                Return ResourceManager.GetString("SNAPSHOT_DISKONLY")
            End Get
        End Property

        Friend ReadOnly Property SNAPSHOT_QUIESCED() As String
            Get
                Return ResourceManager.GetString("SNAPSHOT_QUIESCED")
            End Get
        End Property

        Friend ReadOnly Property SNAPSHOT_DISKMEM() As String
            Get
                Return ResourceManager.GetString("SNAPSHOT_DISKMEM")
            End Get
        End Property
    End Module
End Namespace
