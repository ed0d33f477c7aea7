' Mutable progress and outcome record for a single VM operation. Its Nullable members stay Nothing
' until a value is known. Clear resets the record so that it can be reused for the next VM.
Imports Obmeno.Core
Imports System.Text
Imports Melvevan.Libraries.VelviTia.CalcUtilities
Imports Melvevan.Libraries.Shared.JSON

Namespace Obmeno.Core
Public Class VMStatus
    Inherits BaseStatus

    Public Property VMUUID As String
    Public Property MachineName As String
    Public Property Progress As Nullable(Of Double)
    Public Property BytesRead As Nullable(Of Long)
    Public Property BytesWritten As Nullable(Of Long)
    Public Property Duration As Nullable(Of TimeSpan)
    Public Property EstimatedDuration As Nullable(Of TimeSpan)
    Public Property Rate As Nullable(Of Double)
    Public Property AverageRate As Nullable(Of Double)

    Public Property Success As Nullable(Of Boolean)
    Public Property IsRunning As Boolean

    ''' <summary>
    ''' Resets everything except IsRunning. ProcessingLog gets a fresh builder rather than being
    ''' emptied, so any earlier reference keeps the old log text.
    ''' </summary>
    Public Sub Clear(Optional sForVMUUID As String = "", Optional sForMachine As String = "")
        Me.VMUUID = sForVMUUID
        Me.MachineName = sForMachine
        Me.Progress = Nothing
        Me.BytesRead = Nothing
        Me.BytesWritten = Nothing
        Me.Duration = Nothing
        Me.EstimatedDuration = Nothing
        Me.Rate = Nothing
        Me.AverageRate = Nothing
        Me.Success = Nothing
        Me.ProcessingLog = New StringBuilder()
    End Sub


End Class
End Namespace
