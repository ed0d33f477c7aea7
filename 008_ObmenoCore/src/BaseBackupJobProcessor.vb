' Prepares and cleans up a backup job's destination. Before VMs are processed it clears the
' last-run size, duration and message, and it may open a credentialed connection to the backup
' location. Afterwards it disposes that connection.
Imports Obmeno.Core.Jobs
Imports Melvevan.Libraries.VelviTia

Namespace Obmeno.Core

	Public MustInherit Class BaseBackupJobProcessor
		Inherits BaseExportJobProcessor


#Region " Member Variables "

		Private m_oUNC As UNCAccessWithCredentials

#End Region

#Region " Constructors "

		Protected Sub New()

		End Sub

#End Region

		Protected Overrides Sub PerformPreJobProcessingTasks()

			m_oJob.Backup.LastBackupSize = 0
			m_oJob.LastRun.Duration = Nothing
			m_oJob.LastRun.Message = ""

			' A connection is opened only when a UNC user name is set. If it fails, the job stops
			' before any VM is processed.
			If Not String.IsNullOrEmpty(Job.Backup.UNCUserName) Then

				m_oUNC = New UNCAccessWithCredentials
				If Not m_oUNC.NetUseWithCredentials(Job.Backup.BackupLocation, Job.Backup.UNCUserName, Job.Backup.UNCDomain, Job.Backup.UNCPassword) Then
					Throw New ApplicationException($"Unable to access : {Job.Backup.BackupLocation}")
				End If

			End If

		End Sub

		Protected Overrides Sub PerformPostJobProcessingTasks()
			If m_oUNC IsNot Nothing Then m_oUNC.Dispose()
		End Sub

	End Class

End Namespace
