#Region " Imports "

Imports Obmeno
Imports Obmeno.Core
Imports Obmeno.Core.Jobs
Imports Obmeno.Core.JobProcessors
Imports Obmeno.Core.VMProcessors
Imports WindowsFormsAero
Imports Melvevan.Libraries.VelviTia
Imports Melvevan.Libraries.VelviTia.ErrorHandling

#End Region

''' <summary>
''' Runs one backup job by its ID, shows overall progress with a CPU chart, and moves to a
''' results page when the job ends. Unattended runs close the form instead.
''' </summary>
Public Class frmProcessing

#Region " Member Variables "

    Private m_oJob As ObmenoJob

    ''' <summary>
    ''' While this is not Nothing the job counts as running. Cancelling and FormClosing check it
    ''' before they allow the window to go.
    ''' </summary>
    Private m_oProcessor As BaseJobProcessor

    ''' <summary>
    ''' Written by Progress and read by the timer. It holds a fraction, not a percentage.
    ''' </summary>
    Private m_dLastKnownPerc As Double

    Private m_bUnattended As Boolean

    Private m_sUUID As String

    ''' <summary>
    ''' Declared WithEvents so the Tick handler follows the new Timer created in Started.
    ''' </summary>
    Private WithEvents m_oTmr As System.Windows.Forms.Timer

#End Region

#Region " New/Dispose "

    Public Sub New()

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.

        Try

            If My.Application.CommandLineArgs.Count > 0 Then

                m_sUUID = My.Application.CommandLineArgs(0)

                ' The first argument is the job ID. Exactly two arguments means an attended
                ' run with a visible window. One argument, or three or more, means an
                ' unattended run.
                If My.Application.CommandLineArgs.Count = 2 Then
                    m_bUnattended = False
                Else
                    m_bUnattended = True
                End If

                RunJob()

            Else

                If m_bUnattended Then
                    MessageBox.Show("Command Line not Specified")
                End If

                DebugHelper.LogMessage("Command Line not Specified")

            End If

        Catch ex As Exception

            DebugHelper.HandleError(ex)

        End Try

        AddHandler wpProc.Initialize, AddressOf wpProc_Initialize

    End Sub

    ''' <summary>
    ''' A job started through this constructor always runs attended.
    ''' </summary>
    Public Sub New(ByVal sUUID As String)

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.

        m_sUUID = sUUID
        m_bUnattended = False

        RunJob()

        AddHandler wpProc.Initialize, AddressOf wpProc_Initialize

    End Sub

#End Region

#Region " Properties "

    ''' <summary>
    ''' Accessor to get the Job that was executed by the Form
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public ReadOnly Property ExecutedJob() As ObmenoJob
        Get
            ' Nothing when no argument was given or the job ID was not found.
            Return m_oJob
        End Get
    End Property

#End Region

#Region " Private Methods "

    Private Sub RunJob()

        If m_bUnattended Then
            Me.WindowState = FormWindowState.Minimized
        End If

        ' Set before GetJob, so anything DebugHelper reports during the lookup already follows
        ' the run mode.
        DebugHelper.Silent = m_bUnattended

        'Retrieve the Job to run
        m_oJob = JobManager.GetJob(m_sUUID)

        ' When the job is not found, m_oJob stays Nothing and the title keeps its designer
        ' text.
        If IsNothing(m_oJob) Then

            If Not m_bUnattended Then
                MessageBox.Show("Job " & m_sUUID & " not found")
            End If

            DebugHelper.LogMessage("Job " & m_sUUID & " not found")

        Else

            wiz.Title = "Obmeno Job Runner [" & m_oJob.DisplayName & "]"

        End If

    End Sub

    ''' <summary>
    ''' Starts the job on the engine when the progress page opens; the job store locks, saves and
    ''' unlocks the job, and the engine sends the completion e-mail.
    ''' </summary>
    Private Sub wpProc_Initialize(ByVal sender As Object, ByVal e As AeroWizard.WizardPageInitEventArgs)

        If IsNothing(m_oJob) OrElse Not IsNothing(m_oProcessor) Then Return

        lblJobName.Text = m_oJob.DisplayName
        lblDescription.Text = m_oJob.Description
        lblRunMode.Text = If(m_bUnattended, "Unattended", "Attended")
        ucVMProgress.Job = m_oJob

        m_oProcessor = BaseJobProcessor.CreateProcessor(m_oJob)
        AddHandler m_oProcessor.Started, AddressOf Started
        AddHandler m_oProcessor.Complete, AddressOf Complete
        AddHandler m_oProcessor.Update, AddressOf UpdateStatus
        AddHandler m_oProcessor.Update, AddressOf Progress
        AddHandler m_oProcessor.VMStarted, AddressOf VMStarted
        AddHandler m_oProcessor.VMComplete, AddressOf VMComplete
        AddHandler m_oProcessor.VMProgress, AddressOf ucVMProgress.Progress

        ' The engine works on a pool thread (its steps block until they are done); its events
        ' come back to this window through Invoke, so the window repaints and Abort can be pressed.
        Dim oProcessor As BaseJobProcessor = m_oProcessor
        Task.Run(Function() oProcessor.ProcessJobAsync(m_oJob))

    End Sub

#End Region

    ''' <summary>
    ''' The bar is refreshed here every 2 seconds instead of on every Progress event. This keeps
    ''' frequent worker callbacks cheap.
    ''' </summary>
    Private Sub m_oTmr_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles m_oTmr.Tick

        ' An infinite fraction is skipped. With the bar's default range of 0 to 100, a
        ' fraction of 0.42 shows as 42.
        If Not Double.IsInfinity(m_dLastKnownPerc) Then
            pbOverallProgress.Value = Math.Min(100, m_dLastKnownPerc * 100)
        End If

        Try

            ' The first NextValue on a processor-time counter returns 0. Any counter error is
            ' swallowed so the tick keeps running.
            spcChart.AddValue("CPU", pcCPU.NextValue())

        Catch ex As Exception

            'Do nothing as need to skip

        End Try

    End Sub

    ''' <summary>
    ''' Handles the Work Start event
    ''' </summary>
    ''' <param name="sender">JobProcessor object that initiated the event</param>
    ''' <remarks></remarks>
    Private Sub Started(ByVal sender As Object, ByVal oStatus As JobStatus)

        'Handles the event on the main thread
        If Me.InvokeRequired Then

            Dim CMD As Started_Delegate = AddressOf Started

            ' Invoke is synchronous, so the worker thread waits until the UI thread has
            ' handled the event.
            Me.Invoke(CMD, New Object() {sender, oStatus})

        Else

            'Reset the local perf vars
            m_dLastKnownPerc = 0

            'Set timer
            m_oTmr = New Timer
            ' The interval sets both how often the bar updates and how often the CPU chart
            ' gets a point.
            m_oTmr.Interval = 2000
            m_oTmr.Enabled = True

            ucVMProgress.VMStarted()

        End If

    End Sub

    ''' <summary>
    ''' Handles the Work Complete event
    ''' </summary>
    ''' <param name="sender">JobProcessor object that initiated the event</param>
    ''' <param name="bSuccess">True if the Backup completed successfully</param>
    ''' <remarks></remarks>
    Private Sub Complete(ByVal sender As Object, ByVal oStatus As JobStatus)

        'Handles the event on the main thread
        If Me.InvokeRequired Then

            Dim CMD As Complete_Delegate = AddressOf Complete

            Me.Invoke(CMD, New Object() {sender, oStatus})

        Else

            'Stop the Timer
            If m_oTmr IsNot Nothing Then m_oTmr.Enabled = False

            'Mark VM as complete - even if it failed
            ucVMProgress.VMComplete()

            DebugHelper.LogMessage("The Job has entered the Completed state.")

            ' Cleared first, so the Close below and the Close button are no longer blocked as
            ' "job still running".
            m_oProcessor = Nothing

            If m_bUnattended Then
                Me.Close()
            Else

                txtResults.Text = m_oJob.LastRun.StatusString & " : " & oStatus.LastMessage
                txtResults.Text &= vbNewLine & vbNewLine & "A application Log file can be found at : " & oStatus.LogFile

                lnkToLog.Text = "Log File : " & oStatus.LogFile
                lnkToLog.Tag = oStatus.LogFile
                ' The link starts at 11, the length of "Log File : ", so only the path is
                ' clickable.
                lnkToLog.LinkArea = New LinkArea(11, oStatus.LogFile.Length)

                ' With m_oProcessor now Nothing, this button closes the form instead of asking
                ' to abort.
                wiz.CancelButtonText = "Close"

                wiz.NextPage(wpResults, False)

            End If

        End If
    End Sub

    ''' <summary>
    ''' Handles the Update Status event
    ''' </summary>
    ''' <param name="sender">JobProcessor object that initiated the event</param>
    ''' <param name="sMachine">The machine being processed</param>
    ''' <param name="sMsg">Status message</param>
    ''' <remarks></remarks>
    Private Sub UpdateStatus(ByVal sender As Object, ByVal oStatus As JobStatus)

        'Handles the event on the main thread
        If Me.InvokeRequired Then

            Dim CMD As UpdateStatus_Delegate = AddressOf UpdateStatus

            Me.Invoke(CMD, New Object() {sender, oStatus})

        Else

            ucVMProgress.VMStatus(oStatus.LastMessage)

        End If

    End Sub

    ''' <summary>
    ''' Handles the Percentage Completed event
    ''' </summary>
    ''' <param name="sender">JobProcessor object that initiated the event</param>
    ''' <param name="dPerc">Current Percentage completed</param>
    ''' <remarks></remarks>
    Private Sub Progress(ByVal sender As Object, ByVal oStatus As JobStatus)

        'Handles the event on the main thread
        If Me.InvokeRequired Then

            Dim CMD As Progress_Delegate = AddressOf Progress

            Me.Invoke(CMD, New Object() {sender, oStatus})

        Else

            ' Only stored here. The timer pushes it to the bar. The engine reports 0 to 100.
            m_dLastKnownPerc = oStatus.OverallProgress.GetValueOrDefault() / 100

        End If

    End Sub

    ''' <summary>
    ''' Handles the VMStarted event
    ''' </summary>
    ''' <param name="sender">JobProcessor object that initiated the event</param>
    ''' <param name="sUUID">UUID of the Virtual Machine</param>
    ''' <param name="sName">Virtual Machine name</param>
    ''' <remarks></remarks>
    Private Sub VMStarted(ByVal sender As Object, ByVal oStatus As VMStatus)

        'Handles the event on the main thread
        If Me.InvokeRequired Then

            Dim CMD As VMStarted_Delegate = AddressOf VMStarted

            Me.Invoke(CMD, New Object() {sender, oStatus})

        Else

            ucVMProgress.VMStarted()
            lblCurrent.Text = String.Format("Current Virtual Machine [{0}]", oStatus.MachineName)

        End If

    End Sub

    ''' <summary>
    ''' Handles the VMComplete event
    ''' </summary>
    ''' <param name="sender">JobProcessor object that initiated the event</param>
    ''' <param name="sUUID">UUID of the Virtual Machine</param>
    ''' <param name="sName">Virtual Machine name</param>
    ''' <param name="bSuccess">True if the VM backup completed successfully</param>
    ''' <remarks></remarks>
    Private Sub VMComplete(ByVal sender As Object, ByVal oStatus As VMStatus)

        'Handles the event on the main thread
        If Me.InvokeRequired Then

            Dim CMD As VMComplete_Delegate = AddressOf VMComplete

            Me.Invoke(CMD, New Object() {sender, oStatus})

        Else

            ucVMProgress.VMComplete()

        End If

    End Sub

    ''' <summary>
    ''' Returns True only when the user confirms. A "No" or an error returns False, which keeps
    ''' the wizard open.
    ''' </summary>
    Private Function CancelJob() As Boolean

        Try

            Dim eResult As TaskDialog.Result

            eResult = DialogProxy.ShowDialogYesNo("Are you sure you wish to abort the entire Backup Job?", "Abort Backup", "Choosing 'Yes' will abort the Backup Job and remove any snapshots created on the Server. It may take a few moments to complete the Abort request.", TaskDialog.TaskDialogIcon.Information)

            If eResult = TaskDialog.Result.Yes Then

                ' The caller checks that m_oProcessor is not Nothing before this is reached.
                m_oProcessor.Aborted = True 'In theory should instantly flow back - stopping at earliest possible time. We will show ABORT msg on the main thread.

                ' Turns off cancelling on the page so a second abort cannot be requested while
                ' the first completes.
                wpProc.AllowCancel = False

                CancelJob = True

                DebugHelper.LogMessage("NOTE: The Restore Job has been ABORTED")

            End If

        Catch ex As Exception
            DebugHelper.HandleError(ex)
        End Try

    End Function

    ''' <summary>
    ''' While a job runs, Cancel asks to abort it. Otherwise it closes the window.
    ''' </summary>
    Private Sub wiz_Cancelling(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles wiz.Cancelling

        If Not IsNothing(m_oProcessor) Then

            'Abort the running Job
            If Not CancelJob() Then
                e.Cancel = True
            End If

        Else

            Me.Close()

        End If

    End Sub

#Region " Events "

    ''' <summary>
    ''' Handles the Form Closing Event
    ''' </summary>
    Private Sub frmProcessing_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing

        DebugHelper.LogMessage("The Main Form is trying to close : " & System.Enum.GetName(GetType(CloseReason), e.CloseReason))

        If Not IsNothing(m_oProcessor) Then

            ' User or owner closes are refused while the job runs. Shutdown and other reasons
            ' are let through.
            If e.CloseReason = CloseReason.UserClosing OrElse e.CloseReason = CloseReason.FormOwnerClosing Then

                DialogProxy.ShowDialogOK("Backup Job is still running.", "Close", "Please Abort the Backup Job first, before trying to close this window.", TaskDialog.TaskDialogIcon.Warning)

                e.Cancel = True

            ElseIf e.CloseReason = CloseReason.None Then

                ' A Close with no reason is refused silently while the job runs.
                e.Cancel = True

            End If

        End If

        niNotifyIcon.Dispose()

    End Sub

    Private Sub frmProcessing_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' The chart is built on Load. The "CPU" series exists before any tick, because the
        ' timer only starts in Started.
        ConfigureChart()
    End Sub

    Private Sub ConfigureChart()

        Dim myFont = New Font("Arial", 7)

        Dim sty = New SuperPerformanceChart.SeriesStyle(Color.YellowGreen)

        sty.Text.Font = myFont
        sty.Line.Color = Color.DarkGreen
        sty.Text.Color = Color.Black
        spcChart.AddSeries("CPU", "CPU", sty)

        With spcChart.SeriesCollection("CPU")

            ' Proportional scaling fits the line to the values shown rather than to a fixed
            ' range.
            .ScaleMode = SuperPerformanceChart.Series.eScaleMode.Proportional
            .ValueDisplayType = SuperPerformanceChart.Series.eValueDisplayType.Custom

            ' For example, 12.345 shows as "CPU : 12.3%".
            .SeriesValueFormatter = Function(ByVal d As Double) "CPU : " & Format(d, "0.0") & "%"

        End With

        spcChart.ProgressStyle.Visible = False
        spcChart.BackgroundStyle.StartColor = Color.White
        spcChart.BackgroundStyle.EndColor = Color.White
        spcChart.HorizontalGridLine.Color = Color.WhiteSmoke
        spcChart.HorizontalGridLine.DashStyle = Drawing.Drawing2D.DashStyle.Dot
        spcChart.VerticalGridLine.Visisble = False

    End Sub

    Private Sub lnkToLog_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles lnkToLog.LinkClicked

        ' Tag holds the log path, so the file opens in whatever program is associated with it.
        Process.Start(lnkToLog.Tag)

    End Sub

#End Region

#Region " Delegates "

    ''' <summary>
    ''' Allows for the "Complete" event to be called on the main thread
    ''' </summary>
    ''' <remarks></remarks>
    Private Delegate Sub Complete_Delegate(ByVal sender As Object, ByVal oStatus As JobStatus)

    ''' <summary>
    ''' Allows for the "Progress" event to be called on the main thread
    ''' </summary>
    ''' <remarks></remarks>
    Private Delegate Sub Progress_Delegate(ByVal sender As Object, ByVal oStatus As JobStatus)

    ''' <summary>
    ''' Allows for the "Started" event to be called on the main thread
    ''' </summary>
    ''' <remarks></remarks>
    Private Delegate Sub Started_Delegate(ByVal sender As Object, ByVal oStatus As JobStatus)

    ''' <summary>
    ''' Allows for the "UpdateStatus" event to be called on the main thread
    ''' </summary>
    ''' <remarks></remarks>
    Private Delegate Sub UpdateStatus_Delegate(ByVal sender As Object, ByVal oStatus As JobStatus)

    ''' <summary>
    ''' Allows for the "VMComplete" event to be called on the main thread
    ''' </summary>
    ''' <remarks></remarks>
    Private Delegate Sub VMComplete_Delegate(ByVal sender As Object, ByVal oStatus As VMStatus)

    ''' <summary>
    ''' Allows for the "VMStarted" event to be called on the main thread
    ''' </summary>
    ''' <remarks></remarks>
    Private Delegate Sub VMStarted_Delegate(ByVal sender As Object, ByVal oStatus As VMStatus)

#End Region

End Class
