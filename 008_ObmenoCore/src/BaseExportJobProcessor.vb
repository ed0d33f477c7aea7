' Runs an export job in three steps. It first picks the VMs, either by matching ordinary VMs on
' the XenAPI session against the job's dynamic filter or by taking the job's fixed list. It then
' processes each VM on its own task, with a semaphore capping how many run at once. Subclasses
' supply the pre- and post-job hooks and the per-VM processor. CreateVMProcessor routes each
' processor's events back through this job.
Imports Obmeno.Core.Jobs
Imports XenAPI
Imports System.Threading
Imports Melvevan.Libraries.VelviTia

Namespace Obmeno.Core

	Public MustInherit Class BaseExportJobProcessor
		Inherits BaseJobProcessor


#Region " Member Variables "

		Private m_oUNC As UNCAccessWithCredentials
		Private _pool As Semaphore

#End Region

		Protected MustOverride Sub PerformPreJobProcessingTasks()
		Protected MustOverride Sub PerformPostJobProcessingTasks()
		Protected MustOverride Function InternalCreateVMProcessor(oVMInfo As VMInfo) As BaseVMExportProcessor

		Private Function IsFilterMatch(sFilter As String, oVM As VM) As Boolean
			Return IsFilterMatch(sFilter, oVM.name_label, oVM.name_description, oVM.tags, oVM.power_state.ToString)
		End Function

		''' <summary>
		''' A filter containing '=' is read as ';'-separated column=pattern or column!=pattern
		''' queries that must all hold. '!=' is first rewritten to '~' so the split and the negation
		''' test can find it. Matching uses VB Like on lower-cased text. Example:
		''' 'name=web*;tag!=test' against a VM named Web01 tagged Test. The name query passes, but
		''' the tag query matches and is negated, so the result is False. An empty filter matches
		''' everything.
		''' </summary>
		Public Shared Function IsFilterMatch(sFilter As String, sDisplayName As String, sDecsription As String, asTags As String(), sStatus As String) As Boolean
			Dim bRet As Boolean
			If Not String.IsNullOrEmpty(sFilter) Then
				If sFilter.Contains("=") Then
					bRet = True
					sFilter = sFilter.Replace("!=", "~")
					Dim asQueries = sFilter.ToLower.Split(";".ToCharArray)
					' bRet enters each query as True, because the loop exits on the first False.
					' So a query with an unknown column, an empty pattern or other than two parts
					' leaves the result unchanged.
					For Each sQuery In asQueries
						Dim asParts = sQuery.Split("=~".ToCharArray)
						If asParts.Count = 2 Then
							Dim sCol = asParts(0).ToLower
							Dim sCriteria = asParts(1).ToLower
							If sCriteria <> "" Then
								Select Case sCol
									Case "name"
										bRet = LikeOperator.LikeString(sDisplayName.ToLower, sCriteria, CompareMethod.Binary)
									Case "description"
										bRet = LikeOperator.LikeString(sDecsription.ToLower, sCriteria, CompareMethod.Binary)
									Case "status", "state"
										bRet = LikeOperator.LikeString(sStatus.ToLower, sCriteria, CompareMethod.Binary)
									Case "tag"
										bRet = asTags.Any(Function(tag) LikeOperator.LikeString(tag.ToLower, sCriteria, CompareMethod.Binary))
								End Select

								If sQuery.Contains("~") Then 'Not Apply, Negates it.
									bRet = Not bRet
								End If
							End If
						End If

						If Not bRet Then bRet = False
						If Not bRet Then Exit For

					Next


				Else 'Ensure a match on any of the fields..

					' Without '=', the text may match the name, the description or any tag, but
					' not the power state. Plain text such as 'web' becomes '*web*', a contains
					' match.
					Dim sFilterText = GetFilterText(sFilter)
					bRet =
						LikeOperator.LikeString(sDisplayName.ToLower, sFilterText.ToLower, CompareMethod.Binary) OrElse
						LikeOperator.LikeString(sDecsription.ToLower, sFilterText.ToLower, CompareMethod.Binary) OrElse
						asTags.Any(Function(tag) LikeOperator.LikeString(tag.ToLower, sFilterText.ToLower, CompareMethod.Binary))


				End If
			Else
				bRet = True
			End If
			Return bRet
		End Function

		Public Shared Function GetFilterText(sFilter As String) As String
			If sFilter.Contains("*") OrElse sFilter.Contains("?") Then
				Return sFilter
			Else
				Return "*" & sFilter & "*"
			End If
		End Function

#Region " Public Interface "

		''' <summary>
		''' Re-raises each processor's start, progress and complete events as this job's own and
		''' feeds its relayed status into AssessOverallStatus, so listeners on the job see every VM.
		''' </summary>
		Public Function CreateVMProcessor(oVMInfo As VMInfo) As BaseVMExportProcessor
			Dim oProcessor As BaseVMExportProcessor = InternalCreateVMProcessor(oVMInfo)
			AddHandler oProcessor.VMStarted, Sub(s As String, e As VMStatus) RaiseVMStarted(s, e)
			AddHandler oProcessor.VMProgress, Sub(s As String, e As VMStatus) RaiseVMProgress(s, e)
			AddHandler oProcessor.VMComplete, Sub(s As String, e As VMStatus) RaiseVMComplete(s, e)
			AddHandler oProcessor.RelayStatus, Sub(status As Globals.StatusEnum) AssessOverallStatus(status)
			Return oProcessor
		End Function

#End Region

		Protected Overrides Async Function InternalProcessJobAsync() As Task
			Dim aoVMs As New List(Of VMInfo)
			If m_oJob.VMs.UseDynamicFilter Then
				LogInfo($"Finding VMs based on Dynamic Filter : {m_oJob.VMs.DynamicFilter}")
				'MODE BASED ON XENAPI
				For Each oRecord In VM.get_all_records(m_oSession)
					If Not oRecord.Value.is_a_snapshot AndAlso Not oRecord.Value.is_a_template AndAlso Not oRecord.Value.is_control_domain AndAlso
				IsFilterMatch(m_oJob.VMs.DynamicFilter, oRecord.Value) Then
						aoVMs.Add(New Jobs.VMInfo With {.DisplayName = oRecord.Value.name_label, .UUID = oRecord.Value.uuid})
					End If
				Next
			Else
				aoVMs.AddRange(m_oJob.VMs.IncludedVMs)
			End If

			m_oStatus.TotalVMs = aoVMs.Count

			' Runs outside the Try below, so an exception here skips the post-job tasks.
			PerformPreJobProcessingTasks()

			' Clamps the pool between 1 and the VM count. With MaxConncurrentActions 4 and 10 VMs
			' it holds 4; with 0 VMs or a limit of 0 it holds 1, keeping the semaphore's maximum
			' valid.
			Dim cConcurr As Integer = Math.Max(1, Math.Min(m_oJob.Transfer.MaxConncurrentActions, aoVMs.Count))
			_pool = New Semaphore(cConcurr, cConcurr)

			Dim laskTasks = New List(Of Task)

			For Each oVM In aoVMs
				' Each task waits for a semaphore slot before building its processor. The Finally
				' copies the processor's log and frees the slot even when ProcessVM throws.
				Dim asklt = Task.Run(Sub()
										 Dim oProcessor As BaseVMExportProcessor = Nothing
										 _pool.WaitOne()
										 Try
											 oProcessor = CreateVMProcessor(oVM)
											 oProcessor.ProcessVM()
										 Finally
											 If oProcessor IsNot Nothing Then m_oStatus.ProcessingLog.Append(oProcessor.Status.ProcessingLog)
											 _pool.Release()
										 End Try
									 End Sub)
				laskTasks.Add(asklt)
			Next


			Try
				Await Task.WhenAll(laskTasks)
				'Job Complete handle status
				RaiseUpdate("Complete", False)
			Catch ex As Exception
				Throw
			Finally

				' Runs after every task has ended, including when WhenAll rethrows a VM failure.
				PerformPostJobProcessingTasks()

			End Try
		End Function

	End Class

End Namespace
