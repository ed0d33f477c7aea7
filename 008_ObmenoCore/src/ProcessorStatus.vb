Imports Ionic
Imports Ionic.Zip
Imports Melvevan.Libraries.VelviTia
Imports Melvevan.Libraries.VelviTia.General
Imports System.Collections.Concurrent
Imports XenAPI

Namespace Obmeno.Core

	''' <summary>
	''' Serializable job status: overall progress and outcome, last message, restore references,
	''' per-VM details and a log, with Nothing marking values not yet set.
	''' </summary>
	<Serializable()> _
	Public Class ProcessorStatus
		Public Progress As Double?
		Public Success As Boolean?
		Public LastMessage As String
		Public VM As New VMInfo()
		Public RestoringFrom As String
		Public RestoredVMRef As String
		Public JobUniqueId As String

		Public ProcessingLog As New Text.StringBuilder

		''' <summary>
		''' Compresses a snapshot of the log text as it stands at call time.
		''' </summary>
		Public Function GetCompressedLog() As String
			Return CompressString(ProcessingLog.ToString())
		End Function

		''' <summary>
		''' Resets progress, success, the log and the VM details; LastMessage, RestoringFrom,
		''' RestoredVMRef and JobUniqueId are kept.
		''' </summary>
		Public Sub Clear()
			Me.Progress = Nothing
			Me.Success = Nothing
			Me.ProcessingLog = New Text.StringBuilder
			VM.Clear()
		End Sub

		''' <summary>
		''' Per-machine counters and log; its Clear resets CurrentMachine to an empty string and the
		''' rest to Nothing.
		''' </summary>
		<Serializable()> _
		Public Class VMInfo
			Public CurrentMachine As String
			Public Progress As Double?
			Public BytesRead As Long?
			Public BytesWritten As Long?

			Public Duration As TimeSpan?
			Public EstimatedDuration As TimeSpan?
			Public Rate As Double?
			Public AverageRate As Double?
			Public Success As Boolean?

			Public ProcessingLog As New Text.StringBuilder

			Public Function GetCompressedLog() As String
				Return CompressString(ProcessingLog.ToString())
			End Function

			Public Sub Clear()
				Me.CurrentMachine = ""
				Me.Progress = Nothing
				Me.BytesRead = Nothing
				Me.BytesWritten = Nothing
				Me.Duration = Nothing
				Me.EstimatedDuration = Nothing
				Me.Rate = Nothing
				Me.AverageRate = Nothing
				Me.Success = Nothing
				Me.ProcessingLog = New Text.StringBuilder
			End Sub
		End Class

	End Class

End Namespace
