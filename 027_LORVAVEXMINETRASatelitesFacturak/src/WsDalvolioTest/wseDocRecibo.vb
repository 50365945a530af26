' Calls one remote SOAP operation, RecibeCFD, which takes an XML string and returns a string. It
' can run synchronously through Invoke, or asynchronously through InvokeAsync followed by the
' RecibeCFDCompleted event. The endpoint comes from an application setting at construction. The
' Url and UseDefaultCredentials wrappers share a flag. Default credentials that were switched on
' automatically for a localhost endpoint are switched off when the URL moves elsewhere, but a
' caller's own credential choice is left alone.
Imports System
Imports System.ComponentModel
Imports System.Diagnostics
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.Xml.Serialization

Namespace WsDalvolioTest
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.7.3062.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.Web.Services.WebServiceBindingAttribute(Name:="wseDocReciboSoap", [Namespace]:="http://www.sci-grupo.com.mx/")>  _
    Public Class wseDocRecibo
        Inherits System.Web.Services.Protocols.SoapHttpClientProtocol
        
        Private RecibeCFDOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' False only while the constructor, not a caller, turned on default credentials for a
        ''' local endpoint. Any caller assignment, or a non-local starting URL, makes it true.
        ''' </summary>
        Private useDefaultCredentialsSetExplicitly As Boolean
        
        Public Sub New()
            MyBase.New
            Me.Url = My.MySettings.Default.eFacturasCore_WsDalvolioTest_wseDocRecibo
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
                ' Default credentials are cleared only when all three conditions hold: the current
                ' URL is local, the credentials were set automatically, and the new URL is not
                ' local. The check reads MyBase.Url before it is replaced.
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
                ' Any assignment, even of the current value, marks the choice as the caller's, so
                ' later Url changes keep it.
                Me.useDefaultCredentialsSetExplicitly = true
            End Set
        End Property
        
        Public Event RecibeCFDCompleted As RecibeCFDCompletedEventHandler
        
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.sci-grupo.com.mx/RecibeCFD", RequestNamespace:="http://www.sci-grupo.com.mx/", ResponseNamespace:="http://www.sci-grupo.com.mx/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function RecibeCFD(ByVal XMLCFD As String) As String
            ' Invoke returns the response parts as an array, and element 0 is the operation's
            ' string result.
            Dim results() As Object = Me.Invoke("RecibeCFD", New Object() {XMLCFD})
            Return CType(results(0),String)
        End Function
        
        Public Overloads Sub RecibeCFDAsync(ByVal XMLCFD As String)
            Me.RecibeCFDAsync(XMLCFD, Nothing)
        End Sub
        
        Public Overloads Sub RecibeCFDAsync(ByVal XMLCFD As String, ByVal userState As Object)
            ' The callback delegate is built on the first asynchronous call and reused for later
            ' ones.
            If (Me.RecibeCFDOperationCompleted Is Nothing) Then
                Me.RecibeCFDOperationCompleted = AddressOf Me.OnRecibeCFDOperationCompleted
            End If
            Me.InvokeAsync("RecibeCFD", New Object() {XMLCFD}, Me.RecibeCFDOperationCompleted, userState)
        End Sub
        
        Private Sub OnRecibeCFDOperationCompleted(ByVal arg As Object)
            ' RecibeCFDCompletedEvent is the event's backing delegate, so with no handler attached
            ' the completion is dropped. Otherwise the results array, error, cancellation flag and
            ' user state are passed on unchanged.
            If (Not (Me.RecibeCFDCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent RecibeCFDCompleted(Me, New RecibeCFDCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        Public Shadows Sub CancelAsync(ByVal userState As Object)
            MyBase.CancelAsync(userState)
        End Sub
        
        Private Function IsLocalFileSystemWebService(ByVal url As String) As Boolean
            If ((url Is Nothing)  _
                        OrElse (url Is String.Empty)) Then
                Return false
            End If
            ' Null or empty input has already returned false. Any other string must parse as an
            ' absolute URI or this constructor throws. The host match ignores case, so LOCALHOST
            ' counts, and ports below 1024 never count as local.
            Dim wsUri As System.Uri = New System.Uri(url)
            If ((wsUri.Port >= 1024)  _
                        AndAlso (String.Compare(wsUri.Host, "localHost", System.StringComparison.OrdinalIgnoreCase) = 0)) Then
                Return true
            End If
            Return false
        End Function
    End Class
    
End Namespace
