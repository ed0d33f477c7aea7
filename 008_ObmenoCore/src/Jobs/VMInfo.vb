' Identifies a VM by UUID and name, with the VDIs to exclude from it.
Namespace Obmeno.Core.Jobs
Public Class VMInfo
    Public UUID As String
    Public DisplayName As String
    Public ExcludedVDIs As List(Of String)
    Public ExcludeBeforeSnapshot As Boolean

    ''' <summary>
    ''' Starts ExcludedVDIs as an empty list so callers can add to it without a null check.
    ''' </summary>
    Public Sub New()
        ExcludedVDIs = New List(Of String)()
    End Sub
End Class
End Namespace
