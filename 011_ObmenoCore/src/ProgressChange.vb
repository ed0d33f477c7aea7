''' <summary>
''' Callback reporting bytes read and written against total bytes to read.
''' </summary>
Public Delegate Sub ProgressChange(ByVal bytesRead As Long, ByVal bytesWritten As Long, ByVal totalBytesToRead As Long)
