' Wraps a remote SOAP licensing service in a client class. Each service operation has a blocking
' method that sends its arguments through Invoke and unpacks the returned object array. It also
' has a pair of Async overloads that send the same arguments through InvokeAsync and report back
' through a matching Completed event. The constructor reads the endpoint address from application
' settings. The shadowing Url and UseDefaultCredentials properties turn default credentials on
' only for a localhost endpoint on port 1024 or above, and turn them off again if the URL later
' moves elsewhere, unless the caller set the credentials explicitly. Each asynchronous operation
' lazily caches one callback delegate, which turns the raw completion arguments into the event's
' typed arguments.
Option Strict Off
Option Explicit On

Imports System
Imports System.ComponentModel
Imports System.Diagnostics
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.Xml.Serialization

Namespace Melvevan.Libraries.VelviTia.com.melvevan.www
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.6.1575.1"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Web.Services.WebServiceBindingAttribute(Name:="LicenceInterfaceSoap", [Namespace]:="http://tempuri.org/")>  _
    Partial Public Class LicenceInterface
        Inherits System.Web.Services.Protocols.SoapHttpClientProtocol
        
        ''' <summary>
        ''' Callback handed to InvokeAsync for HelloWorld. It starts as Nothing, is set on the first
        ''' async call and is reused for every later one; the other OperationCompleted fields below
        ''' follow the same pattern for their own operations.
        ''' </summary>
        Private HelloWorldOperationCompleted As System.Threading.SendOrPostCallback
        
        Private GetAvailableLicenceCountOperationCompleted As System.Threading.SendOrPostCallback
        
        Private GetLicenceExpiryDateOperationCompleted As System.Threading.SendOrPostCallback
        
        Private UpdateUsageOperationCompleted As System.Threading.SendOrPostCallback
        
        Private UpdateLicenceOperationCompleted As System.Threading.SendOrPostCallback
        
        Private CreateLicenceFullOperationCompleted As System.Threading.SendOrPostCallback
        
        Private CreateAutoPayPalLicenceOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' The odd spelling must match the operation name string used with Invoke and InvokeAsync,
        ''' so leave it unchanged.
        ''' </summary>
        Private RequestGraceActiavtionOperationCompleted As System.Threading.SendOrPostCallback
        
        Private ActivateLicence_CountedOperationCompleted As System.Threading.SendOrPostCallback
        
        Private DeactivateLicenceOperationCompleted As System.Threading.SendOrPostCallback
        
        Private DeactivateLicence2OperationCompleted As System.Threading.SendOrPostCallback
        
        Private ActivateLicenceOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' True once UseDefaultCredentials has been assigned through the shadowing property, or
        ''' when the constructor sees a non-local URL. The Url setter clears default credentials
        ''' only while this is False, so an explicit choice by the caller is never overridden.
        ''' </summary>
        Private useDefaultCredentialsSetExplicitly As Boolean
        
        Public Sub New()
            MyBase.New
            ' Assigning through Me.Url runs the shadowing setter. Its credential reset fires only
            ' if the base URL is already local, so a Nothing or empty base URL leaves credentials
            ' untouched.
            Me.Url = My.MySettings.Default.VelviTia_com_melvevan_www_LicenceInterface
            If (Me.IsLocalFileSystemWebService(Me.Url) = true) Then
                ' This assignment goes through the shadowing property, which also sets the flag to
                ' True. The next statement therefore has to run after it to mark the setting as
                ' automatic.
                Me.UseDefaultCredentials = true
                ' False records that credentials were switched on automatically rather than by the
                ' caller, so a later move to a non-local URL may switch them off.
                Me.useDefaultCredentialsSetExplicitly = false
            Else
                ' A non-local endpoint is treated as already decided. With the flag True, the Url
                ' setter will not alter UseDefaultCredentials for this instance.
                Me.useDefaultCredentialsSetExplicitly = true
            End If
        End Sub
        
        Public Shadows Property Url() As String
            Get
                Return MyBase.Url
            End Get
            Set
                ' Credentials are dropped only when all three hold: the current URL is local,
                ' default credentials were enabled automatically, and the new URL is not local.
                ' Example: built on host localhost at port 8080 and then given a URL on another
                ' host, UseDefaultCredentials becomes False; moving to localhost port 9090 leaves
                ' it True. Because of AndAlso, the new value is parsed only when the first two
                ' tests pass, and a parse failure then throws before MyBase.Url changes.
                If (((Me.IsLocalFileSystemWebService(MyBase.Url) = true)  _
                            AndAlso (Me.useDefaultCredentialsSetExplicitly = false))  _
                            AndAlso (Me.IsLocalFileSystemWebService(value) = false)) Then
                    ' Written on MyBase so that the shadowing UseDefaultCredentials setter is
                    ' bypassed and the flag stays False.
                    MyBase.UseDefaultCredentials = false
                End If
                MyBase.Url = value
            End Set
        End Property
        
        ''' <summary>
        ''' Shadows the base property so that every assignment, even one that repeats the current
        ''' value, is recorded as an explicit choice.
        ''' </summary>
        Public Shadows Property UseDefaultCredentials() As Boolean
            Get
                Return MyBase.UseDefaultCredentials
            End Get
            Set
                MyBase.UseDefaultCredentials = value
                Me.useDefaultCredentialsSetExplicitly = true
            End Set
        End Property
        
        ''' <summary>
        ''' Handlers receive HelloWorldCompletedEventArgs built from the raw invoke results. If no
        ''' handler is attached when the call finishes, the completion is dropped.
        ''' </summary>
        Public Event HelloWorldCompleted As HelloWorldCompletedEventHandler
        
        Public Event GetAvailableLicenceCountCompleted As GetAvailableLicenceCountCompletedEventHandler
        
        Public Event GetLicenceExpiryDateCompleted As GetLicenceExpiryDateCompletedEventHandler
        
        ''' <summary>
        ''' Raised with plain AsyncCompletedEventArgs, since UpdateUsage returns nothing.
        ''' </summary>
        Public Event UpdateUsageCompleted As UpdateUsageCompletedEventHandler
        
        Public Event UpdateLicenceCompleted As UpdateLicenceCompletedEventHandler
        
        Public Event CreateLicenceFullCompleted As CreateLicenceFullCompletedEventHandler
        
        Public Event CreateAutoPayPalLicenceCompleted As CreateAutoPayPalLicenceCompletedEventHandler
        
        Public Event RequestGraceActiavtionCompleted As RequestGraceActiavtionCompletedEventHandler
        
        Public Event ActivateLicence_CountedCompleted As ActivateLicence_CountedCompletedEventHandler
        
        Public Event DeactivateLicenceCompleted As DeactivateLicenceCompletedEventHandler
        
        Public Event DeactivateLicence2Completed As DeactivateLicence2CompletedEventHandler
        
        Public Event ActivateLicenceCompleted As ActivateLicenceCompletedEventHandler
        
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/HelloWorld", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function HelloWorld() As String
            ' Invoke finds this method by the name string, reads its SOAP attribute to shape the
            ' request, and blocks until the reply arrives. The array with upper bound -1 is empty
            ' because the operation takes no parameters. A SOAP fault from the service surfaces as
            ' an exception here.
            Dim results() As Object = Me.Invoke("HelloWorld", New Object(-1) {})
            ' results(0) holds the operation's return value, converted from the deserialized
            ' object.
            Return CType(results(0),String)
        End Function
        
        Public Overloads Sub HelloWorldAsync()
            ' Forwards with a Nothing userState, so the completed event reports Nothing as its
            ' UserState.
            Me.HelloWorldAsync(Nothing)
        End Sub
        
        Public Overloads Sub HelloWorldAsync(ByVal userState As Object)
            ' Creates the callback delegate once and keeps it, so repeated async calls reuse the
            ' same delegate.
            If (Me.HelloWorldOperationCompleted Is Nothing) Then
                Me.HelloWorldOperationCompleted = AddressOf Me.OnHelloWorldOperationCompleted
            End If
            ' Returns at once. The callback runs when the reply, a fault or a cancellation
            ' arrives, and userState is carried through to the event.
            Me.InvokeAsync("HelloWorld", New Object(-1) {}, Me.HelloWorldOperationCompleted, userState)
        End Sub
        
        Private Sub OnHelloWorldOperationCompleted(ByVal arg As Object)
            ' HelloWorldCompletedEvent is the delegate behind the HelloWorldCompleted event and is
            ' Nothing when no handler is attached. In that case arg is neither cast nor wrapped.
            If (Not (Me.HelloWorldCompletedEvent) Is Nothing) Then
                ' InvokeAsync hands its callback an InvokeCompletedEventArgs, boxed as Object.
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Error, Cancelled and UserState are copied across unchanged. Results is the same
                ' object array the blocking call would have unpacked.
                RaiseEvent HelloWorldCompleted(Me, New HelloWorldCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/GetAvailableLicenceCount", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function GetAvailableLicenceCount(ByVal sUserKey As String) As Integer
            ' The serializer maps array slots to parameters by position, so the order here must
            ' match the parameter order in this method's signature.
            Dim results() As Object = Me.Invoke("GetAvailableLicenceCount", New Object() {sUserKey})
            ' The deserialized count is unboxed from Object to Integer.
            Return CType(results(0),Integer)
        End Function
        
        Public Overloads Sub GetAvailableLicenceCountAsync(ByVal sUserKey As String)
            Me.GetAvailableLicenceCountAsync(sUserKey, Nothing)
        End Sub
        
        Public Overloads Sub GetAvailableLicenceCountAsync(ByVal sUserKey As String, ByVal userState As Object)
            If (Me.GetAvailableLicenceCountOperationCompleted Is Nothing) Then
                Me.GetAvailableLicenceCountOperationCompleted = AddressOf Me.OnGetAvailableLicenceCountOperationCompleted
            End If
            ' The same one-element argument array as the blocking call; only the transport
            ' differs.
            Me.InvokeAsync("GetAvailableLicenceCount", New Object() {sUserKey}, Me.GetAvailableLicenceCountOperationCompleted, userState)
        End Sub
        
        Private Sub OnGetAvailableLicenceCountOperationCompleted(ByVal arg As Object)
            ' Same guard as the other completion callbacks: with no subscriber, the result is
            ' discarded.
            If (Not (Me.GetAvailableLicenceCountCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent GetAvailableLicenceCountCompleted(Me, New GetAvailableLicenceCountCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/GetLicenceExpiryDate", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function GetLicenceExpiryDate(ByVal sUserKey As String) As Date
            Dim results() As Object = Me.Invoke("GetLicenceExpiryDate", New Object() {sUserKey})
            ' The XML serializer has already turned the service's date value into a Date, so only
            ' an unboxing cast is needed.
            Return CType(results(0),Date)
        End Function
        
        Public Overloads Sub GetLicenceExpiryDateAsync(ByVal sUserKey As String)
            Me.GetLicenceExpiryDateAsync(sUserKey, Nothing)
        End Sub
        
        Public Overloads Sub GetLicenceExpiryDateAsync(ByVal sUserKey As String, ByVal userState As Object)
            If (Me.GetLicenceExpiryDateOperationCompleted Is Nothing) Then
                Me.GetLicenceExpiryDateOperationCompleted = AddressOf Me.OnGetLicenceExpiryDateOperationCompleted
            End If
            ' Completion arrives through GetLicenceExpiryDateCompleted, not as a return value.
            Me.InvokeAsync("GetLicenceExpiryDate", New Object() {sUserKey}, Me.GetLicenceExpiryDateOperationCompleted, userState)
        End Sub
        
        Private Sub OnGetLicenceExpiryDateOperationCompleted(ByVal arg As Object)
            If (Not (Me.GetLicenceExpiryDateCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent GetLicenceExpiryDateCompleted(Me, New GetLicenceExpiryDateCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/UpdateUsage", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Sub UpdateUsage(ByVal sVersion As String, ByVal dtDate As Date, ByVal sProduct As String, ByVal sSerialNumber As String)
            ' The operation has no return value and no ByRef parameter, so the result array is not
            ' read. Normal completion or a thrown fault is the only outcome.
            Me.Invoke("UpdateUsage", New Object() {sVersion, dtDate, sProduct, sSerialNumber})
        End Sub
        
        Public Overloads Sub UpdateUsageAsync(ByVal sVersion As String, ByVal dtDate As Date, ByVal sProduct As String, ByVal sSerialNumber As String)
            Me.UpdateUsageAsync(sVersion, dtDate, sProduct, sSerialNumber, Nothing)
        End Sub
        
        Public Overloads Sub UpdateUsageAsync(ByVal sVersion As String, ByVal dtDate As Date, ByVal sProduct As String, ByVal sSerialNumber As String, ByVal userState As Object)
            If (Me.UpdateUsageOperationCompleted Is Nothing) Then
                Me.UpdateUsageOperationCompleted = AddressOf Me.OnUpdateUsageOperationCompleted
            End If
            ' The four values keep the same positional order as the blocking call; dtDate is
            ' serialized by the XML serializer like any other argument.
            Me.InvokeAsync("UpdateUsage", New Object() {sVersion, dtDate, sProduct, sSerialNumber}, Me.UpdateUsageOperationCompleted, userState)
        End Sub
        
        Private Sub OnUpdateUsageOperationCompleted(ByVal arg As Object)
            If (Not (Me.UpdateUsageCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' UpdateUsage has no results to expose, so the event gets AsyncCompletedEventArgs
                ' with only the error, the cancellation flag and userState.
                RaiseEvent UpdateUsageCompleted(Me, New System.ComponentModel.AsyncCompletedEventArgs(invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Because niLicCount is marked IsNullable, Nothing is sent as an element flagged nil
        ''' instead of being left out of the request.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/UpdateLicence", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function UpdateLicence(ByVal sProduct As String, ByVal sSerialNumber As String, <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)> ByVal niLicCount As System.Nullable(Of Integer), ByVal iNumberOfDays As Integer, ByRef sMsg As String) As String
            ' sMsg is sent with its incoming value as well as being read back afterwards.
            Dim results() As Object = Me.Invoke("UpdateLicence", New Object() {sProduct, sSerialNumber, niLicCount, iNumberOfDays, sMsg})
            ' results(1) is the output copy of the ByRef sMsg, because results(0) holds the return
            ' value. Swapping the indices would swap the message and the result.
            sMsg = CType(results(1),String)
            Return CType(results(0),String)
        End Function
        
        ''' <summary>
        ''' The async form takes sMsg ByVal, so the reply message is never written back to the
        ''' caller's variable. It can only be reached through the completed event's arguments.
        ''' </summary>
        Public Overloads Sub UpdateLicenceAsync(ByVal sProduct As String, ByVal sSerialNumber As String, ByVal niLicCount As System.Nullable(Of Integer), ByVal iNumberOfDays As Integer, ByVal sMsg As String)
            Me.UpdateLicenceAsync(sProduct, sSerialNumber, niLicCount, iNumberOfDays, sMsg, Nothing)
        End Sub
        
        Public Overloads Sub UpdateLicenceAsync(ByVal sProduct As String, ByVal sSerialNumber As String, ByVal niLicCount As System.Nullable(Of Integer), ByVal iNumberOfDays As Integer, ByVal sMsg As String, ByVal userState As Object)
            If (Me.UpdateLicenceOperationCompleted Is Nothing) Then
                Me.UpdateLicenceOperationCompleted = AddressOf Me.OnUpdateLicenceOperationCompleted
            End If
            Me.InvokeAsync("UpdateLicence", New Object() {sProduct, sSerialNumber, niLicCount, iNumberOfDays, sMsg}, Me.UpdateLicenceOperationCompleted, userState)
        End Sub
        
        Private Sub OnUpdateLicenceOperationCompleted(ByVal arg As Object)
            If (Not (Me.UpdateLicenceCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' The results array passed on holds the return value at index 0 and the returned
                ' message at index 1, in the same layout the blocking call reads.
                RaiseEvent UpdateLicenceCompleted(Me, New UpdateLicenceCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/CreateLicenceFull", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Sub CreateLicenceFull(ByVal sProduct As String, ByVal sFullName As String, ByVal sCompany As String, ByVal sEmail As String, <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)> ByVal niLicCount As System.Nullable(Of Integer), ByVal iNumberOfDays As Integer, ByVal bForceNewLicense As Boolean, ByRef sMsg As String)
            ' Eight arguments in signature order. bForceNewLicense is the seventh, between
            ' iNumberOfDays and sMsg.
            Dim results() As Object = Me.Invoke("CreateLicenceFull", New Object() {sProduct, sFullName, sCompany, sEmail, niLicCount, iNumberOfDays, bForceNewLicense, sMsg})
            ' This is a Sub with no return value, so the output copy of sMsg is the first result.
            ' That is why index 0 is used here and index 1 in the functions.
            sMsg = CType(results(0),String)
        End Sub
        
        Public Overloads Sub CreateLicenceFullAsync(ByVal sProduct As String, ByVal sFullName As String, ByVal sCompany As String, ByVal sEmail As String, ByVal niLicCount As System.Nullable(Of Integer), ByVal iNumberOfDays As Integer, ByVal bForceNewLicense As Boolean, ByVal sMsg As String)
            Me.CreateLicenceFullAsync(sProduct, sFullName, sCompany, sEmail, niLicCount, iNumberOfDays, bForceNewLicense, sMsg, Nothing)
        End Sub
        
        Public Overloads Sub CreateLicenceFullAsync(ByVal sProduct As String, ByVal sFullName As String, ByVal sCompany As String, ByVal sEmail As String, ByVal niLicCount As System.Nullable(Of Integer), ByVal iNumberOfDays As Integer, ByVal bForceNewLicense As Boolean, ByVal sMsg As String, ByVal userState As Object)
            If (Me.CreateLicenceFullOperationCompleted Is Nothing) Then
                Me.CreateLicenceFullOperationCompleted = AddressOf Me.OnCreateLicenceFullOperationCompleted
            End If
            ' sMsg is sent ByVal here, so any message the service returns appears only in the
            ' completed event's results.
            Me.InvokeAsync("CreateLicenceFull", New Object() {sProduct, sFullName, sCompany, sEmail, niLicCount, iNumberOfDays, bForceNewLicense, sMsg}, Me.CreateLicenceFullOperationCompleted, userState)
        End Sub
        
        Private Sub OnCreateLicenceFullOperationCompleted(ByVal arg As Object)
            If (Not (Me.CreateLicenceFullCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent CreateLicenceFullCompleted(Me, New CreateLicenceFullCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/CreateAutoPayPalLicence", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Sub CreateAutoPayPalLicence(ByVal sProduct As String, ByVal sFullName As String, ByVal sCompany As String, ByVal sEmail As String, <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)> ByVal niLicCount As System.Nullable(Of Integer), ByVal iNumberOfDays As Integer, ByVal sTransactionId As String, ByRef sMsg As String)
            ' sTransactionId fills the seventh slot, where CreateLicenceFull sends
            ' bForceNewLicense; the other positions match that call.
            Dim results() As Object = Me.Invoke("CreateAutoPayPalLicence", New Object() {sProduct, sFullName, sCompany, sEmail, niLicCount, iNumberOfDays, sTransactionId, sMsg})
            ' As in CreateLicenceFull, the returned message is the only result and sits at index
            ' 0.
            sMsg = CType(results(0),String)
        End Sub
        
        Public Overloads Sub CreateAutoPayPalLicenceAsync(ByVal sProduct As String, ByVal sFullName As String, ByVal sCompany As String, ByVal sEmail As String, ByVal niLicCount As System.Nullable(Of Integer), ByVal iNumberOfDays As Integer, ByVal sTransactionId As String, ByVal sMsg As String)
            Me.CreateAutoPayPalLicenceAsync(sProduct, sFullName, sCompany, sEmail, niLicCount, iNumberOfDays, sTransactionId, sMsg, Nothing)
        End Sub
        
        Public Overloads Sub CreateAutoPayPalLicenceAsync(ByVal sProduct As String, ByVal sFullName As String, ByVal sCompany As String, ByVal sEmail As String, ByVal niLicCount As System.Nullable(Of Integer), ByVal iNumberOfDays As Integer, ByVal sTransactionId As String, ByVal sMsg As String, ByVal userState As Object)
            If (Me.CreateAutoPayPalLicenceOperationCompleted Is Nothing) Then
                Me.CreateAutoPayPalLicenceOperationCompleted = AddressOf Me.OnCreateAutoPayPalLicenceOperationCompleted
            End If
            Me.InvokeAsync("CreateAutoPayPalLicence", New Object() {sProduct, sFullName, sCompany, sEmail, niLicCount, iNumberOfDays, sTransactionId, sMsg}, Me.CreateAutoPayPalLicenceOperationCompleted, userState)
        End Sub
        
        Private Sub OnCreateAutoPayPalLicenceOperationCompleted(ByVal arg As Object)
            If (Not (Me.CreateAutoPayPalLicenceCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent CreateAutoPayPalLicenceCompleted(Me, New CreateAutoPayPalLicenceCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/RequestGraceActiavtion", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function RequestGraceActiavtion(ByVal sProduct As String, ByVal sSerNo As String, ByRef sMsg As String) As Boolean
            ' Same request shape as DeactivateLicence: product, serial number, then the message to
            ' be round-tripped.
            Dim results() As Object = Me.Invoke("RequestGraceActiavtion", New Object() {sProduct, sSerNo, sMsg})
            ' Message at index 1, Boolean outcome at index 0, the same layout DeactivateLicence
            ' and DeactivateLicence2 read.
            sMsg = CType(results(1),String)
            Return CType(results(0),Boolean)
        End Function
        
        Public Overloads Sub RequestGraceActiavtionAsync(ByVal sProduct As String, ByVal sSerNo As String, ByVal sMsg As String)
            Me.RequestGraceActiavtionAsync(sProduct, sSerNo, sMsg, Nothing)
        End Sub
        
        Public Overloads Sub RequestGraceActiavtionAsync(ByVal sProduct As String, ByVal sSerNo As String, ByVal sMsg As String, ByVal userState As Object)
            If (Me.RequestGraceActiavtionOperationCompleted Is Nothing) Then
                Me.RequestGraceActiavtionOperationCompleted = AddressOf Me.OnRequestGraceActiavtionOperationCompleted
            End If
            Me.InvokeAsync("RequestGraceActiavtion", New Object() {sProduct, sSerNo, sMsg}, Me.RequestGraceActiavtionOperationCompleted, userState)
        End Sub
        
        Private Sub OnRequestGraceActiavtionOperationCompleted(ByVal arg As Object)
            If (Not (Me.RequestGraceActiavtionCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent RequestGraceActiavtionCompleted(Me, New RequestGraceActiavtionCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/ActivateLicence_Counted", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function ActivateLicence_Counted(ByVal sProduct As String, ByVal sSerNo As String, ByVal sMAC As String, ByRef sMsg As String) As <System.Xml.Serialization.XmlElementAttribute(DataType:="base64Binary")> Byte()
            ' sMAC is passed through as given, in the third slot ahead of sMsg.
            Dim results() As Object = Me.Invoke("ActivateLicence_Counted", New Object() {sProduct, sSerNo, sMAC, sMsg})
            ' The returned message is the output copy of ByRef sMsg and sits after the return
            ' value.
            sMsg = CType(results(1),String)
            ' The return element is declared base64Binary, so the serializer has already decoded
            ' the service's text into this byte array.
            Return CType(results(0),Byte())
        End Function
        
        Public Overloads Sub ActivateLicence_CountedAsync(ByVal sProduct As String, ByVal sSerNo As String, ByVal sMAC As String, ByVal sMsg As String)
            Me.ActivateLicence_CountedAsync(sProduct, sSerNo, sMAC, sMsg, Nothing)
        End Sub
        
        Public Overloads Sub ActivateLicence_CountedAsync(ByVal sProduct As String, ByVal sSerNo As String, ByVal sMAC As String, ByVal sMsg As String, ByVal userState As Object)
            If (Me.ActivateLicence_CountedOperationCompleted Is Nothing) Then
                Me.ActivateLicence_CountedOperationCompleted = AddressOf Me.OnActivateLicence_CountedOperationCompleted
            End If
            Me.InvokeAsync("ActivateLicence_Counted", New Object() {sProduct, sSerNo, sMAC, sMsg}, Me.ActivateLicence_CountedOperationCompleted, userState)
        End Sub
        
        Private Sub OnActivateLicence_CountedOperationCompleted(ByVal arg As Object)
            If (Not (Me.ActivateLicence_CountedCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent ActivateLicence_CountedCompleted(Me, New ActivateLicence_CountedCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/DeactivateLicence", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function DeactivateLicence(ByVal sProduct As String, ByVal sSerNo As String, ByRef sMsg As String) As Boolean
            ' Differs from DeactivateLicence2 only in omitting sMAC from the request.
            Dim results() As Object = Me.Invoke("DeactivateLicence", New Object() {sProduct, sSerNo, sMsg})
            sMsg = CType(results(1),String)
            ' The Boolean outcome is the return value at index 0; the message was taken from index
            ' 1 just above.
            Return CType(results(0),Boolean)
        End Function
        
        Public Overloads Sub DeactivateLicenceAsync(ByVal sProduct As String, ByVal sSerNo As String, ByVal sMsg As String)
            Me.DeactivateLicenceAsync(sProduct, sSerNo, sMsg, Nothing)
        End Sub
        
        Public Overloads Sub DeactivateLicenceAsync(ByVal sProduct As String, ByVal sSerNo As String, ByVal sMsg As String, ByVal userState As Object)
            If (Me.DeactivateLicenceOperationCompleted Is Nothing) Then
                Me.DeactivateLicenceOperationCompleted = AddressOf Me.OnDeactivateLicenceOperationCompleted
            End If
            Me.InvokeAsync("DeactivateLicence", New Object() {sProduct, sSerNo, sMsg}, Me.DeactivateLicenceOperationCompleted, userState)
        End Sub
        
        Private Sub OnDeactivateLicenceOperationCompleted(ByVal arg As Object)
            If (Not (Me.DeactivateLicenceCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent DeactivateLicenceCompleted(Me, New DeactivateLicenceCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/DeactivateLicence2", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function DeactivateLicence2(ByVal sProduct As String, ByVal sSerNo As String, ByVal sMAC As String, ByRef sMsg As String) As Boolean
            ' Four arguments, with sMAC third, the same order ActivateLicence uses.
            Dim results() As Object = Me.Invoke("DeactivateLicence2", New Object() {sProduct, sSerNo, sMAC, sMsg})
            sMsg = CType(results(1),String)
            Return CType(results(0),Boolean)
        End Function
        
        Public Overloads Sub DeactivateLicence2Async(ByVal sProduct As String, ByVal sSerNo As String, ByVal sMAC As String, ByVal sMsg As String)
            Me.DeactivateLicence2Async(sProduct, sSerNo, sMAC, sMsg, Nothing)
        End Sub
        
        Public Overloads Sub DeactivateLicence2Async(ByVal sProduct As String, ByVal sSerNo As String, ByVal sMAC As String, ByVal sMsg As String, ByVal userState As Object)
            If (Me.DeactivateLicence2OperationCompleted Is Nothing) Then
                Me.DeactivateLicence2OperationCompleted = AddressOf Me.OnDeactivateLicence2OperationCompleted
            End If
            Me.InvokeAsync("DeactivateLicence2", New Object() {sProduct, sSerNo, sMAC, sMsg}, Me.DeactivateLicence2OperationCompleted, userState)
        End Sub
        
        Private Sub OnDeactivateLicence2OperationCompleted(ByVal arg As Object)
            If (Not (Me.DeactivateLicence2CompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent DeactivateLicence2Completed(Me, New DeactivateLicence2CompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/ActivateLicence", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function ActivateLicence(ByVal sProduct As String, ByVal sSerNo As String, ByVal sMAC As String, ByRef sMsg As String) As <System.Xml.Serialization.XmlElementAttribute(DataType:="base64Binary")> Byte()
            ' Same request and result layout as ActivateLicence_Counted; only the operation name
            ' string differs.
            Dim results() As Object = Me.Invoke("ActivateLicence", New Object() {sProduct, sSerNo, sMAC, sMsg})
            sMsg = CType(results(1),String)
            ' The decoded byte array is the return value at index 0, after the message has been
            ' copied out of index 1.
            Return CType(results(0),Byte())
        End Function
        
        Public Overloads Sub ActivateLicenceAsync(ByVal sProduct As String, ByVal sSerNo As String, ByVal sMAC As String, ByVal sMsg As String)
            Me.ActivateLicenceAsync(sProduct, sSerNo, sMAC, sMsg, Nothing)
        End Sub
        
        Public Overloads Sub ActivateLicenceAsync(ByVal sProduct As String, ByVal sSerNo As String, ByVal sMAC As String, ByVal sMsg As String, ByVal userState As Object)
            If (Me.ActivateLicenceOperationCompleted Is Nothing) Then
                Me.ActivateLicenceOperationCompleted = AddressOf Me.OnActivateLicenceOperationCompleted
            End If
            Me.InvokeAsync("ActivateLicence", New Object() {sProduct, sSerNo, sMAC, sMsg}, Me.ActivateLicenceOperationCompleted, userState)
        End Sub
        
        Private Sub OnActivateLicenceOperationCompleted(ByVal arg As Object)
            If (Not (Me.ActivateLicenceCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent ActivateLicenceCompleted(Me, New ActivateLicenceCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Forwards to the base class, which cancels the pending call registered under the same
        ''' userState object. That call's completed event then reports Cancelled.
        ''' </summary>
        Public Shadows Sub CancelAsync(ByVal userState As Object)
            MyBase.CancelAsync(userState)
        End Sub
        
        ''' <summary>
        ''' Returns True only for a URL whose host is localhost, in any letter case, and whose port
        ''' is 1024 or above. Nothing and String.Empty return False without building a Uri.
        ''' </summary>
        Private Function IsLocalFileSystemWebService(ByVal url As String) As Boolean
            If ((url Is Nothing)  _
                        OrElse (url Is String.Empty)) Then
                Return false
            End If
            ' System.Uri throws UriFormatException for a relative or malformed string. The
            ' exception propagates to the constructor or the Url setter that called this function.
            Dim wsUri As System.Uri = New System.Uri(url)
            If ((wsUri.Port >= 1024)  _
                        AndAlso (String.Compare(wsUri.Host, "localHost", System.StringComparison.OrdinalIgnoreCase) = 0)) Then
                Return true
            End If
            ' Any other host, or localhost on a port below 1024, ends here.
            Return false
        End Function
    End Class
    
End Namespace
