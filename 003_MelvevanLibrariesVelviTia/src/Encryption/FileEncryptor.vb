Imports System.IO
Imports System.Security.Cryptography
Imports Melvevan.Libraries.VelviTia.ApplicationFeedback

Namespace Melvevan.Libraries.VelviTia.Encryption
    Public Class FileEncryptor
        Inherits cEventEnabler

        Private m_sPassword As String

        Public Enum CryptoAction
            ActionEncrypt = 1
            ActionDecrypt = 2
        End Enum

        Public Sub New(ByVal oEventHandler As cApplicationEvents)
            MyBase.New(oEventHandler)
        End Sub
        Public Sub New(ByVal sPassword As String, ByVal oEventHandler As cApplicationEvents)
            MyBase.New(oEventHandler)
            m_sPassword = sPassword
        End Sub

        Public Property Password As String
            Get
                Return m_sPassword
            End Get
            Set(ByVal value As String)
                m_sPassword = value
            End Set
        End Property

        Private Function CreateKey(ByVal strPassword As String) As Byte()
            'convert strPassword to an array and store in chrData
            Dim chrData() As Char = strPassword.ToCharArray
            'use intLength to get strPassword size
            Dim intLength As Integer = chrData.GetUpperBound(0)
            'declare bytDataToHash and make it the same size as chrData
            Dim bytDataToHash(intLength) As Byte

            'use For Next to convert and store chrData into bytDataToHash
            For i As Integer = 0 To chrData.GetUpperBound(0)
                If Convert.ToInt32(chrData(i)) > 255 Then bytDataToHash = System.Text.Encoding.UTF8.GetBytes(strPassword) : Exit For
                bytDataToHash(i) = CType(Convert.ToInt32(chrData(i)), Byte)
            Next

            'Setup our hashing object
            Dim SHA512 As New SHA512Managed()
            'make the final bytKey hash from the converted strPassword
            Dim bytResult As Byte() = SHA512.ComputeHash(bytDataToHash)

            'Create 256bit/32byte key
            Dim bytKey(31) As Byte

            'Use For Next to put a specific size (256bits) of bytResult into bytKey
            'The 0 To 31 will put the first 256 bits of 512bit bytResult into bytKey (0 To 31 = 256bit)
            For i As Integer = 0 To 31
                bytKey(i) = bytResult(i)
            Next

            Return bytKey 'return the key
        End Function

        Private Function CreateIV(ByVal strPassword As String) As Byte()
            'comments are same as CreateKey Function except for 128bit instead of 256bit
            Dim chrData() As Char = strPassword.ToCharArray
            Dim intLength As Integer = chrData.GetUpperBound(0)
            Dim bytDataToHash(intLength) As Byte
            For i As Integer = 0 To chrData.GetUpperBound(0)
                If Convert.ToInt32(chrData(i)) > 255 Then bytDataToHash = System.Text.Encoding.UTF8.GetBytes(strPassword) : Exit For
                bytDataToHash(i) = CType(Convert.ToInt32(chrData(i)), Byte)
            Next
            Dim SHA512 As New SHA512Managed()

            Dim bytResult As Byte() = SHA512.ComputeHash(bytDataToHash)
            Dim bytIV(15) As Byte 'Create 128bit/16byte IV
            For i As Integer = 32 To 47 'Use For Next to put a specific size (128bits) of bytResult into bytIV
                bytIV(i - 32) = bytResult(i)
            Next
            Return bytIV 'return the IV
        End Function

        Public Sub EncryptFile(ByVal strInputFile As String, ByVal strOutputFile As String)
            Dim bytKey() As Byte = CreateKey(m_sPassword)
            Dim bytIV() As Byte = CreateIV(m_sPassword)

            EncryptOrDecryptFile(strInputFile, strOutputFile, bytKey, bytIV, CryptoAction.ActionEncrypt)
        End Sub
        Public Sub DecryptFile(ByVal strInputFile As String, ByVal strOutputFile As String)
            Dim bytKey() As Byte = CreateKey(m_sPassword)
            Dim bytIV() As Byte = CreateIV(m_sPassword)

            EncryptOrDecryptFile(strInputFile, strOutputFile, bytKey, bytIV, CryptoAction.ActionDecrypt)
        End Sub

        Public Function GetEncryptionStream(ByVal oStr As Stream) As Stream
            Dim bytKey() As Byte = CreateKey(m_sPassword)
            Dim bytIV() As Byte = CreateIV(m_sPassword)
            Dim cStream As ICryptoTransform = Nothing

            Dim CryptoProvider As New RijndaelManaged()
            cStream = CryptoProvider.CreateEncryptor(bytKey, bytIV)

            Return New CryptoStream(oStr, cStream, CryptoStreamMode.Write)
        End Function

        Private Sub EncryptOrDecryptFile(ByVal strInputFile As String, _
                                              ByVal strOutputFile As String, _
                                              ByVal bytKey() As Byte, _
                                              ByVal bytIV() As Byte, _
                                              ByVal Direction As CryptoAction)
            Dim strMsg As String = ""
            Dim bytBuffer(4096) As Byte 'This is our buffer for the input/output data of the Stream
            Dim lngBytesProcessed As Long = 0 'this will contain our total bytes processed so far for the file
            Dim lngFileLength As Long = 0
            Dim lngBytesInBuffer As Integer

            Dim cStream As ICryptoTransform = Nothing 'Our encrytor/decrytor object

            Try

                'Setup file streams to handle input and output of File
                Using fsInput As New FileStream(strInputFile, FileMode.Open, FileAccess.Read)
                    lngFileLength = fsInput.Length

                    If File.Exists(strOutputFile) Then File.Delete(strOutputFile)

                    Using fsOutput As New FileStream(strOutputFile, FileMode.OpenOrCreate, FileAccess.Write)
                        fsOutput.SetLength(0) 'make sure fsOutput is empty
                        m_oEventHandler.StartProgress("Encrypting...", 100, ProgressLevel.epl_SubTask, Nothing)

                        Dim CryptoProvider As New RijndaelManaged()
                        Select Case Direction
                            Case CryptoAction.ActionEncrypt
                                cStream = CryptoProvider.CreateEncryptor(bytKey, bytIV)
                                strMsg = "Encryption Complete"
                            Case CryptoAction.ActionDecrypt
                                cStream = CryptoProvider.CreateDecryptor(bytKey, bytIV)
                                strMsg = "Decryption Complete"
                        End Select

                        Using cs As New CryptoStream(fsOutput, cStream, CryptoStreamMode.Write)
                            Do Until lngBytesProcessed >= lngFileLength

                                'Reads up to 4096 bytes from our Input File and Writes data to our Buffer
                                lngBytesInBuffer = fsInput.Read(bytBuffer, 0, 4096)
                                cs.Write(bytBuffer, 0, lngBytesInBuffer) 'Takes the data from the buffer and writes it to the outputfile

                                'Update lngBytes Processed
                                lngBytesProcessed = lngBytesProcessed + Convert.ToInt64(lngBytesInBuffer)
                                m_oEventHandler.UpdateProgress("Encrypting...", Convert.ToInt64((lngBytesProcessed / lngFileLength) * 100), ProgressLevel.epl_SubTask, Nothing, False)
                            Loop

                        End Using
                    End Using
                End Using

                strMsg = strMsg & Environment.NewLine & _
                         Environment.NewLine & _
                         "Total bytes processed = " & General.ReduceBytes(lngBytesProcessed)
                m_oEventHandler.CompleteProgress(strMsg, 0, ProgressLevel.epl_SubTask, strOutputFile, True)

            Catch ex As Exception
                If File.Exists(strOutputFile) Then File.Delete(strOutputFile)
                m_oEventHandler.ErrorFeedback(ex.Message, Nothing, "")
            End Try
        End Sub

    End Class
End Namespace
