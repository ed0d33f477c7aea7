' Exposes an HTTP API under the "job" route prefix for managing jobs, licensing and job schedules.
' Each action hands the work to JobManager, LicensingManager or ScheduleTaskManager and returns
' either a typed value or an HttpResponseMessage with a text message and status code. The lock
' flag from JobManager.GetJobState decides whether deleting, locking and saving go ahead. Whether
' a job is running, its live status and aborting it come only from the shared Helpers.RunningJobs
' collection, not from JobManager. Actions that catch exceptions trace them and turn them into a
' 500 response or a default return value.
Imports System.Web.Http
Imports System.Web.Http.Results
Imports Obmeno.Core
Imports System.Net.Http
Imports System.Text
Imports Melvevan.Libraries.VelviTia.Licensing
Imports Obmeno.Core.Jobs
Imports Obmeno

Namespace Obmeno.API
	''' <summary>
	''' Every route below is relative to this prefix, so for example the lock action answers at
	''' job/lockjob.
	''' </summary>
	<RoutePrefix("job")>
	Public Class JobController
		Inherits BaseObmenoController


		''' <summary>
		''' Get Server Version information.
		''' </summary>
		''' <returns>Obmeno.Core.ServerVersionInfo</returns>
		<HttpGet, Route("getserverversion")>
		Public Function GetServerVersion() As Obmeno.Core.Models.ServerVersionInfo
			Trace()

			Dim result As New Obmeno.Core.Models.ServerVersionInfo
			Dim vi As FileVersionInfo = Melvevan.Libraries.VelviTia.ErrorHandling.cDebugInfo.GetVersionInfo
			result.Version = vi.ProductVersion.ToString
			result.CompanyName = vi.CompanyName
			result.Id = Obmeno.API.Helpers.ServerGUID
			result.LegalCopyright = vi.LegalCopyright
			' Counts the entries in the in-memory running list at the moment of the call, not the
			' jobs stored by JobManager.
			result.RunningJobs = Obmeno.API.Helpers.RunningJobs.Count

			' Licensing is looked up by the server's product code, so activation, deactivation and
			' this check all act on the same license record.
			Dim li As LicenseInfo = LicensingManager.GetLicenseInformation(obmeno.API.Helpers.ProductCode)
			Dim sb As New StringBuilder
			' A valid license fills LicenseInfo with four labelled lines (name, company, expiry,
			' serial). An invalid one carries only the status message from the licensing library.
			If li.IsValid Then
				sb.AppendLine("Full Name  : " & li.FullName)
				sb.AppendLine("Company    : " & li.Company)
				sb.AppendLine("Expires    : " & li.ExpiryDate.ToString)
				sb.AppendLine("Serial No. : " & li.SerialNumber)
				result.IsLicensed = True
			Else
				sb.AppendLine(li.StatusMessage)
				result.IsLicensed = False
			End If
			result.LicenseInfo = sb.ToString

			vi = Nothing

			' GetJobs rethrows its exceptions, so a failure to list jobs makes this whole endpoint
			' fail instead of returning a partial result.
			Dim Backupjobs As List(Of ObmenoJob) = GetJobs(ObmenoJob.JobTypeEnum.Backup)
			Dim Migrationjobs As List(Of ObmenoJob) = GetJobs(ObmenoJob.JobTypeEnum.Migration)

			' JobCount adds only the Backup and Migration lists; Replication jobs are not counted.
			' For example, 3 backup and 2 migration jobs give 5.
			result.JobCount = Backupjobs.Count + Migrationjobs.Count


			Return result
		End Function

		''' <summary>
		''' Has a license been applied and is it OK??
		''' </summary>
		''' <returns>Boolean - true if a license exists, else false.</returns>
		<HttpGet, Route("islicensed")>
		Public Function IsLicensed() As Boolean
			' Gives the same validity flag that GetServerVersion reports as IsLicensed, without
			' building the summary text.
			Return LicensingManager.GetLicenseInformation(obmeno.API.Helpers.ProductCode).IsValid
		End Function

		''' <summary>
		''' Activate the License
		''' </summary>
		''' <param name="sSerialNumber">The Serial Number</param>
		''' <returns>Information indicates success/failure...</returns>
		<HttpGet, Route("activatelicense")>
		Public Function ActivateLicense(<FromUri(Name:="serial")> ByVal sSerialNumber As String) As HttpResponseMessage
			Trace()
			Dim result As New HttpResponseMessage
			Dim sReponse As String = ""
			Try

				Dim lm = New LicensingManager
				' Activation is a two-step process: first the serial is validated against the
				' product code, and only on success is the returned license data saved locally.
				Dim alr = lm.ActivateLicense(sSerialNumber, obmeno.API.Helpers.ProductCode)
				If alr.Success Then
					LicensingManager.SaveLicenseData(obmeno.API.Helpers.ProductCode, alr.Value)
					sReponse = "Your License has been applied"
					result.StatusCode = Net.HttpStatusCode.OK
				Else
					' A rejected activation returns 417 with the licensing library's message as
					' the body; 500 is kept for thrown exceptions.
					result.StatusCode = Net.HttpStatusCode.ExpectationFailed
					sReponse = alr.Message
				End If
				' The library message is traced on both outcomes, including the success path where
				' the body shows a fixed text.
				Trace(alr.Message)
				result.Content = New StringContent(sReponse)
			Catch ex As Exception
				result.StatusCode = Net.HttpStatusCode.InternalServerError
				result.Content = New StringContent(ex.Message)

				Trace(ex.ToString)
			End Try
			Return result
		End Function

		<HttpGet, Route("deactivatelicense")>
		Public Function DeactivateLicense() As HttpResponseMessage
			Trace()
			Dim hrmResult As New HttpResponseMessage
			Dim sReponse As String = ""
			Try
				Dim lm = New LicensingManager
				Dim li As LicenseInfo = LicensingManager.GetLicenseInformation(obmeno.API.Helpers.ProductCode)
				' Without a stored serial number there is nothing to deactivate remotely, so the
				' request ends with 417 and nothing is changed locally.
				If Not li.SerialNumber = "" Then
					Dim sres = lm.DeactivateLicense(li.SerialNumber, li.ProductCode)
					If sres.Success Then
						' The local license is deleted only after remote deactivation succeeds. A
						' failed deactivation leaves the stored license in place.
						LicensingManager.DeleteLicense(obmeno.API.Helpers.ProductCode)
						sReponse = "Your License has been removed"
						hrmResult.StatusCode = Net.HttpStatusCode.OK
					Else
						hrmResult.StatusCode = Net.HttpStatusCode.ExpectationFailed
						sReponse = sres.Message
					End If
				Else
					sReponse = "Unable to determine your Serial Number"
					hrmResult.StatusCode = Net.HttpStatusCode.ExpectationFailed
				End If
				Trace(sReponse)
				hrmResult.Content = New StringContent(sReponse)
			Catch ex As Exception
				hrmResult.StatusCode = Net.HttpStatusCode.InternalServerError
				hrmResult.Content = New StringContent(ex.Message)
				Trace(ex.ToString)
			Finally
				' Runs on every path, including the exception path, so the response is always
				' marked as text.
				hrmResult.Content.Headers.ContentType = New System.Net.Http.Headers.MediaTypeHeaderValue("application/text")
			End Try

			Return hrmResult
		End Function

		<HttpGet, Route("deletejob")>
		Public Function DeleteJob(<FromUri(Name:="id")> ByVal sUniqueId As String) As Boolean
			Trace()
			Dim bResult As Boolean
			Try
				' A locked job is never deleted and the call returns False; the lock must be
				' released first, for example through unlockjob.
				If Not JobManager.GetJobState(sUniqueId).HasFlag(JobManager.JobStateEnum.Locked) Then
					bResult = JobManager.DeleteJob(sUniqueId)
					Trace("Deleted Job with id : " & sUniqueId)
				Else
					Trace("Cant delete locked Job with id : " & sUniqueId)
				End If
			Catch ex As Exception
				Trace(ex.ToString)
			End Try
			' Stays False when the job is locked or an exception was thrown; otherwise it holds
			' whatever JobManager.DeleteJob returned.
			Return bResult
		End Function

		''' <summary>
		''' Return a single job
		''' </summary>
		''' <param name="sUniqueId">Job unique identifier.</param>
		''' <returns>Obmeno.Core.Jobs.ObmenoJob</returns>
		<HttpGet, Route("getjob")>
		Public Function GetJob(<FromUri(Name:="id")> ByVal sUniqueId As String) As Jobs.ObmenoJob
			Trace()
			Dim result As Jobs.ObmenoJob
			Try
				' If the lookup throws, the exception is traced and the method returns Nothing, so
				' callers must treat Nothing as "not found or failed".
				result = JobManager.GetJob(sUniqueId)
				Trace("Found Job with id : " & result.UniqueID)
			Catch ex As Exception
				Trace(ex.ToString)
			End Try
			Return result
		End Function

		Private Function GetJobs(ByVal eType As ObmenoJob.JobTypeEnum) As List(Of ObmenoJob)
			Trace()
			Dim result As List(Of Jobs.ObmenoJob)
			Try
				' Shared by the list endpoints and GetServerVersion. Unlike the other actions it
				' traces and then rethrows, so errors reach the caller.
				result = JobManager.GetJobs(eType)
				Trace("Found : " & result.Count.ToString & " Jobs")
			Catch ex As Exception
				Trace(ex.ToString)
				Throw ex
			End Try

			Return result
		End Function

		''' <summary>
		''' List all jobs of type Backup
		''' </summary>
		''' <returns><![CDATA[List(Of Obmeno.Core.Jobs.ObmenoJob)]]></returns>
		<HttpGet, Route("getbackupjobs")>
		Public Function GetBackupJobs() As List(Of ObmenoJob)
			' The job type enum is the only thing that separates the Backup, Replication and
			' Migration list endpoints.
			Return GetJobs(ObmenoJob.JobTypeEnum.Backup)
		End Function

		<HttpGet, Route("getreplicationjobs")>
		Public Function GetReplicationJobs() As List(Of ObmenoJob)
			Return GetJobs(ObmenoJob.JobTypeEnum.Replication)
		End Function

		''' <summary>
		''' Save a copy of the posted job under a new id and a new name, and return the copy.
		''' </summary>
		<HttpPost, Route("clonejob")>
		Public Function CloneJob(<FromBody()> ByVal job As ObmenoJob) As ObmenoJob
			Trace()
			' The copy is made entirely by JobManager.CloneJob, and its result is returned as the
			' response.
			Return JobManager.CloneJob(job)
		End Function

		<HttpGet, Route("unlockjob")>
		Public Function UnlockJob(<FromUri(Name:="id")> ByVal sUniqueId As String) As HttpResponseMessage
			Trace()
			Dim result As New HttpResponseMessage
			Try
				Dim job As ObmenoJob = JobManager.GetJob(sUniqueId)

				' A missing job, a job that was not locked and a job that was unlocked all return
				' 200; only the message text tells them apart.
				If Not job Is Nothing Then

					' The lock is checked before unlocking so that the message can say whether a
					' lock was actually removed.
					If JobManager.GetJobState(sUniqueId).HasFlag(JobManager.JobStateEnum.Locked) Then
						JobManager.UnlockJob(job.UniqueID)
						result.StatusCode = Net.HttpStatusCode.OK
						result.Content = New StringContent("Un-Locked Job with id :  " & job.UniqueID)
						Trace("Un-Locked Job with id : " & job.UniqueID)
					Else
						result.StatusCode = Net.HttpStatusCode.OK
						result.Content = New StringContent("Job with id : " & job.UniqueID & " was not Locked.")
						Trace("Job with id : " & job.UniqueID & " was not Locked.")
					End If
				Else
					result.StatusCode = Net.HttpStatusCode.OK
					result.Content = New StringContent("Job with id : " & sUniqueId & " was not Locked because it does not exist.")
					Trace("Job with id : " & sUniqueId & " was not Locked because is does not exist.")
				End If
			Catch ex As Exception
				result.StatusCode = Net.HttpStatusCode.InternalServerError
				result.Content = New StringContent(ex.Message)
				Trace(ex.ToString)
			End Try
			Return result
		End Function

		<HttpGet, Route("lockjob")>
		Public Function LockJob(<FromUri(Name:="id")> ByVal sUniqueId As String, <FromUri(Name:="force")> ByVal bForce As Boolean) As HttpResponseMessage
			Trace()
			Dim result As New HttpResponseMessage
			Try
				Dim job As ObmenoJob = JobManager.GetJob(sUniqueId)
				Dim sResult As String
				' With force set, a lock is taken even if one already exists, replacing the
				' existing lock. Without force, a locked job gives 400. The lock is always
				' recorded with the Editing reason.
				If bForce OrElse Not JobManager.GetJobState(sUniqueId).HasFlag(JobManager.JobStateEnum.Locked) Then
					' The job is looked up first and its UniqueID is used here. When the id is not
					' found, job is Nothing and the exception lands in the catch block, so the
					' response is a 500.
					JobManager.LockJob(job.UniqueID, JobManager.LockReasonEnum.Editing)
					result.StatusCode = Net.HttpStatusCode.OK
					sResult = "You have aquired a Lock on Job : " & job.UniqueID
				Else
					result.StatusCode = Net.HttpStatusCode.BadRequest
					sResult = "You have NOT aquired a Lock on Job : " & job.UniqueID
				End If
				result.Content = New StringContent(sResult)
				Trace(sResult)
			Catch ex As Exception
				result.StatusCode = Net.HttpStatusCode.InternalServerError
				result.Content = New StringContent(ex.Message)
				Trace(ex.ToString)
			End Try
			Return result
		End Function

		''' <summary>
		''' List all Backup Job Identifiers.
		''' </summary>
		''' <returns><![CDATA[List(Of String)]]></returns>
		<HttpGet, Route("getbackupjobids")>
		Public Function GetBackupJobIds() As List(Of String)
			Trace()
			Dim result As New List(Of String)
			Try
				' Projects the backup jobs to their ids only. On error the list stays empty,
				' because it was initialised before the Try block.
				result = JobManager.GetJobs(ObmenoJob.JobTypeEnum.Backup).Select(Function(j) j.UniqueID).ToList
				Trace("Found : " & result.Count.ToString & " Job Ids")
			Catch ex As Exception
				Trace(ex.ToString)
			End Try
			Return result
		End Function

		''' <summary>
		''' List Migration jobs
		''' </summary>
		''' <returns><![CDATA[List(Of Obmeno.Core.Jobs.ObmenoJob)]]></returns>
		<HttpGet, Route("getmigrationjobs")>
		Public Function GetMigrationJobs() As List(Of ObmenoJob)
			Return GetJobs(ObmenoJob.JobTypeEnum.Migration)
		End Function

		''' <summary>
		''' Import and Return a new or existing Job
		''' </summary>
		''' <param name="sJSONData">The JSON data.</param>
		''' <param name="sDisplayName">An optional DisplayName</param>
		''' <returns>System.Net.Http.HttpResponseMessage.</returns>
		<HttpPost, Route("importjob")>
		Public Function ImportJob(<FromBody> ByVal sJSONData As String,
								  <FromUri(Name:="displayname")> Optional sDisplayName As String = Nothing) As HttpResponseMessage
			Trace()
			Dim result As New HttpResponseMessage
			Try
				' JobManager both parses the JSON and saves the job. The optional display name is
				' passed through unchanged and may be Nothing.
				Dim j As Obmeno.Core.Jobs.ObmenoJob = JobManager.ImportJSONJob(sJSONData, sDisplayName)
				Dim sResult As String
				If Not j Is Nothing Then
					sResult = "Job with id : " & j.UniqueID & " has been imported and saved."
					' On success the body is the imported job serialised as JSON. On failure the
					' body is a plain text message.
					result.Content = New ObjectContent(Of ObmenoJob)(j, New System.Net.Http.Formatting.JsonMediaTypeFormatter)
					result.StatusCode = Net.HttpStatusCode.OK
				Else
					sResult = "Job was not imported."
					result.Content = New StringContent(sResult)
					result.StatusCode = Net.HttpStatusCode.ExpectationFailed
				End If
				Trace(sResult)
			Catch ex As Exception
				result.StatusCode = Net.HttpStatusCode.InternalServerError
				result.Content = New StringContent(ex.Message)
				Trace(ex.ToString)
			Finally
				' Runs on every path, so the response is labelled application/json even when its
				' body is the plain text from the failure or exception branches.
				result.Content.Headers.ContentType = New System.Net.Http.Headers.MediaTypeHeaderValue("application/json")
			End Try

			Return result
		End Function

		<HttpPost, Route("savejob")>
		Public Function SaveJob(<FromUri(Name:="force")> ByVal bForce As Boolean, <FromBody()> ByVal job As Obmeno.Core.Jobs.ObmenoJob) As HttpResponseMessage
			Trace()
			Dim result As New HttpResponseMessage
			Try
				Dim sResult As String
				' Same force rule as lockjob: force skips the lock check. A locked job without
				' force is not saved and gets 417. The lock state is read from the posted job's
				' UniqueID.
				If bForce OrElse Not JobManager.GetJobState(job.UniqueID).HasFlag(JobManager.JobStateEnum.Locked) Then
					JobManager.SaveJob(job)
					sResult = "Job with id : " & job.UniqueID & " has been saved."
					result.StatusCode = Net.HttpStatusCode.OK
				Else
					sResult = "Job with id : " & job.UniqueID & " is Locked, and could not be saved."
					result.StatusCode = Net.HttpStatusCode.ExpectationFailed
				End If
				result.Content = New StringContent(sResult)
				Trace(sResult)
			Catch ex As Exception
				result.StatusCode = Net.HttpStatusCode.InternalServerError
				result.Content = New StringContent(ex.Message)
				Trace(ex.ToString)
			Finally
				result.Content.Headers.ContentType = New System.Net.Http.Headers.MediaTypeHeaderValue("application/text")
			End Try
			Return result
		End Function

		<HttpGet, Route("isschedulingavailable")>
		Public Function IsSchedulingAvailable() As Boolean
			Trace()
			' Scheduling is reported as available on every platform except Linux.
			Return Not Melvevan.Libraries.VelviTia.General.IsLinux
		End Function

		<HttpGet, Route("isnewts")>
		Public Function IsNewTS() As Boolean
			Trace()
			Return Core.ScheduleTaskManager.IsNewTS
		End Function

		<HttpPost, Route("getorrestoreandsyncsettings")>
		Public Function GetOrRestoreAndSyncSettings(<FromUri(Name:="id")> ByVal sUniqueId As String,
													<FromBody()> settings As Obmeno.Core.Jobs.ScheduleSettings) As Obmeno.Core.Jobs.ScheduleSettings
			Trace()
			' The posted settings object is handed to ScheduleTaskManager and then returned as the
			' response, so the caller only sees changes the manager made to that same object.
			Obmeno.Core.ScheduleTaskManager.GetOrRestoreAndSyncSettings(sUniqueId, settings)
			Return settings
		End Function

		<HttpPost, Route("commitschedule")>
		Public Function CommitSchedule(<FromUri(Name:="id")> ByVal sUniqueId As String,
									   <FromUri(Name:="descr")> ByVal sDecription As String,
													<FromBody()> settings As Obmeno.Core.Jobs.ScheduleSettings) As Boolean
			Trace()

			' The description is passed from the query string as the third argument, after the
			' settings.
			Return Core.ScheduleTaskManager.CommitSchedule(sUniqueId, settings, sDecription)
		End Function

		<HttpGet, Route("removeschedule")>
		Public Function RemoveSchedule(<FromUri(Name:="id")> ByVal sUniqueId As String) As Boolean
			Trace()
			Return Core.ScheduleTaskManager.RemoveSchedule(sUniqueId)
		End Function

		<HttpGet, Route("basictaskinfo")>
		Public Function GetBasicTaskInfo(<FromUri(Name:="id")> ByVal sUniqueId As String) As Core.Models.BasicTaskInfo
			Trace()
			Return Core.ScheduleTaskManager.GetBasicTaskInfo(sUniqueId)
		End Function

		''' <summary>
		''' Get the state of a job based on id.
		''' </summary>
		''' <param name="sUniqueId">Job identifier</param>
		''' <returns>Returns an enumeration of job states</returns>
		<HttpGet, Route("getjobstate")>
		Public Function GetJobState(<FromUri(Name:="id")> ByVal sUniqueId As String) As JobManager.JobStateEnum
			Trace()
			' The stored state from JobManager is the starting point, and the in-memory running
			' list can only add a flag to it.
			Dim sResult As JobManager.JobStateEnum = JobManager.JobStateEnum.NotFound
			sResult = JobManager.GetJobState(sUniqueId)
			If Not (From p In Obmeno.API.Helpers.RunningJobs Where p.Job.UniqueID = sUniqueId
					Select p).FirstOrDefault Is Nothing Then
				' Running is OR-ed into the existing flags rather than replacing them. For
				' example, a stored Locked state of a job that is in RunningJobs comes back as
				' Locked Or Running.
				sResult = sResult Or JobManager.JobStateEnum.Running
			End If
			Trace("Job with id :  " & sUniqueId & " , State = " & sResult.ToString)
			Return sResult
		End Function

		<HttpGet, Route("getrunningjobs")>
		Public Function GetRunningJobs() As List(Of ObmenoJob)
			' Returns the job objects of the live entries, not their status; job/getjobstatus
			' gives the status of a single job.
			Return (From p In Obmeno.API.Helpers.RunningJobs Select p.Job).ToList

		End Function

		<HttpGet, Route("getjobstatus")>
		Public Function GetJobStatus(<FromUri(Name:="id")> ByVal sUniqueId As String) As Core.JobProcessors.JobStatus
			Trace()
			Dim rj = (From p In Obmeno.API.Helpers.RunningJobs Where p.Job.UniqueID = sUniqueId
						Select p).FirstOrDefault
			' When the job is not in the running list, the function returns Nothing.
			If rj Is Nothing Then
				Trace("Job '" & sUniqueId & "' was not running.")
			Else
				Return rj.Status
			End If
		End Function

		''' <summary>
		''' If the job is running, and can be aborted, this method will come to life.
		''' </summary>
		''' <param name="sUniqueId">Job Id</param>
		''' <returns>Whether the abort was successful.</returns>
		<HttpGet, Route("stopjob")>
		Public Function StopJob(<FromUri(Name:="id")> ByVal sUniqueId As String) As Boolean
			Trace()
			Dim rj = (From p In Obmeno.API.Helpers.RunningJobs Where p.Job.UniqueID = sUniqueId
						Select p).FirstOrDefault
			If rj Is Nothing Then
				Trace("Job '" & sUniqueId & "' was not running.")
			Else
				Trace("Aborting " & rj.Job.DisplayName)
				' Only sets a flag on the running entry and returns True right away; stopping
				' depends on the processor reading Aborted. When the job is not running, the
				' function returns False.
				rj.Aborted = True
				Return True
			End If
		End Function

	End Class
End Namespace
