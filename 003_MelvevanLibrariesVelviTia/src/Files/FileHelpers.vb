Namespace Melvevan.Libraries.VelviTia.Files
    Public Class FileHelpers

        Public Shared Function APIPrefixFileName(ByVal sFileName As String) As String
            ' Prefix the filename to the API
            Dim sAPIFile As String = sFileName

            ' Prefix If Not UNC Path 
            If Not sFileName.StartsWith("\\") Then
                If Not sFileName.StartsWith("\\?\") Then
                    sAPIFile = "\\?\" & sAPIFile
                End If
            End If

            Return sAPIFile
        End Function

        Public Shared Function GetFileCRC(ByVal sFileName As String) As String
            Dim sTemp As String = ""

            If IO.File.Exists(sFileName) Then
                Dim oCRC As New CRC32
                sTemp = oCRC.GetCrc32(sFileName)
            End If

            Return sTemp
        End Function

        Public Shared Function CleanFileName(ByVal name As String) As String
            Dim illegal As String = System.Text.RegularExpressions.Regex.Escape(New String(IO.Path.GetInvalidFileNameChars))
            Dim finalpattern As String = String.Format("([{0}]*\.+$)|([{0}]+)", illegal)

            Dim sTemp As String = System.Text.RegularExpressions.Regex.Replace(name, finalpattern, "_")

            Return sTemp
        End Function

    End Class

End Namespace
