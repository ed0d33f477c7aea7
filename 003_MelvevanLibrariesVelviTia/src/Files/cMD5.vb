Imports System.Drawing
Imports System.IO
Imports System.Security.Cryptography

Namespace Melvevan.Libraries.VelviTia.Files
    Public Class cMD5

        Public Shared Function MD5OfFile(ByVal filepath As String) As String
            'We first open up a file stream.  Let the os determine the optimal FileStream buffer size.
            Using stream As New FileStream(filepath, FileMode.Open, FileAccess.Read)
                'Generate a MD5CryptoServiceProvider so that we can check the hash.
                Using cryptoProvider As New MD5CryptoServiceProvider
                    'The hash is computed in a single pass over the FileStream
                    ' We return the bytes as a hex-digit string by using the ByteArrayToString method
                    Dim bytes As Byte() = cryptoProvider.ComputeHash(stream)
                    Return ByteArrayToString(bytes)
                End Using
            End Using
        End Function

        Public Shared Function MD5OfImageFile(ByVal filepath As String) As String
            ' Get a copy of the image file as a bitmap
            Dim oBM As Bitmap = Nothing

            Try
                oBM = New Bitmap(filepath)

                'Create a memory stream
                Using cryptoProvider As New MD5CryptoServiceProvider
                    Using msStream As New MemoryStream
                        'Save bitmap into the memory stream as bytes array
                        oBM.Save(msStream, Imaging.ImageFormat.Bmp)
                        msStream.Position = 0

                        'Now Get MD5 CRC for the Byte array since the image file 
                        'is loaded into the memory stream
                        Dim bytes As Byte() = cryptoProvider.ComputeHash(msStream)
                        Return ByteArrayToString(bytes)
                    End Using
                End Using

            Catch ex As Exception
                Return ""
            Finally
                If oBM IsNot Nothing Then oBM.Dispose()
            End Try

        End Function

        Private Shared Function ByteArrayToString(ByVal arrInput() As Byte) As String
            Dim sb As New System.Text.StringBuilder(arrInput.Length * 2)
            For i As Integer = 0 To arrInput.Length - 1
                sb.Append(arrInput(i).ToString("X2"))
            Next
            Return sb.ToString().ToLower()
        End Function

    End Class

End Namespace
