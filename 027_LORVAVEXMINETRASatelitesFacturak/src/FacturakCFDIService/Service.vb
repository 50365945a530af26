' Wraps a set of SOAP operations exposed over HTTP behind one client class. Each operation has a
' blocking form, which sends the arguments through Invoke and casts the first returned value. It
' also has two async forms, which send through InvokeAsync and raise a matching Completed event
' when the reply arrives. The constructor reads the endpoint address from application settings.
' The shadowed Url and UseDefaultCredentials properties share one flag: default credentials
' switched on automatically for a localhost endpoint are switched off again if Url later moves
' elsewhere, unless the caller set them explicitly.
Imports System.ComponentModel
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.Xml.Serialization

Namespace FacturakCFDIService

    ''' <summary>
    ''' The binding attribute names the SOAP binding that every operation below belongs to. Each
    ''' operation's attribute sends it as document/literal with wrapped parameters, so the request
    ''' element carries the operation name and its arguments as child elements.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.3761.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.Web.Services.WebServiceBindingAttribute(Name:="ServiceSoap", [Namespace]:="http://tempuri.org/")>  _
    Public Class Service
        Inherits System.Web.Services.Protocols.SoapHttpClientProtocol

        ''' <summary>
        ''' Cached completion delegates, one per operation. Each stays Nothing until the first async
        ''' call of that operation creates it, and is then reused by every later async call on this
        ''' instance.
        ''' </summary>
        Private HelloWorldOperationCompleted As System.Threading.SendOrPostCallback

        Private RegisterCFDIOperationCompleted As System.Threading.SendOrPostCallback

        Private PuedeTimbrarOperationCompleted As System.Threading.SendOrPostCallback

        Private CancelaCFDIOperationCompleted As System.Threading.SendOrPostCallback

        Private GetPACByCFDIOperationCompleted As System.Threading.SendOrPostCallback

        ''' <summary>
        ''' False only while UseDefaultCredentials was turned on by the constructor for a localhost
        ''' endpoint. Either an explicit assignment through the property or a non-local starting Url
        ''' makes it True. After that, the Url setter never changes credentials.
        ''' </summary>
        Private useDefaultCredentialsSetExplicitly As Boolean

        Public Sub New()
            MyBase.New
            ' Assigns through the shadowed Url setter, so the credential check there runs before
            ' the endpoint is stored.
            Me.Url = Global.LORVAVEX.MINETRA.Satelites.Facturak.My.MySettings.Default.eFacturasCore_FacturakCFDIService_Service
            ' Local endpoint: credentials are enabled but the flag stays False, so a later Url
            ' change can undo it. Any other endpoint marks the flag True, leaving credentials to
            ' the caller.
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
                ' Example: the instance is constructed against localhost on port 8080, so
                ' credentials are True and the flag is False. Url is then set to a remote host.
                ' All three conditions hold, so default credentials are cleared before the new
                ' address is stored. Moving from one localhost port to another leaves them on.
                If (((Me.IsLocalFileSystemWebService(MyBase.Url) = true)  _
                            AndAlso (Me.useDefaultCredentialsSetExplicitly = false))  _
                            AndAlso (Me.IsLocalFileSystemWebService(value) = false)) Then
                    ' Writes the base property directly so the explicit flag is not set by this
                    ' automatic change.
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
                ' Any assignment, even of the current value, stops the Url setter from resetting
                ' credentials later.
                Me.useDefaultCredentialsSetExplicitly = true
            End Set
        End Property

        Public Event HelloWorldCompleted As HelloWorldCompletedEventHandler

        Public Event RegisterCFDICompleted As RegisterCFDICompletedEventHandler

        Public Event PuedeTimbrarCompleted As PuedeTimbrarCompletedEventHandler

        Public Event CancelaCFDICompleted As CancelaCFDICompletedEventHandler

        Public Event GetPACByCFDICompleted As GetPACByCFDICompletedEventHandler

        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/HelloWorld", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function HelloWorld() As String
            ' The operation name must match the method carrying the SOAP attribute. An empty
            ' argument array is sent because the operation takes no parameters. The reply's return
            ' value arrives as the first element, and a SOAP fault from the server surfaces as an
            ' exception from Invoke.
            Dim results() As Object = Me.Invoke("HelloWorld", New Object(-1) {})
            Return CType(results(0),String)
        End Function

        Public Overloads Sub HelloWorldAsync()
            Me.HelloWorldAsync(Nothing)
        End Sub

        Public Overloads Sub HelloWorldAsync(ByVal userState As Object)
            ' The delegate is created once and cached so repeated async calls share it.
            If (Me.HelloWorldOperationCompleted Is Nothing) Then
                Me.HelloWorldOperationCompleted = AddressOf Me.OnHelloWorldOperationCompleted
            End If
            Me.InvokeAsync("HelloWorld", New Object(-1) {}, Me.HelloWorldOperationCompleted, userState)
        End Sub

        Private Sub OnHelloWorldOperationCompleted(ByVal arg As Object)
            ' HelloWorldCompletedEvent is the backing delegate Visual Basic creates for the event.
            ' When no handler is attached, the reply, including any error, is dropped without
            ' notice.
            If (Not (Me.HelloWorldCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Results, error, cancellation flag and the caller's userState are handed over
                ' unchanged. Reading the result is left to the event-args class.
                RaiseEvent HelloWorldCompleted(Me, New HelloWorldCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub

        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/RegisterCFDI", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function RegisterCFDI(ByVal CFDIInfo As CLS_CFDIInfo) As Boolean
            ' The whole CLS_CFDIInfo object is serialized as the single request parameter. The
            ' reply's first element is cast to Boolean.
            Dim results() As Object = Me.Invoke("RegisterCFDI", New Object() {CFDIInfo})
            Return CType(results(0),Boolean)
        End Function

        Public Overloads Sub RegisterCFDIAsync(ByVal CFDIInfo As CLS_CFDIInfo)
            Me.RegisterCFDIAsync(CFDIInfo, Nothing)
        End Sub

        Public Overloads Sub RegisterCFDIAsync(ByVal CFDIInfo As CLS_CFDIInfo, ByVal userState As Object)
            If (Me.RegisterCFDIOperationCompleted Is Nothing) Then
                Me.RegisterCFDIOperationCompleted = AddressOf Me.OnRegisterCFDIOperationCompleted
            End If
            Me.InvokeAsync("RegisterCFDI", New Object() {CFDIInfo}, Me.RegisterCFDIOperationCompleted, userState)
        End Sub

        Private Sub OnRegisterCFDIOperationCompleted(ByVal arg As Object)
            If (Not (Me.RegisterCFDICompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent RegisterCFDICompleted(Me, New RegisterCFDICompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub

        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/PuedeTimbrar", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function PuedeTimbrar(ByVal EmisorRFC As String, ByVal Serie As String, ByVal Folio As String) As String
            ' Arguments are packed positionally, so their order must stay EmisorRFC, Serie, Folio
            ' to match the request element order.
            Dim results() As Object = Me.Invoke("PuedeTimbrar", New Object() {EmisorRFC, Serie, Folio})
            Return CType(results(0),String)
        End Function

        Public Overloads Sub PuedeTimbrarAsync(ByVal EmisorRFC As String, ByVal Serie As String, ByVal Folio As String)
            Me.PuedeTimbrarAsync(EmisorRFC, Serie, Folio, Nothing)
        End Sub

        Public Overloads Sub PuedeTimbrarAsync(ByVal EmisorRFC As String, ByVal Serie As String, ByVal Folio As String, ByVal userState As Object)
            If (Me.PuedeTimbrarOperationCompleted Is Nothing) Then
                Me.PuedeTimbrarOperationCompleted = AddressOf Me.OnPuedeTimbrarOperationCompleted
            End If
            ' Same argument order as the blocking call. userState travels with the request and
            ' comes back in the completed event to tell overlapping calls apart.
            Me.InvokeAsync("PuedeTimbrar", New Object() {EmisorRFC, Serie, Folio}, Me.PuedeTimbrarOperationCompleted, userState)
        End Sub

        Private Sub OnPuedeTimbrarOperationCompleted(ByVal arg As Object)
            If (Not (Me.PuedeTimbrarCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent PuedeTimbrarCompleted(Me, New PuedeTimbrarCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub

        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/CancelaCFDI", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function CancelaCFDI(ByVal RFC As String, ByVal UUID As String) As Boolean
            ' Both strings go in the order RFC, UUID. The Boolean reply is taken from the first
            ' result element.
            Dim results() As Object = Me.Invoke("CancelaCFDI", New Object() {RFC, UUID})
            Return CType(results(0),Boolean)
        End Function

        Public Overloads Sub CancelaCFDIAsync(ByVal RFC As String, ByVal UUID As String)
            Me.CancelaCFDIAsync(RFC, UUID, Nothing)
        End Sub

        Public Overloads Sub CancelaCFDIAsync(ByVal RFC As String, ByVal UUID As String, ByVal userState As Object)
            If (Me.CancelaCFDIOperationCompleted Is Nothing) Then
                Me.CancelaCFDIOperationCompleted = AddressOf Me.OnCancelaCFDIOperationCompleted
            End If
            Me.InvokeAsync("CancelaCFDI", New Object() {RFC, UUID}, Me.CancelaCFDIOperationCompleted, userState)
        End Sub

        Private Sub OnCancelaCFDIOperationCompleted(ByVal arg As Object)
            ' As with the other operations, a completion without a subscribed handler is
            ' discarded.
            If (Not (Me.CancelaCFDICompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent CancelaCFDICompleted(Me, New CancelaCFDICompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub

        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/GetPACByCFDI", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function GetPACByCFDI(ByVal RFC As String) As String
            ' Single string parameter. The string reply is returned as is, and a missing value
            ' casts to Nothing.
            Dim results() As Object = Me.Invoke("GetPACByCFDI", New Object() {RFC})
            Return CType(results(0),String)
        End Function

        Public Overloads Sub GetPACByCFDIAsync(ByVal RFC As String)
            Me.GetPACByCFDIAsync(RFC, Nothing)
        End Sub

        Public Overloads Sub GetPACByCFDIAsync(ByVal RFC As String, ByVal userState As Object)
            If (Me.GetPACByCFDIOperationCompleted Is Nothing) Then
                Me.GetPACByCFDIOperationCompleted = AddressOf Me.OnGetPACByCFDIOperationCompleted
            End If
            ' The cached delegate routes completion to OnGetPACByCFDIOperationCompleted, which
            ' raises GetPACByCFDICompleted.
            Me.InvokeAsync("GetPACByCFDI", New Object() {RFC}, Me.GetPACByCFDIOperationCompleted, userState)
        End Sub

        Private Sub OnGetPACByCFDIOperationCompleted(ByVal arg As Object)
            If (Not (Me.GetPACByCFDICompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent GetPACByCFDICompleted(Me, New GetPACByCFDICompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub

        ''' <summary>
        ''' Passes the userState token to the base class, which cancels the pending async call
        ''' started with that same token.
        ''' </summary>
        Public Shadows Sub CancelAsync(ByVal userState As Object)
            MyBase.CancelAsync(userState)
        End Sub

        Private Function IsLocalFileSystemWebService(ByVal url As String) As Boolean
            If ((url Is Nothing)  _
                        OrElse (url Is String.Empty)) Then
                Return false
            End If
            Dim wsUri As System.Uri = New System.Uri(url)
            If ((wsUri.Port >= 1024)  _
                        AndAlso (String.Compare(wsUri.Host, "localHost", System.StringComparison.OrdinalIgnoreCase) = 0)) Then
                Return true
            End If
            Return false
        End Function
    End Class

End Namespace
