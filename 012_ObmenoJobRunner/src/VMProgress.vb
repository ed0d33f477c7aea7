' A progress panel for a single VM job that shows a progress bar, a status line, byte counts, run
' time, current and average transfer rates, and a live rate chart. The two progress handlers
' accept two different shapes of progress report. Each may be called from a worker thread, in
' which case it re-invokes itself on the UI thread. Both handlers read Job's
' MaximumBytesPerSecond, so Job needs to be assigned before either one runs. Load creates the
' "Rate" chart series that both handlers feed.
Imports ObmenoCore
Imports ObmenoCore.JobProcessor
Imports Melvevan.Libraries.VelviTia
Imports SuperPerformanceChart
Imports System.Drawing.Drawing2D
Imports System.Drawing
Imports Melvevan.Libraries

Public Class VMProgress
    ''' <summary>
    ''' Holds the job whose optional rate limit is appended to the rate labels during progress
    ''' updates.
    ''' </summary>
    Private m_oJob As BaseJob
    ''' <summary>
    ''' Delegate for making UI-Thread calls when reporting progress
    ''' </summary>
    ''' <remarks></remarks>
    Private Delegate Sub ProgressBasic_Delegate(ByVal sender As JobProcessor, ByVal sUUID As String, ByVal sName As String, ByVal e As BaseJobProgressEventArgs)
    ''' <summary>
    ''' Delegate for making UI-Thread calls when reporting progress.
    ''' </summary>
    ''' <remarks></remarks>
    Private Delegate Sub Progress_Delegate(ByVal sender As JobProcessor, ByVal sUUID As String, ByVal sName As String, ByVal e As ProgressStatistic, ByVal ndXenServerPercentage As Double?)

    Public Property Job() As BaseJob
        Get
            Return m_oJob
        End Get
        Set(ByVal value As BaseJob)
            m_oJob = value
        End Set
    End Property

    Public Sub VMStarted()
        pbProgress.Value = 0
    End Sub

    Public Sub VMComplete()
        pbProgress.Value = 100
        lblStatus.Text = "Complete."
    End Sub

    Public Sub VMStatus(ByVal sMsg As String)
        lblStatus.Text = sMsg
    End Sub

    Public Sub Progress(ByVal sender As JobProcessor, ByVal sUUID As String, ByVal sName As String, ByVal e As ProgressStatistic, ByVal ndXenServerPercentage As Double?)
        ' Invoke blocks the calling thread until this same method finishes on the UI thread, where
        ' InvokeRequired is False. Control updates therefore happen only on the thread that owns
        ' them.
        If InvokeRequired Then
            Dim oProgress As New Progress_Delegate(AddressOf Progress)
            Me.Invoke(oProgress, sender, sUUID, sName, e, ndXenServerPercentage)
        Else
            ' A server-supplied fraction takes precedence over the statistic's own fraction. If
            ' neither is present, the bar keeps its previous value. CInt rounds half to even, so
            ' 0.425 becomes 42.5 and is shown as 42.
            If ndXenServerPercentage IsNot Nothing Then
                pbProgress.Value = CInt(ndXenServerPercentage * 100.0)
            ElseIf e.Progress IsNot Nothing Then
                pbProgress.Value = CInt(e.Progress * 100.0)
            End If
            lblDownloaded.Text = General.ReduceBytes(e.BytesRead)
            lblBackupSize.Text = General.ReduceBytes(e.BytesWritten)
            lblRunTime.Text = General.ReduceTime(e.Duration)
            lblRate.Text = General.ReduceBytes(e.CurrentBytesPerSecond) & "/s"
            lblAvgRate.Text = General.ReduceBytes(e.AverageBytesPerSecond) & "/s"
            ' Here the limit is appended to the average-rate label, whereas ProgressBasic appends
            ' it to the current-rate label.
            If m_oJob.MaximumBytesPerSecond Is Nothing = False Then
                lblAvgRate.Text = lblAvgRate.Text & " Limit: " & General.ReduceBytes(m_oJob.MaximumBytesPerSecond.Value) & "/s"
            End If
            ' Any exception from the chart is discarded, so the label updates above still stand
            ' and the call returns normally.
            Try
                spcChart.AddValue("Rate", CDec(e.CurrentBytesPerSecond))
            Catch ex As Exception

            End Try
        End If
    End Sub

    Public Sub ProgressBasic(ByVal sender As JobProcessor, ByVal sUUID As String, ByVal sName As String, ByVal e As BaseJobProgressEventArgs)
        If InvokeRequired Then
            Dim oProgress As New ProgressBasic_Delegate(AddressOf ProgressBasic)
            Me.Invoke(oProgress, sender, sUUID, sName, e)
        Else
            ' Percentage is treated as a 0 to 1 fraction, so 0.5 sets the bar to 50.
            pbProgress.Value = CInt(e.Percentage * 100)
            lblDownloaded.Text = General.ReduceBytes(e.TransferredSize)
            ' When the backup size is unknown, the label keeps whatever it last showed.
            If e.BackupSize Is Nothing = False Then
                lblBackupSize.Text = General.ReduceBytes(e.BackupSize.Value)
            End If
            lblRunTime.Text = General.ReduceTime(e.JobDuration)
            lblRate.Text = General.ReduceBytes(e.Rate) & "/s"
            If m_oJob.MaximumBytesPerSecond Is Nothing = False Then
                lblRate.Text = lblRate.Text & " Limit: " & General.ReduceBytes(m_oJob.MaximumBytesPerSecond.Value) & "/s"
            End If
            Try
                spcChart.AddValue("Rate", CDec(e.Rate))
            Catch ex As Exception

            End Try
        End If
    End Sub

    ''' <summary>
    ''' The chart series is configured here, before any progress value is added to it.
    ''' </summary>
    Private Sub VMProgress_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        lblStatus.Text = "Ready."
        ConfigureChart()
    End Sub

    Private Sub ConfigureChart()
        Dim oFont As New Font("Arial", 7)
        Dim oSeriesStyle As New SuperPerformanceChart.SeriesStyle(Color.SteelBlue)
        oSeriesStyle.Text.Font = oFont
        oSeriesStyle.Line.Color = Color.DarkBlue
        oSeriesStyle.Text.Color = Color.Black
        ' The key "Rate" must match the name used by SeriesCollection below and by both AddValue
        ' calls.
        spcChart.AddSeries("Rate", "Rate", oSeriesStyle)

        With spcChart.SeriesCollection("Rate")
            .ScaleMode = Series.eScaleMode.Scaled
            .ValueDisplayType = Series.eValueDisplayType.All
            ' Values are labelled in reduced byte units per second, so the chart text matches the
            ' rate labels.
            .SeriesValueFormatter = Function(d As Double) "Rate : " + General.ReduceBytes(d) + "/s"
        End With
        spcChart.ProgressStyle.Visible = False
        spcChart.BackgroundStyle.StartColor = Color.White
        spcChart.BackgroundStyle.EndColor = Color.White
        spcChart.HorizontalGridLine.Color = Color.WhiteSmoke
        spcChart.HorizontalGridLine.DashStyle = DashStyle.Dot
        ' With vertical grid lines hidden and a plain white background, only the dotted horizontal
        ' lines remain as a scale guide.
        spcChart.VerticalGridLine.Visisble = False
    End Sub
End Class
