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

        ''' <summary>
        ''' Appends one line to the file (created when missing), shared so that others may read it meanwhile.
        ''' </summary>
        Public Shared Sub WriteLine(ByVal sFileName As String, ByVal sLine As String)
            Using oStream As New IO.FileStream(sFileName, IO.FileMode.Append, IO.FileAccess.Write, IO.FileShare.ReadWrite)
                Using oWriter As New IO.StreamWriter(oStream)
                    oWriter.WriteLine(sLine)
                End Using
            End Using
        End Sub

        ''' <summary>
        ''' All lines of the file, read while another program may still be writing it.
        ''' </summary>
        Public Shared Function ReadLines(ByVal sFileName As String) As List(Of String)
            Dim lstLines As New List(Of String)
            Using oStream As New IO.FileStream(sFileName, IO.FileMode.Open, IO.FileAccess.Read, IO.FileShare.ReadWrite)
                Using oReader As New IO.StreamReader(oStream)
                    Do While Not oReader.EndOfStream
                        lstLines.Add(oReader.ReadLine())
                    Loop
                End Using
            End Using
            Return lstLines
        End Function

    End Class

End Namespace
