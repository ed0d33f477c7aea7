Imports System.ComponentModel
Imports System.IO
Imports System.Windows.Forms
Imports Obmeno
Imports Obmeno.Core
Imports Obmeno.Core.Jobs
Imports Obmeno.Core.Settings
Imports Xunit

''' <summary>
''' D19: a job of the store run in the attended run window: its machine's progress and its result,
''' an abort that stops it with the window open, and what the job list then shows.
''' </summary>
<Collection("PoolScreens")>
Public Class RunWindowTests
    ''' <summary>
    ''' Shared fixture of the "PoolScreens" collection: its root folder, server and logins are used
    ''' to build the jobs.
    ''' </summary>
    Private ReadOnly m_oEnv As PoolScreens

    Public Sub New(oEnv As PoolScreens)
        m_oEnv = oEnv
    End Sub

    ''' <summary>
    ''' Builds, registers and saves a backup job of the pool VM "Debian Small". Each call adds its
    ''' own saved location with a unique folder, so two jobs never write into the same place.
    ''' </summary>
    Private Function SavedBackupJob(lstPreTasks As List(Of String)) As ObmenoJob
        Dim oLocation As New SavedLocation With {.Id = Guid.NewGuid().ToString(), .RootPath = Path.Combine(m_oEnv.Root, "run-window-" & Guid.NewGuid().ToString("N"))}
        ' The location goes into the settings and is saved before the job refers to it by Id.
        ObmenoCoreSettings.Instance.SavedLocations.Add(oLocation)
        ObmenoCoreSettings.Instance.Save()
        Dim oSession = m_oEnv.Login()
        ' Uses the first VM with that label; indexing (0) throws if the pool has none.
        Dim oVM = XenAPI.VM.get_record(oSession, XenAPI.VM.get_by_name_label(oSession, "Debian Small")(0))
        Dim oJob As New ObmenoJob(ObmenoJob.JobTypeEnum.Backup) With {.SourceServer = m_oEnv.Server(), .DisplayName = "Run window"}
        oJob.VMs.IncludedVMs.Add(New VMInfo With {.UUID = oVM.uuid, .DisplayName = oVM.name_label})
        oJob.Backup.SavedLocationId = oLocation.Id
        oJob.SetTasks(lstPreTasks, True)
        ' Saved because the run form below receives only the job's UniqueID and has to find the
        ' job through JobManager.
        JobManager.SaveJob(oJob)
        Return oJob
    End Function

    <Fact>
    Public Sub AJobRunsInTheRunWindowLeavesItsHistoryRowAndAnAbortStopsIt()
        Dim oJob = SavedBackupJob(New List(Of String))
        ' A task string is path*arguments*working folder*flag. The three-second sleep keeps this
        ' job busy in its task long enough for the abort below.
        Dim oAborted = SavedBackupJob(New List(Of String) From {"/bin/sleep*3*/tmp*True"})

        PoolScreens.OnUIThread(
            Sub()
                ' The form is given only the job ID, and nothing is clicked after Show: showing it
                ' is enough for the run to reach the results page.
                Using oForm As New ObmenoJobRunner.frmProcessing(oJob.UniqueID)
                    oForm.Show()
                    Dim oWindow As New RunWindow(oForm)
                    Assert.True(PoolScreens.WaitFor(Function() oWindow.Wizard.SelectedPage Is oWindow.Results))
                    Assert.StartsWith("Success", oWindow.ResultText)
                    ' A finished run leaves the progress bar full and a real backup size in place
                    ' of "N/A".
                    Assert.Equal(100, oWindow.Progress.pbProgress.Value)
                    Assert.NotEqual("N/A", oWindow.Progress.lblBackupSize.Text)
                    oForm.Close()
                End Using

                ' Abort while the 'before' task runs: the window stays open and shows the result.
                Using oForm As New ObmenoJobRunner.frmProcessing(oAborted.UniqueID)
                    oForm.Show()
                    Dim oWindow As New RunWindow(oForm)
                    ' The status text "Executing..." marks that the sleeping task has started, so
                    ' the abort lands while it is running.
                    Assert.True(PoolScreens.WaitFor(Function() oWindow.Progress.lblStatus.Text.StartsWith("Executing")))
                    Dim oArgs As New CancelEventArgs()
                    ' Calls the form's private cancelling handler directly, with the wizard as
                    ' sender. The handler leaves Cancel false, and the form is still visible
                    ' afterwards.
                    PoolScreens.Member(oForm, "wiz_Cancelling", oWindow.Wizard, oArgs)
                    Assert.False(oArgs.Cancel)
                    Assert.True(PoolScreens.WaitFor(Function() oWindow.Wizard.SelectedPage Is oWindow.Results))
                    Assert.True(oForm.Visible)
                    Assert.StartsWith("Error", oWindow.ResultText)
                    oForm.Close()
                End Using

                ' The job list: the run's history row, and the aborted run counted as failed.
                Using oTree As New JobsTree, oHost As New Form
                    oHost.Controls.Add(oTree)
                    oHost.Show()
                    ' Each job is read again from JobManager, so the tree is built from the saved
                    ' state that includes both runs, not from the objects created before the runs.
                    oTree.PopulateTree(Nothing, {oJob, oAborted}.Select(Function(j) New BoundJob(JobManager.GetJob(j.UniqueID))).ToList())
                    oTree.ExpandAll()
                    ' The single group row sums up both jobs and counts the aborted run as the one
                    ' failure.
                    Assert.Equal("2 Items. 1 Failed.", Descendants(oTree).OfType(Of JobTreeGroupRow)().Single().klblGroup.Values.ExtraText)
                    Dim oJobRow = Descendants(oTree).OfType(Of JobTreeJobRow)().Single(Function(r) r.InternalId = oJob.UniqueID)
                    oJobRow.Expand()
                    ' History rows are looked for only after the job row and its one VM row have
                    ' been expanded; the finished job has exactly one.
                    Descendants(oJobRow).OfType(Of JobTreeVMRow)().Single().Expand()
                    Assert.Single(Descendants(oJobRow).OfType(Of JobTreeRunHistoryRow)())
                End Using
            End Sub)

        ' Read back after the UI thread: the aborted run's log records the abort, and the job's
        ' lock has been released.
        Dim oRun = JobManager.GetJob(oAborted.UniqueID)
        Assert.Contains("USER REQUESTED ABORT", File.ReadAllText(oRun.LastRun.LogFile))
        Assert.False(JobManager.IsJobLocked(oAborted.UniqueID))
    End Sub

    ''' <summary>
    ''' The run window's controls (Friend in its own assembly).
    ''' </summary>
    Private Class RunWindow
        ''' <summary>
        ''' Handles to the run form's private controls, looked up by name once when the wrapper is
        ''' built.
        ''' </summary>
        Public ReadOnly Wizard As AeroWizard.WizardControl, Results As AeroWizard.WizardPage, Progress As VMProgress
        Private ReadOnly m_oForm As Form

        Public Sub New(oForm As Form)
            m_oForm = oForm
            Wizard = PoolScreens.Member(oForm, "wiz")
            Results = PoolScreens.Member(oForm, "wpResults")
            Progress = PoolScreens.Member(oForm, "ucVMProgress")
        End Sub

        Public ReadOnly Property ResultText As String
            Get
                ' Looked up again on every read, so it always returns the text currently in the
                ' results box.
                Return CType(PoolScreens.Member(m_oForm, "txtResults"), TextBox).Text
            End Get
        End Property
    End Class

    ''' <summary>
    ''' Recursive and depth-first: each child comes first, followed by all of its own descendants,
    ''' so controls nested at any depth are reached.
    ''' </summary>
    Private Shared Function Descendants(oControl As Control) As IEnumerable(Of Control)
        Return oControl.Controls.Cast(Of Control)().SelectMany(Function(c) {c}.Concat(Descendants(c)))
    End Function
End Class
