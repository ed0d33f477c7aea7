''' <summary>
''' Serializable status of a running job: overall progress, outcome, last message and log, plus a
''' nested VMInfo with per-machine transfer figures. Its nullable fields let Nothing stand apart
''' from zero or False.
''' </summary>
<Serializable>
Public Class ProcessorStatus

    Public Progress As Double?

    'Finished with success or not
    Public Success As Boolean?

    Public LastMessage As String

    Public VM As New VMInfo

    'Used when restoring
    Public RestoringFrom As String

    Public ProcessingLog As New Text.StringBuilder

    ''' <summary>
    ''' Leaves LastMessage and RestoringFrom untouched, swaps in a new log builder, and resets VM,
    ''' whose CurrentMachine becomes empty rather than Nothing.
    ''' </summary>
    Public Sub Clear()
        Progress = Nothing
        Success = Nothing
        ProcessingLog = New Text.StringBuilder
        VM.Clear()
    End Sub

    <Serializable>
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
        Public Sub Clear()
            CurrentMachine = ""
            Progress = Nothing
            BytesRead = Nothing
            BytesWritten = Nothing
            Duration = Nothing
            EstimatedDuration = Nothing
            Rate = Nothing
            AverageRate = Nothing
            Success = Nothing
        End Sub
    End Class

End Class
