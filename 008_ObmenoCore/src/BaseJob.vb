Imports System.Xml.Serialization
Imports Renci.SshNet
Imports Melvevan.Libraries

Namespace Obmeno.Core

    ''' <summary>
    ''' base class for BaseBackupJob, BaseRestoreJob, BaseMigrateJob. (which one is this called? but not used yet from UI?)
    ''' 
    ''' caled from BackupJobEditor, MigrationJobEditor, CreateVMWindow,
    ''' </summary>
    ''' <remarks></remarks>
    <Serializable()>
    <XmlInclude(GetType(XenServerBackupJob))>
    <XmlInclude(GetType(XenServerMigrationJob))>
    <Obsolete()>
    Public MustInherit Class BaseJob

#Region "Properties"

        ''' <summary>
        ''' the IP or name of the host server
        ''' </summary>
        ''' <remarks></remarks>
        Public Property ServerAddress As String

        ''' <summary>
        ''' a list of servers to use of the primary is unavailable. (not used yet)
        ''' </summary>
        ''' <remarks></remarks>
        Public Property AlternateServers As List(Of String)

        ''' <summary>
        ''' Gets or sets the port to use, default to 80.
        ''' </summary>
        ''' <value></value>
        ''' <remarks></remarks>
        Public Property Port As Integer = 80
        ''' <summary>
        ''' SSH connection settings are kept apart from Port and SecurePort; 22 is the standard SSH
        ''' port.
        ''' </summary>
        Public Property SSHPort As Integer = 22
        Public Property SSHUserName As String
        Public Property SSHPassword As String

        ''' <summary>
        ''' Gets or sets the secure port to use, default to 443
        ''' </summary>
        ''' <value></value>
        ''' <remarks></remarks>
        Public Property SecurePort As Integer = 443

        ''' <summary>
        ''' Gets or sets the System Administrator's username, default to root.
        ''' </summary>
        ''' <value></value>
        ''' <remarks></remarks>
        Public Property UserName As String = "root"

        ''' <summary>
        ''' Gets or sets the System Administrator's password
        ''' </summary>
        ''' <value></value>
        ''' <remarks></remarks>
        Public Property Password As String

        ''' <summary>
        ''' sets of gets a value indicating if we will use the secure port or not default to false.
        ''' </summary>
        ''' <value></value>
        ''' <remarks></remarks>
        Public Property UseSecureConnection As Boolean = False

        ''' <summary>
        ''' the type of snapshot to use An enum eSnapshotType which contains options for disks, disks with quiesce and disk and memory.
        ''' </summary>
        ''' <value></value>
        ''' <remarks></remarks>
        Public Property SnapshotType As eSnapshotType = eSnapshotType.Disks



        ''' <summary>
        ''' Used when the transfer from Obmeno is throttled.
        ''' </summary>
        ''' <remarks></remarks>
        Public Property MaximumBytesPerSecond As Long?

        ''' <summary>
        ''' compress the file with zip before transmitting. (only used on RestoreJob)
        ''' </summary>
        ''' <value></value>
        ''' <remarks></remarks>
        Public Property CompressBeforeTransmit As Boolean

        ''' <summary>
        ''' an optional group to put this job in, this is how Obmeno sorts it's jobs in a tree view on the ui.
        ''' </summary>
        ''' <value></value>
        ''' <remarks></remarks>
        Public Property Group As String = "Default"

#Region "UI Properties DisplayName, Description, UniqueID"

        ''' <summary>
        ''' This display name of this job for the UI
        ''' </summary>
        ''' <value></value>
        ''' <remarks></remarks>
        Public Property DisplayName As String

        ''' <summary>
        ''' A optional description of the job, this could be anything or be blank.
        ''' </summary>
        ''' <value></value>
        ''' <remarks></remarks>
        Public Property Description As String

        ''' <summary>
        ''' The unique id or UUID forever identifying this job.
        ''' </summary>
        ''' <value></value>
        ''' <remarks></remarks>
        Public Property UniqueID As String

#End Region

        ''' <summary>
        ''' gets or sets a value indicating if the legacy download method should be used, legacy is used by default. the legacy method differs from the new methid by not allowing Compress before transmit (as per it's name) Other than that, it is a lot safer to only update this on major releases, hence the legacy method. (only used on RestoreJob)
        ''' </summary>
        ''' <value></value>
        ''' <remarks></remarks>
        Public Property UseLegacyStreamingMethod As Boolean = True

#Region "Email Properties"

        ''' <summary>
        ''' gets or sets a value indicating if an email should be sent at the end of this job.
        ''' </summary>
        ''' <value></value>
        ''' <remarks></remarks>
        Public Property SendEmail As Boolean

        ''' <summary>
        ''' gets or sets a value indicating if the email should only be sent in this jobs fails.
        ''' </summary>
        ''' <value></value>
        ''' <remarks></remarks>
        Public Property EmailOnlyOnErrors As Boolean

        ''' <summary>
        ''' gets or sets the SMTP server to send the email through, no anonymous email servers allowed at this point so you must provide an SMTP server.
        ''' </summary>
        ''' <value></value>
        ''' <remarks></remarks>
        Public Property SMTPServer As String

        ''' <summary>
        ''' gets or sets the email address from which the email will be sent. many server with require that this is a real address and so validate it. this address must accessible by an email client.
        ''' </summary>
        ''' <value></value>
        ''' <remarks></remarks>
        Public Property EmailFromAddress As String

        ''' <summary>
        ''' gets or sets the email address username (may not be provided)
        ''' </summary>
        ''' <value></value>
        ''' <remarks></remarks>
        Public Property EmailUserName As String

        ''' <summary>
        ''' gets or sets the email address's password (may not be provided)
        ''' </summary>
        ''' <value></value>
        ''' <remarks></remarks>
        Public Property EmailPassword As String


        ''' <summary>
        ''' gets or sets the email port over which the email will be sent.
        ''' </summary>
        ''' <value></value>
        ''' <remarks></remarks>
        Public Property EmailPort As Integer

        ''' <summary>
        ''' gets or sets a value indicating if email server requires a secure connection.
        ''' </summary>
        ''' <value></value>
        ''' <remarks></remarks>
        Public Property UseSSL As Boolean

        ''' <summary>
        ''' gets or sets the primary email address to which this email will be sent.
        ''' </summary>
        ''' <value></value>
        ''' <remarks></remarks>
        Public Property PrimaryEmailAddress As String

        ''' <summary>
        ''' gets or sets the secondary email address, the need for this and if it should be used for all jobs it unsure. However it may be cc'ed tis email to prevent problems when people leave the organnization.
        ''' </summary>
        ''' <value></value>
        ''' <remarks></remarks>
        Public Property SecondaryEmailAddress As String

#End Region '  Email Properties

        ''' <summary>
        ''' The status of this last run, not sure if we will use it or an ENUM
        ''' </summary>
        ''' <value></value>
        ''' <remarks></remarks>
        Public Property LastRunStatus As String

#End Region

        ''' <summary>
        ''' a human readable message from the last run of this job.
        ''' </summary>
        ''' <value></value>
        ''' <remarks></remarks>
        Public Property LastRunMessage As String

        ''' <summary>
        ''' date and time of the last run or of the last attempted run.
        ''' </summary>
        ''' <value></value>
        ''' <remarks></remarks>
        Public Property LastRun As Date

        ''' <summary>
        ''' Time taken to run the job if it succeeded or it's attempted duration if it failed. (all failures at the moment only exist in run history?, this is Last Run)
        ''' </summary>
        ''' <value></value>
        ''' <remarks></remarks>
        Public Property LastRunDuration As TimeSpan

        ''' <summary>
        ''' a formatted string version of the LastRunDuration
        ''' </summary>
        ''' <value></value>
        ''' <remarks></remarks>
        Public ReadOnly Property LastRunDurationString() As String
            Get
                ' This is worked out on each read and has no setter, so XmlSerializer never writes
                ' it to the job file. Only LastRunDuration is stored.
                Return VelviTia.General.ReduceTime(LastRunDuration)
            End Get
        End Property

        ''' <summary>
        ''' Sets a string of semicolon separated comands that will execute before the job runs it could be one, many or none.
        ''' these comands need to be relative to the obmeno installation folder and will usually allow the capabilities of Obmeno to be extended without the need to alter it's source code.
        ''' </summary>
        ''' <value></value>
        ''' <remarks></remarks>
        Public Property PreTasks As String

        ''' <summary>
        ''' Sets a string of semicolon separated comands that will execute after the job runs it could be one, many or none.
        ''' these comands need to be relative to the obmeno installation folder and will usually allow the capabilities of Obmeno to be extended without the need to alter it's source code.
        ''' </summary>
        ''' <value></value>
        ''' <remarks></remarks>
        Public Property PostTasks As String

#Region "ToHistoryXXXX"

        ''' <summary>
        ''' if true, the job should keep all information on each job run in the history file, otherwise should just keep a summary. This may not be implemented yet in either UI or the Core.
        ''' </summary>
        ''' <value></value>
        ''' <remarks></remarks>
        Public Property StoreHistory As Boolean

        ''' <summary>
        ''' Gets or sets a list of RunHistoryItem the container for a job run. this holds information on the run date, job success or not, exception message (if there was one) 
        ''' and sets the import file to be backed up, (For more info see RunHistoryItem class) (does this need to be a simple file or UUID?)
        ''' </summary>
        ''' <value></value>
        ''' <remarks></remarks>
        Public Property RunHistory As List(Of RunHistoryItem)

#Region "Sub class RunHistoryItem"


        ''' <summary>
        '''  thw container for a job run. this holds information on the run date, job success or not, exception message (if there was one) 
        ''' and sets the import file to be backed up (or should it keep a UUID of the backup file, only needed if information about the Machine in it could not be discovered by other means.
        ''' </summary>
        ''' <remarks></remarks>
        <Serializable()>
        Public Class RunHistoryItem


            ''' <summary>
            ''' Gets or sets the universally unique identifier of the job which ran
            ''' </summary>
            ''' <value></value>
            ''' <remarks></remarks>
            Public Property UUID As String

            ''' <summary>
            ''' the displayname of the job.
            ''' </summary>
            ''' <value></value>
            ''' <remarks></remarks>
            Public Property DisplayName As String

            ''' <summary>
            ''' Gets or sets a value indicating if the run completed successfully.
            ''' </summary>
            ''' <value></value>
            ''' <remarks></remarks>
            Public Property Success As Boolean

            ''' <summary>
            ''' Gets or sets  the time that this job run started or the time that it attempted if the job failed to run.
            ''' </summary>
            ''' <value></value>
            ''' <remarks></remarks>
            Public Property RunDate As Date

            ''' <summary>
            ''' gets or sets the size (size of the obmeno file?) transferred or that would have been transferred if the job failed to complete.
            ''' </summary>
            ''' <value></value>
            ''' <remarks></remarks>
            Public Property Size As Long

            ''' <summary>
            ''' gets or sets the time over which the job completed if it succeeded or the time before it failed if it failed.
            ''' </summary>
            ''' <value></value>
            ''' <remarks></remarks>
            Public Property Duration As TimeSpan

            ''' <summary>
            ''' Gets or sets a lack of information ( a full log for the job)
            ''' </summary>
            ''' <value></value>
            ''' <remarks></remarks>
            Public Property Log As String

            ''' <summary>
            ''' XmlSerializer needs a public parameterless constructor to rebuild history items from
            ''' the job file. Nothing is set here, so every property keeps its type default until
            ''' the XML supplies it.
            ''' </summary>
            Public Sub New()
            End Sub

            ''' <summary>
            ''' This starts a new run record. Success stays False and Duration and Size stay zero
            ''' until the run fills them in, so an interrupted run is recorded as failed. RunDate is
            ''' local time, not UTC.
            ''' </summary>
            Public Sub New(sUUID As String, sDisplayName As String)
                UUID = sUUID
                DisplayName = sDisplayName
                Success = False
                RunDate = Date.Now
                Duration = TimeSpan.FromSeconds(0)
                Size = 0
            End Sub

            ''' <summary>
            ''' This is not stored, for the same reason as LastRunDurationString.
            ''' </summary>
            Public ReadOnly Property DurationString As String
                Get
                    Return VelviTia.General.ReduceTime(Duration)
                End Get
            End Property

            Public ReadOnly Property Rate As Double
                Get
                    ' Long divided by Double uses floating point division, so a zero Duration
                    ' never throws. It gives NaN when Size is also 0 and positive infinity
                    ' otherwise, which is the state the two-argument constructor leaves. For
                    ' example, Size 10485760 over 8 seconds gives 1310720 per second.
                    Return Size / Duration.TotalSeconds
                End Get
            End Property
        End Class

#End Region ' RunHistory

#End Region '  ToHistoryXXXX

#Region "Constructors"

        ''' <summary>
        ''' XmlSerializer runs this constructor before it sets the stored properties. A job loaded
        ''' from XML therefore first gets a new GUID, and the saved UniqueID then replaces it. If
        ''' the XML has no UniqueID, the loaded job gets a different id on every load.
        ''' </summary>
        Public Sub New()
            RunHistory = New List(Of RunHistoryItem)()

            UniqueID = Guid.NewGuid.ToString
        End Sub

#End Region ' Constructors

        ''' <summary>
        ''' With bClear True the history is always emptied. With False an existing list is kept
        ''' untouched, and a list is only created when RunHistory is Nothing.
        ''' </summary>
        Public Sub InitRunHistory(bClear As Boolean)
            If bClear OrElse RunHistory Is Nothing Then
                RunHistory = New List(Of RunHistoryItem)()
            End If
        End Sub


        ''' <summary>
        ''' Places a list of with semicolon separators into either the PreTasks or the PostTasks , depending on which value bIsPretask is.
        ''' </summary>
        ''' <param name="lstTasks">the list of tasks to be added</param>
        ''' <param name="bIsPreTask">the list will be saved in PreTask when this is true.</param>
        ''' <remarks></remarks>
        Public Sub SetTasks(lstTasks As List(Of String), bIsPreTask As Boolean)
            ' Only one of PreTasks or PostTasks is replaced; the other keeps its value. lstTasks
            ' must not be Nothing, because ToArray is called on it. An empty list stores "".
            If bIsPreTask Then
                ' Semicolon is the only separator. A task that itself contains ";" comes back from
                ' GetTasks as separate entries.
                PreTasks = String.Join(";", lstTasks.ToArray)
            Else
                PostTasks = String.Join(";", lstTasks.ToArray)

            End If
        End Sub


        ''' <summary>
        ''' Returns a list of pre or post tasks as aa semicolon separated string depending on bisPertask.
        ''' </summary>
        ''' <param name="bIsPreTask">if true, the pre task list otherwise the post task list is returned.</param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Function GetTasks(bIsPreTask As Boolean) As List(Of String)
            ' This always returns a new list, even when the tasks are Nothing or "". Changing the
            ' returned list does not change the job; pass it back through SetTasks.
            Dim lstValues As New List(Of String)
            If bIsPreTask Then
                If Not String.IsNullOrEmpty(PreTasks) Then
                    ' Split keeps empty segments and does not trim spaces. For example,
                    ' "a.bat;;b.bat" gives three entries, and the middle one is "".
                    lstValues.AddRange(PreTasks.Split(";"c))
                End If
            Else
                If Not String.IsNullOrEmpty(PostTasks) Then
                    lstValues.AddRange(PostTasks.Split(";"c))
                End If
            End If
            Return lstValues
        End Function

#Region "Enumerations"


        ''' <summary>
        ''' An enumeration of the various types of snapshot
        ''' </summary>
        ''' <remarks></remarks>
        Public Enum eSnapshotType
            ''' <summary>
            ''' deprecated, had been used as a default value.
            ''' </summary>
            ''' <remarks></remarks>
            Disks = 1

            ''' <summary>
            ''' quiesce the servers and snap the disks.
            ''' </summary>
            ''' <remarks></remarks>
            DisksWithQuiesce = 2

            ''' <summary>
            ''' Also snaps the memory
            ''' </summary>
            ''' <remarks></remarks>
            DiskAndMemory = 3
        End Enum
#End Region ' Enumerations

    End Class
End Namespace
