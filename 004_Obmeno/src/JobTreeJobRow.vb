' A tree row control that shows one bound job: its name with a machine count, description, last
' and next run text, a status icon, and a name colour. The constructor stores the job, hands the
' VM panel and chevron label to the base class, collapses the row and fills the labels from
' whatever the job already holds. UpdateComplexDetails runs GatherJobInfo on a background task,
' which queries the server and the schedule and writes image indexes and run data back onto the
' BoundJob. A continuation on the UI thread then re-renders the row through UpdateBasicDetails.
' The first expansion adds one VM row per included machine, and mouse-ups anywhere on the row are
' re-raised as MouseUpClicked.
Imports Obmeno.Core
Namespace Obmeno
Public Class JobTreeJobRow
    Inherits BaseJobTreeRow

#Region "Events"
    Public Event MouseUpClicked(sender As Object, e As MouseEventArgs)
    Public Event UpdatedDetails(sender As Object)
#End Region

#Region "Variables"
    ''' <summary>
    ''' Selection flag, read by the Paint handler to choose the background colour.
    ''' </summary>
    Private m_bSelected As Boolean
    ''' <summary>
    ''' The job every detail method reads from; it stays Nothing when the parameterless constructor
    ''' is used.
    ''' </summary>
    Private m_oJob As BoundJob
#End Region

#Region "Constructors"
    'Needed for the designer...
    Public Sub New()
        ' Leaves m_oJob as Nothing, so members that read the job expect the other constructor.
        MyBase.New

        ' This call is required by the Windows Form Designer.
        InitializeComponent()
    End Sub
    Friend Sub New(ucParent As JobTreeGroupRow, oCurrentServer As ObmenoServerConfig, oJob As BoundJob)
        MyBase.New(ucParent, oCurrentServer)

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        m_oJob = oJob

        ' These are assigned before Collapse() runs, so the base class works on this row's own
        ' panel and chevron.
        m_pnlBaseExpandoPanel = Me.pnlVMs
        m_klblBaseChevron = Me.klblChevron

        Collapse()

        ' Shows only cached job values; fresh server state arrives later through
        ' UpdateComplexDetails.
        UpdateBasicDetails()
    End Sub
#End Region

#Region "Public Properties"
    Public Overrides ReadOnly Property InternalId As String
        Get
            Return m_oJob.UniqueId
        End Get
    End Property

    Friend ReadOnly Property BoundJob As Obmeno.BoundJob
        Get
            Return m_oJob
        End Get
    End Property

#End Region


#Region "Protected Methods"

    ''' <summary>
    ''' Updates the basic set of details that we have to hand.
    ''' </summary>
    ''' <remarks></remarks>
    Protected Overrides Sub UpdateBasicDetails()
        Me.klblJobName.Text = m_oJob.DisplayName
        ' For example, three included VMs give "3 Machines".
        Me.klblJobName.Values.ExtraText = String.Format("{0} Machines", m_oJob.BaseJob.VMs.IncludedVMs.Count)

        Me.klblDescription.Text = m_oJob.Summary
        If String.IsNullOrEmpty(m_oJob.LastRunResult) = True Then
            Me.klblStatus.Text = "This job has never run."
        Else
            Me.klblStatus.Text = m_oJob.LastRunResult
        End If
        ' GatherJobInfo sets this index: 6 for success, 7 for any other status, 8 for none, and 5
        ' while running.
        Me.klblStatus.Values.Image = il16.Images(m_oJob.LastStatusImageIndex)
        Me.klblLastRun.Text = m_oJob.LastRunString
        Me.klblNextRun.Text = m_oJob.NextRunString

        Me.klblJobName.Values.Image = Me.il16.Images(m_oJob.ImageIndex)
        ' An open process form takes precedence over the colour from the last run result.
        If m_oJob.ProcForm IsNot Nothing Then
            'Process form in place
            klblJobName.StateCommon.ShortText.Color1 = Color.LightSkyBlue
        Else
            Select Case m_oJob.LastRunStatus
                Case "Success"
                    klblJobName.StateCommon.ShortText.Color1 = Color.DarkGreen
                ' In a VB string comparison an empty string also equals Nothing, so an empty
                ' status lands here too; a Nothing colour is Color.Empty, which keeps the default
                ' text colour.
                Case Nothing
                    klblJobName.StateCommon.ShortText.Color1 = Nothing
                Case Else
                    klblJobName.StateCommon.ShortText.Color1 = Color.DarkRed
            End Select
        End If

    End Sub


    ''' <summary>
    ''' Gathers the complex info about this job row.
    ''' </summary>
    ''' <remarks></remarks>
    Protected Overrides Sub UpdateComplexDetails()
        If Not m_oJob Is Nothing Then
            ' The continuation uses the caller's synchronization context, so this must be called
            ' on the UI thread. If the task faults, the row is still redrawn and the status label
            ' then shows the innermost exception message.
            Threading.Tasks.Task.Factory.StartNew(Sub() GatherJobInfo(m_oJob)).ContinueWith( _
            Sub(prevTask)
                UpdateBasicDetails()
                If prevTask.IsFaulted Then
                    Me.klblStatus.Text = prevTask.Exception.GetBaseException().Message
                End If
            End Sub, Threading.Tasks.TaskScheduler.FromCurrentSynchronizationContext())

        End If
    End Sub

    ''' <summary>
    ''' Updates the parent rows with any changes to our internal details.
    ''' </summary>
    ''' <remarks></remarks>
    Protected Overrides Sub UpdateParentDetails()
    End Sub

    Private Function GetJobState(oBoundJob As BoundJob) As JobManager.JobStateEnum
        ' A new proxy is built for the current server on every call.
        Dim oProxy As New API.Proxy.JobAPIProxy(m_oCurrentServer)

        Return oProxy.GetJobState(oBoundJob.UniqueId)
    End Function

    ''' <summary>
    ''' Gets information to display for the bound job oBoundJob
    ''' </summary>
    ''' <param name="oBoundJob"></param>
    ''' <remarks></remarks>
    Private Sub GatherJobInfo(oBoundJob As BoundJob)
        ' The server state is applied first, because the checks below read the job's status
        ' fields.
        oBoundJob.SetState(GetJobState(oBoundJob))

        'Set the image to show.
        Select Case oBoundJob.LastRunStatus
            Case "Success"
                oBoundJob.LastStatusImageIndex = 6
            Case Nothing
                oBoundJob.LastStatusImageIndex = 8
            Case Else
                oBoundJob.LastStatusImageIndex = 7
        End Select

        ' A running or locked job returns before the schedule lookup, so NextRun, TaskId and
        ' TaskEnabled keep their previous values.
        If oBoundJob.IsRunning = True Then
            oBoundJob.ImageIndex = 5
            oBoundJob.LastStatusImageIndex = 5
            Exit Sub
        ElseIf oBoundJob.IsLocked = True Then
            oBoundJob.ImageIndex = 2
            Exit Sub
        End If

        ' Returns Nothing when no scheduled task exists for this job id.
        Dim BasicInfo As BasicTaskInfo = ScheduleTaskManager.GetBasicTaskInfo(oBoundJob.UniqueId)

        If IsNothing(BasicInfo) = False Then
            Dim strNextRunTime As String = BasicInfo.NextRunTime.ToString
            oBoundJob.NextRun = BasicInfo.NextRunTime
            oBoundJob.TaskId = BasicInfo.Id
            oBoundJob.TaskEnabled = Not BasicInfo.Paused

            ' Icon 1 marks an active schedule and icon 3 a paused one.
            If Not BasicInfo.Paused Then
                oBoundJob.ImageIndex = 1
            Else
                oBoundJob.ImageIndex = 3
            End If
        Else
            ' Without a task, the run data is cleared and icon 0 is shown; TaskEnabled is left as
            ' it was.
            oBoundJob.NextRun = Nothing
            oBoundJob.TaskId = Nothing

            oBoundJob.ImageIndex = 0
        End If

    End Sub

#End Region

#Region "Public Methods"
    ''' <summary>
    ''' Gets or sets the selection state of this row.
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property Selected As Boolean
        Get
            Return m_bSelected
        End Get
        Set(value As Boolean)
            ' Redraws only on a real change; Invalidate(True) also repaints the child controls.
            If Not m_bSelected = value Then
                m_bSelected = value
                Me.Invalidate(True)
            End If
        End Set
    End Property
#End Region

#Region "Action Event Handlers"
    ''' <summary>
    ''' Mouse-ups on the panel and labels are forwarded with the row itself as the sender.
    ''' </summary>
    Private Sub klblJobName_MouseUp(sender As Object, e As System.Windows.Forms.MouseEventArgs) Handles pnlVMs.MouseUp, klblChevron.MouseUp, klblDescription.MouseUp, klblLastRun.MouseUp, KryptonLabel1.MouseUp, KryptonLabel2.MouseUp, klblNextRun.MouseUp, klblStatus.MouseUp, klblJobName.MouseUp
        RaiseEvent MouseUpClicked(Me, e)
    End Sub

    Private Sub ucJobRow_MouseUp(sender As Object, e As System.Windows.Forms.MouseEventArgs) Handles Me.MouseUp
        RaiseEvent MouseUpClicked(Me, e)
    End Sub

#End Region

#Region "Private Methods"
    Protected Overrides Sub SetHighlighted(bState As Boolean)
        Me.kbdr.Visible = bState
    End Sub

    Protected Overrides Function GetClosedHeight() As Integer
        ' Fixed height of the collapsed row, in pixels.
        Return 51
    End Function

    Protected Overrides Sub DoFirstExpand()
        ' Child rows are built once. Each VM gets the run-history entries whose display name
        ' matches its own, and the Where filter is lazy, so it is evaluated when the VM row
        ' enumerates it.
        For Each oVM As Core.Jobs.VMInfo In Me.m_oJob.BaseJob.VMs.IncludedVMs
            Dim HistoryEnum = m_oJob.BaseJob.RunHistory.Where( _
                Function(v) v.DisplayName = oVM.DisplayName)
            Dim ucVM As New JobTreeVMRow(Me, oVM, HistoryEnum)
            ucVM.Dock = DockStyle.Top
            pnlVMs.Controls.Add(ucVM)
            ' With DockStyle.Top, bringing each new row to the front docks it below the earlier
            ' rows, which keeps the IncludedVMs order from top to bottom.
            ucVM.BringToFront()
        Next
    End Sub

    Private Sub klblJobName_MouseDoubleClick(sender As Object, e As System.Windows.Forms.MouseEventArgs) Handles klblJobName.MouseDoubleClick
        ' Double-clicking the job name expands or collapses the row.
        ToggleExpandedState()
    End Sub


    Private Sub ucJobRow_Paint(sender As Object, e As System.Windows.Forms.PaintEventArgs) Handles Me.Paint
        ' The background is set during painting, and the Selected setter triggers that repaint.
        If m_bSelected = True Then
            Me.BackColor = Color.LightSteelBlue
        Else
            Me.BackColor = Color.Transparent
        End If
    End Sub
#End Region


End Class
End Namespace
