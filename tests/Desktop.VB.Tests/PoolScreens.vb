Imports System.Diagnostics
Imports System.IO
Imports System.Net
Imports System.Net.Sockets
Imports System.Threading
Imports System.Windows.Forms
Imports Melvevan.Libraries.VelviTia.ApplicationFeedback
Imports Obmeno.Core
Imports Obmeno.Core.Jobs
Imports Obmeno.Core.Settings
Imports Xunit

''' <summary>
''' What the screens that work on the pool share: one temp folder (the data folder through
''' XDG_DATA_HOME, the simulated pool through XENAPI_STUB_POOL, the logs), the sample pool's saved
''' server, a local sshd on loopback standing for the host's SSH shell (key login), and backups of the
''' sample VM made by the engine.
''' </summary>
Public NotInheritable Class PoolScreens
    Implements IDisposable

    Public Const Host As String = "localhost"
    Public Const PoolPort As Integer = 8580
    Public Const User As String = "root"
    Public Const Password As String = "xenstub"

    Public ReadOnly Property Root As String = Path.Combine(Path.GetTempPath(), "obmeno-desktop-vb-tests-" & Guid.NewGuid().ToString("N"))
    Public ReadOnly Property SSHKeyFile As String = Path.Combine(Root, "ssh", "id_rsa")
    Public ReadOnly Property SSHPort As Integer = FreePort()
    Private ReadOnly m_oSshd As Process

    Public Sub New()
        Environment.SetEnvironmentVariable("XDG_DATA_HOME", Path.Combine(Root, "data"))
        Environment.SetEnvironmentVariable("XENAPI_STUB_POOL", Path.Combine(Root, "pool"))
        Logging.CompanyName = Path.Combine(Root, "logs")
        ObmenoCoreSettings.ReloadSettings()
        DiscUtils.Complete.SetupHelper.SetupComplete()
        ObmenoCoreSettings.Instance.SavedServers.Add(New SavedServer(Host, PoolPort, SSHPort, User, Password, "Sample Pool", Environment.UserName, "", SSHKeyFile, Nothing))
        ObmenoCoreSettings.Instance.Save()

        Dim sDir = Path.Combine(Root, "ssh")
        Directory.CreateDirectory(Path.Combine(sDir, "bin"))
        Directory.CreateDirectory("/run/sshd")
        Run("ssh-keygen", $"-q -t rsa -b 2048 -m PEM -N """" -f ""{sDir}/host_key""")
        Run("ssh-keygen", $"-q -t rsa -b 2048 -m PEM -N """" -f ""{SSHKeyFile}""")
        File.Copy(SSHKeyFile & ".pub", Path.Combine(sDir, "authorized_keys"))
        File.WriteAllText(Path.Combine(sDir, "sshd_config"),
            $"Port {SSHPort}{vbLf}ListenAddress 127.0.0.1{vbLf}HostKey {sDir}/host_key{vbLf}PidFile {sDir}/sshd.pid{vbLf}" &
            $"AuthorizedKeysFile {sDir}/authorized_keys{vbLf}PermitRootLogin yes{vbLf}PasswordAuthentication no{vbLf}StrictModes no{vbLf}UsePAM no{vbLf}" &
            $"SetEnv XENAPI_STUB_POOL={Path.Combine(Root, "pool")}{vbLf}")
        m_oSshd = Process.Start(New ProcessStartInfo("/usr/sbin/sshd", $"-D -e -f ""{sDir}/sshd_config""") With {.UseShellExecute = False, .RedirectStandardError = True})
        m_oSshd.BeginErrorReadLine()
        For i = 1 To 100
            Try
                Using c As New TcpClient()
                    c.Connect(IPAddress.Loopback, SSHPort)
                    Exit For
                End Using
            Catch ex As SocketException
                Thread.Sleep(100)
            End Try
        Next
    End Sub

    Public Shared Function FreePort() As Integer
        Dim oListener As New TcpListener(IPAddress.Loopback, 0)
        oListener.Start()
        Dim iPort = CType(oListener.LocalEndpoint, IPEndPoint).Port
        oListener.Stop()
        Return iPort
    End Function

    Private Shared Sub Run(sFile As String, sArgs As String)
        Using p = Process.Start(New ProcessStartInfo(sFile, sArgs) With {.UseShellExecute = False})
            p.WaitForExit()
        End Using
    End Sub

    ''' <summary>
    ''' The sample pool as a job names it (SSH through the key).
    ''' </summary>
    Public Function Server() As ServerDetails
        Return New ServerDetails With {.ServerAddress = Host, .Port = PoolPort, .UserName = User, .Password = Password,
            .SSHPort = SSHPort, .SSHUserName = Environment.UserName, .SSHKeyFile = SSHKeyFile}
    End Function

    Public Function Login() As XenAPI.Session
        Dim oSession As New XenAPI.Session(Host, PoolPort)
        oSession.login_with_password(User, Password)
        Return oSession
    End Function

    ''' <summary>
    ''' Runs a backup of the sample VM "Debian Small" (uncompressed export) into a new folder and gives
    ''' the folder; bClientCompression writes a .obmeno, bLegacyDiff runs it twice (.xmaster, .xdiff).
    ''' </summary>
    Public Function Backup(bClientCompression As Boolean, Optional bLegacyDiff As Boolean = False) As String
        Dim oLocation As New SavedLocation With {.Id = Guid.NewGuid().ToString(), .RootPath = Path.Combine(Root, "backups-" & Guid.NewGuid().ToString("N"))}
        Directory.CreateDirectory(oLocation.RootPath)
        ObmenoCoreSettings.Instance.SavedLocations.Add(oLocation)
        ObmenoCoreSettings.Instance.Save()
        Dim oSession = Login()
        Dim oVM = XenAPI.VM.get_record(oSession, XenAPI.VM.get_by_name_label(oSession, "Debian Small")(0))
        Dim oJob As New ObmenoJob(ObmenoJob.JobTypeEnum.Backup) With {.SourceServer = Server()}
        oJob.VMs.IncludedVMs.Add(New VMInfo With {.UUID = oVM.uuid, .DisplayName = oVM.name_label})
        oJob.VMs.ServerCompression = False
        oJob.Backup.ClientCompression = bClientCompression
        oJob.Backup.PerformDifferentialBackup = bLegacyDiff
        oJob.Backup.LegacyDifferentialBackup = bLegacyDiff
        oJob.Backup.SavedLocationId = oLocation.Id
        JobManager.SaveJob(oJob)
        For i = 0 To If(bLegacyDiff, 1, 0)
            Dim oProcessor = JobProcessors.BaseJobProcessor.CreateProcessor(oJob)
            oProcessor.ProcessJobAsync(oJob).Wait()
            Assert.True(oProcessor.Status.OverallStatus = LastRun.RunStatusEnum.Info, File.ReadAllText(oProcessor.Status.LogFile))
        Next
        Return oLocation.RootPath
    End Function

    ''' <summary>
    ''' Runs the action on a UI thread of its own; every dialog it opens is answered with its default
    ''' button (Yes, or OK).
    ''' </summary>
    Public Shared Sub OnUIThread(aAction As Action)
        Dim oError As Exception = Nothing
        Dim oThread As New Thread(Sub()
                                      Dim bAutoInstall = WindowsFormsSynchronizationContext.AutoInstall
                                      WindowsFormsSynchronizationContext.AutoInstall = False
                                      SynchronizationContext.SetSynchronizationContext(New QueueContext())
                                      Dim oTimer As New System.Windows.Forms.Timer With {.Interval = 300}
                                      AddHandler oTimer.Tick, Sub()
                                                                  TryCast(SynchronizationContext.Current, QueueContext)?.Run()
                                                                  For Each f In Application.OpenForms.Cast(Of Form)().ToList()
                                                                      If f.Modal AndAlso f.AcceptButton IsNot Nothing Then f.AcceptButton.PerformClick()
                                                                  Next
                                                              End Sub
                                      oTimer.Start()
                                      Try
                                          aAction()
                                      Catch ex As Exception
                                          oError = ex
                                      End Try
                                      oTimer.Dispose()
                                      WindowsFormsSynchronizationContext.AutoInstall = bAutoInstall
                                  End Sub)
        oThread.SetApartmentState(ApartmentState.STA)
        oThread.Start()
        oThread.Join()
        If oError IsNot Nothing Then Throw New Exception(oError.Message, oError)
    End Sub

    ''' <summary>
    ''' Takes the awaits of the UI thread's screens back to it, run by WaitFor (Mono posts those of its
    ''' own context to the first UI thread of the process only).
    ''' </summary>
    Private NotInheritable Class QueueContext
        Inherits SynchronizationContext
        Private ReadOnly m_oWork As New Concurrent.ConcurrentQueue(Of Action)

        Public Overrides Sub Post(d As SendOrPostCallback, state As Object)
            m_oWork.Enqueue(Sub() d(state))
        End Sub

        Public Sub Run()
            Dim aWork As Action = Nothing
            While m_oWork.TryDequeue(aWork)
                aWork()
            End While
        End Sub
    End Class

    ''' <summary>
    ''' Lets the UI thread work until the condition holds (or the time runs out).
    ''' </summary>
    Public Shared Function WaitFor(fCondition As Func(Of Boolean), Optional iSeconds As Integer = 120) As Boolean
        Dim dtEnd = Date.Now.AddSeconds(iSeconds)
        While Not fCondition() AndAlso Date.Now < dtEnd
            TryCast(SynchronizationContext.Current, QueueContext)?.Run()
            Application.DoEvents()
            Thread.Sleep(50)
        End While
        Return fCondition()
    End Function

    ''' <summary>
    ''' A private member of a screen (field, handler or method), as its own code reaches it.
    ''' </summary>
    Public Shared Function Member(oTarget As Object, sName As String, ParamArray aArgs As Object()) As Object
        Dim t = oTarget.GetType()
        Dim f = t.GetField(sName, Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Public Or Reflection.BindingFlags.Instance)
        If f IsNot Nothing Then Return f.GetValue(oTarget)
        Dim p = t.GetProperty(sName, Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Public Or Reflection.BindingFlags.Instance)
        If p IsNot Nothing Then Return p.GetValue(oTarget)
        Dim m = t.GetMethods(Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Public Or Reflection.BindingFlags.Instance).First(Function(x) x.Name = sName AndAlso x.GetParameters().Length = aArgs.Length)
        Return m.Invoke(oTarget, aArgs)
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        Try
            If Not m_oSshd.HasExited Then m_oSshd.Kill()
        Catch ex As Exception
        End Try
        Try
            Directory.Delete(Root, True)
        Catch ex As Exception
        End Try
    End Sub
End Class

<CollectionDefinition("PoolScreens")>
Public Class PoolScreensCollection
    Implements ICollectionFixture(Of PoolScreens)
End Class
