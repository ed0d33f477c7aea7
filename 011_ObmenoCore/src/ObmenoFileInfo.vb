' Parses and builds backup file names of the form label#timestamp, optionally followed by a set
' number and extensions, and finds related backups in the same folder. The constructor splits a
' path into its folder, machine label, timestamp and extensions. Instance methods then use
' BaseMachineLabel and BaseMachinePath to build wildcard masks and list matching masters, diffs or
' XVA files. Every listing is sorted by the timestamp read back from each name through
' BackupDateComparer. The shared generators stamp new names with the current local time in
' DATE_FORMAT, and set numbers are written as three-digit, zero-padded segments just before the
' suffix extension.
Imports System.Globalization

Public Class ObmenoFileInfo
    Private _ObmenoFile As String
    Public Property ObmenoFile As String
        Get
            Return _ObmenoFile
        End Get
        Set(ByVal value As String)
            _ObmenoFile = value
        End Set
    End Property
    Private _BaseMachinePath As String
    Public Property BaseMachinePath As String
        Get
            Return _BaseMachinePath
        End Get
        Set(ByVal value As String)
            _BaseMachinePath = value
        End Set
    End Property
    Private _BaseMachineLabel As String
    Public Property BaseMachineLabel As String
        Get
            Return _BaseMachineLabel
        End Get
        Set(ByVal value As String)
            _BaseMachineLabel = value
        End Set
    End Property
    Private _FileTimeStampLabel As String
    Public Property FileTimeStampLabel As String
        Get
            Return _FileTimeStampLabel
        End Get
        Set(ByVal value As String)
            _FileTimeStampLabel = value
        End Set
    End Property
    Private _FileTimeStamp As Date
    Public Property FileTimeStamp As Date
        Get
            Return _FileTimeStamp
        End Get
        Set(ByVal value As Date)
            _FileTimeStamp = value
        End Set
    End Property
    Private _BaseExtension As String
    Public Property BaseExtension As String
        Get
            Return _BaseExtension
        End Get
        Set(ByVal value As String)
            _BaseExtension = value
        End Set
    End Property
    Private _SuffixExtension As String
    Public Property SuffixExtension As String
        Get
            Return _SuffixExtension
        End Get
        Set(ByVal value As String)
            _SuffixExtension = value
        End Set
    End Property
    Private _ProcessingFile As String
    Public Property ProcessingFile As String
        Get
            Return _ProcessingFile
        End Get
        Set(ByVal value As String)
            _ProcessingFile = value
        End Set
    End Property
    ''' <summary>
    ''' Uses the MMM month abbreviation, so text depends on culture: names are written with en-AU,
    ''' and parsing tries en-AU first and then the current culture.
    ''' </summary>
    Public Const DATE_FORMAT As String = "yyyy-MMM-dd-HH-mm"
    Public Const GZIP_EXTENSION As String = ".xva.gz"
    Public Const EXTENSION As String = ".obmeno"
    Public Const MASTER_EXTENSION As String = ".xmaster"
    Public Const DIFF_EXTENSION As String = ".xdiff"
    Public Const PROCESSING_EXTENSION As String = ".processing"
    Public Const XVA_EXTENSION As String = ".xva"
    ''' <summary>
    ''' Only the first two '#'-separated parts are read, so a machine label must not itself contain
    ''' '#'.
    ''' </summary>
    Public Const FILENAME_SPLITTER As String = "#"
    ''' <summary>
    ''' Strips at most one suffix extension and then at most one base extension, leaving
    ''' label#stamp[.set] to split into the label and the timestamp.
    ''' </summary>
    Public Sub New(ByVal sObmenoFile As String)
        Dim sFileTitle As String = sObmenoFile
        Me.ObmenoFile = sObmenoFile
        ' Always appends .processing to the full given name, even if that name already ends in
        ' .processing.
        Me.ProcessingFile = Me.ObmenoFile & ObmenoFileInfo.PROCESSING_EXTENSION
        Me.BaseMachinePath = System.IO.Path.GetDirectoryName(sFileTitle)


        ' GetFileNameWithoutExtension also drops the folder, so once an extension is stripped
        ' sFileTitle is a bare name; if no known extension matches, the folder and extension stay
        ' and end up in BaseMachineLabel.
        If sFileTitle.EndsWith(ObmenoFileInfo.MASTER_EXTENSION) Then
            Me.SuffixExtension = ObmenoFileInfo.MASTER_EXTENSION
            sFileTitle = System.IO.Path.GetFileNameWithoutExtension(sFileTitle)
        ElseIf sFileTitle.EndsWith(ObmenoFileInfo.DIFF_EXTENSION) Then
            Me.SuffixExtension = ObmenoFileInfo.DIFF_EXTENSION
            sFileTitle = System.IO.Path.GetFileNameWithoutExtension(sFileTitle)
        ElseIf sFileTitle.EndsWith(ObmenoFileInfo.PROCESSING_EXTENSION) Then
            Me.SuffixExtension = ObmenoFileInfo.PROCESSING_EXTENSION
            sFileTitle = System.IO.Path.GetFileNameWithoutExtension(sFileTitle)
        End If

        ' Runs after the suffix check so that a name like vm1#stamp.xva.xdiff loses both .xdiff
        ' and .xva.
        If sFileTitle.EndsWith(ObmenoFileInfo.EXTENSION) Then
            Me.BaseExtension = ObmenoFileInfo.EXTENSION
            sFileTitle = System.IO.Path.GetFileNameWithoutExtension(sFileTitle)
        ElseIf sFileTitle.EndsWith(ObmenoFileInfo.XVA_EXTENSION) Then
            Me.BaseExtension = ObmenoFileInfo.XVA_EXTENSION
            sFileTitle = System.IO.Path.GetFileNameWithoutExtension(sFileTitle)
        End If

        Dim nameparts() As String = sFileTitle.Split(ObmenoFileInfo.FILENAME_SPLITTER)
        If nameparts.Length >= 2 Then
            Me.BaseMachineLabel = nameparts(0)
            ' Drops a trailing set number, e.g. "stamp.001" becomes "stamp", so master and diff
            ' names parse like plain ones.
            Me.FileTimeStampLabel = System.Text.RegularExpressions.Regex.Replace(nameparts(1), "\.\d+$", "")
            ' If both parses fail, TryParseExact leaves FileTimeStamp at Date.MinValue.
            If Not Date.TryParseExact(Me.FileTimeStampLabel, ObmenoFileInfo.DATE_FORMAT, New CultureInfo("EN-au"), DateTimeStyles.AssumeLocal, Me.FileTimeStamp) Then
                Date.TryParseExact(Me.FileTimeStampLabel, ObmenoFileInfo.DATE_FORMAT, Nothing, DateTimeStyles.AssumeLocal, Me.FileTimeStamp)
            End If
        ElseIf nameparts.Length = 1 Then
            Me.BaseMachineLabel = nameparts(0)
        End If
    End Sub

    Public ReadOnly Property IsDifferentialFile() As Boolean
        Get
            Return Me.SuffixExtension = ObmenoFileInfo.DIFF_EXTENSION
        End Get
    End Property

    ''' <summary>
    ''' Reads the text between the first '#' and the next '.', so full paths work as long as the
    ''' folder has no '#'. Returns Date.MaxValue when there is no '#', but Date.MinValue when a part
    ''' exists and fails to parse, because TryParseExact overwrites dtStamp.
    ''' </summary>
    Public Shared Function GetBackupDate(ByVal sObmenoFile As String) As Date
        Dim dtStamp As Date = Date.MaxValue

        Dim nameparts() As String = sObmenoFile.Split(ObmenoFileInfo.FILENAME_SPLITTER)
        If nameparts.Length >= 2 Then
            Dim sTimeStampPart As String = nameparts(1).Split(".")(0)
            If Not Date.TryParseExact(sTimeStampPart, ObmenoFileInfo.DATE_FORMAT, New CultureInfo("EN-au"), DateTimeStyles.AssumeLocal, dtStamp) Then
                Date.TryParseExact(sTimeStampPart, ObmenoFileInfo.DATE_FORMAT, Nothing, DateTimeStyles.AssumeLocal, dtStamp)
            End If
        End If

        Return dtStamp
    End Function

    ''' <summary>
    ''' Takes the extension before the last one, e.g. vm1#stamp.007.xmaster gives ".007", then
    ''' "007", and converts it implicitly to 7; Remove throws when that inner extension is empty.
    ''' </summary>
    Public Shared Function GetSetNumber(ByVal sFile As String) As Integer
        Return System.IO.Path.GetExtension(System.IO.Path.GetFileNameWithoutExtension(sFile)).Remove(0, 1)
    End Function

    Public Shared Function GetObmenoFiles(ByVal sPath As String, ByVal sMask As String) As String()
        Dim xackupfiles() As String = System.IO.Directory.GetFiles(sPath, sMask)
        ' Ascending order puts the oldest backup first.
        Array.Sort(xackupfiles, New BackupDateComparer)
        Return xackupfiles
    End Function

    ''' <summary>
    ''' Takes the newest master with the same set number in BaseMachinePath, or Nothing if there is
    ''' none.
    ''' </summary>
    Public Function GetObmenoMaster(ByVal sDiffFile As String) As String
        Dim sPartNumber As String = System.IO.Path.GetExtension(System.IO.Path.GetFileNameWithoutExtension(sDiffFile)).Remove(0, 1)
        Dim sMaster As String = Me.GetObmenoMasters(CInt(sPartNumber)).LastOrDefault
        Return sMaster
    End Function

    ''' <summary>
    ''' Reads the set number from the master's name and lists the diffs of that set, oldest first.
    ''' </summary>
    Public Function GetObmenoDiffs(ByVal sMasterFile As String) As String()
        Dim sPartNumber As String = System.IO.Path.GetExtension(System.IO.Path.GetFileNameWithoutExtension(sMasterFile)).Remove(0, 1)
        Dim aDiffFiles() As String = Me.GetObmenoDiffs(CInt(sPartNumber))
        Return aDiffFiles
    End Function

    Public Function GetObmenoDiffs(ByVal iSetNumber As Integer) As String()
        ' Searches only BaseMachinePath, which the constructor took from the folder of the parsed
        ' file.
        Dim xackupfiles() As String = System.IO.Directory.GetFiles(Me.BaseMachinePath, Me.GenerateDiffFileMask(iSetNumber))
        Array.Sort(xackupfiles, New BackupDateComparer)
        Return xackupfiles
    End Function

    Public Function GetObmenoMasters(ByVal iSetNumber As Integer) As String()
        Dim xackupfiles() As String = System.IO.Directory.GetFiles(Me.BaseMachinePath, Me.GenerateMasterFileMask(iSetNumber))
        Array.Sort(xackupfiles, New BackupDateComparer)
        Return xackupfiles
    End Function

    Public Function GetObmenoMasters() As String()
        Dim xackupfiles() As String = System.IO.Directory.GetFiles(Me.BaseMachinePath, Me.GenerateMasterFileMask)
        Array.Sort(xackupfiles, New BackupDateComparer)
        Return xackupfiles
    End Function

    Public Function GetObmenoXVAs() As String()
        Dim xackupfiles() As String = System.IO.Directory.GetFiles(Me.BaseMachinePath, Me.GenerateXVAFileMask)
        Array.Sort(xackupfiles, New BackupDateComparer)
        Return xackupfiles
    End Function

#Region " Static File Name Generators "

    ''' <summary>
    ''' Minute precision: two names for the same label generated within one minute are identical.
    ''' </summary>
    Private Shared Function DateStamp() As String
        Return Now.ToString(ObmenoFileInfo.DATE_FORMAT, New CultureInfo("EN-au"))
    End Function

    Public Shared Function GenerateSnapshotName(ByVal sMachineLabel As String) As String
        Return String.Concat(sMachineLabel, "#", DateStamp)
    End Function

    Public Shared Function GenerateObmenoFileName(ByVal sBackupLocation As String, ByVal sMachineLabel As String) As String
        ' Produces label#stamp.obmeno under sBackupLocation.
        Dim sFileName As String = sMachineLabel & "#" & DateStamp & ObmenoFileInfo.EXTENSION

        sFileName = System.IO.Path.Combine(sBackupLocation, sFileName)

        Return sFileName
    End Function

    Public Function GenerateMasterFileName(ByVal iSetNumber As Integer) As String
        Dim sPartNumber As String = Format(iSetNumber, "000")
        ' Example: label vm1 and set 7 give vm1#<stamp>.007.xmaster in BaseMachinePath.
        Dim sFileName As String = String.Concat(Me.BaseMachineLabel, "#", DateStamp, ".", sPartNumber, ObmenoFileInfo.MASTER_EXTENSION)

        sFileName = System.IO.Path.Combine(Me.BaseMachinePath, sFileName)

        Return sFileName
    End Function

    ''' <summary>
    ''' With bInMachineSubFolder set, a folder named after the label is created under
    ''' sBackupLocation (an existing folder is fine) and the file is placed in it.
    ''' </summary>
    Public Shared Function GenerateXVAFileName(ByVal sBackupLocation As String, ByVal sMachineLabel As String, ByVal bInMachineSubFolder As Boolean) As String
        Dim sFileName As String = String.Concat(sMachineLabel, "#", DateStamp, ObmenoFileInfo.XVA_EXTENSION)

        If bInMachineSubFolder Then
            Dim sMachineBackupFolder As String = System.IO.Path.Combine(sBackupLocation, sMachineLabel)
            System.IO.Directory.CreateDirectory(sMachineBackupFolder)
            sFileName = System.IO.Path.Combine(sMachineBackupFolder, sFileName)
        Else
            sFileName = System.IO.Path.Combine(sBackupLocation, sFileName)
        End If

        Return sFileName
    End Function

#End Region

#Region " Non-Shared File Name Generators "

    Public Function GenerateDiffFileName(ByVal sMasterFile As String) As String
        ' Keeps the leading dot, e.g. ".007", so it can stand in directly for ".xva".
        Dim sPartNumber As String = System.IO.Path.GetExtension(System.IO.Path.GetFileNameWithoutExtension(sMasterFile))
        ' For ProcessingFile dir\vm1#stamp.xva.processing, ChangeExtension gives
        ' dir\vm1#stamp.xva.xdiff, and the Replace below turns it into dir\vm1#stamp.007.xdiff.
        Dim sFileName As String = System.IO.Path.ChangeExtension(Me.ProcessingFile, ObmenoFileInfo.DIFF_EXTENSION)
        sFileName = sFileName.Replace(ObmenoFileInfo.XVA_EXTENSION, sPartNumber)

        Return sFileName
    End Function

    Public Function GenerateMasterFileMask(ByVal iSetNumber As Integer) As String
        Dim sPartNumber As String = Format(iSetNumber, "000")
        ' Gives e.g. vm1#*007.xmaster; the '*' also absorbs the dot in front of the set number.
        Return String.Concat(Me.BaseMachineLabel, "#*", sPartNumber, ObmenoFileInfo.MASTER_EXTENSION)
    End Function

    Public Function GenerateMasterFileMask() As String
        ' The "???" accepts any three-character set number, so masters of every set are matched.
        Return String.Concat(Me.BaseMachineLabel, "#*.???.xmaster")
    End Function

    Public Function GenerateXVAFileMask() As String
        Return String.Concat(Me.BaseMachineLabel, "#*.xva")
    End Function
    ''' <summary>
    ''' Uses only the last extension of ObmenoFile, e.g. .xdiff for a diff file.
    ''' </summary>
    Public Function GenerateObmenoFileMask() As String
        Dim sExtension As String = System.IO.Path.GetExtension(Me.ObmenoFile)
        Return String.Concat(Me.BaseMachineLabel, "#*", sExtension)
    End Function

    Public Function GenerateDiffFileMask(ByVal iSetNumber As Integer) As String
        Dim sPartNumber As String = Format(iSetNumber, "000")
        Return String.Concat(Me.BaseMachineLabel, "#*", sPartNumber, ObmenoFileInfo.DIFF_EXTENSION)
    End Function

#End Region

#Region " Comparer Classes "

    ''' <summary>
    ''' Sorts ascending by the stamp in the name; names without '#' sort last (MaxValue), and names
    ''' whose stamp fails to parse sort first (MinValue).
    ''' </summary>
    Public Class BackupDateComparer
        Implements IComparer(Of String)

        Public Function Compare(ByVal x As String, ByVal y As String) As Integer Implements System.Collections.Generic.IComparer(Of String).Compare
            Dim dtX As Date = ObmenoFileInfo.GetBackupDate(x)
            Dim dtY As Date = ObmenoFileInfo.GetBackupDate(y)
            Return dtX.CompareTo(dtY)
        End Function
    End Class

    ''' <summary>
    ''' Orders VMs by the stamp in name_label, with the arguments swapped so the newest comes first.
    ''' </summary>
    Friend Class ReverseBackupDateComparerVMs
        Implements IComparer(Of XenAPI.VM)

        Public Function Compare(ByVal x As XenAPI.VM, ByVal y As XenAPI.VM) As Integer Implements System.Collections.Generic.IComparer(Of XenAPI.VM).Compare
            Dim dtX As Date = ObmenoFileInfo.GetBackupDate(x.name_label)
            Dim dtY As Date = ObmenoFileInfo.GetBackupDate(y.name_label)
            Return dtY.CompareTo(dtX)
        End Function
    End Class

#End Region

End Class
