Imports System.Security

Namespace Obmeno

''' <summary>
''' Shared helper whose one function starts a long size counter at zero.
''' </summary>
Public Class GeneralHelper
    Public Shared Function DriveWithMostSpace() As String
        Dim lCurrentBiggestSize As Long = 0
    End Function
End Class
End Namespace
