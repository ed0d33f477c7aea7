' Pairs a source network UUID with the destination network UUID.
Namespace Obmeno.Core.Jobs
Public Class NetworkMapping
    Public Property SrcNetworkUUID As String
    Public Property DestNetworkUUID As String
End Class
End Namespace
