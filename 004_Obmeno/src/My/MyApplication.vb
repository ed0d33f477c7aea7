' Keeps two lists of saved server settings as application-wide state, loading them from user
' settings at startup and writing them back as JSON at shutdown. Startup picks the JSON or the
' older binary reader and turns any null result into an empty list, so other code can read both
' lists without null checks. Startup failures and unhandled exceptions are logged and passed to
' DebugHelper.
Imports Melvevan.Libraries.VelviTia.ErrorHandling
Imports Melvevan.Libraries.VelviTia.Serialization
Imports Newtonsoft.Json
Imports Obmeno
Imports Obmeno.Core
Imports WindowsFormsAero.TaskDialog

Namespace My
    Partial Friend Class MyApplication

#Region "Properties"

        Public Property SavedServers As List(Of SavedServer) = New List(Of SavedServer)

        Public Property SavedObmenoServers As List(Of ObmenoServerConfig) = New List(Of ObmenoServerConfig)

#End Region

#Region "Methods"

        Public Function SavedServerExists(sServer As String, iPort As Integer, sUserName As String) As Boolean
            ' A match needs server, port and user name all equal, so the same host with a
            ' different port counts as absent.
            Return Not SavedServers.FindIndex(Function(o) (o.Server = sServer AndAlso o.Port = iPort AndAlso o.UserName = sUserName)) = -1
        End Function

#End Region

#Region "EventHandlers"

        Private Sub MyApplication_Shutdown(sender As Object, e As EventArgs) Handles Me.Shutdown
            ' Writing JSON here means the next startup takes the "[" branch below.
            My.Settings.SavedServerConfig = JsonConvert.SerializeObject(SavedServers)
            My.Settings.SavedObmenoServerConfig = JsonConvert.SerializeObject(SavedObmenoServers)
            DebugHelper.LogMessage("Application Shutdown Complete")
        End Sub

        Private Sub MyApplication_Startup(sender As Object, e As Microsoft.VisualBasic.ApplicationServices.StartupEventArgs) Handles Me.Startup
            Try
#If DEBUG = 0 Then
                If String.IsNullOrEmpty(My.Settings.ProductCode) Then My.Settings.ProductCode = LegacyLicensingHelper.ProductCode
#End If

                ' Assigned before the settings are read, so it is already in place when the catch
                ' below reports a load failure.
                DebugHelper.CustomErrorHandler = (Sub(args) TaskDialog.Show("An Unexpected Error occurred.", "Error", args.ExceptionMessageText, TaskDialogButton.OK, TaskDialogIcon.SecurityError))

                ' A value starting with "[" is a JSON array. Anything else is read in the older
                ' binary format, which holds only the server list, so SavedObmenoServers keeps its
                ' empty default.
                If My.Settings.SavedServerConfig.StartsWith("[") Then
                    SavedServers = JsonConvert.DeserializeObject(Of List(Of SavedServer))(My.Settings.SavedServerConfig)
                    SavedObmenoServers = JsonConvert.DeserializeObject(Of List(Of ObmenoServerConfig))(My.Settings.SavedObmenoServerConfig)
                Else
                    SavedServers = Utils.BinaryDeserializeObject(Of List(Of SavedServer))(My.Settings.SavedServerConfig, Nothing)
                End If

                ' Covers a null from either reader, so later code never meets a null list.
                If IsNothing(SavedServers) Then SavedServers = New List(Of SavedServer)
                If IsNothing(SavedObmenoServers) Then SavedObmenoServers = New List(Of ObmenoServerConfig)
            Catch ex As Exception
                ' If a reader throws, its list keeps its prior value, the empty default on a first
                ' load.
                DebugHelper.HandleError(ex)
            Finally
                ' Runs after a failure too, so the log always marks the end of startup.
                DebugHelper.LogMessage("Application Start Up Complete")
            End Try

        End Sub

        Private Sub MyApplication_UnhandledException(sender As Object, e As Microsoft.VisualBasic.ApplicationServices.UnhandledExceptionEventArgs) Handles Me.UnhandledException
            DebugHelper.LogMessage("Unhandled Exception")
            DebugHelper.LogMessage("--------------------------------------------------------")
            ' The full exception text is logged before DebugHelper handles the error.
            DebugHelper.LogMessage(e.Exception.ToString)
            DebugHelper.LogMessage("--------------------------------------------------------")
            DebugHelper.HandleError(e.Exception)
        End Sub

#End Region

    End Class

End Namespace
