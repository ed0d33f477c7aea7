Imports System.Runtime.CompilerServices
Imports System.Web.Http
Imports Melvevan.Libraries.VelviTia.ApplicationFeedback

Namespace Obmeno.API
''' <summary>
''' Base of the Web API controllers. Trace() logs the action that runs, Trace(message) logs what
''' it found, both at debug level.
''' </summary>
Public MustInherit Class BaseObmenoController
    Inherits ApiController

    <MethodImpl(MethodImplOptions.NoInlining)>
    Protected Sub Trace()
        Logging.LogDebug(Me.GetType().Name & "." & New StackFrame(1).GetMethod().Name)
    End Sub

    Protected Sub Trace(sMessage As String)
        Logging.LogDebug(Me.GetType().Name & " : " & sMessage)
    End Sub

End Class
End Namespace
