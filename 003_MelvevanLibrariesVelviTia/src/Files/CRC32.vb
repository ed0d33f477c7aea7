' Computes the standard reflected CRC-32 (polynomial EDB88320, as used by zip and gzip) of a file
' or stream, and hands out temporary file paths that are deleted in batches. The CRC32 constructor
' fills the lookup table that the stream overload uses for each byte. The file overload opens the
' file read-only and formats that result as hex. cTemporaryFiles records every path it issues in a
' locked list, so CleanUp can delete them once more than CacheSize have built up.
Imports Melvevan.Libraries.VelviTia.ErrorHandling

Namespace Melvevan.Libraries.VelviTia.Files
Public Class CRC32
Private crc32Table() As Integer
Private Const BUFFER_SIZE As Integer = 1024 * 10

Public Function GetCrc32(ByVal sFilename As String) As String
    Try
        Using oStream As IO.FileStream = New IO.FileStream(sFilename, IO.FileMode.Open, IO.FileAccess.Read, IO.FileShare.Read, 8192)
            ' A negative Integer prints as its two's-complement bits, so every checksum is exactly
            ' eight uppercase hex digits, and an empty file gives 00000000.
            Return String.Format("{0:X8}", GetCrc32(oStream))
        End Using
    Catch ex As Exception
        Throw ex
    End Try
End Function

Public Function GetCrc32(ByRef stream As System.IO.Stream) As Integer
    Dim crc32Result As Integer = &HFFFFFFFF
    Dim buffer(BUFFER_SIZE) As Byte
    Dim readSize As Integer = BUFFER_SIZE
    Dim count As Integer = stream.Read(buffer, 0, readSize)
    Dim i As Integer
    Dim iLookup As Integer
    Do While (count > 0)
        For i = 0 To count - 1
            iLookup = (crc32Result And &HFF) Xor buffer(i)
            ' Masking before the integer division makes the division exact, and the final mask
            ' clears the sign bits, so this is a logical shift right by 8 on a signed Integer:
            ' &H12345678 becomes &H00123456.
            crc32Result = ((crc32Result And &HFFFFFF00) \ &H100) And &HFFFFFF
            ' nasty shr 8 with vb :/
            crc32Result = crc32Result Xor crc32Table(iLookup)
        Next i
        count = stream.Read(buffer, 0, readSize)
    Loop
    ' Inverting undoes the all-ones start value; with no bytes read, Not &HFFFFFFFF yields 0.
    Return Not (crc32Result)
End Function
Public Sub New()
    Dim dwPolynomal As Integer = &HEDB88320
    Dim i, j As Integer
    Dim dwCrc As Integer
    ReDim crc32Table(256)
    For i = 0 To 255
        dwCrc = i
        For j = 8 To 1 Step -1
            If (dwCrc And 1) Then
                ' The same logical-shift trick, by one bit, with the sign bit cleared.
                dwCrc = ((dwCrc And &HFFFFFFFE) \ 2) And &H7FFFFFFF
                dwCrc = dwCrc Xor dwPolynomal
            Else
                dwCrc = ((dwCrc And &HFFFFFFFE) \ 2) And &H7FFFFFFF
            End If
        Next j
        crc32Table(i) = dwCrc
    Next i
End Sub
End Class
Public Class cTemporaryFiles
Private m_sSubFolder As String
Private m_sTempFolder As String
Private m_iCacheSize As Integer = 10
Private m_lstStagingFilesCreated As List(Of String)
Private m_oRnd As Random = New Random(Convert.ToInt32(Date.Now.ToOADate))

Public Sub New()
m_lstStagingFilesCreated = New List(Of String)
m_sTempFolder = My.Computer.FileSystem.SpecialDirectories.Temp
End Sub
Public Property CacheSize() As Integer
Get
Return m_iCacheSize
End Get
Set(ByVal value As Integer)
m_iCacheSize = value
End Set
End Property
Public Property SubFolder() As String
Get
Return m_sSubFolder
End Get
Set(ByVal value As String)
m_sSubFolder = value
' Until this setter runs, paths go straight into the system temp folder; setting it creates the
' subfolder if needed and deletes the top-level files left in it, skipping any it cannot delete.
m_sTempFolder = IO.Path.Combine(My.Computer.FileSystem.SpecialDirectories.Temp, m_sSubFolder)
IO.Directory.CreateDirectory(m_sTempFolder)
Dim files() As String = IO.Directory.GetFiles(m_sTempFolder, "*")
For Each sFile As String In files
Try
IO.File.Delete(sFile)
Catch ex As Exception
'quietly fail
End Try
Next
End Set
End Property
Public Sub CleanUp()
SyncLock m_lstStagingFilesCreated
' With the default CacheSize of 10, the eleventh issued path triggers deleting all eleven; the
' list is cleared even for files whose deletion failed.
If m_lstStagingFilesCreated.Count > m_iCacheSize Then
For Each sFile As String In m_lstStagingFilesCreated
Try
IO.File.Delete(sFile)
Catch ex As Exception
'quietly fail
End Try
Next
m_lstStagingFilesCreated.Clear()
End If
End SyncLock
End Sub
Public Function GetTempFileName() As String
Dim sRetVal As String = ""
SyncLock m_lstStagingFilesCreated
' Only a path is built and recorded, no file is created; the lock also serializes use of the
' shared Random.
sRetVal = Convert.ToString(Date.Now.ToOADate) & Convert.ToString(m_oRnd.Next)
sRetVal = IO.Path.Combine(m_sTempFolder, sRetVal)
m_lstStagingFilesCreated.Add(sRetVal)
End SyncLock
Return sRetVal
End Function
Public Function GetTempFileName(ByVal sName As String) As String
Dim sRetVal As String = ""
SyncLock m_lstStagingFilesCreated
sRetVal = IO.Path.Combine(m_sTempFolder, sName)
m_lstStagingFilesCreated.Add(sRetVal)
End SyncLock
Return sRetVal
End Function
End Class
End Namespace
