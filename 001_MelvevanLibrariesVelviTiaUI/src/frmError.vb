' Shows an error dialog for a caught exception and lets the user mail its report to a support
' address through the default mail client. DefaultVisualErrorHandler creates the form and sets
' Product, LastException and ErrorReport in that order. Because ErrorReport comes after
' LastException, the trace box ends up showing the report text. LastException also fills the
' fields that Send reads later. The link toggles between a short view and a detailed one by
' storing 0 or 1 in its Tag.
Option Strict On
Imports Melvevan.Libraries.VelviTia.ErrorHandling

Friend Class frmError

#Region "Fields"
    Private m_sDebugFile As String
    ' The library's support address (its settings' SupportEmail default); Send mails the report here.
    Private m_sSupportEmail As String = "support@licensing.example"
    Private m_sProduct As String

    ''' <summary>
    ''' These fields are filled by LastException; Send puts m_sErrLocation and m_sVersion in the
    ''' mail subject.
    ''' </summary>
    Private m_sTrace As String
    Private m_sMethod As String
    Private m_sErrLocation As String
    Private m_sMessage As String
    Private m_sSource As String
    Private m_sVersion As String
    Private m_sErrorReport As String

    Private m_oLastException As Exception
#End Region 'Fields

#Region "Properties"

    Public WriteOnly Property DebugFile As String
        Set(ByVal value As String)
            m_sDebugFile = value
        End Set
    End Property

    Public WriteOnly Property Product As String
        Set(ByVal value As String)
            m_sProduct = value
            Me.Text = m_sProduct & " requires user intervention"
        End Set
    End Property

    Public WriteOnly Property ErrorReport As String
        Set(ByVal value As String)
            m_sErrorReport = value
            ' The LastException setter also writes txtTrace, so whichever of the two is set last
            ' decides what it shows.
            txtTrace.Text = m_sErrorReport
        End Set
    End Property

    Public WriteOnly Property LastException As Exception
        Set(ByVal value As Exception)
            m_oLastException = value
            ' With Nothing, the fields and boxes keep their previous values, and Send later stops
            ' with its own message.
            If m_oLastException IsNot Nothing Then
                m_sMethod = m_oLastException.TargetSite.Name
                m_sTrace = m_oLastException.ToString
                m_sErrLocation = m_oLastException.TargetSite.DeclaringType.FullName
                m_sMessage = m_oLastException.Message
                m_sSource = m_oLastException.Source
                ' This is the runtime version the declaring assembly was built against, not the
                ' product's version.
                m_sVersion = m_oLastException.TargetSite.DeclaringType.Assembly.ImageRuntimeVersion

                txtMethod.Text = m_sMethod
                txtTrace.Text = m_sTrace
                txtLocation.Text = m_sErrLocation
                txtMessage.Text = m_sMessage
                txtSource.Text = m_sSource
            End If
        End Set
    End Property
#End Region

#Region "Methods, Functions & Subs"

    Private Sub cmdOk_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdOk.Click
        Me.Close()
    End Sub

    Private Sub lnkShowMore_LinkClicked(ByVal sender As Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles lnkShowMore.LinkClicked
        ' An unset Tag converts to 0, so the first click expands the dialog.
        If Convert.ToInt32(lnkShowMore.Tag) = 0 Then
            lnkShowMore.Tag = 1
        Else
            lnkShowMore.Tag = 0
        End If

        If Convert.ToInt32(lnkShowMore.Tag) = 0 Then
            ' These are the same collapsed height and hidden panel that Load sets.
            Me.Height = 176
            pnlDetails.Visible = False

            lnkShowMore.Text = "Show more detail"

        Else
            Me.Height = 485
            pnlDetails.Visible = True

            lnkShowMore.Text = "Show less detail"
        End If

    End Sub

    Private Sub frmError_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Me.Height = 176
        pnlDetails.Visible = False
    End Sub

    Private Sub cmdEmail_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdEmail.Click

        Dim strSubj As String = ""
        Dim strMsg As New System.Text.StringBuilder
        Try
            ' Throwing here skips to the Catch, which shows the text in a message box.
            If String.IsNullOrEmpty(m_sSupportEmail) Then
                Throw New Exception("A support Email was not provided to the Error Dialog.")
            End If

            If m_oLastException Is Nothing Then
                Throw New Exception("A Last Exception object was not provided to the Error Dialog.")
            End If

            strSubj = "Automatic Bug Report from " & m_sErrLocation & " Version " & m_sVersion

            ' If ErrorReport was never set, this is Nothing; the Replace below then throws and
            ' ends in the same message box.
            Dim m_strCrash = m_sErrorReport

            ' The result has the form mailto:address?subject=...&body=..., with both values
            ' escaped so that spaces become %20 and an & in the report cannot end the body early.
            strMsg.Append("mailto:")

            strMsg.Append(m_sSupportEmail)

            strMsg.Append("?subject=")

            strMsg.Append(Uri.EscapeDataString(strSubj))

            strMsg.Append("&body=")

            ' Line breaks become %0A, so the report keeps its lines in the mail body.
            Dim m_strCrashTxt As String = Uri.EscapeDataString(m_strCrash.Replace(vbCrLf, vbLf))

            strMsg.Append(m_strCrashTxt)

            ' See http://www.w3schools.com/tags/ref_urlencode.asp for details


            ExecuteFile(strMsg.ToString)

        Catch ex As Exception
            MessageBox.Show("Error occured : " & ex.Message, _
            "Mail Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try

        ' This runs after both success and failure, so the button allows only one attempt.
        cmdEmail.Enabled = False
    End Sub

    Private Sub ExecuteFile(ByVal FileName As String)
        Dim myProcess As New Process
        myProcess.StartInfo.FileName = FileName
        ' Shell execution is what lets a mailto URI open the default mail handler instead of being
        ' run as a program.
        myProcess.StartInfo.UseShellExecute = True
        myProcess.StartInfo.RedirectStandardOutput = False
        myProcess.Start()
        ' This frees only the Process object; the mail client that was opened keeps running.
        myProcess.Dispose()
    End Sub

    Public Shared Sub DefaultVisualErrorHandler(ByVal args As ErrorHandlerEventArgs)
        Dim frmError As frmError = Nothing
        ' Both branches build the same form, so Friendly makes no difference to what is shown.
        If args.Friendly = True Then
            frmError = New frmError
        Else
            frmError = New frmError
        End If

        frmError.Product = My.Application.Info.ProductName
        ' LastException must come before ErrorReport, or the trace box would show the exception
        ' text instead of the report.
        frmError.LastException = args.E
        frmError.ErrorReport = args.ExceptionMessageText
        ' ShowDialog blocks until the user closes the form, and closing a modal form does not
        ' dispose it, hence the Dispose call.
        frmError.ShowDialog()
        frmError.Dispose()
    End Sub
#End Region
End Class
