' A SOAP client for one remote operation, RecibeCFD, which sends an XML string and returns a
' string, either blocking or through an asynchronous call that reports back via an event. The
' constructor reads the endpoint from application settings and turns on default credentials only
' for a localhost endpoint on a high port. SetUrl and SetUseDefaultCredentials share a flag that
' decides whether moving away from localhost clears those credentials. A separate event-args class
' returns an integer result.
Option Strict Off
Option Explicit On

Imports System
Imports System.ComponentModel
Imports System.Diagnostics
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.Xml.Serialization

<System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.7.3062.0"),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.Web.Services.WebServiceBindingAttribute(Name:="wseDocReciboSoap", [Namespace]:="http://www.sci-grupo.com.mx/")>  _
Public NotInheritable Class DocReciboSoapClient
    Inherits System.Web.Services.Protocols.SoapHttpClientProtocol
    
    ''' <summary>
    ''' Created on the first asynchronous call and reused by later ones, so each call passes the
    ''' same callback.
    ''' </summary>
    Private RecibeCFDOperationCompleted As System.Threading.SendOrPostCallback
    
    ''' <summary>
    ''' True once the caller has chosen credentials; while false, SetUrl may switch default
    ''' credentials off again.
    ''' </summary>
    Private useDefaultCredentialsSetExplicitly As Boolean
    
    Private Event RecibeCFDCompleted As CallbackHandler33
    
    '''<remarks/>
    Public Sub New()
        MyBase.New
        Me.SetUrl(My.MySettings.GetInstance().eFacturas_WsDalvolioTest_wseDocRecibo)
        If Me.IsLocalFileSystemWebService(Me.GetUrl()) Then
            ' SetUseDefaultCredentials sets the flag to true, so the next line must run after it
            ' to mark the choice as automatic.
            Me.SetUseDefaultCredentials(true)
            Me.useDefaultCredentialsSetExplicitly = false
            Return
        End If
        Me.useDefaultCredentialsSetExplicitly = true
    End Sub
    
    Public Function GetUrl() As String
        Return Me.Url
    End Function
    
    Public Sub SetUrl(ByVal value As String)
        If Me.IsLocalFileSystemWebService(Me.Url)  _
                    AndAlso Not Me.useDefaultCredentialsSetExplicitly  _
                    AndAlso Not Me.IsLocalFileSystemWebService(value) Then
            Me.UseDefaultCredentials = false
        End If
        Me.Url = value
    End Sub
    
    Public Function GetUseDefaultCredentials() As Boolean
        Return Me.UseDefaultCredentials
    End Function
    
    Public Sub SetUseDefaultCredentials(ByVal value As Boolean)
        Me.UseDefaultCredentials = value
        Me.useDefaultCredentialsSetExplicitly = true
    End Sub
    
    Public Sub AddRecibeCFDCompleted(ByVal handler As CallbackHandler33)
        AddHandler RecibeCFDCompleted, handler
    End Sub
    
    Public Sub RemoveRecibeCFDCompleted(ByVal handler As CallbackHandler33)
        RemoveHandler RecibeCFDCompleted, handler
    End Sub
    
    '''<remarks/>
    <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.sci-grupo.com.mx/RecibeCFD", RequestNamespace:="http://www.sci-grupo.com.mx/", ResponseNamespace:="http://www.sci-grupo.com.mx/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
    Public Function RecibeCFD(ByVal XMLCFD As String) As String
        ' Invoke returns the response parts in an array; the operation's return value is element
        ' zero.
        Dim results() As Object = Me.Invoke("RecibeCFD", New Object() {XMLCFD})
        Return CType(results(0),String)
    End Function
    
    '''<remarks/>
    Public Overloads Sub RecibeCFDAsync(ByVal XMLCFD As String)
        Me.RecibeCFDAsync(XMLCFD, Nothing)
    End Sub
    
    '''<remarks/>
    Public Overloads Sub RecibeCFDAsync(ByVal XMLCFD As String, ByVal userState As Object)
        ' Lazy setup, so the callback field is only assigned when an asynchronous call is first
        ' made.
        If (Me.RecibeCFDOperationCompleted Is Nothing) Then
            Me.RecibeCFDOperationCompleted = AddressOf Me.OnRecibeCFDOperationCompleted
        End If
        Me.InvokeAsync("RecibeCFD", New Object() {XMLCFD}, Me.RecibeCFDOperationCompleted, userState)
    End Sub
    
    Private Sub OnRecibeCFDOperationCompleted(ByVal arg As Object)
        ' If no handler is attached, the completion, including any error, is dropped silently.
        If (Not (Me.RecibeCFDCompletedEvent) Is Nothing) Then
            Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
            RaiseEvent RecibeCFDCompleted(Me, New RecibeCFDCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
        End If
    End Sub
    
    '''<remarks/>
    Public Sub CancelRecibeCFDAsync(ByVal userState As Object)
        ' Cancels only the pending call that was started with the same userState object.
        Me.CancelAsync(userState)
    End Sub
    
    Private Function IsLocalFileSystemWebService(ByVal url As String) As Boolean
        ' A null or empty URL counts as not local, and the constructor of System.Uri is never
        ' reached.
        If ((url Is Nothing)  _
                    OrElse (url Is String.Empty)) Then
            Return false
        End If
        ' System.Uri throws for a relative or malformed URL.
        Dim wsUri As System.Uri = New System.Uri(url)
        ' Both tests must pass. For example, localhost:80 gives false, and localhost:8080 or
        ' LOCALHOST:1024 gives true.
        If ((wsUri.Port >= 1024)  _
                    AndAlso (String.Compare(wsUri.Host, "localHost", System.StringComparison.OrdinalIgnoreCase) = 0)) Then
            Return true
        End If
        Return false
    End Function
End Class

'''<remarks/>
<System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.3761.0"),  _
 System.Diagnostics.DebuggerStepThroughAttribute()>  _
Public NotInheritable Class IntegerResultEventArgs
    Inherits System.ComponentModel.AsyncCompletedEventArgs
    
    Private results() As Object
    
    Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
        MyBase.New(exception, cancelled, userState)
        Me.results = results
    End Sub
    
    '''<remarks/>
    Public Function GetResult() As Integer
        ' Throws the stored error, or signals cancellation, before the result is read, so results
        ' is only accessed after a successful call.
        Me.RaiseExceptionIfNecessary
        Return CInt(Me.results(0))
    End Function
End Class
