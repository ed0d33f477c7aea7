' Exports VMs to a backup location that must be mounted on the remote host reached over SSH.
' Before any VM runs, it looks for an existing mount of the location and reuses it. Failing that,
' it builds a CIFS, NFS or plain mount command and mounts the location at a fresh directory. The
' resulting path is stored in MOUNT_POINT and read by every per-VM processor. After the job it
' unmounts and removes the directory, but only when it created the mount itself.
Imports System.Text.RegularExpressions
Imports Obmeno.Core.Jobs
Imports Renci.SshNet
Imports Melvevan.Libraries.VelviTia

Namespace Obmeno.Core

	Public Class SSHBackupJobProcessor
		Inherits BaseExportJobProcessor

		Public MOUNT_POINT As String

		Private m_bRequiresUnMount As Boolean

		Protected Overrides Function InternalCreateVMProcessor(oVMInfo As VMInfo) As BaseVMExportProcessor
			Dim oProcessor As BaseVMExportProcessor
			' The lambda reads MOUNT_POINT when a processor calls it, which is after
			' PerformPreJobProcessingTasks has set it.
			oProcessor = New SSHBackupVMProcessor(m_oJob, oVMInfo, m_oSession, m_oSSHClient, Function() MOUNT_POINT, _cancellationTokenSource.Token)
			Return oProcessor
		End Function

		Protected Overrides Sub PerformPostJobProcessingTasks()

			If m_bRequiresUnMount Then
				UnMount(MOUNT_POINT)
			End If

		End Sub

		Protected Overrides Sub PerformPreJobProcessingTasks()

			'First we check for and create mounts as necessary.
			MOUNT_POINT = ResolveActualMountPoint(m_bRequiresUnMount)

		End Sub

		Private ReadOnly Property UNIXBackupLocation As String
			Get
				Return m_oJob.Backup.BackupLocation.Replace("\", "/")
			End Get
		End Property

		''' <summary>
		''' Every read returns a new GUID path. ResolveActualMountPoint reads it once so that mkdir,
		''' mount and the returned path all agree.
		''' </summary>
		Private ReadOnly Property MountPointForJob As String
			Get
				Return $"/mnt/obmeno-mount-{Guid.NewGuid().ToString}"
			End Get
		End Property

		''' <summary>
		''' Wraps the value in single quotes and turns each embedded quote into '\'' (close, escaped
		''' quote, reopen). Example: O'Brien becomes 'O'\''Brien'.
		''' </summary>
		Private Shared Function QuoteShellArgument(sValue As String) As String
			Return "'" & sValue.Replace("'", "'\''") & "'"
		End Function

		''' <summary>
		''' Backslashes become slashes, so \\srv\share is read as //srv/share and mounted as CIFS. A
		''' user such as AD\User is split, and the part before the slash overrides sRemoteDomain.
		''' bSafe replaces the password with a mask for logging. 'host:/export' gives NFS, and
		''' '/data' gives a plain mount. Any other form yields an empty string, which the caller
		''' treats as an error.
		''' </summary>
		Public Shared Function GetMountCommand(eType As BackupSettings.eLocationType, sRemoteUserName As String, sRemoteDomain As String, sRemotePassword As String, bSafe As Boolean, sRemotePath As String, sMountPoint As String) As String
			Dim sRet = String.Empty
			sRemotePath = sRemotePath.Replace("\", "/")
			If sRemotePath.StartsWith("//") Then
				If sRemoteUserName = "" Then
					sRet = $"mount -t cifs {QuoteShellArgument(sRemotePath)} {sMountPoint} -o password="""""
				Else
					sRemoteUserName = sRemoteUserName.Replace("\", "/") 'Can be domain user like "AD/User"
					If sRemoteUserName.Contains("/") Then
						Dim asParts = sRemoteUserName.Split("/".ToCharArray)
						sRemoteDomain = asParts(0)
						sRemoteUserName = asParts(1)
					End If
					sRet = $"mount -t cifs {QuoteShellArgument(sRemotePath)} {sMountPoint} -o username={QuoteShellArgument(sRemoteUserName.Replace("\", "/"))},password={If(bSafe, "XXXXXXXXX", QuoteShellArgument(sRemotePassword))}"
					If Not String.IsNullOrEmpty(sRemoteDomain) Then sRet &= $",domain={QuoteShellArgument(sRemoteDomain)}"
				End If
			ElseIf sRemotePath.Contains(":/") Then
				sRet = $"mount -t nfs {QuoteShellArgument(sRemotePath)} {sMountPoint}"
			ElseIf sRemotePath.StartsWith("/") Then 'Should be a local folder
				sRet = $"mount {QuoteShellArgument(sRemotePath)} {sMountPoint}"
			End If
			Return sRet
		End Function

		Private Function GetMountCommand(bSafe As Boolean, sMountPoint As String) As String
			Return GetMountCommand(m_oJob.Backup.LocationType, m_oJob.Backup.LocationUserName, m_oJob.Backup.LocationDomain, m_oJob.Backup.LocationPassword, bSafe, UNIXBackupLocation, sMountPoint)
		End Function

		''' <summary>
		''' Lists nfs, cifs, ext3 and ext4 mounts and parses each 'device on mountpoint type ...'
		''' line. It returns the first mount point whose device equals the location, or the location
		''' with '//' collapsed to '/', or whose mount point equals the location, all compared
		''' case-insensitively. Example: '//srv/bk on /mnt/x type cifs (rw)' for location //srv/bk
		''' returns /mnt/x. If nothing matches, it returns an empty string.
		''' </summary>
		Public Shared Function ResolveMountPoint(oClient As SshClient, sLocation As String) As String
			Dim sRet As String = String.Empty
			Dim sRemountResult = oClient.RunCommand("mount -t nfs,cifs,ext3,ext4").Result
			Dim asLines = sRemountResult.Split(General.LF)
			For Each sLine In asLines
				If sLine <> "" Then
					Dim m = Regex.Match(sLine, "(?<RemotePath>.+)\s{1}on\s{1}(?<MountPoint>.+)\s{1}type\s{1}.+\((?<Params>.+)")
					Dim sRemotePath = m.Groups("RemotePath").Value
					Dim sTranslatedMountPoint = m.Groups("MountPoint").Value
					Dim sInvertedMountPoint = sLocation.Replace("//", "/")
					If sRemotePath.ToLower = sLocation.ToLower OrElse sRemotePath.ToLower = sInvertedMountPoint.ToLower OrElse sTranslatedMountPoint.ToLower = sLocation.ToLower Then
						sRet = sTranslatedMountPoint
						Exit For
					End If
				End If
			Next
			Return sRet
		End Function

		''' <summary>
		''' The flag is set to True only after this method mounts the location itself, so an
		''' existing mount is reused and left in place after the job. A non-zero mount exit status
		''' throws with the command's error output.
		''' </summary>
		Protected Function ResolveActualMountPoint(ByRef bRequiresUnmount As Boolean) As String
			Dim sRet As String = Nothing

			Dim sMountPoint = MountPointForJob

			bRequiresUnmount = False

			' 1. Check for an existing mount
			RaiseUpdate("Resolving Mount Point...", True)
			sRet = ResolveMountPoint(m_oSSHClient, UNIXBackupLocation)
			If String.IsNullOrEmpty(sRet) Then
				Dim sMountCommand = GetMountCommand(False, sMountPoint)
				If sMountCommand <> "" Then
					RaiseUpdate("Mounting Backup Location...", True)
					LogInfo($"Mounting Backup Location with {GetMountCommand(True, sMountPoint)}")
					m_oSSHClient.RunCommand($"mkdir {sMountPoint}")

					Dim oMntCommand = m_oSSHClient.RunCommand(sMountCommand)

					If oMntCommand.ExitStatus <> 0 Then
						Throw New ApplicationException(oMntCommand.Error)
					End If
					sRet = sMountPoint
					bRequiresUnmount = True
				Else
					Throw New ApplicationException($"No Mount command could be determined for the location [{UNIXBackupLocation}]")
				End If
			End If

			Return sRet
		End Function

		''' <summary>
		''' Unmounts before removing the directory, since a directory that is still a mount point
		''' cannot be removed. Each command goes through General.TryWaitRepeat with a count of 3,
		''' and exit status 0 counts as success. The other two callbacks log the error output and a
		''' waiting notice.
		''' </summary>
		Private Function UnMount(sFolder As String) As Boolean

			RaiseUpdate("UnMounting Backup Mount", True)

			Dim oCommand = m_oSSHClient.CreateCommand($"umount {sFolder}")
			General.TryWaitRepeat(3, oCommand, Function(i, o)
												   o.Execute()
												   Return (o.ExitStatus = 0)
											   End Function, Sub(i, o) LogWarning(o.Error), Sub(i, o) LogWarning($"Waiting..."))

			LogInfo($"Removing Backup Mount")
			oCommand = m_oSSHClient.CreateCommand($"rmdir {sFolder}")
			General.TryWaitRepeat(3, oCommand, Function(i, o)
												   o.Execute()
												   Return (o.ExitStatus = 0)
											   End Function, Sub(i, o) LogWarning(o.Error), Sub(i, o) LogWarning($"Waiting..."))

		End Function

	End Class

End Namespace
