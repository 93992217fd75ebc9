' Exposes two SOAP operations, validatelogin and ValidateSystem, each returning a DataTable,
' through a client proxy that offers both blocking calls and event-based asynchronous calls. A
' blocking call passes its arguments to Invoke and casts the first returned element. An async call
' passes them to InvokeAsync with a cached callback. That callback wraps the outcome in a
' per-operation event-args object and raises the matching Completed event. The endpoint comes from
' application settings, and a private flag records whether UseDefaultCredentials was set by the
' caller, so that moving Url off a localhost endpoint can switch default credentials back off.
Option Strict Off
Option Explicit On

Imports System
Imports System.ComponentModel
Imports System.Data
Imports System.Diagnostics
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.Xml.Serialization


<System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.7.3190.0"),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code"),  _
 System.Web.Services.WebServiceBindingAttribute(Name:="cosuserwebdesktopSoap", [Namespace]:="http://tempuri.org/")>  _
Public Class cosuserwebdesktop
    Inherits System.Web.Services.Protocols.SoapHttpClientProtocol
    
    ''' <summary>
    ''' Created on the first validateloginAsync call and reused afterwards, so every call hands
    ''' InvokeAsync the same delegate.
    ''' </summary>
    Private validateloginOperationCompleted As System.Threading.SendOrPostCallback
    
    Private ValidateSystemOperationCompleted As System.Threading.SendOrPostCallback
    
    ''' <summary>
    ''' False only when the constructor itself enabled default credentials for a localhost endpoint;
    ''' any assignment through the UseDefaultCredentials property sets it true, which stops the Url
    ''' setter from changing credentials.
    ''' </summary>
    Private useDefaultCredentialsSetExplicitly As Boolean
    
    Public Sub New()
        MyBase.New
        Me.Url = My.MySettings.Default.Sacrament_Desktop_com_braberel_cos_cosuserwebdesktop
        ' Example: a settings URL with host localhost and port 8080 passes, so default credentials
        ' go on but are marked as not chosen by the caller; port 80 or any other host leaves the
        ' base default and marks the flag as explicit.
        If (Me.IsLocalFileSystemWebService(Me.Url) = true) Then
            Me.UseDefaultCredentials = true
            Me.useDefaultCredentialsSetExplicitly = false
        Else
            Me.useDefaultCredentialsSetExplicitly = true
        End If
    End Sub
    
    Public Shadows Property Url() As String
        Get
            Return MyBase.Url
        End Get
        Set
            ' All three conditions must hold: the current Url is local, the credentials were set
            ' only by the constructor, and the new value is not local. Moving from localhost:8080
            ' to another host therefore clears default credentials, while moving between two local
            ' endpoints keeps them.
            If (((Me.IsLocalFileSystemWebService(MyBase.Url) = true)  _
                        AndAlso (Me.useDefaultCredentialsSetExplicitly = false))  _
                        AndAlso (Me.IsLocalFileSystemWebService(value) = false)) Then
                MyBase.UseDefaultCredentials = false
            End If
            MyBase.Url = value
        End Set
    End Property
    
    Public Shadows Property UseDefaultCredentials() As Boolean
        Get
            Return MyBase.UseDefaultCredentials
        End Get
        Set
            MyBase.UseDefaultCredentials = value
            ' Marks the setting as the caller's, so later Url changes never override it.
            Me.useDefaultCredentialsSetExplicitly = true
        End Set
    End Property
    
    Public Event validateloginCompleted As validateloginCompletedEventHandler
    
    Public Event ValidateSystemCompleted As ValidateSystemCompletedEventHandler
    
    <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/validatelogin", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
    Public Function validatelogin(ByVal UserId As String, ByVal Password As String, ByVal Uniqueid As String, ByVal GPID As String) As System.Data.DataTable
        ' Arguments go out in the order the service declares them; element 0 of the response is
        ' cast to DataTable, and a value of another type throws InvalidCastException here.
        Dim results() As Object = Me.Invoke("validatelogin", New Object() {UserId, Password, Uniqueid, GPID})
        Return CType(results(0),System.Data.DataTable)
    End Function
    
    Public Overloads Sub validateloginAsync(ByVal UserId As String, ByVal Password As String, ByVal Uniqueid As String, ByVal GPID As String)
        Me.validateloginAsync(UserId, Password, Uniqueid, GPID, Nothing)
    End Sub
    
    Public Overloads Sub validateloginAsync(ByVal UserId As String, ByVal Password As String, ByVal Uniqueid As String, ByVal GPID As String, ByVal userState As Object)
        ' The callback is bound once per proxy instance, so repeated async calls add no new
        ' delegates.
        If (Me.validateloginOperationCompleted Is Nothing) Then
            Me.validateloginOperationCompleted = AddressOf Me.OnvalidateloginOperationCompleted
        End If
        Me.InvokeAsync("validatelogin", New Object() {UserId, Password, Uniqueid, GPID}, Me.validateloginOperationCompleted, userState)
    End Sub
    
    Private Sub OnvalidateloginOperationCompleted(ByVal arg As Object)
        ' With no handler attached, the outcome, including any error, is dropped.
        If (Not (Me.validateloginCompletedEvent) Is Nothing) Then
            Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
            ' Results, error, cancel flag and the userState given to the async call are passed on
            ' unchanged, so handlers can tell concurrent calls apart by userState.
            RaiseEvent validateloginCompleted(Me, New validateloginCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
        End If
    End Sub
    
    <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/ValidateSystem", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
    Public Function ValidateSystem(ByVal Uniqueid As String, ByVal GUID As String) As System.Data.DataTable
        Dim results() As Object = Me.Invoke("ValidateSystem", New Object() {Uniqueid, GUID})
        ' Same cast as validatelogin: only the first response element is read.
        Return CType(results(0),System.Data.DataTable)
    End Function
    
    Public Overloads Sub ValidateSystemAsync(ByVal Uniqueid As String, ByVal GUID As String)
        Me.ValidateSystemAsync(Uniqueid, GUID, Nothing)
    End Sub
    
    Public Overloads Sub ValidateSystemAsync(ByVal Uniqueid As String, ByVal GUID As String, ByVal userState As Object)
        If (Me.ValidateSystemOperationCompleted Is Nothing) Then
            Me.ValidateSystemOperationCompleted = AddressOf Me.OnValidateSystemOperationCompleted
        End If
        ' Follows the same pattern as validateloginAsync, with its own cached callback and its own
        ' event.
        Me.InvokeAsync("ValidateSystem", New Object() {Uniqueid, GUID}, Me.ValidateSystemOperationCompleted, userState)
    End Sub
    
    Private Sub OnValidateSystemOperationCompleted(ByVal arg As Object)
        If (Not (Me.ValidateSystemCompletedEvent) Is Nothing) Then
            Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
            RaiseEvent ValidateSystemCompleted(Me, New ValidateSystemCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
        End If
    End Sub
    
    ''' <summary>
    ''' Cancels the pending async call that was started with this same userState object.
    ''' </summary>
    Public Shadows Sub CancelAsync(ByVal userState As Object)
        MyBase.CancelAsync(userState)
    End Sub
    
    Private Function IsLocalFileSystemWebService(ByVal url As String) As Boolean
        ' A Nothing url returns False before it reaches the Uri constructor, which would throw on
        ' it.
        If ((url Is Nothing)  _
                    OrElse (url Is String.Empty)) Then
            Return false
        End If
        ' A relative or malformed url throws UriFormatException here instead of returning False.
        Dim wsUri As System.Uri = New System.Uri(url)
        If ((wsUri.Port >= 1024)  _
                    AndAlso (String.Compare(wsUri.Host, "localHost", System.StringComparison.OrdinalIgnoreCase) = 0)) Then
            Return true
        End If
        Return false
    End Function
End Class

<System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.7.3190.0"),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code")>  _
Public Class validateloginCompletedEventArgs
    Inherits System.ComponentModel.AsyncCompletedEventArgs
    
    ''' <summary>
    ''' Raw response array from the SOAP call; Result reads only element 0.
    ''' </summary>
    Private results() As Object
    
    Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
        MyBase.New(exception, cancelled, userState)
        Me.results = results
    End Sub
    
    Public ReadOnly Property Result() As System.Data.DataTable
        Get
            ' Throws if the call failed or was cancelled, so callers check Error and Cancelled
            ' before reading Result.
            Me.RaiseExceptionIfNecessary
            Return CType(Me.results(0),System.Data.DataTable)
        End Get
    End Property
End Class

<System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.7.3190.0"),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code")>  _
Public Class ValidateSystemCompletedEventArgs
    Inherits System.ComponentModel.AsyncCompletedEventArgs
    
    Private results() As Object
    
    Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
        MyBase.New(exception, cancelled, userState)
        Me.results = results
    End Sub
    
    Public ReadOnly Property Result() As System.Data.DataTable
        Get
            ' Same guard as the validatelogin args: reading Result after an error or a cancel
            ' throws instead of returning a table.
            Me.RaiseExceptionIfNecessary
            Return CType(Me.results(0),System.Data.DataTable)
        End Get
    End Property
End Class

''' <summary>
''' Handler signature for validateloginCompleted; sender is the proxy that raised the event.
''' </summary>
<System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.7.3190.0")>  _
Public Delegate Sub validateloginCompletedEventHandler(ByVal sender As Object, ByVal e As validateloginCompletedEventArgs)

''' <summary>
''' Handler signature for ValidateSystemCompleted, the counterpart of the validatelogin handler.
''' </summary>
<System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.7.3190.0")>  _
Public Delegate Sub ValidateSystemCompletedEventHandler(ByVal sender As Object, ByVal e As ValidateSystemCompletedEventArgs)
