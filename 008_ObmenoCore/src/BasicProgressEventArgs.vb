Namespace Obmeno.Core

	''' <summary>
	''' Holds one progress report: bytes moved, an optional total size, percentage, rate and elapsed
	''' job time.
	''' </summary>
	Public Class BasicProgressEventArgs
		Inherits EventArgs

		Public Property TransferredSize() As Long
		''' <summary>
		''' Nullable, so a report can be raised before any total size is known.
		''' </summary>
		Public Property BackupSize() As Long?
		Public Property Percentage() As Double
		Public Property Rate() As Double
		Public Property JobDuration() As TimeSpan
	End Class

End Namespace
