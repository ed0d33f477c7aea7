' A slider dialog for choosing a compression level that loads CompressionLevel into the slider
' when shown and copies every slider change back.
Namespace Obmeno
Public Class frmCompressionLevel
    Public Property CompressionLevel As Integer = 6

    Private Sub cmdClose_Click(sender As Object, e As EventArgs) Handles cmdClose.Click
        DialogResult = DialogResult.OK
    End Sub

    Private Sub tbCompression_ValueChanged(sender As Object, e As EventArgs) Handles tbCompression.ValueChanged
        Me.CompressionLevel = tbCompression.Value
    End Sub

    Private Sub frmCompressionLevel_Shown(sender As Object, e As EventArgs) Handles Me.Shown
        ' A value set by the caller before showing replaces the default of 6, and this assignment
        ' also raises ValueChanged, which writes the same value back.
        tbCompression.Value = Me.CompressionLevel
    End Sub

    Private Sub lblCompression_Click(sender As Object, e As EventArgs) Handles lblCompression.Click

    End Sub
End Class
End Namespace
