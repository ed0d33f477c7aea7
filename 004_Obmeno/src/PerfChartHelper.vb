' Sets up a performance chart with two series, one showing a byte rate and one showing CPU
' percentage, then styles its progress bar, background and grid lines. Both series share one small
' font for their labels. After each series is added it is fetched again by the key passed to
' AddSeries to attach its value formatter, so those keys and the later lookups must stay in step.
Imports Melvevan.Libraries.VelviTia

Namespace Obmeno
Public Class PerfChartHelper
    Public Shared Sub ConfigureChart(spcChart As SuperPerformanceChart.SuperPerfChart)
        Dim theFont As Font
        theFont = New Font("Arial", 7)

        'Add Two Series
        Dim seriesStyle As SuperPerformanceChart.SeriesStyle
        seriesStyle = New SuperPerformanceChart.SeriesStyle(Color.SteelBlue)
        seriesStyle.Text.Font = theFont
        seriesStyle.Line.Color = Color.DarkBlue
        seriesStyle.Text.Color = Color.Black
        spcChart.AddSeries("Rate", "Rate", seriesStyle)

        seriesStyle = New SuperPerformanceChart.SeriesStyle(Color.DarkGreen)
        seriesStyle.Text.Font = theFont
        seriesStyle.Line.Color = Color.DarkGreen
        seriesStyle.Text.Color = Color.Black
        ' A fill alpha of 0 makes the CPU series fill fully transparent, so only its line is
        ' visible.
        seriesStyle.Fill.Alpha = 0
        spcChart.AddSeries("CPU", "CPU", seriesStyle)

        ' The "Rate" key must match the one given to AddSeries above, or this lookup finds no
        ' series.
        spcChart.SeriesCollection("Rate").ValueDisplayType = SuperPerformanceChart.Series.eValueDisplayType.AutomaticReduceBytes
        ' Labels read "Rate : ", then the text returned by General.ReduceBytes for the value, then
        ' "/s".
        spcChart.SeriesCollection("Rate").SeriesValueFormatter = Function(d As Double) "Rate : " & General.ReduceBytes(d) & "/s"

        spcChart.SeriesCollection("CPU").ValueDisplayType = SuperPerformanceChart.Series.eValueDisplayType.PlainOrFormatted
        ' Format with "0.0" keeps one decimal place, so 12.345 is shown as "CPU : 12.3%".
        spcChart.SeriesCollection("CPU").SeriesValueFormatter = Function(d As Double) "CPU : " & Format(d, "0.0") & "%"

        With spcChart
            .Progress = 0
            With .ProgressStyle
                .Visible = True

                .Fill.StartColor = Color.GreenYellow
                .Fill.EndColor = Color.Green

                .Text.Color = Color.Black
            End With

            .BackgroundStyle.StartColor = Color.White
            .BackgroundStyle.EndColor = Color.White

            .HorizontalGridLine.Color = Color.WhiteSmoke
            .HorizontalGridLine.DashStyle = Drawing2D.DashStyle.Dot

            .VerticalGridLine.Visisble = False
        End With

    End Sub
End Class
End Namespace
