' Adapts an ObmenoJob for a list view. Most read-only properties forward to the wrapped job or
' turn its fields into display text. Scheduling fields (TaskId, TaskEnabled, NextRun), state flags
' and image indices live only here and must be set by the caller. State arrives through SetState
' and is combined with RunningLocally in IsRunning. InfoArray and InfoString walk the same
' branches over job type and settings, so the array holds one code for each line the string
' writes.
Imports Obmeno.Core.JobManager
Imports Obmeno.Core.Jobs

Namespace Obmeno
''' <summary>
''' Wraps an ObmenoJob for list display and adds scheduling and runtime fields that the job itself
''' does not hold.
''' </summary>
Public Class BoundJob
    ''' <summary>
    ''' The wrapped job; every forwarding property dereferences it, so it must not be Nothing when
    ''' they are read.
    ''' </summary>
    Private m_ObmenoJob As ObmenoJob
    ''' <summary>
    ''' Set only through SetState and tested bit by bit with HasFlag, so several flags can hold at
    ''' once.
    ''' </summary>
    Private m_eState As JobStateEnum
    Public Sub New(ByVal oBaseJob As ObmenoJob)
        Me.m_ObmenoJob = oBaseJob
        ' DateTime.MinValue marks that no run is scheduled, and NextRunString shows N/A for it.
        Me.NextRun = DateTime.MinValue
        Me.TaskId = ""
    End Sub
    Public Property BaseJob As ObmenoJob
        Get
            Return Me.m_ObmenoJob
        End Get
        Set(value As ObmenoJob)
            Me.m_ObmenoJob = value
        End Set
    End Property


    Public Sub SetState(ByVal eState As JobStateEnum)
        Me.m_eState = eState
    End Sub
    Public ReadOnly Property IsLocked As Boolean
        Get
            ' Locked is one flag among others, so a state that carries both Locked and Running
            ' reports True here and in IsRunning.
            Return Me.m_eState.HasFlag(JobStateEnum.Locked)
        End Get
    End Property
    Public ReadOnly Property IsRunning As Boolean
        Get
            ' Either the Running flag or RunningLocally alone is enough to report the job as
            ' running.
            Return Me.m_eState.HasFlag(JobStateEnum.Running) OrElse Me.RunningLocally
        End Get
    End Property

    Public Property RunningLocally As Boolean
    Public ReadOnly Property Group As String
        Get
            Return Me.m_ObmenoJob.Group
        End Get
    End Property
    Public ReadOnly Property DisplayName As String
        Get
            Return Me.m_ObmenoJob.DisplayName
        End Get
    End Property

    Public ReadOnly Property Summary As String
        Get
            ' Both branches return the same machine list; a job with neither Backup nor Migrate
            ' settings falls through and yields Nothing.
            If Not IsNothing(Me.m_ObmenoJob.Backup) Then
                Return Me.m_ObmenoJob.VMs.MachinesString
            ElseIf Not IsNothing(Me.m_ObmenoJob.Migrate) Then
                Return Me.m_ObmenoJob.VMs.MachinesString
            End If
        End Get
    End Property
    Public ReadOnly Property Description As String
        Get
            Return Me.m_ObmenoJob.Description
        End Get
    End Property
    Public ReadOnly Property UniqueId As String
        Get
            Return Me.m_ObmenoJob.UniqueID
        End Get
    End Property
    Public ReadOnly Property LastRunStatus As String
        Get
            ' Requires LastRun to be set on the job. A job that has never run has no status (the
            ' store's LastRun then says Unknown).
            If Me.LastRun = DateTime.MinValue Then Return Nothing
            Return Me.m_ObmenoJob.LastRun.StatusString
        End Get
    End Property
    Public ReadOnly Property LastRun As DateTime
        Get
            ' Read straight from the job's LastRun record; DateTime.MinValue here is what
            ' LastRunStatus and LastRunString treat as never run.
            Return Me.m_ObmenoJob.LastRun.ExecutionDate
        End Get
    End Property
    Public ReadOnly Property LastRunString As String
        Get
            If Me.LastRun = DateTime.MinValue Then
                Return "N/A"
            Else
                Return Me.LastRun.ToString()
            End If
        End Get
    End Property
    Public ReadOnly Property LastRunResult As String
        Get
            ' An image index of 5 overrides the stored status with Running, whatever LastRunStatus
            ' would return.
            If Me.LastStatusImageIndex = 5 Then
                Return "Running"
            Else
                Return Me.LastRunStatus
            End If
        End Get
    End Property
    ''' <summary>
    ''' Example: a CIFS backup that is not snapshot-only, has no differentials, has server
    ''' compression on and client compression off gives {2, 8, 9}. A migrate job that starts the
    ''' destination and keeps the source gives {14, 15}. Any other job type gives an empty array.
    ''' </summary>
    Public ReadOnly Property InfoArray As Integer()
        Get
            Dim lst As New List(Of Integer)
            If Me.m_ObmenoJob.JobType = ObmenoJob.JobTypeEnum.Backup Then
                ' Snapshot-only replaces the location code, so at most one of 5, 0, 1, 2 or 4 is
                ' added here, and none if LocationType matches no case.
                If Me.m_ObmenoJob.Backup.SnapshotOnly Then
                    lst.Add(5)
                Else
                    Select Case Me.m_ObmenoJob.Backup.LocationType
                        Case BackupSettings.eLocationType.Standard
                            lst.Add(0)
                        Case BackupSettings.eLocationType.CIFS
                            lst.Add(2)
                        Case BackupSettings.eLocationType.NFS
                            lst.Add(1)
                        Case BackupSettings.eLocationType.Mount
                            lst.Add(4)
                    End Select
                End If
                ' Differential backups add one code and skip both compression codes, so a backup
                ' array has between one and three entries.
                If Me.m_ObmenoJob.Backup.PerformDifferentialBackup Then
                    lst.Add(6)
                Else
                    If Me.m_ObmenoJob.VMs.ServerCompression Then
                        lst.Add(8)
                    Else
                        lst.Add(7)
                    End If
                    If Me.m_ObmenoJob.Backup.ClientCompression Then
                        lst.Add(10)
                    Else
                        lst.Add(9)
                    End If
                End If
            ElseIf Me.m_ObmenoJob.JobType = ObmenoJob.JobTypeEnum.Migrate Then
                If Me.m_ObmenoJob.Migrate.StartDestinationMachine Then
                    lst.Add(14)
                Else
                    lst.Add(13)
                End If
                If Me.m_ObmenoJob.Migrate.DeleteSourceMachine Then
                    lst.Add(16)
                Else
                    lst.Add(15)
                End If
            End If
            Return lst.ToArray
        End Get
    End Property
    ''' <summary>
    ''' Writes one "label : value" line per setting, in the same order as InfoArray, and AppendLine
    ''' ends every line, including the last.
    ''' </summary>
    Public ReadOnly Property InfoString As String
        Get
            Dim sb As New System.Text.StringBuilder
            If Me.m_ObmenoJob.JobType = ObmenoJob.JobTypeEnum.Backup Then
                sb.Append("Backup Mode : ")
                If Me.m_ObmenoJob.Backup.SnapshotOnly Then
                    sb.AppendLine("Snapshot Only")
                Else
                    Select Case Me.m_ObmenoJob.Backup.LocationType
                        Case BackupSettings.eLocationType.Standard
                            sb.AppendLine("Standard")
                        Case BackupSettings.eLocationType.CIFS
                            sb.AppendLine("CIFS")
                        Case BackupSettings.eLocationType.NFS
                            sb.AppendLine("NFS")
                        Case BackupSettings.eLocationType.Mount
                            sb.AppendLine("Mount")
                    End Select
                End If
                If Me.m_ObmenoJob.Backup.PerformDifferentialBackup Then
                    sb.Append("Differential : ")
                    ' Differential mode shows the configured maximum count in place of the two
                    ' compression lines.
                    sb.AppendLine(CStr(Me.m_ObmenoJob.Backup.MaximumNoOfDifferentials.Value))
                Else
                    sb.Append("Server Compression : ")
                    If Me.m_ObmenoJob.VMs.ServerCompression Then
                        sb.AppendLine("Yes")
                    Else
                        sb.AppendLine("No")
                    End If
                    sb.Append("Client Compression : ")
                    If Me.m_ObmenoJob.Backup.ClientCompression Then
                        sb.AppendLine("Yes")
                    Else
                        sb.AppendLine("No")
                    End If
                End If
            ElseIf Me.m_ObmenoJob.JobType = ObmenoJob.JobTypeEnum.Migrate Then
                sb.Append("Start Destination : ")
                If Me.m_ObmenoJob.Migrate.StartDestinationMachine Then
                    sb.AppendLine("Yes")
                Else
                    sb.AppendLine("No")
                End If
                sb.Append("Delete Source : ")
                If Me.m_ObmenoJob.Migrate.DeleteSourceMachine Then
                    sb.AppendLine("Yes")
                Else
                    sb.AppendLine("No")
                End If
            End If
            Return sb.ToString
        End Get
    End Property
    ''' <summary>
    ''' TaskId, TaskEnabled and NextRun are not read from the job; they start as empty, False and
    ''' DateTime.MinValue and are filled in by whoever schedules it.
    ''' </summary>
    Public Property TaskId As String
    Public Property TaskEnabled As Boolean
    Public Property NextRun As DateTime
    Public ReadOnly Property NextRunString As String
        Get
            If Me.NextRun = DateTime.MinValue Then
                Return "N/A"
            Else
                Return Me.NextRun.ToString()
            End If
        End Get
    End Property
    ''' <summary>
    ''' Plain caller-set values; only LastStatusImageIndex feeds back into this class, through
    ''' LastRunResult.
    ''' </summary>
    Public Property ImageIndex As Integer
    Public Property LastStatusImageIndex As Integer
    ''' <summary>
    ''' A form reference kept with the job; nothing in this class reads it.
    ''' </summary>
    Public Property ProcForm As Form
End Class
End Namespace
