Namespace My
    ''' <summary>
    ''' My.Settings: the property the settings designer places beside MySettings.
    ''' </summary>
    <Global.Microsoft.VisualBasic.HideModuleNameAttribute()>
    Friend Module MySettingsProperty
        Friend ReadOnly Property Settings() As Global.ObmenoJobRunner.My.MySettings
            Get
                Return Global.ObmenoJobRunner.My.MySettings.Default
            End Get
        End Property
    End Module
End Namespace
