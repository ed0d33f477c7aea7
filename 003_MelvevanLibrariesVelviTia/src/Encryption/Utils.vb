Imports System.IO
Imports System.Security.Cryptography
Imports System.Text

Namespace Melvevan.Libraries.VelviTia.Encryption
    Public Class Utils

        ''' <summary>
        ''' The key used by the one-argument Encrypt and Decrypt overloads; both sides must use the
        ''' same key for text to round-trip.
        ''' </summary>
        Private Const DEF_ENC_LEY As String = "{DEFAULT-ENCRYPTION-KEY-PLACEHOLDER}"

        Public Shared Function Encrypt(ByVal strText As String) As String
            Return Encrypt(strText, DEF_ENC_LEY)
        End Function

        Public Shared Function Encrypt(ByVal strText As String, ByVal strEncrKey As String) As String
            Dim byKey() As Byte = {}
            ' Decrypt uses the same eight IV bytes. DES needs exactly eight, and changing either
            ' copy stops stored text from decrypting.
            Dim IV() As Byte = {&H12, &H34, &H56, &H78, &H90, &HAB, &HCD, &HEF}

            Try
                ' Null or empty input returns "" before the key is read, so a key that is too
                ' short is not caught on this path.
                If String.IsNullOrEmpty(strText) Then
                    Return ""
                End If

                ' Only the first eight characters of the key count. A key shorter than eight
                ' characters throws here. Non-ASCII characters give more than eight UTF-8 bytes,
                ' which the DES key check rejects.
                byKey = System.Text.Encoding.UTF8.GetBytes(strEncrKey.Substring(0, 8))
                Dim inputByteArray() As Byte = Encoding.UTF8.GetBytes(strText)

                Dim des As New DESCryptoServiceProvider()
                Dim ms As New MemoryStream()

                Dim cs As New CryptoStream(ms, des.CreateEncryptor(byKey, IV), CryptoStreamMode.Write)
                cs.Write(inputByteArray, 0, inputByteArray.Length)
                ' FlushFinalBlock pads the last block. For example, "abc" is 3 bytes, padded to
                ' one 8-byte block, which gives 12 Base64 characters.
                cs.FlushFinalBlock()

                Return Convert.ToBase64String(ms.ToArray())
            Catch ex As Exception
                Throw
            End Try

        End Function

        Public Shared Function Decrypt(ByVal strText As String) As String
            Return Decrypt(strText, DEF_ENC_LEY)
        End Function

        Public Shared Function Decrypt(ByVal strText As String, ByVal sDecrKey As String) As String
            Dim byKey() As Byte = {}

            ' The result starts as the input, and the empty Catch swallows any error. So null,
            ' empty, non-Base64 text, or text encrypted with another key comes back unchanged.
            Dim strReturn As String = strText

            Try
                If Not String.IsNullOrEmpty(strText) Then
                    Dim IV() As Byte = {&H12, &H34, &H56, &H78, &H90, &HAB, &HCD, &HEF}
                    Dim inputByteArray(strText.Length) As Byte
                    byKey = System.Text.Encoding.UTF8.GetBytes(sDecrKey.Substring(0, 8))
                    Dim des As New DESCryptoServiceProvider()
                    inputByteArray = Convert.FromBase64String(strText)
                    Dim ms As New MemoryStream()
                    Dim cs As New CryptoStream(ms, des.CreateDecryptor(byKey, IV), CryptoStreamMode.Write)

                    cs.Write(inputByteArray, 0, inputByteArray.Length)
                    cs.FlushFinalBlock()

                    Dim oEncoding As System.Text.Encoding = System.Text.Encoding.UTF8
                    strReturn = oEncoding.GetString(ms.ToArray)
                End If
            Catch ex As Exception

            End Try

            Return strReturn
        End Function

    End Class
End Namespace
