Imports System
Imports System.IO
Imports System.Linq
Imports System.Collections.Generic
Imports XenAPI
Imports Melvevan.Libraries.VelviTia
Imports Melvevan.Libraries.VelviTia.General
Imports Renci
Imports Obmeno.Core.Jobs

Namespace Obmeno.Core
	''' <summary>
	''' Copies a VM's snapshot from the source pool to a destination pool, then renames it, remaps
	''' its networks, enforces retention and optionally shuts down the source or starts the copy.
	''' The copy runs one of two ways: a curl pipe run over the base class's SSH client, or a stream
	''' copied through this process.
	''' </summary>
	Public Class MigrationProcessor
		Inherits BaseExportProcessor

		''' <summary>
		''' Both prefixes use '#' as the separator that GetSnapshotName, EnforceRetentionPeriods and
		''' VMDateComparer rely on, e.g. "Migrated#vm1#" followed by a yyyy-MMM-dd-HH-mm stamp.
		''' </summary>
		Public Const MIGRATION_PREFIX As String = "Migrating#"
		Public Const MIGRATED_PREFIX As String = "Migrated#"

		''' <summary>
		''' Both task references are created fresh in each ProcessVM call, cancelled by
		''' InternalAbort, and carried in the export/import URLs so the server reports progress and
		''' the result against them.
		''' </summary>
		Private m_oTaskRef As XenRef(Of XenAPI.Task)
		Private m_oDestTaskRef As XenRef(Of XenAPI.Task)
		''' <summary>
		''' Only DirectMigrate creates and starts this timer; InternalAbort and the command's
		''' completion callback stop it.
		''' </summary>
		Private m_oTmrProgress As Timers.Timer
		Private m_oMigrateCmd As SshNet.SshCommand

		''' <summary>
		''' Opened per ProcessVM call and disposed in its Finally block; every destination-side
		''' delete (retention, pre-existing and partial machines) goes through it.
		''' </summary>
		Protected m_oDestinationSSHClient As SshNet.SshClient
		Protected m_oDestSession As XenAPI.Session

		''' <summary>
		''' The base class connects first; the destination session is then opened with the job's
		''' destination credentials.
		''' </summary>
		Protected Overrides Sub InternalConnect()
			MyBase.InternalConnect()
			m_oDestSession = New XenAPI.Session(m_oJob.Migrate.DestinationServer.ServerAddress, m_oJob.Migrate.DestinationServer.Port)
			m_oDestSession.login_with_password(m_oJob.Migrate.DestinationServer.UserName, m_oJob.Migrate.DestinationServer.Password)
		End Sub

		''' <summary>
		''' The null check makes a second call a no-op, which InternalDispose relies on.
		''' </summary>
		Protected Overrides Sub InternalDisconnect()
			MyBase.InternalDisconnect()
			If Not m_oDestSession Is Nothing Then
				m_oDestSession.logout()
				m_oDestSession = Nothing
			End If
		End Sub

		Protected Overrides Sub InternalDispose()
			MyBase.InternalDispose()
			InternalDisconnect()
		End Sub

		''' <summary>
		''' A label that already carries MIGRATION_PREFIX is returned unchanged, so the prefix is
		''' never doubled; "vm1" becomes "Migrating#vm1", plus "#" and a minute-resolution stamp
		''' when RetentionCount is set.
		''' </summary>
		Private Function GetSnapshotName(ByVal sMachineLabel As String) As String
			Dim sSnapshotLabel As String = sMachineLabel
			' Wrap in rest point name tracking pattern.
			If Not sSnapshotLabel.StartsWith(MIGRATION_PREFIX) Then
				sSnapshotLabel = MIGRATION_PREFIX & sMachineLabel

				' Append a timestamp to the name
				If m_oJob.Migrate.RetentionCount.HasValue Then
					sSnapshotLabel &= "#" & DateTime.Now.ToString("yyyy-MMM-dd-HH-mm")
				End If
			End If
			Return sSnapshotLabel
		End Function

		Protected Overrides ReadOnly Property HasFallbackProcessing() As Boolean
			Get
				Return True
			End Get
		End Property

		''' <summary>
		''' The timer is stopped first so no progress tick runs while the tasks are being cancelled;
		''' any exception from cancelling the SSH command is swallowed so abort still completes.
		''' </summary>
		Protected Overrides Sub InternalAbort()
			'* Disable Progress Updating
			If Not m_oTmrProgress Is Nothing Then
				m_oTmrProgress.Stop()
			End If

			'* Attempt to cancel the export tasks
			If Not m_oTaskRef Is Nothing Then
				XenAPI.Task.cancel(m_oSession, CType(m_oTaskRef, String))
			End If
			If Not m_oDestTaskRef Is Nothing Then
				XenAPI.Task.cancel(m_oDestSession, CType(m_oDestTaskRef, String))
			End If

			Try
				If Not m_oMigrateCmd Is Nothing Then
					m_oMigrateCmd.CancelAsync()
				End If
			Catch ex As Exception
			End Try
		End Sub

		''' <summary>
		''' Steps run in a fixed order: create both tasks, build the destination name, open SSH to
		''' the destination, snapshot the source, look up any machine already named like the
		''' destination, transfer, wait for the destination task, then finalize. The result is True
		''' only when the destination task succeeded and PerformMigrationFinalization returned.
		''' </summary>
		Protected Overrides Function ProcessVM(ByVal oSW As System.Diagnostics.Stopwatch, ByVal bPreferredRun As Boolean) As Boolean

			' Stays False on any exception or non-success task status; the Finally block uses it
			' to decide whether to delete a partial copy.
			Dim bMigrationComplete As Boolean
			Dim oRestPointRef As XenRef(Of XenAPI.VM) = Nothing
			Dim sNewMachine As String
			Dim oSrcVMSnapInfo As VMOrSnapshotInfo = Nothing

			'* Free up resources when leaving
			Try
				RaiseUpdate("Getting Information...", True)
				m_oTaskRef = XenAPI.Task.create(m_oSession, "Transferring", "Obmeno Migration.")
				m_oDestTaskRef = XenAPI.Task.create(m_oDestSession, "Transferring", "Obmeno Migration.")

				' For m_sMachine "vm1" this gives "Migrated#vm1"; with RetentionCount set it gets
				' a "#yyyy-MMM-dd-HH-mm" suffix, which EnforceRetentionPeriods' wildcard matches.
				sNewMachine = MIGRATED_PREFIX & m_sMachine

				' Append a timestamp to the name
				If m_oJob.Migrate.RetentionCount.HasValue Then
					sNewMachine &= "#" & DateTime.Now.ToString("yyyy-MMM-dd-HH-mm")
				End If

				'* Snapshot the VM
				m_oDestinationSSHClient = ServerTools.GetSSHClient(m_oJob.Migrate.DestinationServer)

				oSrcVMSnapInfo = PrepareMachineForExport(m_oVM, GetSnapshotName(m_sMachine))

				'* Make room for machine on new host.
				'* See if the machine already exists (even if it's a snapshot), remove to make room for the new machine
				oRestPointRef = ManagePreExistingMachine(m_oDestinationSSHClient, m_oDestSession, sNewMachine, False)

				'* Prepare the stats
				Dim oStats As ProgressStatistic = CreateProgressStats(AddressOf GetLength, True)
				' CreateProgressStats receives GetLength so the total size can be estimated from
				' the source task's progress. bPreferredRun selects the host-to-host curl pipe;
				' otherwise the bytes pass through this process.
				If bPreferredRun Then
					DirectMigrate(oStats, oSrcVMSnapInfo)
				Else
					StreamedMigrate(oStats, oSrcVMSnapInfo)
				End If
				oStats.Finish()

				' Pause For Processing
				Threading.Thread.Sleep(2000)
				' After a 2 s pause, the destination task record is re-read until it leaves
				' pending or cancelling, because the import can finish after the byte copy ends.
				Dim DestTask As XenAPI.Task = XenAPI.Task.get_record(m_oDestSession, CType(m_oDestTaskRef, String))

				While (DestTask.status = task_status_type.pending) OrElse (DestTask.status = task_status_type.cancelling)
					DestTask = XenAPI.Task.get_record(m_oDestSession, CType(m_oDestTaskRef, String))
				End While

				Me.AddInfo("Server To Server migration Result Is : " & DestTask.status)
				' Cancelled and failure both throw into the Catch block, leaving
				' bMigrationComplete False so the partial copy is removed.
				Select Case DestTask.status
					Case task_status_type.cancelled
						Throw New ApplicationException("User Aborted the Migration at " & DateTime.Now.ToShortDateString & " " & DateTime.Now.ToShortTimeString)
					Case task_status_type.failure
						Throw New ApplicationException(String.Join(Environment.NewLine, DestTask.error_info))
					Case task_status_type.success
						bMigrationComplete = PerformMigrationFinalization(DestTask, oSrcVMSnapInfo, sNewMachine)
				End Select
			Catch ex As Exception
				' During an abort only the message is logged, not the full exception.
				If Me.Abort Then
					AddError(ex.Message)
				Else
					AddException(ex)
				End If
			Finally
				' Cleanup order matters: the pre-existing and partial machines are deleted through
				' m_oDestinationSSHClient, so that client is disposed last.
				CleanUpExportBasedJob(m_oVM, oSrcVMSnapInfo)
				If Not oRestPointRef Is Nothing Then
					CleanUpPreexitingMachine(m_oDestSession, oRestPointRef)
				End If

				' clean the migrated machine only if the migration is not a success.
				If Not bMigrationComplete AndAlso Not oSrcVMSnapInfo Is Nothing Then
					AddInfo("Looking for partially migrated Machine [" & oSrcVMSnapInfo.SnapshotName)
					Dim oFoundRestPointRef As XenRef(Of XenAPI.VM) = FindVMRef(m_oDestSession, oSrcVMSnapInfo.SnapshotName)
					If Not oFoundRestPointRef Is Nothing Then
						AddInfo("Removing partially migrated Machine [" & oSrcVMSnapInfo.SnapshotName)
						KillVMAndStorage(m_oDestinationSSHClient, m_oDestSession, CType(oFoundRestPointRef, String), True, False)
					End If

				End If

				If Not m_oDestinationSSHClient Is Nothing Then
					m_oDestinationSSHClient.Dispose()
					m_oDestinationSSHClient = Nothing
				End If
			End Try

			Return bMigrationComplete
		End Function


		''' <summary>
		''' Opens the source export stream and the destination import stream, both tied to their
		''' tasks, and copies export to import, reporting progress every 0.3 s; the Using blocks
		''' close the import stream before the export stream.
		''' </summary>
		Private Sub StreamedMigrate(ByVal stats As ProgressStatistic, ByVal oVMOrSnapInfo As VMOrSnapshotInfo)

			Using oOldHTTPStream As Stream = GetExportHTTPStream(m_oSession, m_oTaskRef.opaque_ref, oVMOrSnapInfo.UUID)
				Using oNewHTTPStream As Stream = GetImportHTTPStream(m_oDestSession, m_oDestTaskRef.opaque_ref, m_oJob.Migrate.StorageId, m_oJob.Migrate.WithRestore)
					Dim args As New CopyFromArguments(New ProgressChange(AddressOf stats.ProgressChange), TimeSpan.FromSeconds(0.3))
					StreamHelper.CopyFrom(oNewHTTPStream, oOldHTTPStream, args)
				End Using
			End Using

		End Sub

		''' <summary>
		''' Builds the export and import URLs and pipes one into the other with curl over the base
		''' SSH client. A 2 s timer parses curl's latest stderr progress line into the stats, and
		''' the command's completion callback stops the timer.
		''' </summary>
		Private Sub DirectMigrate(ByVal stats As ProgressStatistic, ByVal oVMOrSnapInfo As VMOrSnapshotInfo)

			Me.m_oTmrProgress = New Timers.Timer(2000)
			AddHandler Me.m_oTmrProgress.Elapsed, Sub()
													  Dim lBytesTransferred As Long
													  Dim dRate As Double
													  Try
														  If Not Me.m_oMigrateCmd Is Nothing Then
															  ' Converting NewLine to a Char array splits on CR
															  ' and LF separately, so Last() takes the most recent
															  ' progress line curl wrote.
															  Globals.ParseCURLOutput(Me.m_oMigrateCmd.Error.Split(CType(Environment.NewLine, Char())).Last(), lBytesTransferred, dRate)
														  End If
														  ' The same count is passed as both read and written;
														  ' when no command exists yet it reports 0, and a
														  ' parse error just skips that tick.
														  stats.ProgressChange(lBytesTransferred, lBytesTransferred, Nothing)
													  Catch ex As Exception
													  End Try
												  End Sub

			Dim sSourceURL As String = ServerTools.GetExportHTTPStreamURL(m_oSession.Url, m_oSession.uuid, m_oTaskRef.opaque_ref, oVMOrSnapInfo.UUID, m_oJob.VMs.CompressBeforeTransmit)
			Dim sDestURL As String = ServerTools.GetImportHTTPStreamURL(m_oDestSession.Url, m_oDestSession.uuid, m_oDestTaskRef.opaque_ref, m_oJob.Migrate.StorageId, m_oJob.Migrate.WithRestore)

			' The first curl downloads the export and the second uploads stdin (-T -); -s silences
			' the second so stderr carries only the first's progress, and the empty header drops
			' Transfer-Encoding.
			Dim sCmdToExecute As String = "curl -H 'Transfer-Encoding:' -k '{0}' | curl -s -H 'Transfer-Encoding:' -k -T - '{1}'"
			' Each ' becomes '\'' (close quote, escaped quote, reopen), so the URLs stay inside
			' the shell's single quotes.
			sCmdToExecute = String.Format(sCmdToExecute, sSourceURL.Replace("'", "'\''"), sDestURL.Replace("'", "'\''"))
			' The session id is masked before logging, e.g. "session_id=abc&x" is logged as
			' "session_id=***&x".
			Me.AddInfo("Server to Server migration Command is : " & Text.RegularExpressions.Regex.Replace(sCmdToExecute, "(session_id=)[^&']*", "$1***"))
			Me.m_oMigrateCmd = Me.m_oSSHClient.CreateCommand(sCmdToExecute)

			Dim ar As IAsyncResult = Me.m_oMigrateCmd.BeginExecute(Sub(r)
																	   Me.m_oTmrProgress.Stop()
																	   Me.m_oTmrProgress.Enabled = False
																   End Sub)

			' Progress parsing starts only after curl has had 2 s to write output.
			Threading.Thread.Sleep(2000)

			Me.m_oTmrProgress.Start()
			Try
				' EndExecute blocks until the pipe finishes; the Finally block stops the timer
				' even if it throws.
				Me.m_oMigrateCmd.EndExecute(ar)
			Finally
				Me.m_oTmrProgress.Stop()
			End Try

			PostCommandResults(m_oMigrateCmd)

		End Sub

		''' <summary>
		''' The imported VM's reference comes from the destination task's result; if it is empty the
		''' migration is treated as failed. The source is deleted only when ShutdownSourceMachine is
		''' set and SafeShutdown returns True, and retention runs after the rename so the new copy
		''' is counted.
		''' </summary>
		Private Function PerformMigrationFinalization(ByVal oDestTask As XenAPI.Task, ByVal oVMOrSnapInfo As VMOrSnapshotInfo, ByVal sNewVMName As String) As Boolean

			AddInfo("Looking for migrated Machine...")

			Dim sDestVMRef As String = oDestTask.GetResultOpaqueRef()

			If String.IsNullOrEmpty(sDestVMRef) Then
				Throw New ApplicationException("The migrated machine could not be located. The migration may have failed.")
			End If

			VM.set_name_description(m_oDestSession, sDestVMRef, "Migrated/Replicated by Obmeno on " & System.DateTime.Now.ToLongDateString)
			VM.set_name_label(m_oDestSession, sDestVMRef, sNewVMName)

			' Set Networks On Destination
			RaiseUpdate("Mapping Networks...", True)
			SetVIFs(m_oVM.opaque_ref, sDestVMRef, m_oJob.Migrate.NetworkMap)

			If m_oJob.Migrate.ShutdownSourceMachine Then
				RaiseUpdate("Shutting down machine [" & m_sMachine & "]", True)
				If SafeShutdown(m_oSession, m_oVM.opaque_ref, False) Then
					If m_oJob.Migrate.DeleteSourceMachine Then
						RaiseUpdate("Removing virtual machine [" & m_sMachine & "]", True)
						KillVMAndStorage(m_oSSHClient, m_oSession, m_oVM.opaque_ref, False, False)
					End If
				End If
			End If

			EnforceRetentionPeriods(sNewVMName)

			If m_oJob.Migrate.StartDestinationMachine Then
				RaiseUpdate("Starting machine [" & sNewVMName & "]", True)
				SafeStart(m_oDestSession, sDestVMRef, False)
			End If

			Return True
		End Function

		''' <summary>
		''' Returns the number removed. In VB Like, '#' matches any digit, so each '#' is bracketed
		''' to match literally: "Migrated#vm1#*" becomes "Migrated[#]vm1[#]*". The matches are
		''' sorted oldest first and the oldest are deleted; with 5 found and RetentionCount 3,
		''' indices 0 and 1 go and iDeleteCount ends at 2.
		''' </summary>
		Private Function EnforceRetentionPeriods(ByVal sNewVMName As String) As Integer
			Dim iDeleteCount As Integer

			If m_oJob.Migrate.RetentionCount.HasValue AndAlso (m_oJob.Migrate.RetentionCount > 0) Then
				Dim sWildCard As String = MIGRATED_PREFIX & m_sMachine & "#*"
				sWildCard = sWildCard.Replace("#", "[#]")

				AddInfo("Enforcing VM retention...")
				AddInfo("Finding all VMs matching [" & sWildCard & "]")
				' Snapshots and templates are excluded, so the is_a_snapshot value passed to
				' KillVMAndStorage below is False for every match.
				Dim lstFoundVMs As List(Of VM) = (From kvp As KeyValuePair(Of XenRef(Of VM), VM) In VM.get_all_records(m_oDestSession) Where (kvp.Value.name_label Like sWildCard AndAlso Not kvp.Value.is_a_snapshot AndAlso Not kvp.Value.is_a_template) Select kvp.Value).ToList()
				lstFoundVMs.Sort(New VMDateComparer)

				Dim lPreExistingCount As Integer = lstFoundVMs.Count
				Dim iExceeding As Integer = lPreExistingCount - m_oJob.Migrate.RetentionCount
				If iExceeding > 0 Then
					AddInfo("" & lstFoundVMs.Count & " matching VMs were found, " & m_oJob.Migrate.RetentionCount & " are allowed. Retention Clean Up starting.")
					' Too many restore points exist, we must delete a few.
					For iDeleteCount = 0 To iExceeding - 1
						Dim oVM As VM = lstFoundVMs(iDeleteCount)
						KillVMAndStorage(m_oDestinationSSHClient, oVM.uuid, oVM.is_a_snapshot, True, False)
					Next
				Else
					AddInfo("Clean up not required. Only " & lstFoundVMs.Count & " matching VMs were found, " & m_oJob.Migrate.RetentionCount & " are allowed.")
				End If

				AddInfo("Retention completed. Removed " & iDeleteCount & " VMs.")
			End If

			Return iDeleteCount
		End Function

		''' <summary>
		''' Iterates through the source and destination VM's network connections.
		''' </summary>
		Protected Sub SetVIFs(ByVal oSrcVMRef As String, ByVal sDestVMRef As String, ByVal lstSelection As List(Of NetworkMapping))

			Try
				If lstSelection.Count > 0 Then
					Dim oOldVIF As VIF
					Dim oOldNet As Network
					Dim oNewVIF As XenRef(Of VIF)
					Dim lstCurentDestinationVIFs As New Dictionary(Of String, XenRef(Of VIF))

					For Each oVifRef As XenRef(Of VIF) In VM.get_VIFs(m_oDestSession, sDestVMRef)
						' Two destination VIFs with the same device would make Add throw and end
						' the mapping in the Catch block.
						lstCurentDestinationVIFs.Add(VIF.get_device(m_oDestSession, oVifRef), oVifRef)
					Next

					For Each oVifRef As XenRef(Of VIF) In VM.get_VIFs(m_oSession, oSrcVMRef)
						oOldVIF = VIF.get_record(m_oSession, oVifRef)
						oOldNet = Network.get_record(m_oSession, oOldVIF.network)
						' The first matching mapping wins; a mapping with an empty destination
						' counts as no mapping and produces the warning below.
						Dim oMap As NetworkMapping = lstSelection.FirstOrDefault(Function(n) (n.SrcNetworkUUID = oOldNet.uuid AndAlso Not String.IsNullOrEmpty(n.DestNetworkUUID)))

						If Not oMap Is Nothing Then
							oOldVIF.VM = New XenRef(Of VM)(sDestVMRef)
							oOldVIF.network = Network.get_by_uuid(m_oDestSession, oMap.DestNetworkUUID)

							If lstCurentDestinationVIFs.TryGetValue(oOldVIF.device, oNewVIF) Then
								AddInfo("Reconfiguring Network Interface [" & oOldVIF.device & "] on destination.")
								VIF.destroy(m_oDestSession, oNewVIF)
								VIF.create(m_oDestSession, oOldVIF)
							End If

						Else
							AddWarning("The Job did not specify a network migration for  " & oOldNet.name_label)
						End If
					Next
				Else
					' No Network map required.
				End If

			Catch ex As Exception
				AddError("An error occurred while mapping Networks. Details : " & ex.Message)
			End Try

		End Sub

		Protected Overrides ReadOnly Property ActionVerb() As String
			Get
				Return "Migrating/Replicating"
			End Get
		End Property

		Protected Overrides ReadOnly Property DestinationDisplayName() As String
			Get
				Return m_oJob.Migrate.DestinationServer.ServerAddress
			End Get
		End Property

		Protected Overrides Sub PostInternalProcessJob()
		End Sub

		Protected Overrides Sub PreInternalProcessJob()
		End Sub

		''' <summary>
		''' Reads the record to get its uuid and snapshot flag; it needs m_oDestinationSSHClient, so
		''' it must run before ProcessVM disposes that client.
		''' </summary>
		Protected Sub CleanUpPreexitingMachine(ByVal oSession As Session, ByVal oExistingNewVMRef As XenRef(Of XenAPI.VM))
			If Not oExistingNewVMRef Is Nothing Then
				RaiseUpdate("Removing Pre-existing Machine...", True)
				Dim oExistingNewVM As VM = VM.get_record(oSession, CType(oExistingNewVMRef, String))

				KillVMAndStorage(m_oDestinationSSHClient, oExistingNewVM.uuid, oExistingNewVM.is_a_snapshot, True, False)

			End If

		End Sub

		''' <summary>
		''' Estimates the total size from the source task's progress fraction: 200 MB read at
		''' progress 0.25 gives 800 MB. It returns Nothing while progress is 0 or if the call fails.
		''' </summary>
		Private Function GetLength(ByVal oStats As ProgressStatistic) As Long?
			Dim lLength As Long? = Nothing
			Try
				Dim dProgress As Double = XenAPI.Task.get_progress(m_oSession, CType(m_oTaskRef, String))
				If dProgress > 0 Then
					lLength = CLng(oStats.BytesRead / dProgress)
				End If
			Catch ex As Exception
			End Try
			Return lLength
		End Function

		''' <summary>
		''' Orders VMs by the third '#' segment, parsed as yyyy-MMM-dd-HH-mm with the current
		''' culture, which is also the culture the stamps are written in. Names without exactly
		''' three segments or with an unparsable stamp keep Date's default value, so they sort first
		''' and are deleted first.
		''' </summary>
		Private Class VMDateComparer
			Implements IComparer(Of VM)

			Public Function Compare(x As VM, y As VM) As Integer Implements System.Collections.Generic.IComparer(Of VM).Compare
				Dim dtX As Date = Nothing
				Dim dtY As Date = Nothing

				Dim sNameX As String() = x.name_label.Split("#"c)
				Dim sNameY As String() = y.name_label.Split("#"c)

				If (sNameX.Length = 3) Then
					Date.TryParseExact(sNameX(2), "yyyy-MMM-dd-HH-mm", Nothing, Globalization.DateTimeStyles.AssumeLocal, dtX)
				End If

				If (sNameY.Length = 3) Then
					Date.TryParseExact(sNameY(2), "yyyy-MMM-dd-HH-mm", Nothing, Globalization.DateTimeStyles.AssumeLocal, dtY)
				End If

				Return dtX.CompareTo(dtY)
			End Function

		End Class

	End Class
End Namespace
