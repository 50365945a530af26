' Client proxy for a SOAP service. Each operation has a blocking method and two Async overloads.
' The blocking method passes its arguments positionally to Invoke and casts the first result. The
' Async overloads pass the same array to InvokeAsync and later raise a typed Completed event
' through a private callback. The constructor reads the endpoint from application settings. A
' private flag records whether default credentials were chosen by the caller, so moving the Url
' away from a localhost high port can switch them off automatically.
Option Strict Off
Option Explicit On

Imports System
Imports System.ComponentModel
Imports System.Data
Imports System.Diagnostics
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.Xml.Serialization

Namespace LicenseService
    
    ''' <summary>
    ''' The binding name and namespace tie the class to the service's SOAP binding. Each method's
    ''' SoapDocumentMethod attribute supplies the action and the wrapped literal message shape that
    ''' Invoke reads. DebuggerStepThrough makes the debugger step over these members rather than
    ''' into them.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.7.3062.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.Web.Services.WebServiceBindingAttribute(Name:="ServiceSoap", [Namespace]:="http://tempuri.org/")>  _
    Public Class Service
        Inherits System.Web.Services.Protocols.SoapHttpClientProtocol
        
        ''' <summary>
        ''' Completion delegate for HelloWorldAsync. It stays Nothing until the first async call and
        ''' is then reused, so later calls do not allocate a new delegate.
        ''' </summary>
        Private HelloWorldOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' Cached completion delegate for GetSerialTableAsync, filled on its first call.
        ''' </summary>
        Private GetSerialTableOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' Cached completion delegate for UpdateVerificationDataAsync, created lazily.
        ''' </summary>
        Private UpdateVerificationDataOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' Cached completion delegate for GetClientTableForLicenseAsync.
        ''' </summary>
        Private GetClientTableForLicenseOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' Cached completion delegate for GetProjectTableForSerialAsync.
        ''' </summary>
        Private GetProjectTableForSerialOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' Cached completion delegate for GetProjectAllInfoTableAsync.
        ''' </summary>
        Private GetProjectAllInfoTableOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' Cached completion delegate for GetProjectDatabaseUsesAsync.
        ''' </summary>
        Private GetProjectDatabaseUsesOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' Cached completion delegate for DeleteProjectAsync.
        ''' </summary>
        Private DeleteProjectOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' Cached completion delegate for CreateProjectAsync.
        ''' </summary>
        Private CreateProjectOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' Cached completion delegate for RegisterCFDIAsync.
        ''' </summary>
        Private RegisterCFDIOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' Cached completion delegate for ExisteCFDIAsync.
        ''' </summary>
        Private ExisteCFDIOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' Cached completion delegate for TieneFoliosActivosAsync.
        ''' </summary>
        Private TieneFoliosActivosOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' Cached completion delegate for PuedeTibrarCFDIAsync.
        ''' </summary>
        Private PuedeTibrarCFDIOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' Cached completion delegate for RecuperaCFDIAsync.
        ''' </summary>
        Private RecuperaCFDIOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' Cached completion delegate for ObtenCategoriasDeBibliotecasAsync.
        ''' </summary>
        Private ObtenCategoriasDeBibliotecasOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' Cached completion delegate for ObtenLicenciasBibliotecasAsync.
        ''' </summary>
        Private ObtenLicenciasBibliotecasOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' Cached completion delegate for ObtenProyectosBibliotecasAsync.
        ''' </summary>
        Private ObtenProyectosBibliotecasOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' False only when the constructor enabled default credentials itself for a localhost
        ''' endpoint. Any assignment through the shadowed UseDefaultCredentials setter makes it
        ''' True, and while it is True the Url setter leaves credentials alone.
        ''' </summary>
        Private useDefaultCredentialsSetExplicitly As Boolean
        
        '''<remarks/>
        Public Sub New()
            MyBase.New
            ' The address is assigned through the shadowed Url setter. The flag still holds its
            ' default False here, so that setter's credential check depends only on the base URL
            ' as it was before this assignment.
            Me.Url = My.MySettings.Default.CHK_NETWinForms_LicenseService_Service
            ' Default credentials are turned on only for a localhost endpoint on port 1024 or
            ' higher, as decided by IsLocalFileSystemWebService.
            If (Me.IsLocalFileSystemWebService(Me.Url) = true) Then
                ' This assignment goes through the shadowed setter, which sets the flag to True.
                ' The next line must therefore follow it, so the choice is recorded as automatic
                ' rather than the caller's.
                Me.UseDefaultCredentials = true
                ' Leaving the flag False allows the Url setter to turn these credentials off later
                ' if the endpoint moves away from localhost.
                Me.useDefaultCredentialsSetExplicitly = false
            Else
                ' For any other endpoint, the credential setting counts as explicit from the
                ' start, so later Url changes never alter UseDefaultCredentials.
                Me.useDefaultCredentialsSetExplicitly = true
            End If
        End Sub
        
        ''' <summary>
        ''' Shadows hides the base property only for references typed as Service. Code holding a
        ''' SoapHttpClientProtocol reference sets the base Url directly and skips the credential
        ''' check below.
        ''' </summary>
        Public Shadows Property Url() As String
            Get
                Return MyBase.Url
            End Get
            Set
                ' Default credentials are cleared only when three things hold: the current URL is
                ' localhost on port 1024 or more, the flag is still False, and the new URL is not
                ' such a local address. Example: moving from localhost port 8080 to another host
                ' sets UseDefaultCredentials to False. Moving from localhost 8080 to localhost
                ' 9090 keeps it True.
                If (((Me.IsLocalFileSystemWebService(MyBase.Url) = true)  _
                            AndAlso (Me.useDefaultCredentialsSetExplicitly = false))  _
                            AndAlso (Me.IsLocalFileSystemWebService(value) = false)) Then
                    ' Writing MyBase rather than Me keeps the flag False, so this automatic change
                    ' is not recorded as a caller's choice.
                    MyBase.UseDefaultCredentials = false
                End If
                ' The base URL is replaced only after the check, because the check must read the
                ' old address through MyBase.Url.
                MyBase.Url = value
            End Set
        End Property
        
        ''' <summary>
        ''' Shadows so that any assignment, True or False, counts as the caller's explicit choice.
        ''' Assignments made through a base-class reference bypass this and leave the flag
        ''' unchanged.
        ''' </summary>
        Public Shadows Property UseDefaultCredentials() As Boolean
            Get
                Return MyBase.UseDefaultCredentials
            End Get
            Set
                MyBase.UseDefaultCredentials = value
                ' Outside the constructor the flag is never set back to False, so from here on the
                ' Url setter stops adjusting credentials for the rest of the object's life.
                Me.useDefaultCredentialsSetExplicitly = true
            End Set
        End Property
        
        '''<remarks/>
        Public Event HelloWorldCompleted As HelloWorldCompletedEventHandler
        
        '''<remarks/>
        Public Event GetSerialTableCompleted As GetSerialTableCompletedEventHandler
        
        '''<remarks/>
        Public Event UpdateVerificationDataCompleted As UpdateVerificationDataCompletedEventHandler
        
        '''<remarks/>
        Public Event GetClientTableForLicenseCompleted As GetClientTableForLicenseCompletedEventHandler
        
        '''<remarks/>
        Public Event GetProjectTableForSerialCompleted As GetProjectTableForSerialCompletedEventHandler
        
        '''<remarks/>
        Public Event GetProjectAllInfoTableCompleted As GetProjectAllInfoTableCompletedEventHandler
        
        '''<remarks/>
        Public Event GetProjectDatabaseUsesCompleted As GetProjectDatabaseUsesCompletedEventHandler
        
        '''<remarks/>
        Public Event DeleteProjectCompleted As DeleteProjectCompletedEventHandler
        
        '''<remarks/>
        Public Event CreateProjectCompleted As CreateProjectCompletedEventHandler
        
        '''<remarks/>
        Public Event RegisterCFDICompleted As RegisterCFDICompletedEventHandler
        
        '''<remarks/>
        Public Event ExisteCFDICompleted As ExisteCFDICompletedEventHandler
        
        '''<remarks/>
        Public Event TieneFoliosActivosCompleted As TieneFoliosActivosCompletedEventHandler
        
        '''<remarks/>
        Public Event PuedeTibrarCFDICompleted As PuedeTibrarCFDICompletedEventHandler
        
        '''<remarks/>
        Public Event RecuperaCFDICompleted As RecuperaCFDICompletedEventHandler
        
        '''<remarks/>
        Public Event ObtenCategoriasDeBibliotecasCompleted As ObtenCategoriasDeBibliotecasCompletedEventHandler
        
        '''<remarks/>
        Public Event ObtenLicenciasBibliotecasCompleted As ObtenLicenciasBibliotecasCompletedEventHandler
        
        '''<remarks/>
        Public Event ObtenProyectosBibliotecasCompleted As ObtenProyectosBibliotecasCompletedEventHandler
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/HelloWorld", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function HelloWorld() As String
            ' Invoke finds the operation's metadata by this method name and serializes the array
            ' against this method's parameters by position. The empty array New Object(-1) {}
            ' means no parameters. SOAP faults and transport errors arrive as exceptions, not as a
            ' return value.
            Dim results() As Object = Me.Invoke("HelloWorld", New Object(-1) {})
            ' The response comes back as an object array whose first element is the unwrapped
            ' return value. Casting Nothing to String yields Nothing.
            Return CType(results(0),String)
        End Function
        
        '''<remarks/>
        Public Overloads Sub HelloWorldAsync()
            ' The short overload passes Nothing as the user state, so the Completed event then
            ' carries no caller token.
            Me.HelloWorldAsync(Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub HelloWorldAsync(ByVal userState As Object)
            ' The delegate is created on first use and kept in the field; every later call shares
            ' it.
            If (Me.HelloWorldOperationCompleted Is Nothing) Then
                Me.HelloWorldOperationCompleted = AddressOf Me.OnHelloWorldOperationCompleted
            End If
            ' InvokeAsync returns immediately and finds the same SOAP metadata as the blocking
            ' method through the name "HelloWorld". The userState comes back in the event
            ' arguments and is the key that CancelAsync matches.
            Me.InvokeAsync("HelloWorld", New Object(-1) {}, Me.HelloWorldOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' Called through the cached SendOrPostCallback when the call finishes. It is posted to the
        ''' synchronization context captured at the start, such as the WinForms UI thread.
        ''' </summary>
        Private Sub OnHelloWorldOperationCompleted(ByVal arg As Object)
            ' HelloWorldCompletedEvent is the event's hidden backing field. With no handler
            ' attached, the result is dropped and nothing is raised.
            If (Not (Me.HelloWorldCompletedEvent) Is Nothing) Then
                ' The base class passes an InvokeCompletedEventArgs as the Object argument for
                ' calls started through InvokeAsync, so this cast holds.
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Results, error, cancellation flag and user state are handed to the typed
                ' arguments. An error is not thrown here; handlers see it only inside the event
                ' arguments.
                RaiseEvent HelloWorldCompleted(Me, New HelloWorldCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/GetSerialTable", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function GetSerialTable(ByVal SerialKey As String) As System.Data.DataTable
            ' New Object(0) {SerialKey} is a one-element array. Its bound must grow if the
            ' operation gains parameters, or the initializer will not compile.
            Dim results() As Object = Me.Invoke("GetSerialTable", New Object(0) {SerialKey})
            ' A Nothing response passes through the DataTable cast as Nothing, so callers should
            ' check it before reading rows.
            Return CType(results(0),System.Data.DataTable)
        End Function
        
        '''<remarks/>
        Public Overloads Sub GetSerialTableAsync(ByVal SerialKey As String)
            Me.GetSerialTableAsync(SerialKey, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub GetSerialTableAsync(ByVal SerialKey As String, ByVal userState As Object)
            If (Me.GetSerialTableOperationCompleted Is Nothing) Then
                Me.GetSerialTableOperationCompleted = AddressOf Me.OnGetSerialTableOperationCompleted
            End If
            ' Uses the same operation name and argument array as GetSerialTable. The table arrives
            ' later in GetSerialTableCompleted.
            Me.InvokeAsync("GetSerialTable", New Object(0) {SerialKey}, Me.GetSerialTableOperationCompleted, userState)
        End Sub
        
        Private Sub OnGetSerialTableOperationCompleted(ByVal arg As Object)
            If (Not (Me.GetSerialTableCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Wraps the raw result array, any error and the cancelled flag in
                ' GetSerialTableCompletedEventArgs, then raises the event.
                RaiseEvent GetSerialTableCompleted(Me, New GetSerialTableCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/UpdateVerificationData", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function UpdateVerificationData(ByVal LicenseId As Integer) As Boolean
            ' LicenseId is boxed into the single slot and sent as the only request parameter.
            Dim results() As Object = Me.Invoke("UpdateVerificationData", New Object(0) {LicenseId})
            ' Converting an Object Nothing to Boolean yields False, so an empty result reads the
            ' same as a reply of false.
            Return CType(results(0),Boolean)
        End Function
        
        '''<remarks/>
        Public Overloads Sub UpdateVerificationDataAsync(ByVal LicenseId As Integer)
            Me.UpdateVerificationDataAsync(LicenseId, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub UpdateVerificationDataAsync(ByVal LicenseId As Integer, ByVal userState As Object)
            If (Me.UpdateVerificationDataOperationCompleted Is Nothing) Then
                Me.UpdateVerificationDataOperationCompleted = AddressOf Me.OnUpdateVerificationDataOperationCompleted
            End If
            ' Reports completion through UpdateVerificationDataCompleted; the Boolean stays inside
            ' the result array until the args class reads it.
            Me.InvokeAsync("UpdateVerificationData", New Object(0) {LicenseId}, Me.UpdateVerificationDataOperationCompleted, userState)
        End Sub
        
        Private Sub OnUpdateVerificationDataOperationCompleted(ByVal arg As Object)
            ' Skips building event arguments when no handler is subscribed.
            If (Not (Me.UpdateVerificationDataCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent UpdateVerificationDataCompleted(Me, New UpdateVerificationDataCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/GetClientTableForLicense", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function GetClientTableForLicense(ByVal LicenseId As Integer) As System.Data.DataTable
            ' The licence id travels alone in a one-element array matched to the LicenseId
            ' parameter.
            Dim results() As Object = Me.Invoke("GetClientTableForLicense", New Object(0) {LicenseId})
            ' Nothing from the service stays Nothing after the DataTable cast.
            Return CType(results(0),System.Data.DataTable)
        End Function
        
        '''<remarks/>
        Public Overloads Sub GetClientTableForLicenseAsync(ByVal LicenseId As Integer)
            Me.GetClientTableForLicenseAsync(LicenseId, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub GetClientTableForLicenseAsync(ByVal LicenseId As Integer, ByVal userState As Object)
            If (Me.GetClientTableForLicenseOperationCompleted Is Nothing) Then
                Me.GetClientTableForLicenseOperationCompleted = AddressOf Me.OnGetClientTableForLicenseOperationCompleted
            End If
            ' Returns at once; the table or any error reaches GetClientTableForLicenseCompleted
            ' handlers.
            Me.InvokeAsync("GetClientTableForLicense", New Object(0) {LicenseId}, Me.GetClientTableForLicenseOperationCompleted, userState)
        End Sub
        
        Private Sub OnGetClientTableForLicenseOperationCompleted(ByVal arg As Object)
            If (Not (Me.GetClientTableForLicenseCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent GetClientTableForLicenseCompleted(Me, New GetClientTableForLicenseCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/GetProjectTableForSerial", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function GetProjectTableForSerial(ByVal SerialKey As String) As System.Data.DataTable
            ' The serial key string is sent as the sole parameter; a Nothing key is still placed
            ' in the array and left to the serializer.
            Dim results() As Object = Me.Invoke("GetProjectTableForSerial", New Object(0) {SerialKey})
            Return CType(results(0),System.Data.DataTable)
        End Function
        
        '''<remarks/>
        Public Overloads Sub GetProjectTableForSerialAsync(ByVal SerialKey As String)
            Me.GetProjectTableForSerialAsync(SerialKey, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub GetProjectTableForSerialAsync(ByVal SerialKey As String, ByVal userState As Object)
            If (Me.GetProjectTableForSerialOperationCompleted Is Nothing) Then
                Me.GetProjectTableForSerialOperationCompleted = AddressOf Me.OnGetProjectTableForSerialOperationCompleted
            End If
            ' The user state given here is the token a caller later passes to CancelAsync to stop
            ' this request.
            Me.InvokeAsync("GetProjectTableForSerial", New Object(0) {SerialKey}, Me.GetProjectTableForSerialOperationCompleted, userState)
        End Sub
        
        Private Sub OnGetProjectTableForSerialOperationCompleted(ByVal arg As Object)
            If (Not (Me.GetProjectTableForSerialCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent GetProjectTableForSerialCompleted(Me, New GetProjectTableForSerialCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/GetProjectAllInfoTable", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function GetProjectAllInfoTable(ByVal ProjectId As Integer) As System.Data.DataTable
            ' The project id is boxed into a one-element array for the single ProjectId parameter.
            Dim results() As Object = Me.Invoke("GetProjectAllInfoTable", New Object(0) {ProjectId})
            Return CType(results(0),System.Data.DataTable)
        End Function
        
        '''<remarks/>
        Public Overloads Sub GetProjectAllInfoTableAsync(ByVal ProjectId As Integer)
            Me.GetProjectAllInfoTableAsync(ProjectId, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub GetProjectAllInfoTableAsync(ByVal ProjectId As Integer, ByVal userState As Object)
            If (Me.GetProjectAllInfoTableOperationCompleted Is Nothing) Then
                Me.GetProjectAllInfoTableOperationCompleted = AddressOf Me.OnGetProjectAllInfoTableOperationCompleted
            End If
            ' The result table is delivered only through GetProjectAllInfoTableCompleted, never
            ' returned from this Sub.
            Me.InvokeAsync("GetProjectAllInfoTable", New Object(0) {ProjectId}, Me.GetProjectAllInfoTableOperationCompleted, userState)
        End Sub
        
        Private Sub OnGetProjectAllInfoTableOperationCompleted(ByVal arg As Object)
            If (Not (Me.GetProjectAllInfoTableCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent GetProjectAllInfoTableCompleted(Me, New GetProjectAllInfoTableCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/GetProjectDatabaseUses", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function GetProjectDatabaseUses(ByVal ProjectId As Integer) As Integer
            Dim results() As Object = Me.Invoke("GetProjectDatabaseUses", New Object(0) {ProjectId})
            ' Object-to-Integer conversion turns a Nothing result into 0, so 0 may mean either a
            ' count of zero or no value.
            Return CType(results(0),Integer)
        End Function
        
        '''<remarks/>
        Public Overloads Sub GetProjectDatabaseUsesAsync(ByVal ProjectId As Integer)
            Me.GetProjectDatabaseUsesAsync(ProjectId, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub GetProjectDatabaseUsesAsync(ByVal ProjectId As Integer, ByVal userState As Object)
            If (Me.GetProjectDatabaseUsesOperationCompleted Is Nothing) Then
                Me.GetProjectDatabaseUsesOperationCompleted = AddressOf Me.OnGetProjectDatabaseUsesOperationCompleted
            End If
            ' Completion for this call flows through OnGetProjectDatabaseUsesOperationCompleted
            ' into GetProjectDatabaseUsesCompleted.
            Me.InvokeAsync("GetProjectDatabaseUses", New Object(0) {ProjectId}, Me.GetProjectDatabaseUsesOperationCompleted, userState)
        End Sub
        
        Private Sub OnGetProjectDatabaseUsesOperationCompleted(ByVal arg As Object)
            If (Not (Me.GetProjectDatabaseUsesCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent GetProjectDatabaseUsesCompleted(Me, New GetProjectDatabaseUsesCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/DeleteProject", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function DeleteProject(ByVal ProjectId As Integer) As Boolean
            ' ProjectId is the only argument; the service's answer comes back as the first result
            ' element.
            Dim results() As Object = Me.Invoke("DeleteProject", New Object(0) {ProjectId})
            ' A Nothing result converts to False, indistinguishable here from a refused deletion.
            Return CType(results(0),Boolean)
        End Function
        
        '''<remarks/>
        Public Overloads Sub DeleteProjectAsync(ByVal ProjectId As Integer)
            Me.DeleteProjectAsync(ProjectId, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub DeleteProjectAsync(ByVal ProjectId As Integer, ByVal userState As Object)
            If (Me.DeleteProjectOperationCompleted Is Nothing) Then
                Me.DeleteProjectOperationCompleted = AddressOf Me.OnDeleteProjectOperationCompleted
            End If
            ' Handlers of DeleteProjectCompleted receive the outcome together with the user state
            ' supplied here.
            Me.InvokeAsync("DeleteProject", New Object(0) {ProjectId}, Me.DeleteProjectOperationCompleted, userState)
        End Sub
        
        Private Sub OnDeleteProjectOperationCompleted(ByVal arg As Object)
            If (Not (Me.DeleteProjectCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent DeleteProjectCompleted(Me, New DeleteProjectCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/CreateProject", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function CreateProject(ByVal SerialKey As String, ByVal ProjectName As String, ByVal ProjectCode As String, ByVal Server As String, ByVal UserName As String, ByVal Password As String, ByVal EbookDatabase As String, ByVal PasswordDatabase As String, ByVal EstuderDatabase As String) As Integer
            ' The nine values sit in signature order, and Invoke maps them by position. Reordering
            ' either the parameters or this array alone would send values under the wrong element
            ' names. The passwords are sent as given in the request body.
            Dim results() As Object = Me.Invoke("CreateProject", New Object() {SerialKey, ProjectName, ProjectCode, Server, UserName, Password, EbookDatabase, PasswordDatabase, EstuderDatabase})
            ' The Integer cast turns a Nothing result into 0.
            Return CType(results(0),Integer)
        End Function
        
        '''<remarks/>
        Public Overloads Sub CreateProjectAsync(ByVal SerialKey As String, ByVal ProjectName As String, ByVal ProjectCode As String, ByVal Server As String, ByVal UserName As String, ByVal Password As String, ByVal EbookDatabase As String, ByVal PasswordDatabase As String, ByVal EstuderDatabase As String)
            Me.CreateProjectAsync(SerialKey, ProjectName, ProjectCode, Server, UserName, Password, EbookDatabase, PasswordDatabase, EstuderDatabase, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub CreateProjectAsync(ByVal SerialKey As String, ByVal ProjectName As String, ByVal ProjectCode As String, ByVal Server As String, ByVal UserName As String, ByVal Password As String, ByVal EbookDatabase As String, ByVal PasswordDatabase As String, ByVal EstuderDatabase As String, ByVal userState As Object)
            If (Me.CreateProjectOperationCompleted Is Nothing) Then
                Me.CreateProjectOperationCompleted = AddressOf Me.OnCreateProjectOperationCompleted
            End If
            ' Must list the nine values in the same order as the blocking call's array, since the
            ' same metadata is used for both.
            Me.InvokeAsync("CreateProject", New Object() {SerialKey, ProjectName, ProjectCode, Server, UserName, Password, EbookDatabase, PasswordDatabase, EstuderDatabase}, Me.CreateProjectOperationCompleted, userState)
        End Sub
        
        Private Sub OnCreateProjectOperationCompleted(ByVal arg As Object)
            If (Not (Me.CreateProjectCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent CreateProjectCompleted(Me, New CreateProjectCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/RegisterCFDI", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function RegisterCFDI(ByVal CFDIInfo As CLS_CFDIInfo) As Boolean
            ' The CLS_CFDIInfo argument is serialized by the XML serializer as the single request
            ' parameter.
            Dim results() As Object = Me.Invoke("RegisterCFDI", New Object(0) {CFDIInfo})
            Return CType(results(0),Boolean)
        End Function
        
        '''<remarks/>
        Public Overloads Sub RegisterCFDIAsync(ByVal CFDIInfo As CLS_CFDIInfo)
            Me.RegisterCFDIAsync(CFDIInfo, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub RegisterCFDIAsync(ByVal CFDIInfo As CLS_CFDIInfo, ByVal userState As Object)
            If (Me.RegisterCFDIOperationCompleted Is Nothing) Then
                Me.RegisterCFDIOperationCompleted = AddressOf Me.OnRegisterCFDIOperationCompleted
            End If
            ' The object passed here is serialized when the request is built, and the result
            ' arrives in RegisterCFDICompleted.
            Me.InvokeAsync("RegisterCFDI", New Object(0) {CFDIInfo}, Me.RegisterCFDIOperationCompleted, userState)
        End Sub
        
        Private Sub OnRegisterCFDIOperationCompleted(ByVal arg As Object)
            If (Not (Me.RegisterCFDICompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent RegisterCFDICompleted(Me, New RegisterCFDICompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/ExisteCFDI", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function ExisteCFDI(ByVal EmisorRfc As String, ByVal Serie As String, ByVal Folio As Long) As Boolean
            ' New Object() {...} takes its size from the initializer, giving three elements; Folio
            ' is boxed as a Long.
            Dim results() As Object = Me.Invoke("ExisteCFDI", New Object() {EmisorRfc, Serie, Folio})
            ' A Nothing result becomes False through the Boolean conversion.
            Return CType(results(0),Boolean)
        End Function
        
        '''<remarks/>
        Public Overloads Sub ExisteCFDIAsync(ByVal EmisorRfc As String, ByVal Serie As String, ByVal Folio As Long)
            Me.ExisteCFDIAsync(EmisorRfc, Serie, Folio, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub ExisteCFDIAsync(ByVal EmisorRfc As String, ByVal Serie As String, ByVal Folio As Long, ByVal userState As Object)
            If (Me.ExisteCFDIOperationCompleted Is Nothing) Then
                Me.ExisteCFDIOperationCompleted = AddressOf Me.OnExisteCFDIOperationCompleted
            End If
            Me.InvokeAsync("ExisteCFDI", New Object() {EmisorRfc, Serie, Folio}, Me.ExisteCFDIOperationCompleted, userState)
        End Sub
        
        Private Sub OnExisteCFDIOperationCompleted(ByVal arg As Object)
            If (Not (Me.ExisteCFDICompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent ExisteCFDICompleted(Me, New ExisteCFDICompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/TieneFoliosActivos", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function TieneFoliosActivos(ByVal EmisorRfc As String, ByVal Serie As String, ByVal Folio As Long) As Boolean
            ' Same three-part key (EmisorRfc, Serie, Folio) and order as ExisteCFDI, sent to a
            ' different operation name.
            Dim results() As Object = Me.Invoke("TieneFoliosActivos", New Object() {EmisorRfc, Serie, Folio})
            Return CType(results(0),Boolean)
        End Function
        
        '''<remarks/>
        Public Overloads Sub TieneFoliosActivosAsync(ByVal EmisorRfc As String, ByVal Serie As String, ByVal Folio As Long)
            Me.TieneFoliosActivosAsync(EmisorRfc, Serie, Folio, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub TieneFoliosActivosAsync(ByVal EmisorRfc As String, ByVal Serie As String, ByVal Folio As Long, ByVal userState As Object)
            If (Me.TieneFoliosActivosOperationCompleted Is Nothing) Then
                Me.TieneFoliosActivosOperationCompleted = AddressOf Me.OnTieneFoliosActivosOperationCompleted
            End If
            ' The Boolean answer is delivered through TieneFoliosActivosCompleted.
            Me.InvokeAsync("TieneFoliosActivos", New Object() {EmisorRfc, Serie, Folio}, Me.TieneFoliosActivosOperationCompleted, userState)
        End Sub
        
        Private Sub OnTieneFoliosActivosOperationCompleted(ByVal arg As Object)
            If (Not (Me.TieneFoliosActivosCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent TieneFoliosActivosCompleted(Me, New TieneFoliosActivosCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/PuedeTibrarCFDI", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function PuedeTibrarCFDI(ByVal EmisorRfc As String, ByVal Serie As String, ByVal Folio As Long) As String
            ' Sends the three-part key and returns the first result as a String, which is Nothing
            ' when the service returns nothing.
            Dim results() As Object = Me.Invoke("PuedeTibrarCFDI", New Object() {EmisorRfc, Serie, Folio})
            Return CType(results(0),String)
        End Function
        
        '''<remarks/>
        Public Overloads Sub PuedeTibrarCFDIAsync(ByVal EmisorRfc As String, ByVal Serie As String, ByVal Folio As Long)
            Me.PuedeTibrarCFDIAsync(EmisorRfc, Serie, Folio, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub PuedeTibrarCFDIAsync(ByVal EmisorRfc As String, ByVal Serie As String, ByVal Folio As Long, ByVal userState As Object)
            If (Me.PuedeTibrarCFDIOperationCompleted Is Nothing) Then
                Me.PuedeTibrarCFDIOperationCompleted = AddressOf Me.OnPuedeTibrarCFDIOperationCompleted
            End If
            ' Results surface in PuedeTibrarCFDICompleted; the string is not returned from this
            ' Sub.
            Me.InvokeAsync("PuedeTibrarCFDI", New Object() {EmisorRfc, Serie, Folio}, Me.PuedeTibrarCFDIOperationCompleted, userState)
        End Sub
        
        Private Sub OnPuedeTibrarCFDIOperationCompleted(ByVal arg As Object)
            If (Not (Me.PuedeTibrarCFDICompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent PuedeTibrarCFDICompleted(Me, New PuedeTibrarCFDICompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/RecuperaCFDI", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function RecuperaCFDI(ByVal EmisorRfc As String, ByVal Serie As String, ByVal Folio As Long) As String
            ' Same key and order as the other CFDI lookups; the reply is cast to String.
            Dim results() As Object = Me.Invoke("RecuperaCFDI", New Object() {EmisorRfc, Serie, Folio})
            Return CType(results(0),String)
        End Function
        
        '''<remarks/>
        Public Overloads Sub RecuperaCFDIAsync(ByVal EmisorRfc As String, ByVal Serie As String, ByVal Folio As Long)
            Me.RecuperaCFDIAsync(EmisorRfc, Serie, Folio, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub RecuperaCFDIAsync(ByVal EmisorRfc As String, ByVal Serie As String, ByVal Folio As Long, ByVal userState As Object)
            If (Me.RecuperaCFDIOperationCompleted Is Nothing) Then
                Me.RecuperaCFDIOperationCompleted = AddressOf Me.OnRecuperaCFDIOperationCompleted
            End If
            ' The string reply arrives through RecuperaCFDICompleted along with this call's user
            ' state.
            Me.InvokeAsync("RecuperaCFDI", New Object() {EmisorRfc, Serie, Folio}, Me.RecuperaCFDIOperationCompleted, userState)
        End Sub
        
        Private Sub OnRecuperaCFDIOperationCompleted(ByVal arg As Object)
            If (Not (Me.RecuperaCFDICompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent RecuperaCFDICompleted(Me, New RecuperaCFDICompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/ObtenCategoriasDeBibliotecas", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function ObtenCategoriasDeBibliotecas() As CLS_LibraryInfo()
            ' Takes no parameters. The XML serializer builds the CLS_LibraryInfo array, and a
            ' Nothing reply stays Nothing after the cast.
            Dim results() As Object = Me.Invoke("ObtenCategoriasDeBibliotecas", New Object(-1) {})
            Return CType(results(0),CLS_LibraryInfo())
        End Function
        
        '''<remarks/>
        Public Overloads Sub ObtenCategoriasDeBibliotecasAsync()
            Me.ObtenCategoriasDeBibliotecasAsync(Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub ObtenCategoriasDeBibliotecasAsync(ByVal userState As Object)
            If (Me.ObtenCategoriasDeBibliotecasOperationCompleted Is Nothing) Then
                Me.ObtenCategoriasDeBibliotecasOperationCompleted = AddressOf Me.OnObtenCategoriasDeBibliotecasOperationCompleted
            End If
            ' The empty argument array matches the parameterless blocking call.
            Me.InvokeAsync("ObtenCategoriasDeBibliotecas", New Object(-1) {}, Me.ObtenCategoriasDeBibliotecasOperationCompleted, userState)
        End Sub
        
        Private Sub OnObtenCategoriasDeBibliotecasOperationCompleted(ByVal arg As Object)
            If (Not (Me.ObtenCategoriasDeBibliotecasCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent ObtenCategoriasDeBibliotecasCompleted(Me, New ObtenCategoriasDeBibliotecasCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/ObtenLicenciasBibliotecas", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function ObtenLicenciasBibliotecas(ByVal CategoryId As Integer, ByVal LicenseId As Integer) As CLS_LibraryInfo()
            ' CategoryId and LicenseId go in that order, matching the signature by position.
            Dim results() As Object = Me.Invoke("ObtenLicenciasBibliotecas", New Object() {CategoryId, LicenseId})
            Return CType(results(0),CLS_LibraryInfo())
        End Function
        
        '''<remarks/>
        Public Overloads Sub ObtenLicenciasBibliotecasAsync(ByVal CategoryId As Integer, ByVal LicenseId As Integer)
            Me.ObtenLicenciasBibliotecasAsync(CategoryId, LicenseId, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub ObtenLicenciasBibliotecasAsync(ByVal CategoryId As Integer, ByVal LicenseId As Integer, ByVal userState As Object)
            If (Me.ObtenLicenciasBibliotecasOperationCompleted Is Nothing) Then
                Me.ObtenLicenciasBibliotecasOperationCompleted = AddressOf Me.OnObtenLicenciasBibliotecasOperationCompleted
            End If
            ' The array order must match ObtenLicenciasBibliotecas, since both share the same
            ' operation metadata.
            Me.InvokeAsync("ObtenLicenciasBibliotecas", New Object() {CategoryId, LicenseId}, Me.ObtenLicenciasBibliotecasOperationCompleted, userState)
        End Sub
        
        Private Sub OnObtenLicenciasBibliotecasOperationCompleted(ByVal arg As Object)
            If (Not (Me.ObtenLicenciasBibliotecasCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent ObtenLicenciasBibliotecasCompleted(Me, New ObtenLicenciasBibliotecasCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/ObtenProyectosBibliotecas", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function ObtenProyectosBibliotecas(ByVal CategoryId As Integer, ByVal LicenseId As Integer) As CLS_ProjectInfo()
            ' Same two-parameter order as ObtenLicenciasBibliotecas, but the reply is cast to a
            ' CLS_ProjectInfo array.
            Dim results() As Object = Me.Invoke("ObtenProyectosBibliotecas", New Object() {CategoryId, LicenseId})
            Return CType(results(0),CLS_ProjectInfo())
        End Function
        
        '''<remarks/>
        Public Overloads Sub ObtenProyectosBibliotecasAsync(ByVal CategoryId As Integer, ByVal LicenseId As Integer)
            Me.ObtenProyectosBibliotecasAsync(CategoryId, LicenseId, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub ObtenProyectosBibliotecasAsync(ByVal CategoryId As Integer, ByVal LicenseId As Integer, ByVal userState As Object)
            If (Me.ObtenProyectosBibliotecasOperationCompleted Is Nothing) Then
                Me.ObtenProyectosBibliotecasOperationCompleted = AddressOf Me.OnObtenProyectosBibliotecasOperationCompleted
            End If
            ' The project array arrives only through ObtenProyectosBibliotecasCompleted.
            Me.InvokeAsync("ObtenProyectosBibliotecas", New Object() {CategoryId, LicenseId}, Me.ObtenProyectosBibliotecasOperationCompleted, userState)
        End Sub
        
        Private Sub OnObtenProyectosBibliotecasOperationCompleted(ByVal arg As Object)
            If (Not (Me.ObtenProyectosBibliotecasCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent ObtenProyectosBibliotecasCompleted(Me, New ObtenProyectosBibliotecasCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        Public Shadows Sub CancelAsync(ByVal userState As Object)
            ' Forwards to the base class, which cancels the pending asynchronous call registered
            ' under this userState.
            MyBase.CancelAsync(userState)
        End Sub
        
        Private Function IsLocalFileSystemWebService(ByVal url As String) As Boolean
            ' Nothing and String.Empty return False before any parsing.
            If ((url Is Nothing)  _
                        OrElse (url Is String.Empty)) Then
                Return false
            End If
            ' A relative or malformed address makes the Uri constructor throw UriFormatException,
            ' which propagates out of the Url setter or the constructor.
            Dim wsUri As System.Uri = New System.Uri(url)
            ' Both conditions must hold; AndAlso stops at the port test, so a port below 1024
            ' fails whatever the host.
            If ((wsUri.Port >= 1024)  _
                        AndAlso (String.Compare(wsUri.Host, "localHost", System.StringComparison.OrdinalIgnoreCase) = 0)) Then
                Return true
            End If
            Return false
        End Function
    End Class
    
End Namespace
