' A SOAP client proxy for a remote service that sends six operations. Five send strings or a
' DataSet and return a Boolean, and one returns a String. Each operation can be called three ways:
' blocking through Invoke, as a Begin/End pair, or event-based through an ...Async method. The
' event-based path routes the base class's completion callback into an On...OperationCompleted
' method, which raises a private event that callers reach only through the Add/Remove methods. The
' endpoint URL comes from application settings, and a flag decides whether SetUrl may switch off
' default credentials when the URL moves away from a local service.
Option Strict Off
Option Explicit On

Imports System.ComponentModel
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.Xml.Serialization

<System.Web.Services.WebServiceBindingAttribute(Name:="ServicioEscribeXMLSoap", [Namespace]:="http://tempuri.org/WS_EscribeXML/Service1"),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.7.3062.0")>  _
Public NotInheritable Class ReportXmlClient
    Inherits System.Web.Services.Protocols.SoapHttpClientProtocol
    
    ''' <summary>
    ''' The completion delegates are created on the first event-based call of each operation and
    ''' reused after that. Each one hands the base class's completion notification to the matching
    ''' On...OperationCompleted method.
    ''' </summary>
    Private JuntaTrozosXMLOperationCompleted As System.Threading.SendOrPostCallback
    
    Private EscribeXMLOperationCompleted As System.Threading.SendOrPostCallback
    
    Private EscribeXMLTempOperationCompleted As System.Threading.SendOrPostCallback
    
    Private ExisteRPTOperationCompleted As System.Threading.SendOrPostCallback
    
    Private BorraXMLTempOperationCompleted As System.Threading.SendOrPostCallback
    
    Private GetTempOperationCompleted As System.Threading.SendOrPostCallback
    
    ''' <summary>
    ''' True once credentials count as chosen, either by SetUseDefaultCredentials or by the
    ''' constructor for a non-local URL. While it is false, SetUrl may reset UseDefaultCredentials
    ''' to false.
    ''' </summary>
    Private useDefaultCredentialsSetExplicitly As Boolean
    
    ''' <summary>
    ''' The events are private, so callers subscribe only through the Add/Remove methods. Visual
    ''' Basic backs each event with a ...CompletedEvent field, which the On...OperationCompleted
    ''' methods test for Nothing before raising.
    ''' </summary>
    Private Event JuntaTrozosXMLCompleted As JuntaTrozosXMLCompletedEventHandler
    
    Private Event EscribeXMLCompleted As EscribeXMLCompletedEventHandler
    
    Private Event EscribeXMLTempCompleted As EscribeXMLTempCompletedEventHandler
    
    Private Event ExisteRPTCompleted As ExisteRPTCompletedEventHandler
    
    Private Event BorraXMLTempCompleted As BorraXMLTempCompletedEventHandler
    
    Private Event GetTempCompleted As GetTempCompletedEventHandler
    
    '''<remarks/>
    Public Sub New()
        MyBase.New
        ' SetUrl compares against the current base Url. IsLocalFileSystemWebService reports
        ' Nothing or an empty string as non-local, so in that case the value is simply assigned.
        Me.SetUrl(My.MySettings.Default.ReportesX_WSxml_ServicioEscribeXML)
        ' A localhost URL with port 1024 or higher gets default credentials automatically.
        If (Me.IsLocalFileSystemWebService(Me.GetUrl()) = true) Then
            ' SetUseDefaultCredentials sets the flag to true, so the next line must run after it
            ' and reset the flag to false. That marks the choice as automatic; with the two lines
            ' swapped, SetUrl would never undo it.
            Me.SetUseDefaultCredentials(true)
            Me.useDefaultCredentialsSetExplicitly = false
        Else
            ' For a non-local URL the flag is true, so later SetUrl calls never change
            ' UseDefaultCredentials unless the caller does.
            Me.useDefaultCredentialsSetExplicitly = true
        End If
    End Sub
    
    Public Function GetUrl() As String
        Return MyBase.Url
    End Function
    
    Public Sub SetUrl(ByVal value As String)
        If (((Me.IsLocalFileSystemWebService(MyBase.Url) = true)  _
                    AndAlso (Me.useDefaultCredentialsSetExplicitly = false))  _
                    AndAlso (Me.IsLocalFileSystemWebService(value) = false)) Then
            MyBase.UseDefaultCredentials = false
        End If
        ' Assigned only after the check, because the check must read the previous URL.
        MyBase.Url = value
    End Sub
    
    Public Function GetUseDefaultCredentials() As Boolean
        Return MyBase.UseDefaultCredentials
    End Function
    
    Public Sub SetUseDefaultCredentials(ByVal value As Boolean)
        MyBase.UseDefaultCredentials = value
        ' Marks the value as an explicit choice so that SetUrl leaves it alone from now on.
        Me.useDefaultCredentialsSetExplicitly = true
    End Sub
    
    Public Sub AddJuntaTrozosXMLCompleted(ByVal handler As JuntaTrozosXMLCompletedEventHandler)
        ' The Add/Remove pairs are the only way to subscribe to the private completion events.
        ' Adding the same handler twice makes it run twice per completion.
        AddHandler JuntaTrozosXMLCompleted, handler
    End Sub
    
    Public Sub RemoveJuntaTrozosXMLCompleted(ByVal handler As JuntaTrozosXMLCompletedEventHandler)
        RemoveHandler JuntaTrozosXMLCompleted, handler
    End Sub
    
    Public Sub AddEscribeXMLCompleted(ByVal handler As EscribeXMLCompletedEventHandler)
        AddHandler EscribeXMLCompleted, handler
    End Sub
    
    Public Sub RemoveEscribeXMLCompleted(ByVal handler As EscribeXMLCompletedEventHandler)
        RemoveHandler EscribeXMLCompleted, handler
    End Sub
    
    Public Sub AddEscribeXMLTempCompleted(ByVal handler As EscribeXMLTempCompletedEventHandler)
        AddHandler EscribeXMLTempCompleted, handler
    End Sub
    
    Public Sub RemoveEscribeXMLTempCompleted(ByVal handler As EscribeXMLTempCompletedEventHandler)
        RemoveHandler EscribeXMLTempCompleted, handler
    End Sub
    
    Public Sub AddExisteRPTCompleted(ByVal handler As ExisteRPTCompletedEventHandler)
        AddHandler ExisteRPTCompleted, handler
    End Sub
    
    Public Sub RemoveExisteRPTCompleted(ByVal handler As ExisteRPTCompletedEventHandler)
        RemoveHandler ExisteRPTCompleted, handler
    End Sub
    
    Public Sub AddBorraXMLTempCompleted(ByVal handler As BorraXMLTempCompletedEventHandler)
        AddHandler BorraXMLTempCompleted, handler
    End Sub
    
    Public Sub RemoveBorraXMLTempCompleted(ByVal handler As BorraXMLTempCompletedEventHandler)
        RemoveHandler BorraXMLTempCompleted, handler
    End Sub
    
    Public Sub AddGetTempCompleted(ByVal handler As GetTempCompletedEventHandler)
        AddHandler GetTempCompleted, handler
    End Sub
    
    Public Sub RemoveGetTempCompleted(ByVal handler As GetTempCompletedEventHandler)
        RemoveHandler GetTempCompleted, handler
    End Sub
    
    '''<remarks/>
    <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/WS_EscribeXML/Service1/JuntaTrozosXML", RequestNamespace:="http://tempuri.org/WS_EscribeXML/Service1", ResponseNamespace:="http://tempuri.org/WS_EscribeXML/Service1", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
    Public Function JuntaTrozosXML(ByVal Nombre As String, ByVal NombreOriginal As String, ByVal NombreArchTemp As String) As Boolean
        ' Invoke serializes the arguments in this order as the wrapped SOAP parameters and blocks
        ' until the reply arrives. The return value comes back as the first element of results. A
        ' server fault is thrown here as a SoapException.
        Dim results() As Object = Me.Invoke("JuntaTrozosXML", New Object() {Nombre, NombreOriginal, NombreArchTemp})
        Return CType(results(0),Boolean)
    End Function
    
    '''<remarks/>
    Public Function BeginJuntaTrozosXML(ByVal Nombre As String, ByVal NombreOriginal As String, ByVal NombreArchTemp As String, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
        ' Starts the call without blocking. The caller must pass the returned IAsyncResult to
        ' EndJuntaTrozosXML to get the result or the exception.
        Return Me.BeginInvoke("JuntaTrozosXML", New Object() {Nombre, NombreOriginal, NombreArchTemp}, callback, asyncState)
    End Function
    
    '''<remarks/>
    Public Function EndJuntaTrozosXML(ByVal asyncResult As System.IAsyncResult) As Boolean
        ' EndInvoke waits if the call is still running and rethrows any error the call produced.
        Dim results() As Object = Me.EndInvoke(asyncResult)
        Return CType(results(0),Boolean)
    End Function
    
    '''<remarks/>
    Public Overloads Sub JuntaTrozosXMLAsync(ByVal Nombre As String, ByVal NombreOriginal As String, ByVal NombreArchTemp As String)
        ' Passes Nothing as userState, so a call started through this overload carries no token
        ' that CancelPendingCalls could target.
        Me.JuntaTrozosXMLAsync(Nombre, NombreOriginal, NombreArchTemp, Nothing)
    End Sub
    
    '''<remarks/>
    Public Overloads Sub JuntaTrozosXMLAsync(ByVal Nombre As String, ByVal NombreOriginal As String, ByVal NombreArchTemp As String, ByVal userState As Object)
        ' The delegate is created lazily and kept for every later call of this operation.
        If (Me.JuntaTrozosXMLOperationCompleted Is Nothing) Then
            Me.JuntaTrozosXMLOperationCompleted = AddressOf Me.OnJuntaTrozosXMLOperationCompleted
        End If
        ' InvokeAsync returns at once. userState is handed back in the completion arguments and
        ' identifies the call for CancelPendingCalls.
        Me.InvokeAsync("JuntaTrozosXML", New Object() {Nombre, NombreOriginal, NombreArchTemp}, Me.JuntaTrozosXMLOperationCompleted, userState)
    End Sub
    
    Private Sub OnJuntaTrozosXMLOperationCompleted(ByVal arg As Object)
        ' With no subscriber, the outcome is dropped, including any error.
        If (Not (Me.JuntaTrozosXMLCompletedEvent) Is Nothing) Then
            ' InvokeAsync always passes InvokeCompletedEventArgs to the callback, so the cast
            ' holds. The result array, error, cancel flag and user state are copied into the
            ' event's own argument type.
            Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
            ' This operation raises its event with BoolResultCompletedEventArgs, while EscribeXML,
            ' EscribeXMLTemp, ExisteRPT and BorraXMLTemp each use an argument type of their own.
            RaiseEvent JuntaTrozosXMLCompleted(Me, New BoolResultCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
        End If
    End Sub
    
    '''<remarks/>
    <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/WS_EscribeXML/Service1/EscribeXML", RequestNamespace:="http://tempuri.org/WS_EscribeXML/Service1", ResponseNamespace:="http://tempuri.org/WS_EscribeXML/Service1", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
    Public Function EscribeXML(ByVal DS As Global.System.Data.DataSet, ByVal Nombre As String) As Boolean
        ' The DataSet travels in the SOAP body through XmlSerializer, so its schema and rows are
        ' part of the request. Large DataSets make the request large.
        Dim results() As Object = Me.Invoke("EscribeXML", New Object() {DS, Nombre})
        Return CType(results(0),Boolean)
    End Function
    
    '''<remarks/>
    Public Function BeginEscribeXML(ByVal DS As Global.System.Data.DataSet, ByVal Nombre As String, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
        ' Same Begin/End contract as BeginJuntaTrozosXML: the IAsyncResult must reach
        ' EndEscribeXML.
        Return Me.BeginInvoke("EscribeXML", New Object() {DS, Nombre}, callback, asyncState)
    End Function
    
    '''<remarks/>
    Public Function EndEscribeXML(ByVal asyncResult As System.IAsyncResult) As Boolean
        Dim results() As Object = Me.EndInvoke(asyncResult)
        Return CType(results(0),Boolean)
    End Function
    
    '''<remarks/>
    Public Overloads Sub EscribeXMLAsync(ByVal DS As Global.System.Data.DataSet, ByVal Nombre As String)
        Me.EscribeXMLAsync(DS, Nombre, Nothing)
    End Sub
    
    '''<remarks/>
    Public Overloads Sub EscribeXMLAsync(ByVal DS As Global.System.Data.DataSet, ByVal Nombre As String, ByVal userState As Object)
        If (Me.EscribeXMLOperationCompleted Is Nothing) Then
            Me.EscribeXMLOperationCompleted = AddressOf Me.OnEscribeXMLOperationCompleted
        End If
        ' The DataSet is captured in the argument array when the call starts. Changes made to it
        ' before serialization finishes may or may not be sent.
        Me.InvokeAsync("EscribeXML", New Object() {DS, Nombre}, Me.EscribeXMLOperationCompleted, userState)
    End Sub
    
    Private Sub OnEscribeXMLOperationCompleted(ByVal arg As Object)
        ' Silently drops the result when no handler was added through AddEscribeXMLCompleted.
        If (Not (Me.EscribeXMLCompletedEvent) Is Nothing) Then
            Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
            RaiseEvent EscribeXMLCompleted(Me, New EscribeXMLCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
        End If
    End Sub
    
    '''<remarks/>
    <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/WS_EscribeXML/Service1/EscribeXMLTemp", RequestNamespace:="http://tempuri.org/WS_EscribeXML/Service1", ResponseNamespace:="http://tempuri.org/WS_EscribeXML/Service1", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
    Public Function EscribeXMLTemp(ByVal DS As Global.System.Data.DataSet, ByVal Nombre As String, ByVal Temp As String) As Boolean
        ' Like EscribeXML with one more string parameter, sent third, after the DataSet and
        ' Nombre.
        Dim results() As Object = Me.Invoke("EscribeXMLTemp", New Object() {DS, Nombre, Temp})
        Return CType(results(0),Boolean)
    End Function
    
    '''<remarks/>
    Public Function BeginEscribeXMLTemp(ByVal DS As Global.System.Data.DataSet, ByVal Nombre As String, ByVal Temp As String, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
        Return Me.BeginInvoke("EscribeXMLTemp", New Object() {DS, Nombre, Temp}, callback, asyncState)
    End Function
    
    '''<remarks/>
    Public Function EndEscribeXMLTemp(ByVal asyncResult As System.IAsyncResult) As Boolean
        Dim results() As Object = Me.EndInvoke(asyncResult)
        Return CType(results(0),Boolean)
    End Function
    
    '''<remarks/>
    Public Overloads Sub EscribeXMLTempAsync(ByVal DS As Global.System.Data.DataSet, ByVal Nombre As String, ByVal Temp As String)
        Me.EscribeXMLTempAsync(DS, Nombre, Temp, Nothing)
    End Sub
    
    '''<remarks/>
    Public Overloads Sub EscribeXMLTempAsync(ByVal DS As Global.System.Data.DataSet, ByVal Nombre As String, ByVal Temp As String, ByVal userState As Object)
        If (Me.EscribeXMLTempOperationCompleted Is Nothing) Then
            Me.EscribeXMLTempOperationCompleted = AddressOf Me.OnEscribeXMLTempOperationCompleted
        End If
        ' The argument order must match the synchronous method, because the SOAP message is built
        ' from the array positionally.
        Me.InvokeAsync("EscribeXMLTemp", New Object() {DS, Nombre, Temp}, Me.EscribeXMLTempOperationCompleted, userState)
    End Sub
    
    Private Sub OnEscribeXMLTempOperationCompleted(ByVal arg As Object)
        If (Not (Me.EscribeXMLTempCompletedEvent) Is Nothing) Then
            Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
            RaiseEvent EscribeXMLTempCompleted(Me, New EscribeXMLTempCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
        End If
    End Sub
    
    '''<remarks/>
    <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/WS_EscribeXML/Service1/ExisteRPT", RequestNamespace:="http://tempuri.org/WS_EscribeXML/Service1", ResponseNamespace:="http://tempuri.org/WS_EscribeXML/Service1", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
    Public Function ExisteRPT(ByVal Nombre As String) As Boolean
        ' A single string argument. The Boolean reply is unboxed from results(0), and with Option
        ' Strict Off CType performs the conversion at run time.
        Dim results() As Object = Me.Invoke("ExisteRPT", New Object() {Nombre})
        Return CType(results(0),Boolean)
    End Function
    
    '''<remarks/>
    Public Function BeginExisteRPT(ByVal Nombre As String, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
        Return Me.BeginInvoke("ExisteRPT", New Object() {Nombre}, callback, asyncState)
    End Function
    
    '''<remarks/>
    Public Function EndExisteRPT(ByVal asyncResult As System.IAsyncResult) As Boolean
        Dim results() As Object = Me.EndInvoke(asyncResult)
        Return CType(results(0),Boolean)
    End Function
    
    '''<remarks/>
    Public Overloads Sub ExisteRPTAsync(ByVal Nombre As String)
        Me.ExisteRPTAsync(Nombre, Nothing)
    End Sub
    
    '''<remarks/>
    Public Overloads Sub ExisteRPTAsync(ByVal Nombre As String, ByVal userState As Object)
        If (Me.ExisteRPTOperationCompleted Is Nothing) Then
            Me.ExisteRPTOperationCompleted = AddressOf Me.OnExisteRPTOperationCompleted
        End If
        ' Shares the pattern of the other ...Async methods: userState is echoed back in
        ' ExisteRPTCompletedEventArgs.
        Me.InvokeAsync("ExisteRPT", New Object() {Nombre}, Me.ExisteRPTOperationCompleted, userState)
    End Sub
    
    Private Sub OnExisteRPTOperationCompleted(ByVal arg As Object)
        If (Not (Me.ExisteRPTCompletedEvent) Is Nothing) Then
            Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
            RaiseEvent ExisteRPTCompleted(Me, New ExisteRPTCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
        End If
    End Sub
    
    '''<remarks/>
    <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/WS_EscribeXML/Service1/BorraXMLTemp", RequestNamespace:="http://tempuri.org/WS_EscribeXML/Service1", ResponseNamespace:="http://tempuri.org/WS_EscribeXML/Service1", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
    Public Function BorraXMLTemp(ByVal Nombre As String, ByVal Temp As String) As Boolean
        ' Two string parameters, sent in the order Nombre, Temp.
        Dim results() As Object = Me.Invoke("BorraXMLTemp", New Object() {Nombre, Temp})
        Return CType(results(0),Boolean)
    End Function
    
    '''<remarks/>
    Public Function BeginBorraXMLTemp(ByVal Nombre As String, ByVal Temp As String, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
        Return Me.BeginInvoke("BorraXMLTemp", New Object() {Nombre, Temp}, callback, asyncState)
    End Function
    
    '''<remarks/>
    Public Function EndBorraXMLTemp(ByVal asyncResult As System.IAsyncResult) As Boolean
        Dim results() As Object = Me.EndInvoke(asyncResult)
        Return CType(results(0),Boolean)
    End Function
    
    '''<remarks/>
    Public Overloads Sub BorraXMLTempAsync(ByVal Nombre As String, ByVal Temp As String)
        Me.BorraXMLTempAsync(Nombre, Temp, Nothing)
    End Sub
    
    '''<remarks/>
    Public Overloads Sub BorraXMLTempAsync(ByVal Nombre As String, ByVal Temp As String, ByVal userState As Object)
        If (Me.BorraXMLTempOperationCompleted Is Nothing) Then
            Me.BorraXMLTempOperationCompleted = AddressOf Me.OnBorraXMLTempOperationCompleted
        End If
        ' Until the completion fires, userState is the only way to cancel this call through
        ' CancelPendingCalls.
        Me.InvokeAsync("BorraXMLTemp", New Object() {Nombre, Temp}, Me.BorraXMLTempOperationCompleted, userState)
    End Sub
    
    Private Sub OnBorraXMLTempOperationCompleted(ByVal arg As Object)
        If (Not (Me.BorraXMLTempCompletedEvent) Is Nothing) Then
            Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
            RaiseEvent BorraXMLTempCompleted(Me, New BorraXMLTempCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
        End If
    End Sub
    
    '''<remarks/>
    <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/WS_EscribeXML/Service1/GetTemp", RequestNamespace:="http://tempuri.org/WS_EscribeXML/Service1", ResponseNamespace:="http://tempuri.org/WS_EscribeXML/Service1", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
    Public Function GetTemp(ByVal Nombre As String) As String
        ' The only operation that returns a String. If the reply carries no value, CType of
        ' Nothing to String yields Nothing rather than throwing.
        Dim results() As Object = Me.Invoke("GetTemp", New Object() {Nombre})
        Return CType(results(0),String)
    End Function
    
    '''<remarks/>
    Public Function BeginGetTemp(ByVal Nombre As String, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
        Return Me.BeginInvoke("GetTemp", New Object() {Nombre}, callback, asyncState)
    End Function
    
    '''<remarks/>
    Public Function EndGetTemp(ByVal asyncResult As System.IAsyncResult) As String
        Dim results() As Object = Me.EndInvoke(asyncResult)
        ' EndInvoke rethrows a failure of the asynchronous call here, not in BeginGetTemp.
        Return CType(results(0),String)
    End Function
    
    '''<remarks/>
    Public Overloads Sub GetTempAsync(ByVal Nombre As String)
        Me.GetTempAsync(Nombre, Nothing)
    End Sub
    
    '''<remarks/>
    Public Overloads Sub GetTempAsync(ByVal Nombre As String, ByVal userState As Object)
        If (Me.GetTempOperationCompleted Is Nothing) Then
            Me.GetTempOperationCompleted = AddressOf Me.OnGetTempOperationCompleted
        End If
        Me.InvokeAsync("GetTemp", New Object() {Nombre}, Me.GetTempOperationCompleted, userState)
    End Sub
    
    Private Sub OnGetTempOperationCompleted(ByVal arg As Object)
        If (Not (Me.GetTempCompletedEvent) Is Nothing) Then
            Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
            ' Uses StringResultCompletedEventArgs, matching the String return type of this
            ' operation.
            RaiseEvent GetTempCompleted(Me, New StringResultCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
        End If
    End Sub
    
    '''<remarks/>
    Public Sub CancelPendingCalls(ByVal userState As Object)
        ' Cancels the pending InvokeAsync call whose userState matches. Its completion still runs,
        ' with Cancelled set, so event handlers should check that flag before reading results.
        MyBase.CancelAsync(userState)
    End Sub
    
    ''' <summary>
    ''' Decides whether a URL points at a local service, which drives the automatic
    ''' default-credentials behaviour in the constructor and SetUrl.
    ''' </summary>
    Private Function IsLocalFileSystemWebService(ByVal url As String) As Boolean
        ' Nothing and the String.Empty instance count as non-local, so neither gets default
        ' credentials.
        If ((url Is Nothing)  _
                    OrElse (url Is String.Empty)) Then
            Return false
        End If
        ' The Uri constructor throws UriFormatException for relative or malformed strings, so a
        ' bad URL fails in the constructor or in SetUrl.
        Dim wsUri As System.Uri = New System.Uri(url)
        If ((wsUri.Port >= 1024)  _
                    AndAlso (String.Compare(wsUri.Host, "localHost", System.StringComparison.OrdinalIgnoreCase) = 0)) Then
            Return true
        End If
        Return false
    End Function
End Class
