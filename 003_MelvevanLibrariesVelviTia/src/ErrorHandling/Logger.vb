Imports System.IO
Imports System.Reflection

Namespace Melvevan.Libraries.VelviTia.ErrorHandling
    ''' <summary>
    ''' Appends timestamped lines to a monthly text file under the application folder and can echo
    ''' each line to ExtraLoggerMethod.
    ''' </summary>
    Public Class Logger

        Public Delegate Sub LogMessage_Delegate(ByVal sMsg As String)

        Private Shared m_sLogFile As String
        ''' <summary>
        ''' Receives the same timestamped line right after it is written to the file.
        ''' </summary>
        Public Shared ExtraLoggerMethod As LogMessage_Delegate

        ''' <summary>
        ''' Builds &lt;application path&gt;\&lt;entry assembly file
        ''' version&gt;\logs\log_yyyy-MM.txt. Each file version gets its own folder and a new file
        ''' starts each month. The path is fixed for the life of the process, so a run that crosses
        ''' a month keeps writing to the first file.
        ''' </summary>
        Shared Sub New()
            Dim oExe As Assembly = Assembly.GetEntryAssembly
            Dim fvi As FileVersionInfo = FileVersionInfo.GetVersionInfo(oExe.Location)

            ' Put Logs in the EXE Root Folder
            m_sLogFile = General.GetApplicationPath

            ' Add In Version
            m_sLogFile = Path.Combine(m_sLogFile, fvi.FileVersion.ToString)
            m_sLogFile = Path.Combine(m_sLogFile, "logs")

            ' Make sure folder exists
            IO.Directory.CreateDirectory(m_sLogFile)

            ' Rebuild filename
            m_sLogFile = Path.Combine(m_sLogFile, "log_" & DateTime.Now.ToString("yyyy-MM") & ".txt")
            ' Old logs are pruned only here, once per process.
            CheckFile(m_sLogFile)

        End Sub

        ''' <summary>
        ''' Deletes log_*.txt files in the current version folder that were created more than 90
        ''' days ago. Any error silently ends the sweep.
        ''' </summary>
        Private Shared Sub CheckFile(ByVal sFilename As String)
            ' Delete files that are older than 90 days...
            Try
                Dim sPath As String = Path.GetDirectoryName(sFilename)
                For Each sFile As String In Directory.GetFiles(sPath, "log_*.txt")
                    Dim dtCreated As DateTime = File.GetCreationTime(sFile)

                    If DateTime.Now.Subtract(dtCreated).TotalDays > 90 Then
                        File.Delete(sFile)
                    End If
                Next

            Catch ex As Exception

            End Try

        End Sub

        Public Shared ReadOnly Property LogFile As String
            Get
                Return m_sLogFile
            End Get
        End Property

        Public Shared Sub WriteLine(ByVal sFormat As String, ByVal ParamArray params() As Object)
            LogMessage(String.Format(sFormat, params))
        End Sub

        Public Shared Sub WriteLine(ByVal sMsg As String)
            LogMessage(sMsg)
        End Sub
        Public Shared Sub WriteLine()
            LogMessage("")
        End Sub

        ''' <summary>
        ''' Only the message is logged, not the stack trace.
        ''' </summary>
        Public Shared Sub WriteLine(ByVal ex As Exception)
            LogMessage("EXCEPTION: " & ex.Message)
        End Sub
        Public Shared Sub WriteLine(ByVal ex As Exception, ByVal sMsg As String)
            LogMessage("EXCEPTION: " & ex.Message & " [" & sMsg & "]")
        End Sub

        Private Shared Sub LogMessage(ByVal sMsg As String)
            ' Convert.ToChar(9) is a tab, which separates the timestamp from the text.
            Dim sFullMsg As String = Date.Now.ToString("yyyy-MM-dd HH:mm:ss") & Convert.ToChar(9) & sMsg

            Try
                ' The file is opened in append mode and closed on every call. If this throws, the
                ' line is lost and ExtraLoggerMethod is not called, because both share the same
                ' Try.
                Using oStr As New System.IO.StreamWriter(m_sLogFile, True)
                    oStr.WriteLine(sFullMsg)
                End Using

                If ExtraLoggerMethod IsNot Nothing Then
                    ExtraLoggerMethod(sFullMsg)
                End If

            Catch ex As Exception
            End Try

        End Sub

    End Class
End Namespace
