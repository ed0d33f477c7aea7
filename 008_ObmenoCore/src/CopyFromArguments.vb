' Holds the settings for a copy: a progress callback with its interval, an optional total length,
' buffer size, write retry limits and a stop handle.
Imports System.Threading


Namespace Obmeno.Core
Public NotInheritable Class CopyFromArguments
	Public Sub New()
		ProgressChangeCallbackInterval = TimeSpan.FromSeconds(0.2)		' default value
	End Sub

	Public Sub New(progressChangeCallback__1 As ProgressChange)
		ProgressChangeCallbackInterval = TimeSpan.FromSeconds(0.2)		' default value
		ProgressChangeCallback = progressChangeCallback__1
	End Sub

	''' <summary>
	''' The 0.2-second default is assigned first and then overwritten by the supplied interval.
	''' </summary>
	Public Sub New(progressChangeCallback__1 As ProgressChange, progressChangeCallbackInterval__2 As TimeSpan)
		ProgressChangeCallbackInterval = TimeSpan.FromSeconds(0.2)		' default value
		ProgressChangeCallback = progressChangeCallback__1
		ProgressChangeCallbackInterval = progressChangeCallbackInterval__2
	End Sub

	Public Sub New(progressChangeCallback__1 As ProgressChange, progressChangeCallbackInterval__2 As TimeSpan, totalLength__3 As Long)
		ProgressChangeCallbackInterval = TimeSpan.FromSeconds(0.2)		' default value
		ProgressChangeCallback = progressChangeCallback__1
		ProgressChangeCallbackInterval = progressChangeCallbackInterval__2
		TotalLength = totalLength__3
	End Sub

	''' <summary>
	''' Nullable, so it stays Nothing unless the four-argument constructor supplies a length.
	''' </summary>
	Public Property TotalLength() As Long?

	Public Property TimeBetweenRetries As Integer = 10000
	Public Property MaxWriteRetries As Integer = 3
	Public Property BufferSize As Integer = 4096
	Public Property ProgressChangeCallback As ProgressChange
	''' <summary>
	''' No constructor sets this, so it stays Nothing unless assigned afterwards.
	''' </summary>
	Public Property StopEvent As WaitHandle
	Public Property ProgressChangeCallbackInterval As TimeSpan
End Class
End Namespace
