''' <summary>
''' Carries one progress report for a running job: bytes transferred, total backup size, percentage,
''' rate and elapsed time. Each is a plain settable property, so a sender fills in only the values
''' it has.
''' </summary>
Public Class BaseJobProgressEventArgs
    Inherits EventArgs
    Private _TransferredSize As Long
    Private _BackupSize As Long?
    Private _Percentage As Double
    Private _Rate As Double
    Private _JobDuration As TimeSpan

    Public Sub New()

    End Sub
    Public Property TransferredSize As Long
        Get
            Return _TransferredSize
        End Get
        Set(ByVal value As Long)
            _TransferredSize = value
        End Set
    End Property
    ''' <summary>
    ''' Nullable, so a report may carry Nothing here while TransferredSize still holds a value.
    ''' </summary>
    Public Property BackupSize As Long?
        Get
            Return _BackupSize
        End Get
        Set(ByVal value As Long?)
            _BackupSize = value
        End Set
    End Property
    Public Property Percentage() As Double
        Get
            Return _Percentage
        End Get
        Set(ByVal value As Double)
            _Percentage = value
        End Set
    End Property
    Public Property Rate() As Double
        Get
            Return _Rate
        End Get
        Set(ByVal value As Double)
            _Rate = value
        End Set
    End Property
    Public Property JobDuration() As TimeSpan
        Get
            Return _JobDuration
        End Get
        Set(ByVal value As TimeSpan)
            _JobDuration = value
        End Set
    End Property
End Class
