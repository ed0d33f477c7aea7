' Runs an external program with its standard output redirected, reading that output line by line
' on a separate thread and raising each line as an event, both for the instance and as a shared
' event across all instances. The constructor fixes the start settings. Start launches the
' process, raises the start events, then blocks the caller, polling every 100 ms until the process
' exits or the timeout passes. On a normal exit it waits for the reader thread and raises the
' completion events with the exit code; on timeout it aborts the reader, kills the process and
' reports that as a message.
Namespace Melvevan.Libraries.VelviTia
Public Class cRedirectedConsole
    Private WithEvents m_oProc As System.Diagnostics.Process
    Private m_oPSI As System.Diagnostics.ProcessStartInfo
    ''' <summary>
    ''' Timeout in seconds; 0 means wait without limit, because Start only checks it when it is
    ''' nonzero.
    ''' </summary>
    Private m_iProcessWaitTimeout As Integer = 0
    Private m_byBuffer() As Byte
    Private Const BUFFER_SIZE As Integer = 1024
    Public Event MessageRecieved(ByVal sMessage As String)
    Public Event ProcessComplete(ByVal iExitCode As Integer, ByVal dtTime As Date)
    Public Event ProcessStart(ByVal sFileName As String, ByVal sArgs As String, ByVal dtTime As Date)
    ''' <summary>
    ''' Shared events fire for every instance, alongside the instance events, through the Raise
    ''' helpers below.
    ''' </summary>
    Public Shared Event SharedMessageRecieved(ByVal sMessage As String)
    Public Shared Event SharedProcessComplete(ByVal iExitCode As Integer, ByVal dtTime As Date)
    Public Shared Event SharedProcessStart(ByVal oProc As System.Diagnostics.Process, ByVal sFileName As String, ByVal sArgs As String, ByVal dtTime As Date)
    Private Sub RaiseMessageRecieved(ByVal sMessage As String)
        RaiseEvent MessageRecieved(sMessage)
        RaiseEvent SharedMessageRecieved(sMessage)
    End Sub
    Private Sub RaiseProcessComplete(ByVal iExitCode As Integer)
        RaiseEvent ProcessComplete(iExitCode, Date.Now)
        RaiseEvent SharedProcessComplete(iExitCode, Date.Now)
    End Sub
    ''' <summary>
    ''' Both events take the file name and arguments from m_oPSI, not from the parameters.
    ''' </summary>
    Private Sub RaiseProcessStart(ByVal oProc As System.Diagnostics.Process, sFileName As String, sArgs As String)
        RaiseEvent ProcessStart(m_oPSI.FileName, m_oPSI.Arguments, Date.Now)
        RaiseEvent SharedProcessStart(oProc, m_oPSI.FileName, m_oPSI.Arguments, Date.Now)
    End Sub
    Public Sub New(ByVal sFileName As String, ByVal sArguments As String, ByVal sWorkingDirectory As String, ByVal bNoWindow As Boolean, ByVal eWindowsStyle As ProcessWindowStyle)
        m_oPSI = New ProcessStartInfo(sFileName)
        With m_oPSI
            .Arguments = sArguments
            .WorkingDirectory = sWorkingDirectory
            .RedirectStandardOutput = True
            ' UseShellExecute must be False for Process.Start to allow redirecting standard
            ' output.
            .UseShellExecute = False
            .CreateNoWindow = bNoWindow
            .WindowStyle = eWindowsStyle
        End With
    End Sub
    Public Sub Abort()
        If m_oProc IsNot Nothing Then
            ' If Start is still polling, the killed process reports HasExited, so Start joins the
            ' reader and raises ProcessComplete.
            m_oProc.Kill()
        End If
    End Sub
    ''' <summary>
    ''' Runs on the reader thread, so MessageRecieved handlers are called on that thread, not on the
    ''' caller of Start.
    ''' </summary>
    Private Sub ProcessOutput(ByVal streamReader As Object)
        If Not TypeOf streamReader Is System.IO.StreamReader Then
            Throw New Exception("ProcessOutput not given a StreamReader")
        End If
        Dim stDataIn As IO.StreamReader
        stDataIn = DirectCast(streamReader, System.IO.StreamReader)
        Do Until stDataIn.EndOfStream
            RaiseMessageRecieved(stDataIn.ReadLine())
        Loop
    End Sub
    Public Sub [Start]()
        Dim oReader As System.Threading.Thread
        oReader = New System.Threading.Thread(AddressOf ProcessOutput)
        Dim iStartTime As Date = DateTime.Now
        m_oProc = System.Diagnostics.Process.Start(m_oPSI)
        RaiseProcessStart(m_oProc, m_oPSI.FileName, m_oPSI.Arguments)
        ' The Process property returns m_oProc, so the thread reads the output of the process just
        ' started.
        oReader.Start(Process.StandardOutput)
        Dim bDroppedDead As Boolean
        Do While Not m_oProc.HasExited And Not bDroppedDead = True
            System.Threading.Thread.Sleep(100)
            If m_iProcessWaitTimeout <> 0 Then
                ' Example: with a timeout of 30, the check follows each 100 ms sleep, so it trips
                ' on the first check past 30 seconds.
                If DateTime.Now.Subtract(iStartTime).TotalSeconds > m_iProcessWaitTimeout Then
                    ' We have hit the processwaittimeout. Kill the process
                    bDroppedDead = True
                    RaiseMessageRecieved("Process execution timed out after " & m_iProcessWaitTimeout.ToString & " seconds. Killing Process.")
                End If
            End If
        Loop
        ' Joining first ensures every output line has been raised before ProcessComplete.
        If m_oProc.HasExited Then
            oReader.Join()
        Else
            oReader.Abort()
        End If
        oReader = Nothing

        If Not m_oProc.HasExited Then
            m_oProc.Kill()
            RaiseMessageRecieved(m_oPSI.FileName & " was forcefully terminated.")
        Else
            RaiseProcessComplete(m_oProc.ExitCode)
        End If
    End Sub
    Public ReadOnly Property Process As Process
        Get
            Return m_oProc
        End Get
    End Property
    Public Property ProcessWaitTimeout As Integer
        Get
            Return m_iProcessWaitTimeout
        End Get
        Set(value As Integer)
            m_iProcessWaitTimeout = value
        End Set
    End Property
End Class
End Namespace
