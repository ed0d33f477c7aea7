' Callback signature reporting bytes read and written, plus an optional read total.
Namespace Obmeno
    Public Delegate Sub ProgressChange(ByVal bytesRead As Long, ByVal bytesWritten As Long, ByVal totalBytesToRead As Nullable(Of Long))
End Namespace
