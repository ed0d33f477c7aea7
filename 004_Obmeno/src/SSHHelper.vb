' Tests backup-location settings by connecting to a host over SSH and, unless the location is
' already a mount point, trial-mounting it on a temporary directory and then undoing that. Each
' remote step goes through ExecuteOrThrowCommand, which appends progress to one shared log builder
' and throws on a non-zero exit status, so the first failing step jumps to the catch. The Finally
' block cleans up and shows the log in a success or error dialog. The Boolean result matches the
' dialog shown.
Imports ObmenoCore
Imports ObmenoCore.Jobs

Namespace Obmeno
Public Class SSHHelper

#Region " Private "

	''' <summary>
	''' Exit status 0 logs "Success."; any other status logs the command's error text and throws it,
	''' so callers can chain steps and stop at the first failure.
	''' </summary>
	Private Shared Sub ExecuteOrThrowCommand(ByVal oClient As Renci.SshNet.SshClient, ByVal sbLog As Text.StringBuilder, ByVal sAction As String, ByVal sCommand As String)

		sbLog.AppendLine(sAction & " ...   ")

		Dim oResult = oClient.RunCommand(sCommand)
		If oResult.ExitStatus = 0 Then

			sbLog.AppendLine("Success.")

		Else

			' ### Failure
			sbLog.AppendLine(oResult.Error)
			Throw New ApplicationException(oResult.Error)

		End If

	End Sub

#End Region

#Region " Public "

	''' <summary>
	''' Returns True only when every step finishes without an exception; the dialog is shown before
	''' returning either way.
	''' </summary>
	Public Shared Function MountTest(ByVal eLocationType As BackupSettings.eLocationType,
									 ByVal sServer As String,
									 ByVal iSSHPort As Integer,
									 ByVal sSSHUserName As String,
									 ByVal sSSHPassword As String,
									 ByVal sLocationUserName As String,
									 ByVal sLocationPassword As String,
									 ByVal sLocation As String) As Boolean

		Dim bOK As Boolean
		Dim oSSHClient As Renci.SshNet.SshClient
		Dim sSourceMountPoint As String

		Dim bMountPointCreated As Boolean

		' ### Populate
		Dim sTempMountPoint As String = String.Format("/mnt/obmeno-test-{0}", Guid.NewGuid.ToString())

		' ### Log
		Dim sbLog As New Text.StringBuilder

		Dim sFinalMessage As String
		' {0} takes the outcome phrase, {1} the error detail (empty on success) and {2} the log.
		Dim sMask = "The settings you have configured have {0}{1}" &
					Environment.NewLine & Environment.NewLine &
					"Log :" & Environment.NewLine & Environment.NewLine &
					"{2}"

		Try

			' ### Connect
			sbLog.AppendLine("Connecting to " & sServer & ":" & iSSHPort)
			oSSHClient = New Renci.SshNet.SshClient(sServer, iSSHPort, sSSHUserName, sSSHPassword)
			oSSHClient.Connect()
			sbLog.AppendLine("Success")
			sbLog.AppendLine()

			' ### Replace
			sLocation = sLocation.Replace("\", "/")

			' ### Log
			sbLog.AppendLine("Checking " & sLocation & " Mount point")

			' ### Check
			sSourceMountPoint = XenServerSSHBackupProcessor.ResolveMountPoint(oSSHClient, sLocation)

			' A location that already resolves to a mount point needs no trial mount and counts as
			' success.
			If (Not String.IsNullOrEmpty(sSourceMountPoint)) Then

				' ### Log
				sbLog.AppendLine("Success.")
				sbLog.AppendLine()
				sbLog.AppendLine("Mount point is " & sSourceMountPoint)

			Else

				' ### Log
				sbLog.AppendLine("Not a Mount point")

				' ### Create Temp Mount Dir
				ExecuteOrThrowCommand(oSSHClient, sbLog, "Creating Temporary Mount Directory : " & sTempMountPoint, "mkdir " & sTempMountPoint)
				' Set right after mkdir succeeds, so Finally knows there is a directory to remove
				' if a later step throws.
				bMountPointCreated = True

				' ### Mount
				Dim sMountCommand As String = XenServerSSHBackupProcessor.GetMountCommand(
					eLocationType,
					sLocationUserName,
					sLocationPassword,
					False,
					sLocation,
					sTempMountPoint)

				' An empty mount command skips mount and unmount, so only creating and removing
				' the directory is tested.
				If (Not String.IsNullOrEmpty(sMountCommand)) Then

					ExecuteOrThrowCommand(oSSHClient, sbLog, "Mounting Remote Directory : " & sLocation, sMountCommand)

					' ### UnMount
					ExecuteOrThrowCommand(oSSHClient, sbLog, "Un-Mounting Remote Directory", "umount " & sTempMountPoint)

				End If

				' ### Remove
				ExecuteOrThrowCommand(oSSHClient, sbLog, "Removing Temporary Mount Directory", "rmdir " & sTempMountPoint)

			End If

			sFinalMessage = String.Format(sMask, "worked as expected.", "", sbLog.ToString)
			bOK = True

		Catch ex As Exception

			sFinalMessage = String.Format(sMask, "caused the following error :", Environment.NewLine & Environment.NewLine & ex.Message, sbLog.ToString)

		Finally


			' Best-effort removal whose result is not checked; it also runs after a successful
			' rmdir without changing the outcome.
			If (bMountPointCreated) Then
				oSSHClient.RunCommand("rmdir " & sTempMountPoint)
			End If

			If (oSSHClient IsNot Nothing) Then
				oSSHClient.Dispose()
			End If

			If (bOK) Then
				DialogProxy.ShowDialogOK("Connection Successful", "Success", sFinalMessage, WindowsFormsAero.TaskDialog.TaskDialogIcon.ShieldSuccessGreenBar)
			Else
				DialogProxy.ShowDialogOK("Connection Error", "Error", sFinalMessage, WindowsFormsAero.TaskDialog.TaskDialogIcon.ShieldErrorRedBar)
			End If

		End Try

		Return bOK

	End Function

#End Region

End Class
End Namespace
