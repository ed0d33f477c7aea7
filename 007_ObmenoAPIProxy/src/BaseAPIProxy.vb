Imports System.Net
Imports System.Net.Http
Imports Newtonsoft.Json
Imports Newtonsoft.Json.Linq
Imports Obmeno.Core

''' <summary>
''' Base of the proxies. Given a server (a config, or a host and port) the calls go to that
''' server's Web API, to http://host:port/RoutePrefix/path; given Nothing, UseRemoteAPI is False
''' and the proxy works in-process. A server that cannot be reached raises ObmenoAPIException.
''' </summary>
Public MustInherit Class BaseAPIProxy

    Private ReadOnly m_oClient As HttpClient

    Protected MustOverride ReadOnly Property RoutePrefix As String

    Public Sub New(oObmenoServerConfig As ObmenoServerConfig, oProxyInfo As ProxyInfo)
        If oObmenoServerConfig IsNot Nothing Then m_oClient = CreateClient(oObmenoServerConfig.Host, oObmenoServerConfig.Port, oProxyInfo)
    End Sub

    Public Sub New(sHost As String, iPort As Integer)
        m_oClient = CreateClient(sHost, iPort, Nothing)
    End Sub

    Public ReadOnly Property UseRemoteAPI As Boolean
        Get
            Return m_oClient IsNot Nothing
        End Get
    End Property

    Private Shared Function CreateClient(sHost As String, iPort As Integer, oProxyInfo As ProxyInfo) As HttpClient
        Dim oHandler As New HttpClientHandler()
        If oProxyInfo IsNot Nothing Then
            oHandler.Proxy = New WebProxy(String.Format("http://{0}:{1}", oProxyInfo.Host, oProxyInfo.Port)) With {
                .Credentials = New NetworkCredential(oProxyInfo.UserName, oProxyInfo.Password, oProxyInfo.Domain)}
        End If
        Return New HttpClient(oHandler) With {.BaseAddress = New Uri(String.Format("http://{0}:{1}/", sHost, iPort))}
    End Function

    Protected Function GetAPIResultAsync(Of T)(sPath As String) As Task(Of APIResponse(Of T))
        Return SendAsync(Of T)(Function() m_oClient.GetAsync(RoutePrefix & "/" & sPath))
    End Function

    Protected Function PostAPIResultAsync(Of TBody, TResult)(sPath As String, oBody As TBody) As Task(Of APIResponse(Of TResult))
        Return SendAsync(Of TResult)(Function() m_oClient.PostAsync(RoutePrefix & "/" & sPath, New StringContent(JsonConvert.SerializeObject(oBody), Text.Encoding.UTF8, "application/json")))
    End Function

    ''' <summary>
    ''' The synchronous calls (XenAPIProxy) get the result itself; a route that fails raises
    ''' ObmenoAPIException with the server's message, as the in-process call would throw.
    ''' </summary>
    Protected Function GetAPIObject(Of T)(sPath As String) As T
        Return ContentOrThrow(Task.Run(Function() GetAPIResultAsync(Of T)(sPath)).Result)
    End Function

    Protected Function PostAPIObject(Of TBody, TResult)(sPath As String, oBody As TBody) As TResult
        Return ContentOrThrow(Task.Run(Function() PostAPIResultAsync(Of TBody, TResult)(sPath, oBody)).Result)
    End Function

    ''' <summary>
    ''' A call whose route answers True or False.
    ''' </summary>
    Protected Function MakeAPICall(sPath As String) As Boolean
        Return GetAPIObject(Of Boolean)(sPath)
    End Function

    Private Shared Function ContentOrThrow(Of T)(oResponse As APIResponse(Of T)) As T
        If Not oResponse.Success Then Throw New ObmenoAPIException(oResponse.Message)
        Return oResponse.Content
    End Function

    Private Async Function SendAsync(Of T)(fRequest As Func(Of Task(Of HttpResponseMessage))) As Task(Of APIResponse(Of T))
        Dim oResponse As HttpResponseMessage
        Try
            oResponse = Await fRequest().ConfigureAwait(False)
        Catch ex As HttpRequestException
            Throw New ObmenoAPIException("The Obmeno API server at " & m_oClient.BaseAddress.ToString() & " could not be reached: " & If(ex.InnerException, ex).Message, ex)
        End Try
        Dim sBody As String = Await oResponse.Content.ReadAsStringAsync().ConfigureAwait(False)
        Dim bJson As Boolean = oResponse.Content.Headers.ContentType?.MediaType = "application/json"
        Dim oResult As New APIResponse(Of T) With {.Success = oResponse.IsSuccessStatusCode}
        If oResult.Success Then
            If bJson Then
                oResult.Content = JsonConvert.DeserializeObject(Of T)(sBody)
            ElseIf GetType(T) Is GetType(String) Then
                oResult.Content = CObj(sBody)
            End If
        Else
            ' Web API reports an error as JSON with Message (and ExceptionMessage when detailed).
            oResult.Message = sBody
            If bJson AndAlso sBody.TrimStart().StartsWith("{") Then
                Dim oError As JObject = JObject.Parse(sBody)
                oResult.Message = If(oError.Value(Of String)("ExceptionMessage"), oError.Value(Of String)("Message"))
            End If
            If String.IsNullOrEmpty(oResult.Message) Then oResult.Message = CInt(oResponse.StatusCode) & " " & oResponse.ReasonPhrase
        End If
        Return oResult
    End Function

End Class
