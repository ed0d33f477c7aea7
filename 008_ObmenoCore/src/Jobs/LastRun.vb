' Holds the outcome of a job's latest run: status text, message, start time and elapsed duration.
Imports Melvevan.Libraries.VelviTia

Namespace Obmeno.Core.Jobs
Public Class LastRun

    Public Property Status As String
    Public Property Message As String
    Public Property ExecutionDate As DateTime
    Public Property Duration As TimeSpan
    ''' <summary>
    ''' Computed on each read from Duration through General.ReduceTime, so it is not stored
    ''' separately.
    ''' </summary>
    Public ReadOnly Property DurationString() As String
        Get
            Return General.ReduceTime(Duration)
        End Get
    End Property
End Class
End Namespace
