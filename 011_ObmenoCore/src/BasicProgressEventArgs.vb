''' <summary>
''' Event arguments carrying transfer progress: bytes, percentage, byte rate and elapsed job time.
''' </summary>
Public Class BasicProgressEventArgs
    Inherits EventArgs

    Property TransferredSize As Long
    Property BackupSize As Long?

    Property Percentage As Double

    'In bytes per second
    Property Rate As Double
    Property JobDuration As TimeSpan
End Class
