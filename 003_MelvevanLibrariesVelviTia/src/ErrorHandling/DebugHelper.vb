Imports System.Text

Namespace Melvevan.Libraries.VelviTia.ErrorHandling
    ''' <summary>
    ''' Shared error reporter: it writes a multi-line exception report to Logger and, when
    ''' CustomErrorHandler is set, passes the same report and the display flags to it.
    ''' </summary>
    Public Class DebugHelper

        Private Shared m_oDebugInfo As cDebugInfo
        ''' <summary>
        ''' Set once the header lines are written, so they reach the log only once.
        ''' </summary>
        Private Shared m_bInited As Boolean
        Private Const DATE_FORMAT As String = "dd-MMM-yyy HH:mm:ss"

        ''' <summary>
        ''' Silent and FriendlyMode are not read here; HandleError copies them into the event args
        ''' for the handler to act on.
        ''' </summary>
        Public Shared Silent As Boolean
        Public Shared FriendlyMode As Boolean
        Public Shared CustomErrorHandler As ErrorHandler_Delegate

        ''' <summary>
        ''' Runs once, before DebugHelper is first used. If building cDebugInfo or writing the
        ''' header fails, HandleError reports it. m_oDebugInfo may then be Nothing, which
        ''' GetExceptionMessageInfo allows for.
        ''' </summary>
        Shared Sub New()
            ' Initiate Logging
            Try
                m_oDebugInfo = New cDebugInfo

                If Not m_bInited Then
                    ' Add File Header Info
                    For Each sLine As String In m_oDebugInfo.GetFileHeaderInfo
                        Logger.WriteLine(sLine)
                    Next

                    m_bInited = True
                End If

            Catch E As Exception
                HandleError(E)
            End Try

        End Sub

#Region "New Complete Handler"

        Public Delegate Sub ErrorHandler_Delegate(ByVal e As ErrorHandlerEventArgs)

        ''' <summary>
        ''' Not acted on here; the value reaches the handler through VisualErrors.
        ''' </summary>
        Public Enum eVisualErrorType
            eve_Show = 0
            eve_Hide = 1
        End Enum

        ''' <summary>
        ''' The shorter overloads fill in "" for extra information and eve_Show for visibility.
        ''' </summary>
        Public Shared Sub HandleError(ByRef E As Exception)
            HandleError(E, "", eVisualErrorType.eve_Show)
        End Sub

        Public Shared Sub HandleError(ByRef E As Exception, ByVal eVisualErrors As eVisualErrorType)
            HandleError(E, "", eVisualErrors)
        End Sub

        Public Shared Sub HandleError(ByRef E As Exception, ByVal sExtraInformation As String)
            HandleError(E, sExtraInformation, eVisualErrorType.eve_Show)
        End Sub

        Public Shared Sub HandleError(ByRef E As Exception, ByVal sExtraInformation As String, ByVal eVisualErrors As eVisualErrorType)

            ' First Log it
            DebugMessage(E, sExtraInformation)

            ' The report is built a second time here, so its Date line can differ from the logged
            ' copy by the time that has passed.
            Dim sMsg As String = GetExceptionMessageText(E, sExtraInformation)

            ' Then see if someone is listening
            If CustomErrorHandler IsNot Nothing Then
                Dim oEventArgs As New ErrorHandlerEventArgs
                oEventArgs.E = E
                oEventArgs.ExceptionMessageText = sMsg
                oEventArgs.ExtraInformation = sExtraInformation
                oEventArgs.SilentMode = Silent
                oEventArgs.Friendly = FriendlyMode
                oEventArgs.VisualErrors = eVisualErrors

                CustomErrorHandler(oEventArgs)
            Else
                ' Without a handler the error is only logged, and this notice is written after the
                ' report.
                Logger.WriteLine("No Visual Error Handler has been Defined")

            End If

        End Sub

        Public Shared Sub LogMessage(ByRef sMsg As String)
            Logger.WriteLine(sMsg)
        End Sub

        ''' <summary>
        ''' String.Format runs before Logger's Try, so placeholders that do not match oParams throw
        ''' FormatException to the caller.
        ''' </summary>
        Public Shared Sub LogMessage(ByRef sFormat As String, ByVal ParamArray oParams() As Object)
            Logger.WriteLine(String.Format(sFormat, oParams))
        End Sub

        Private Shared Sub DebugMessage(ByRef E As Exception, ByVal sExtraInformation As String)
            ' First Log it
            For Each s As String In GetExceptionMessageInfo(E, sExtraInformation)
                ' Each report line is a separate log entry, so every line gets its own timestamp
                ' prefix.
                Logger.WriteLine(s)
            Next
        End Sub

#End Region

        Friend Shared Function GetExceptionMessageText(ByRef E As Exception, ByVal sExtraInformation As String) As String
            Dim oInfo As New StringBuilder

            For Each s As String In GetExceptionMessageInfo(E, sExtraInformation)
                ' AppendLine joins the same lines that DebugMessage logs and leaves a trailing
                ' newline.
                oInfo.AppendLine(s)
            Next

            Return oInfo.ToString
        End Function

        Friend Shared Function GetExceptionMessageInfo(ByRef E As Exception, ByVal sExtraInformation As String) As List(Of String)
            Dim sTmp As New List(Of String)
            sTmp.Add("")
            sTmp.Add("-EXCEPTION--------------------------------")
            sTmp.Add("    Date             : " & DateTime.Now.ToString(DebugHelper.DATE_FORMAT))
            ' The product lines are left out when the shared constructor did not create
            ' m_oDebugInfo.
            If m_oDebugInfo IsNot Nothing Then
                sTmp.Add("    Product          : " & m_oDebugInfo.ProductName)
                sTmp.Add("    Product Version  : " & m_oDebugInfo.ProductVersion)
                sTmp.Add("    Assembly Version : " & m_oDebugInfo.AssemblyVersion)
            End If

            sTmp.Add("")
            sTmp.Add("-Error Details---------------------------")
            sTmp.Add("    Message   : " & E.Message)
            sTmp.Add("    Source    : " & E.Source)
            ' With no TargetSite, no Assembly line is written and Module and Method read
            ' <Unknown>.
            If E.TargetSite Is Nothing Then
                sTmp.Add("    Module    : <Unknown>")
                sTmp.Add("    Method    : <Unknown>")
            Else
                sTmp.Add("    Assembly  : " & E.TargetSite.DeclaringType.Assembly.FullName)
                sTmp.Add("    Module    : " & E.TargetSite.DeclaringType.Name)
                sTmp.Add("    Method    : " & E.TargetSite.Name)
            End If

            sTmp.Add("")
            sTmp.Add("-Log File---------------------------------")
            sTmp.Add("    Log File         : " & Logger.LogFile)

            ' The Extra Info section appears only for a non-empty string. Visual Basic compares
            ' Nothing as equal to "", so Nothing is skipped too.
            If sExtraInformation <> "" Then
                sTmp.Add("")
                sTmp.Add("-Extra Info------------------------------")
                sTmp.Add("    " & sExtraInformation)
            End If

            sTmp.Add("")
            sTmp.Add("-Stack Trace-----------------------------")
            ' The whole stack trace is a single entry, so only its first line carries the indent.
            sTmp.Add("    " & E.StackTrace)
            sTmp.Add("------------------------------------------")

            Return sTmp
        End Function

    End Class
End Namespace
