' A Windows Forms view that shows live progress for one job through a progress bar, a status
' label, byte, time and rate labels, and a rate chart. The host assigns Job, then calls VMStarted,
' VMStatus and VMComplete itself. Progress receives status updates, which may arrive from another
' thread, and drops any whose job ID differs from the assigned Job. It moves itself onto the UI
' thread before touching controls, and the Load handler builds the "Rate" chart series that
' Progress feeds.
Imports SuperPerformanceChart
Imports System.Threading
Imports Melvevan.Libraries.VelviTia
Imports Obmeno.Core
Imports Obmeno.Core.VMProcessors

Namespace Obmeno
Public Class VMProgress

    Private m_oJob As Obmeno.Core.Jobs.ObmenoJob

    Property Job() As Obmeno.Core.Jobs.ObmenoJob
        Get
            Return m_oJob
        End Get
        Set(ByVal value As Obmeno.Core.Jobs.ObmenoJob)
            m_oJob = value
        End Set
    End Property

#Region "Public Methods"

    Public Sub VMStarted()
        Me.pbProgress.Value = 0
    End Sub

    Public Sub VMComplete()
        Me.pbProgress.Value = 100
        Me.lblStatus.Text = "Complete."
    End Sub

    Public Sub VMStatus(ByVal sMsg As String)
        Me.lblStatus.Text = sMsg
    End Sub

#End Region

#Region "Progress Updates"

    'Need a delegate because progress comes in from a different thread
    Private Delegate Sub Progress_Delegate(ByVal sender As Object, ByVal oStatus As VMStatus)
    Public Sub Progress(ByVal sender As Object, ByVal oStatus As VMStatus)

        ' Job must be set before updates arrive, because UniqueID is read here on whichever thread
        ' raised the event. Filtering first avoids queuing other jobs' updates onto the UI thread.
        If Me.m_oJob.UniqueID <> oStatus.JobUUID Then
            Return
        End If

        If Me.InvokeRequired Then
            Dim ld As New Progress_Delegate(AddressOf Progress)
            ' BeginInvoke queues this same method on the UI thread and returns at once. The queued
            ' call runs the job check again and then takes the Else branch.
            Me.BeginInvoke(ld, New Object() {sender, oStatus})
        Else
            ' This stays Nothing when the status carries no percentage, so the bar keeps its last
            ' value.
            Dim nPercent As Double? = Nothing

            ' Layout is suspended while the labels change, and ResumeLayout at the end performs a
            ' single relayout.
            Me.tlpStats.SuspendLayout() 'For performance

            ' Percentage is 0 to 100, so 42.57 rounds to 43. The bar only accepts 0 to 100; outside
            ' that the setter throws.
            If oStatus.Percentage.HasValue Then nPercent = CInt(oStatus.Percentage)

            If nPercent.HasValue Then Me.pbProgress.Value = CInt(nPercent)

            Me.lblDownloaded.Text = General.ReduceBytes(oStatus.BytesProcessed)
            Me.lblBackupSize.Text = General.ReduceBytes(oStatus.BytesProcessed)
            Me.lblRunTime.Text = General.ReduceTime(oStatus.Duration)
            Me.lblETA.Text = General.ReduceTime(oStatus.EstimatedDuration)
            Me.lblRate.Text = General.ReduceBytes(oStatus.Rate) & "/s"
            Me.lblAvgRate.Text = General.ReduceBytes(oStatus.AverageRate) & "/s"

            ' The limit is appended only when the job has a maximum transfer rate configured.
            If m_oJob.Transfer.MaximumBytesPerSecond IsNot Nothing Then
                Me.lblAvgRate.Text &= " Limit: " & General.ReduceBytes(m_oJob.Transfer.MaximumBytesPerSecond.Value) & "/s"
            End If

            ' Any exception from the chart is discarded, so the labels still update and
            ' ResumeLayout still runs.
            Try
                spcChart.AddValue("Rate", oStatus.Rate)
            Catch ex As Exception

            End Try

            Me.tlpStats.ResumeLayout()
        End If
    End Sub

#End Region

    Private Sub VMProgress_Load(sender As System.Object, e As System.EventArgs) Handles MyBase.Load

        'Initial state
        Me.lblStatus.Text = "Ready."

        ConfigureChart()
    End Sub

    Private Sub ConfigureChart()

        Dim fntChart As New Font("Arial", 7)

        'create a new style for the series values (white fill, dark blue line)
        Dim ssNew As New SeriesStyle(Color.FromArgb(153, 180, 209))  'Lavender blue
        ssNew.Fill.EndColor = Color.White
        ssNew.Text.Font = fntChart
        ssNew.Line.Color = Color.DarkBlue
        ssNew.Text.Color = Color.Black

        'create a new series with it
        spcChart.AddSeries("Rate", "Rate", ssNew)

        ' Progress adds values under this "Rate" key, so the two must match.
        Dim oNewSeries As Series = spcChart.SeriesCollection("Rate")
        oNewSeries.ScaleMode = Series.eScaleMode.multiples_of_ten
        oNewSeries.ValueDisplayType = Series.eValueDisplayType.only_max_value
        ' With only_max_value set, this formats the shown maximum, for example as "Rate : " plus
        ' the reduced byte count plus "/s".
        oNewSeries.SeriesValueFormatter = Function(ValueIn As Double) "Rate : " & Melvevan.Libraries.VelviTia.General.ReduceBytes(ValueIn) & "/s"

        'no sub text annotations
        spcChart.ProgressStyle.Visible = False

        'specify the background colors
        spcChart.BackgroundStyle.StartColor = Color.White
        spcChart.BackgroundStyle.EndColor = Color.White

        'faint dotted horizontal grid lines, no vertical ones
        spcChart.HorizontalGridLine.Color = Color.WhiteSmoke
        spcChart.HorizontalGridLine.DashStyle = System.Drawing.Drawing2D.DashStyle.Dot

        spcChart.VerticalGridLine.Visisble = False

    End Sub

End Class
End Namespace
