' Acts as a SOAP client for one remote operation, RecibeCFD, which sends an XML document as a
' string and returns the service's string reply. A synchronous call goes through Invoke. An
' asynchronous call goes through InvokeAsync and returns on OnRecibeCFDOperationCompleted, which
' wraps the results in RecibeCFDCompletedEventArgs and raises RecibeCFDCompleted. The endpoint is
' read from application settings at construction. The shadowed Url and UseDefaultCredentials share
' the useDefaultCredentialsSetExplicitly flag: default credentials that were turned on
' automatically for a local endpoint are turned off again when Url moves to a non-local address,
' unless a caller set them directly.
Option Strict On
Option Explicit On


Namespace WsDalvolioProduccion
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.7.3062.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute()>  _
    Public Class RecibeCFDCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        ''' <summary>
        ''' Result array from the completed call; index 0 holds the operation's return value.
        ''' </summary>
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        '''<remarks/>
        Public ReadOnly Property Result() As String
            Get
                ' Throws when the call failed or was cancelled, so a handler must check Error or
                ' Cancelled before reading Result.
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(0),String)
            End Get
        End Property
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.7.3062.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.Web.Services.WebServiceBindingAttribute(Name:="wseDocReciboSoap", [Namespace]:="http://www.recepcion-cfd.example/")>  _
    Public Class wseDocRecibo
        Inherits System.Web.Services.Protocols.SoapHttpClientProtocol
        
        ''' <summary>
        ''' Callback created on the first asynchronous call and reused for every later one.
        ''' </summary>
        Private RecibeCFDOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' False only when default credentials were switched on automatically for a local endpoint;
        ''' while it is False, the Url setter may switch them off again.
        ''' </summary>
        Private useDefaultCredentialsSetExplicitly As Boolean
        
        '''<remarks/>
        Public Sub New()
            MyBase.New
            Me.Url = My.MySettings.Default.eFacturasCore_WsDalvolioProduccion_wseDocRecibo
            ' Only an endpoint on localhost with a port of 1024 or higher gets default credentials
            ' automatically; this is the state that the flag marks as automatic.
            If (Me.IsLocalFileSystemWebService(Me.Url) = true) Then
                Me.UseDefaultCredentials = true
                Me.useDefaultCredentialsSetExplicitly = false
            Else
                ' Any other endpoint is treated as if credentials had been chosen explicitly, so
                ' later Url changes never touch them.
                Me.useDefaultCredentialsSetExplicitly = true
            End If
        End Sub
        
        Public Shadows Property Url() As String
            Get
                Return MyBase.Url
            End Get
            Set
                ' All three conditions must hold: the old Url is local, the credentials were set
                ' automatically, and the new Url is not local. Moving from localhost:8080 to a
                ' remote host turns the credentials off; moving from localhost:8080 to
                ' localhost:9090 keeps them on.
                If (((Me.IsLocalFileSystemWebService(MyBase.Url) = true)  _
                            AndAlso (Me.useDefaultCredentialsSetExplicitly = false))  _
                            AndAlso (Me.IsLocalFileSystemWebService(value) = false)) Then
                    ' Writes through MyBase so that the change does not set the explicit flag
                    ' through the shadowing setter.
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
                ' Any assignment, even False, marks the choice as explicit, so later Url changes
                ' leave it alone.
                Me.useDefaultCredentialsSetExplicitly = true
            End Set
        End Property
        
        '''<remarks/>
        Public Event RecibeCFDCompleted As RecibeCFDCompletedEventHandler
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.recepcion-cfd.example/RecibeCFD", RequestNamespace:="http://www.recepcion-cfd.example/", ResponseNamespace:="http://www.recepcion-cfd.example/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function RecibeCFD(ByVal XMLCFD As String) As String
            ' Invoke sends the string as the single SOAP parameter and returns the response
            ' values; element 0 is the reply.
            Dim results() As Object = Me.Invoke("RecibeCFD", New Object() {XMLCFD})
            Return CType(results(0),String)
        End Function
        
        '''<remarks/>
        Public Overloads Sub RecibeCFDAsync(ByVal XMLCFD As String)
            Me.RecibeCFDAsync(XMLCFD, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub RecibeCFDAsync(ByVal XMLCFD As String, ByVal userState As Object)
            If (Me.RecibeCFDOperationCompleted Is Nothing) Then
                Me.RecibeCFDOperationCompleted = AddressOf Me.OnRecibeCFDOperationCompleted
            End If
            ' The userState passed here comes back in the event args and is the key that
            ' CancelAsync uses.
            Me.InvokeAsync("RecibeCFD", New Object() {XMLCFD}, Me.RecibeCFDOperationCompleted, userState)
        End Sub
        
        Private Sub OnRecibeCFDOperationCompleted(ByVal arg As Object)
            ' When no handler is attached, the completed result is dropped without an event.
            If (Not (Me.RecibeCFDCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent RecibeCFDCompleted(Me, New RecibeCFDCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        Public Shadows Sub CancelAsync(ByVal userState As Object)
            ' Cancels only the pending call that was started with the same userState.
            MyBase.CancelAsync(userState)
        End Sub
        
        Private Function IsLocalFileSystemWebService(ByVal url As String) As Boolean
            If ((url Is Nothing)  _
                        OrElse (url Is String.Empty)) Then
                Return false
            End If
            ' A non-empty string that is not an absolute URI makes this constructor throw a
            ' UriFormatException.
            Dim wsUri As System.Uri = New System.Uri(url)
            If ((wsUri.Port >= 1024)  _
                        AndAlso (String.Compare(wsUri.Host, "localHost", System.StringComparison.OrdinalIgnoreCase) = 0)) Then
                Return true
            End If
            Return false
        End Function
    End Class
    
    ''' <summary>
    ''' Handler signature for RecibeCFDCompleted; it receives the proxy as sender and the wrapped
    ''' results.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.3761.0")>  _
    Public Delegate Sub RecibeCFDCompletedEventHandler(ByVal sender As Object, ByVal e As RecibeCFDCompletedEventArgs)
    
End Namespace
