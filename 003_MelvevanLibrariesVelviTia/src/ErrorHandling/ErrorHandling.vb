' Gathers identifying details of the running program and its host for a debug-log header, and
' defines the data passed to error-handling listeners. cDebugInfo reads product, company and
' version strings once, at construction, from the file version resource of the entry assembly.
' GetFileHeaderInfo then combines those stored strings with live Environment values into a list of
' header lines. ErrorHandlerEventArgs is a plain property bag holding the exception and display
' options.
Namespace Melvevan.Libraries.VelviTia.ErrorHandling
Public Class cDebugInfo
    Private m_sProductName As String
    Private m_sCompanyName As String
    Private m_sProductVersion As String
    Private m_sAssemblyVersion As String
    Private Const DATE_FORMAT As String = "dd-MMM-yyy HH:mm:ss"

    Public Sub New()
        Dim oVersionInfo As FileVersionInfo = GetVersionInfo()
        m_sProductName = oVersionInfo.ProductName
        m_sCompanyName = oVersionInfo.CompanyName
        m_sProductVersion = oVersionInfo.ProductVersion
        m_sAssemblyVersion = oVersionInfo.FileVersion
        oVersionInfo = Nothing

        ' A blank or whitespace-only company name from the version resource is replaced by a fixed
        ' default.
        If String.IsNullOrEmpty(m_sCompanyName) OrElse String.IsNullOrWhiteSpace(m_sCompanyName) Then
            m_sCompanyName = "Melvevan"
        End If
    End Sub

    ''' <summary>
    ''' GetEntryAssembly can return Nothing, for example when the process was started from unmanaged
    ''' code; reading Location then throws, and the constructor inherits that failure.
    ''' </summary>
    Public Shared Function GetVersionInfo() As FileVersionInfo
        Dim oVersionInfo As FileVersionInfo
        Dim oAssembly As Reflection.Assembly = Reflection.Assembly.GetEntryAssembly()

        oVersionInfo = FileVersionInfo.GetVersionInfo(oAssembly.Location)
        Return oVersionInfo
    End Function

    ''' <summary>
    ''' The timestamp and Environment values are taken at call time, while the product and version
    ''' strings come from the properties, so a ProductName set after construction appears in the
    ''' header.
    ''' </summary>
    Public Function GetFileHeaderInfo() As List(Of String)
        Dim oReturn As New List(Of String)

        oReturn.Add("*Start Debug*****************************************************************************************")
        oReturn.Add(DateTime.Now.ToString(DATE_FORMAT))
        oReturn.Add("")
        oReturn.Add("System Information")
        oReturn.Add("----------------------------------------------------")
        oReturn.Add("Product           : " & ProductName)
        ' OS and process bitness are reported separately because a 32-bit process on a 64-bit OS
        ' shows x64 here and x86 below.
        oReturn.Add("OS Architecture   : " & If(Environment.Is64BitOperatingSystem(), "x64", "x86"))
        oReturn.Add("Product Version   : " & ProductVersion)
        oReturn.Add("Assembly Version  : " & AssemblyVersion)
        oReturn.Add("App Architecture  : " & If(Environment.Is64BitProcess(), "x64", "x86"))
        oReturn.Add("Machine Name      : " & Environment.MachineName)
        oReturn.Add("User Name         : " & Environment.UserName)
        oReturn.Add("Domain Name       : " & Environment.UserDomainName)
        oReturn.Add("OS Name           : " & Environment.OSVersion.VersionString)
        oReturn.Add("Current Directory : " & Environment.CurrentDirectory)
        oReturn.Add("System Directory  : " & Environment.SystemDirectory)
        oReturn.Add("Command Line      : " & Environment.CommandLine)
        oReturn.Add("----------------------------------------------------")
        oReturn.Add("")

        Return oReturn
    End Function

    ''' <summary>
    ''' Settable, so callers can override the name read from the version resource.
    ''' </summary>
    Public Property ProductName() As String
        Get
            Return m_sProductName
        End Get
        Set(value As String)
            m_sProductName = value
        End Set
    End Property

    Public Property CompanyName() As String
        Get
            Return m_sCompanyName
        End Get
        Set(value As String)
            m_sCompanyName = value
        End Set
    End Property

    ''' <summary>
    ''' Read-only: both version strings are fixed at construction.
    ''' </summary>
    Public ReadOnly Property ProductVersion() As String
        Get
            Return m_sProductVersion
        End Get
    End Property

    Public ReadOnly Property AssemblyVersion() As String
        Get
            Return m_sAssemblyVersion
        End Get
    End Property

End Class

''' <summary>
''' Every member is auto-implemented and stays Nothing or False until whoever raises the event
''' assigns it.
''' </summary>
Public Class ErrorHandlerEventArgs
    Inherits EventArgs
    Public Property E As System.Exception
    Public Property ExceptionMessageText As String
    Public Property ExtraInformation As String
    Public Property SilentMode As Boolean
    Public Property VisualErrors As DebugHelper.eVisualErrorType
    Public Property Friendly As Boolean
End Class

End Namespace
