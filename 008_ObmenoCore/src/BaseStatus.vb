' Base for status objects, holding an overall status, the latest message and a processing log that
' callers append to.
Namespace Obmeno.Core
Public MustInherit Class BaseStatus

    Protected Sub New()
        ProcessingLog = New System.Text.StringBuilder()
    End Sub

    Public OverallStatus As Globals.StatusEnum
    Public LastMessage As String

    Public ProcessingLog As System.Text.StringBuilder

    Public Function GetCompressedLog() As String
        ' Compresses the full log text gathered so far.
        Return Melvevan.Libraries.VelviTia.General.CompressString(ProcessingLog.ToString)
    End Function
End Class
End Namespace
