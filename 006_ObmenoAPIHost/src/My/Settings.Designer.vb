'------------------------------------------------------------------------------
' The server's settings (My.Settings); app.config holds their values.
'   Port       : the port of the OWIN app (Web API 2 routes job/*, xen/*, locations/* and the
'                SignalR 2 hub at /signalr), at http://localhost:{Port}
'   APIHostURL : the URL of the ASP.NET Core app (api/*, /processingHub), the one the desktop
'                program and the job runner are configured with
'------------------------------------------------------------------------------

Option Strict On
Option Explicit On

Namespace My

    <Global.System.Runtime.CompilerServices.CompilerGeneratedAttribute(),
     Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)>
    Partial Friend NotInheritable Class MySettings
        Inherits Global.System.Configuration.ApplicationSettingsBase

        Private Shared defaultInstance As MySettings = CType(Global.System.Configuration.ApplicationSettingsBase.Synchronized(New MySettings()), MySettings)

        Public Shared ReadOnly Property [Default]() As MySettings
            Get
                Return defaultInstance
            End Get
        End Property

        <Global.System.Configuration.ApplicationScopedSettingAttribute(),
         Global.System.Configuration.DefaultSettingValueAttribute("19078")>
        Public ReadOnly Property Port() As Integer
            Get
                Return CType(Me("Port"), Integer)
            End Get
        End Property

        <Global.System.Configuration.ApplicationScopedSettingAttribute(),
         Global.System.Configuration.DefaultSettingValueAttribute("http://localhost:19077")>
        Public ReadOnly Property APIHostURL() As String
            Get
                Return CType(Me("APIHostURL"), String)
            End Get
        End Property
    End Class
End Namespace

Namespace My

    <Global.Microsoft.VisualBasic.HideModuleNameAttribute(),
     Global.System.Runtime.CompilerServices.CompilerGeneratedAttribute()>
    Friend Module MySettingsProperty

        <Global.System.ComponentModel.Design.HelpKeywordAttribute("My.Settings")>
        Friend ReadOnly Property Settings() As Global.Obmeno.API.Host.My.MySettings
            Get
                Return Global.Obmeno.API.Host.My.MySettings.Default
            End Get
        End Property
    End Module
End Namespace
