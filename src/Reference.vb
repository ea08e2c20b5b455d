' Calls the SOAP operation "hola" either synchronously through hola or asynchronously through
' holaAsync. An async call finishes in OnholaOperationCompleted, which raises holaCompleted with
' holaCompletedEventArgs, and that object rethrows any failure when Result is read. The
' constructor takes the service address from My.Settings. The shadowed Url and
' UseDefaultCredentials properties share a flag, so default credentials that were switched on
' automatically for a local address are switched off when Url moves to a non-local one, unless the
' caller has set credentials.
Option Strict On
Option Explicit On

Imports System
Imports System.ComponentModel
Imports System.Diagnostics
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.Xml.Serialization


<System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.1"),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code"),  _
 System.Web.Services.WebServiceBindingAttribute(Name:="Service1Soap", [Namespace]:="http://tempuri.org/")>  _
Public Class Service1
    Inherits System.Web.Services.Protocols.SoapHttpClientProtocol
    
    ''' <summary>
    ''' The callback is created on the first async call and reused after that.
    ''' </summary>
    Private holaOperationCompleted As System.Threading.SendOrPostCallback
    
    ''' <summary>
    ''' This flag is false only when the constructor itself enabled default credentials for a local
    ''' address.
    ''' </summary>
    Private useDefaultCredentialsSetExplicitly As Boolean
    
    Public Sub New()
        MyBase.New
        Me.Url = Global.ReproductorUI.Variables.My.MySettings.Default.ReproductorUI_Variables_Service1
        ' For example, an address with host localhost and port 8080 counts as local, so default
        ' credentials are switched on without being marked as the caller's choice.
        If (Me.IsLocalFileSystemWebService(Me.Url) = true) Then
            Me.UseDefaultCredentials = true
            Me.useDefaultCredentialsSetExplicitly = false
        Else
            ' For any other address the flag is set to true, so later changes to Url never change
            ' the credentials.
            Me.useDefaultCredentialsSetExplicitly = true
        End If
    End Sub
    
    Public Shadows Property Url() As String
        Get
            Return MyBase.Url
        End Get
        Set
            ' Credentials are dropped only when the old address was local, the caller never set
            ' them, and the new address is not local. Writing to MyBase keeps the flag false.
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
            ' Any assignment by the caller, even of the current value, marks the credentials as
            ' explicit, so the Url setter leaves them alone afterwards.
            Me.useDefaultCredentialsSetExplicitly = true
        End Set
    End Property
    
    Public Event holaCompleted As holaCompletedEventHandler
    
    <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/hola", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/",  _
    Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
    Public Function hola() As String
        ' The operation takes no arguments, so an empty array is passed, and its string return
        ' value comes back as the first element.
        Dim results() As Object = Me.Invoke("hola", New Object(-1) {})
        Return CType(results(0),String)
    End Function
    
    Public Overloads Sub holaAsync()
        Me.holaAsync(Nothing)
    End Sub
    
    Public Overloads Sub holaAsync(ByVal userState As Object)
        If (Me.holaOperationCompleted Is Nothing) Then
            Me.holaOperationCompleted = AddressOf Me.OnholaOperationCompleted
        End If
        Me.InvokeAsync("hola", New Object(-1) {}, Me.holaOperationCompleted, userState)
    End Sub
    
    Private Sub OnholaOperationCompleted(ByVal arg As Object)
        ' holaCompletedEvent is the backing field that Visual Basic creates for the event, and it
        ' is Nothing when no handler is attached, in which case the result is dropped.
        If (Not (Me.holaCompletedEvent) Is Nothing) Then
            Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
            RaiseEvent holaCompleted(Me, New holaCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
        End If
    End Sub
    
    ''' <summary>
    ''' Cancels the pending call started with this userState, and its handler then sees Cancelled
    ''' set to true.
    ''' </summary>
    Public Shadows Sub CancelAsync(ByVal userState As Object)
        MyBase.CancelAsync(userState)
    End Sub
    
    Private Function IsLocalFileSystemWebService(ByVal url As String) As Boolean
        ' A Nothing or empty address counts as not local. Any other string must be an absolute
        ' URI, because the Uri constructor throws on malformed or relative input.
        If ((url Is Nothing)  _
                    OrElse (url Is String.Empty)) Then
            Return false
        End If
        Dim wsUri As System.Uri = New System.Uri(url)
        ' Only a port of 1024 or higher together with the host localhost, compared
        ' case-insensitively, counts as local, so localhost on port 80 does not.
        If ((wsUri.Port >= 1024)  _
                    AndAlso (String.Compare(wsUri.Host, "localHost", System.StringComparison.OrdinalIgnoreCase) = 0)) Then
            Return true
        End If
        Return false
    End Function
End Class

<System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.1"),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code")>  _
Public Class holaCompletedEventArgs
    Inherits System.ComponentModel.AsyncCompletedEventArgs
    
    Private results() As Object
    
    Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
        MyBase.New(exception, cancelled, userState)
        Me.results = results
    End Sub
    
    Public ReadOnly Property Result() As String
        Get
            ' RaiseExceptionIfNecessary throws when the call failed or was cancelled, so the
            ' results are read only after a successful call.
            Me.RaiseExceptionIfNecessary
            Return CType(Me.results(0),String)
        End Get
    End Property
End Class

''' <summary>
''' This is the signature that handlers of holaCompleted must match.
''' </summary>
<System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.1")>  _
Public Delegate Sub holaCompletedEventHandler(ByVal sender As Object, ByVal e As holaCompletedEventArgs)
