' Gives the program a SOAP client for one web service. Each remote operation has three parts: a
' blocking method that sends its arguments through Invoke and casts the first result, two async
' overloads that start InvokeAsync, and a private callback that turns the completion into a public
' event. Every operation's attributes attach the AuthHeaderValue property as a SOAP header, so the
' header object set on an instance goes with each later call on it. The constructor reads the
' endpoint from application settings. When that endpoint is a localhost port of 1024 or above, it
' turns on default credentials. The Url and UseDefaultCredentials overrides share one flag, so
' moving away from such an endpoint drops those credentials unless a caller chose them.
Imports System
Imports System.ComponentModel
Imports System.Diagnostics
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.Xml.Serialization


Namespace DbMinetraWS
    
    ''' <summary>
    ''' The binding attribute names the SOAP binding whose operations the methods below call, and
    ''' DebuggerStepThrough makes the debugger step over these members rather than into them.
    ''' Inheriting SoapHttpClientProtocol supplies Invoke, InvokeAsync, CancelAsync, Url and
    ''' UseDefaultCredentials, which every member here builds on.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.3761.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.Web.Services.WebServiceBindingAttribute(Name:="ServiceSoap", [Namespace]:="http://tempuri.org/")>  _
    Public Class Service
        Inherits System.Web.Services.Protocols.SoapHttpClientProtocol
        
        ''' <summary>
        ''' Backing store for AuthHeaderValue. The SoapHeader attribute on each operation names that
        ''' property, so the protocol reads it at call time. Whatever object is stored here when a
        ''' call starts is what that call sends as its header.
        ''' </summary>
        Private AuthHeaderValueField As AuthHeader
        
        ''' <summary>
        ''' Completion callbacks, one per operation. Each stays Nothing until the first async call
        ''' of its operation, then holds a delegate to the matching private On...OperationCompleted
        ''' method. Later calls reuse it instead of allocating a new delegate.
        ''' </summary>
        Private HelloWorldOperationCompleted As System.Threading.SendOrPostCallback
        
        Private SaveLicenceOperationCompleted As System.Threading.SendOrPostCallback
        
        Private SaveDbMinetraConnectionOperationCompleted As System.Threading.SendOrPostCallback
        
        Private GetDbMinetraConnectionOperationCompleted As System.Threading.SendOrPostCallback
        
        Private SaveRootUserOperationCompleted As System.Threading.SendOrPostCallback
        
        Private GetRootUserOperationCompleted As System.Threading.SendOrPostCallback
        
        Private SaveProjectOperationCompleted As System.Threading.SendOrPostCallback
        
        Private GetProjectOperationCompleted As System.Threading.SendOrPostCallback
        
        Private GetProjectsOperationCompleted As System.Threading.SendOrPostCallback
        
        Private SaveProductOperationCompleted As System.Threading.SendOrPostCallback
        
        Private GetProductOperationCompleted As System.Threading.SendOrPostCallback
        
        Private GetProductsOperationCompleted As System.Threading.SendOrPostCallback
        
        Private DeleteProductOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' Records whether a caller chose the credential mode. It is False only while the
        ''' constructor's automatic choice for a local endpoint is in force. The Url setter reads it
        ''' to decide whether it may undo that choice.
        ''' </summary>
        Private useDefaultCredentialsSetExplicitly As Boolean
        
        '''<remarks/>
        Public Sub New()
            MyBase.New
            ' Assignment goes through the shadowing Url property below, not straight to the base.
            ' At this point the base URL has not been set by this constructor, so the setter's
            ' credential reset does not apply to it.
            Me.Url = Global.LORVAVEX.MINETRA.CoreFoundation.My.MySettings.Default.PrivoRia_v5_1_0_35_DbMinetraWS_Service
            ' Example: an endpoint on localhost at port 8080 is treated as local, so default
            ' credentials are switched on. The same host on the default HTTP port 80 is not, and
            ' takes the Else branch.
            If (Me.IsLocalFileSystemWebService(Me.Url) = true) Then
                ' This goes through the shadowing UseDefaultCredentials setter, which also sets
                ' the explicit flag to True. The next line must therefore come after it to mark
                ' the choice as automatic.
                Me.UseDefaultCredentials = true
                Me.useDefaultCredentialsSetExplicitly = false
            Else
                ' A non-local endpoint leaves the base default credential setting as it is.
                ' Marking it explicit stops any later Url change from altering it.
                Me.useDefaultCredentialsSetExplicitly = true
            End If
        End Sub
        
        ''' <summary>
        ''' Must be set before a call starts if the service expects the header, because each
        ''' operation method reads it through the SoapHeader attribute at send time.
        ''' </summary>
        Public Property AuthHeaderValue() As AuthHeader
            Get
                Return Me.AuthHeaderValueField
            End Get
            Set
                Me.AuthHeaderValueField = value
            End Set
        End Property
        
        ''' <summary>
        ''' Shadows the base Url so that changing endpoints can also undo the constructor's
        ''' automatic credential choice. Code holding this object as its base type reaches
        ''' MyBase.Url directly and skips that logic.
        ''' </summary>
        Public Shadows Property Url() As String
            Get
                Return MyBase.Url
            End Get
            Set
                ' All three conditions must hold: the current URL is local, the credential mode
                ' was set automatically, and the new URL is not local. Example: moving from
                ' localhost:8080 to a remote host with the flag False turns default credentials
                ' off. Moving between two local URLs, or after a caller set the mode explicitly,
                ' leaves it unchanged.
                If (((Me.IsLocalFileSystemWebService(MyBase.Url) = true)  _
                            AndAlso (Me.useDefaultCredentialsSetExplicitly = false))  _
                            AndAlso (Me.IsLocalFileSystemWebService(value) = false)) Then
                    ' Writes the base property directly, so the explicit flag stays False. A later
                    ' move back to a local URL therefore does not turn credentials on again,
                    ' because only the constructor does that.
                    MyBase.UseDefaultCredentials = false
                End If
                ' Assigned after the check, because the check needs the old URL still in
                ' MyBase.Url.
                MyBase.Url = value
            End Set
        End Property
        
        ''' <summary>
        ''' Shadows the base property so that any assignment made through this class counts as a
        ''' caller's choice. That stops the Url setter from overriding it.
        ''' </summary>
        Public Shadows Property UseDefaultCredentials() As Boolean
            Get
                Return MyBase.UseDefaultCredentials
            End Get
            Set
                MyBase.UseDefaultCredentials = value
                ' Set on every assignment, including the constructor's own. That is why the
                ' constructor resets the flag to False right after using this setter.
                Me.useDefaultCredentialsSetExplicitly = true
            End Set
        End Property
        
        '''<remarks/>
        Public Event HelloWorldCompleted As HelloWorldCompletedEventHandler
        
        '''<remarks/>
        Public Event SaveLicenceCompleted As SaveLicenceCompletedEventHandler
        
        '''<remarks/>
        Public Event SaveDbMinetraConnectionCompleted As SaveDbMinetraConnectionCompletedEventHandler
        
        '''<remarks/>
        Public Event GetDbMinetraConnectionCompleted As GetDbMinetraConnectionCompletedEventHandler
        
        '''<remarks/>
        Public Event SaveRootUserCompleted As SaveRootUserCompletedEventHandler
        
        '''<remarks/>
        Public Event GetRootUserCompleted As GetRootUserCompletedEventHandler
        
        '''<remarks/>
        Public Event SaveProjectCompleted As SaveProjectCompletedEventHandler
        
        '''<remarks/>
        Public Event GetProjectCompleted As GetProjectCompletedEventHandler
        
        '''<remarks/>
        Public Event GetProjectsCompleted As GetProjectsCompletedEventHandler
        
        '''<remarks/>
        Public Event SaveProductCompleted As SaveProductCompletedEventHandler
        
        '''<remarks/>
        Public Event GetProductCompleted As GetProductCompletedEventHandler
        
        '''<remarks/>
        Public Event GetProductsCompleted As GetProductsCompletedEventHandler
        
        '''<remarks/>
        Public Event DeleteProductCompleted As DeleteProductCompletedEventHandler
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapHeaderAttribute("AuthHeaderValue"),  _
         System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/HelloWorld", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function HelloWorld() As String
            ' New Object(-1) {} is an array with upper bound -1, so it has zero elements, matching
            ' an operation that takes no parameters. The string must match this method's name,
            ' because Invoke looks up the method's SOAP attributes by it.
            Dim results() As Object = Me.Invoke("HelloWorld", New Object(-1) {})
            ' Invoke returns the response values in order, and the operation's return value is
            ' element 0. A SOAP fault surfaces as an exception from Invoke rather than as a value
            ' here.
            Return CType(results(0),String)
        End Function
        
        '''<remarks/>
        Public Overloads Sub HelloWorldAsync()
            ' Passes Nothing as the state, so this call cannot be told apart from others in
            ' CancelAsync or in the completion event.
            Me.HelloWorldAsync(Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub HelloWorldAsync(ByVal userState As Object)
            ' Creates the callback delegate once and then reuses the cached field on every later
            ' call.
            If (Me.HelloWorldOperationCompleted Is Nothing) Then
                Me.HelloWorldOperationCompleted = AddressOf Me.OnHelloWorldOperationCompleted
            End If
            ' InvokeAsync returns at once. When the call finishes, it calls the cached callback on
            ' the synchronization context that was current when the call started, for example the
            ' UI thread of a forms application. userState is the token CancelAsync later matches,
            ' so calls running at the same time need distinct tokens.
            Me.InvokeAsync("HelloWorld", New Object(-1) {}, Me.HelloWorldOperationCompleted, userState)
        End Sub
        
        Private Sub OnHelloWorldOperationCompleted(ByVal arg As Object)
            ' HelloWorldCompletedEvent is the hidden field Visual Basic creates for the event. It
            ' is Nothing when no handler is attached, in which case the result and any error are
            ' dropped without notice.
            If (Not (Me.HelloWorldCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' The result array, error, cancel flag and state are handed on unchanged. Handlers
                ' should check Error and Cancelled before reading any result from the new args
                ' object.
                RaiseEvent HelloWorldCompleted(Me, New HelloWorldCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapHeaderAttribute("AuthHeaderValue"),  _
         System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/SaveLicence", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function SaveLicence(ByVal LicenseInfo As CLS_LicenseInfo) As Integer
            ' New Object(0) {LicenseInfo} has upper bound 0, so it holds one element. Parameters
            ' are sent by position, so the array order must follow the method's parameter list.
            Dim results() As Object = Me.Invoke("SaveLicence", New Object(0) {LicenseInfo})
            ' The Integer comes back as element 0 of the response values.
            Return CType(results(0),Integer)
        End Function
        
        '''<remarks/>
        Public Overloads Sub SaveLicenceAsync(ByVal LicenseInfo As CLS_LicenseInfo)
            Me.SaveLicenceAsync(LicenseInfo, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub SaveLicenceAsync(ByVal LicenseInfo As CLS_LicenseInfo, ByVal userState As Object)
            ' Same lazy, cached callback as the other operations. The delegate field and the
            ' private handler are tied to this operation only.
            If (Me.SaveLicenceOperationCompleted Is Nothing) Then
                Me.SaveLicenceOperationCompleted = AddressOf Me.OnSaveLicenceOperationCompleted
            End If
            Me.InvokeAsync("SaveLicence", New Object(0) {LicenseInfo}, Me.SaveLicenceOperationCompleted, userState)
        End Sub
        
        Private Sub OnSaveLicenceOperationCompleted(ByVal arg As Object)
            ' Without any SaveLicenceCompleted handler, the async result is discarded.
            If (Not (Me.SaveLicenceCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent SaveLicenceCompleted(Me, New SaveLicenceCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapHeaderAttribute("AuthHeaderValue"),  _
         System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/SaveDbMinetraConnection", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function SaveDbMinetraConnection(ByVal License As String, ByVal LicenseId As Integer, ByVal ConnectionInfo As CLS_SQLConnectionInfo) As Integer
            ' The three arguments go into the array in declared order: License, LicenseId,
            ' ConnectionInfo. Reordering them here would send values under the wrong parameter
            ' names.
            Dim results() As Object = Me.Invoke("SaveDbMinetraConnection", New Object() {License, LicenseId, ConnectionInfo})
            Return CType(results(0),Integer)
        End Function
        
        '''<remarks/>
        Public Overloads Sub SaveDbMinetraConnectionAsync(ByVal License As String, ByVal LicenseId As Integer, ByVal ConnectionInfo As CLS_SQLConnectionInfo)
            Me.SaveDbMinetraConnectionAsync(License, LicenseId, ConnectionInfo, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub SaveDbMinetraConnectionAsync(ByVal License As String, ByVal LicenseId As Integer, ByVal ConnectionInfo As CLS_SQLConnectionInfo, ByVal userState As Object)
            If (Me.SaveDbMinetraConnectionOperationCompleted Is Nothing) Then
                Me.SaveDbMinetraConnectionOperationCompleted = AddressOf Me.OnSaveDbMinetraConnectionOperationCompleted
            End If
            ' Async form of the same call, with the same argument order as the blocking method.
            ' The userState travels with the call and returns in the completion event.
            Me.InvokeAsync("SaveDbMinetraConnection", New Object() {License, LicenseId, ConnectionInfo}, Me.SaveDbMinetraConnectionOperationCompleted, userState)
        End Sub
        
        Private Sub OnSaveDbMinetraConnectionOperationCompleted(ByVal arg As Object)
            If (Not (Me.SaveDbMinetraConnectionCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent SaveDbMinetraConnectionCompleted(Me, New SaveDbMinetraConnectionCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapHeaderAttribute("AuthHeaderValue"),  _
         System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/GetDbMinetraConnection", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function GetDbMinetraConnection(ByVal License As String) As CLS_SQLConnectionInfo
            ' The License string is the only argument, and it is wrapped in a one-element array.
            Dim results() As Object = Me.Invoke("GetDbMinetraConnection", New Object() {License})
            ' Element 0 is cast to CLS_SQLConnectionInfo. The cast throws if the response holds a
            ' different type.
            Return CType(results(0),CLS_SQLConnectionInfo)
        End Function
        
        '''<remarks/>
        Public Overloads Sub GetDbMinetraConnectionAsync(ByVal License As String)
            Me.GetDbMinetraConnectionAsync(License, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub GetDbMinetraConnectionAsync(ByVal License As String, ByVal userState As Object)
            If (Me.GetDbMinetraConnectionOperationCompleted Is Nothing) Then
                Me.GetDbMinetraConnectionOperationCompleted = AddressOf Me.OnGetDbMinetraConnectionOperationCompleted
            End If
            Me.InvokeAsync("GetDbMinetraConnection", New Object() {License}, Me.GetDbMinetraConnectionOperationCompleted, userState)
        End Sub
        
        Private Sub OnGetDbMinetraConnectionOperationCompleted(ByVal arg As Object)
            ' If nothing is subscribed, the completed call raises nothing.
            If (Not (Me.GetDbMinetraConnectionCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent GetDbMinetraConnectionCompleted(Me, New GetDbMinetraConnectionCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapHeaderAttribute("AuthHeaderValue"),  _
         System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/SaveRootUser", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function SaveRootUser(ByVal License As String, ByVal SuperUserInfo As CLS_SuperUserInfo) As Integer
            ' Sends License and SuperUserInfo in that order, and the Integer reply is read from
            ' element 0.
            Dim results() As Object = Me.Invoke("SaveRootUser", New Object() {License, SuperUserInfo})
            Return CType(results(0),Integer)
        End Function
        
        '''<remarks/>
        Public Overloads Sub SaveRootUserAsync(ByVal License As String, ByVal SuperUserInfo As CLS_SuperUserInfo)
            Me.SaveRootUserAsync(License, SuperUserInfo, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub SaveRootUserAsync(ByVal License As String, ByVal SuperUserInfo As CLS_SuperUserInfo, ByVal userState As Object)
            If (Me.SaveRootUserOperationCompleted Is Nothing) Then
                Me.SaveRootUserOperationCompleted = AddressOf Me.OnSaveRootUserOperationCompleted
            End If
            Me.InvokeAsync("SaveRootUser", New Object() {License, SuperUserInfo}, Me.SaveRootUserOperationCompleted, userState)
        End Sub
        
        Private Sub OnSaveRootUserOperationCompleted(ByVal arg As Object)
            If (Not (Me.SaveRootUserCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent SaveRootUserCompleted(Me, New SaveRootUserCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapHeaderAttribute("AuthHeaderValue"),  _
         System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/GetRootUser", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function GetRootUser(ByVal License As String) As CLS_SuperUserInfo
            ' The single License argument selects what the service returns. The reply is cast from
            ' element 0 to CLS_SuperUserInfo.
            Dim results() As Object = Me.Invoke("GetRootUser", New Object() {License})
            Return CType(results(0),CLS_SuperUserInfo)
        End Function
        
        '''<remarks/>
        Public Overloads Sub GetRootUserAsync(ByVal License As String)
            Me.GetRootUserAsync(License, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub GetRootUserAsync(ByVal License As String, ByVal userState As Object)
            If (Me.GetRootUserOperationCompleted Is Nothing) Then
                Me.GetRootUserOperationCompleted = AddressOf Me.OnGetRootUserOperationCompleted
            End If
            ' Completion flows to OnGetRootUserOperationCompleted, which re-raises it as
            ' GetRootUserCompleted.
            Me.InvokeAsync("GetRootUser", New Object() {License}, Me.GetRootUserOperationCompleted, userState)
        End Sub
        
        Private Sub OnGetRootUserOperationCompleted(ByVal arg As Object)
            If (Not (Me.GetRootUserCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent GetRootUserCompleted(Me, New GetRootUserCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapHeaderAttribute("AuthHeaderValue"),  _
         System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/SaveProject", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function SaveProject(ByVal ProjectInfo As CLS_ProjectInfo) As Integer
            ' Unlike most operations here, this one takes no separate License argument, only the
            ' ProjectInfo object.
            Dim results() As Object = Me.Invoke("SaveProject", New Object() {ProjectInfo})
            Return CType(results(0),Integer)
        End Function
        
        '''<remarks/>
        Public Overloads Sub SaveProjectAsync(ByVal ProjectInfo As CLS_ProjectInfo)
            Me.SaveProjectAsync(ProjectInfo, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub SaveProjectAsync(ByVal ProjectInfo As CLS_ProjectInfo, ByVal userState As Object)
            If (Me.SaveProjectOperationCompleted Is Nothing) Then
                Me.SaveProjectOperationCompleted = AddressOf Me.OnSaveProjectOperationCompleted
            End If
            Me.InvokeAsync("SaveProject", New Object() {ProjectInfo}, Me.SaveProjectOperationCompleted, userState)
        End Sub
        
        Private Sub OnSaveProjectOperationCompleted(ByVal arg As Object)
            If (Not (Me.SaveProjectCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent SaveProjectCompleted(Me, New SaveProjectCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapHeaderAttribute("AuthHeaderValue"),  _
         System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/GetProject", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function GetProject(ByVal License As String, ByVal ProjectId As Integer) As CLS_ProjectInfo
            ' License and ProjectId are sent in that order, and the project comes back as element
            ' 0.
            Dim results() As Object = Me.Invoke("GetProject", New Object() {License, ProjectId})
            Return CType(results(0),CLS_ProjectInfo)
        End Function
        
        '''<remarks/>
        Public Overloads Sub GetProjectAsync(ByVal License As String, ByVal ProjectId As Integer)
            Me.GetProjectAsync(License, ProjectId, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub GetProjectAsync(ByVal License As String, ByVal ProjectId As Integer, ByVal userState As Object)
            If (Me.GetProjectOperationCompleted Is Nothing) Then
                Me.GetProjectOperationCompleted = AddressOf Me.OnGetProjectOperationCompleted
            End If
            ' The async form takes the same two arguments plus the state token for cancellation
            ' and event matching.
            Me.InvokeAsync("GetProject", New Object() {License, ProjectId}, Me.GetProjectOperationCompleted, userState)
        End Sub
        
        Private Sub OnGetProjectOperationCompleted(ByVal arg As Object)
            If (Not (Me.GetProjectCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent GetProjectCompleted(Me, New GetProjectCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapHeaderAttribute("AuthHeaderValue"),  _
         System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/GetProjects", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function GetProjects(ByVal License As String) As CLS_ProjectInfo()
            ' Returns an array of projects rather than a single one.
            Dim results() As Object = Me.Invoke("GetProjects", New Object() {License})
            ' The whole array is element 0 of the response values, so the cast is to the array
            ' type CLS_ProjectInfo(), not to a single element.
            Return CType(results(0),CLS_ProjectInfo())
        End Function
        
        '''<remarks/>
        Public Overloads Sub GetProjectsAsync(ByVal License As String)
            Me.GetProjectsAsync(License, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub GetProjectsAsync(ByVal License As String, ByVal userState As Object)
            If (Me.GetProjectsOperationCompleted Is Nothing) Then
                Me.GetProjectsOperationCompleted = AddressOf Me.OnGetProjectsOperationCompleted
            End If
            Me.InvokeAsync("GetProjects", New Object() {License}, Me.GetProjectsOperationCompleted, userState)
        End Sub
        
        Private Sub OnGetProjectsOperationCompleted(ByVal arg As Object)
            If (Not (Me.GetProjectsCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent GetProjectsCompleted(Me, New GetProjectsCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapHeaderAttribute("AuthHeaderValue"),  _
         System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/SaveProduct", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function SaveProduct(ByVal License As String, ByVal ProjectId As Integer, ByVal SateliteInfo As CLS_ProductoSatelliteInfo) As Integer
            ' The three arguments follow the declared order License, ProjectId, SateliteInfo.
            Dim results() As Object = Me.Invoke("SaveProduct", New Object() {License, ProjectId, SateliteInfo})
            Return CType(results(0),Integer)
        End Function
        
        '''<remarks/>
        Public Overloads Sub SaveProductAsync(ByVal License As String, ByVal ProjectId As Integer, ByVal SateliteInfo As CLS_ProductoSatelliteInfo)
            Me.SaveProductAsync(License, ProjectId, SateliteInfo, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub SaveProductAsync(ByVal License As String, ByVal ProjectId As Integer, ByVal SateliteInfo As CLS_ProductoSatelliteInfo, ByVal userState As Object)
            If (Me.SaveProductOperationCompleted Is Nothing) Then
                Me.SaveProductOperationCompleted = AddressOf Me.OnSaveProductOperationCompleted
            End If
            ' Uses the cached SaveProductOperationCompleted delegate, so a completion reaches
            ' SaveProductCompleted subscribers.
            Me.InvokeAsync("SaveProduct", New Object() {License, ProjectId, SateliteInfo}, Me.SaveProductOperationCompleted, userState)
        End Sub
        
        Private Sub OnSaveProductOperationCompleted(ByVal arg As Object)
            If (Not (Me.SaveProductCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent SaveProductCompleted(Me, New SaveProductCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapHeaderAttribute("AuthHeaderValue"),  _
         System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/GetProduct", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function GetProduct(ByVal License As String, ByVal ProjectId As Integer, ByVal ProductName As String) As CLS_ProductoSatelliteInfo
            ' A product is picked by License, ProjectId and ProductName, sent in that order.
            Dim results() As Object = Me.Invoke("GetProduct", New Object() {License, ProjectId, ProductName})
            Return CType(results(0),CLS_ProductoSatelliteInfo)
        End Function
        
        '''<remarks/>
        Public Overloads Sub GetProductAsync(ByVal License As String, ByVal ProjectId As Integer, ByVal ProductName As String)
            Me.GetProductAsync(License, ProjectId, ProductName, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub GetProductAsync(ByVal License As String, ByVal ProjectId As Integer, ByVal ProductName As String, ByVal userState As Object)
            If (Me.GetProductOperationCompleted Is Nothing) Then
                Me.GetProductOperationCompleted = AddressOf Me.OnGetProductOperationCompleted
            End If
            ' The async form forwards the same three arguments. The reply reaches
            ' GetProductCompleted handlers through the event args.
            Me.InvokeAsync("GetProduct", New Object() {License, ProjectId, ProductName}, Me.GetProductOperationCompleted, userState)
        End Sub
        
        Private Sub OnGetProductOperationCompleted(ByVal arg As Object)
            If (Not (Me.GetProductCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent GetProductCompleted(Me, New GetProductCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapHeaderAttribute("AuthHeaderValue"),  _
         System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/GetProducts", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function GetProducts(ByVal License As String, ByVal ProjectId As Integer) As CLS_ProductoSatelliteInfo()
            ' Same pair of arguments as GetProject, but the operation named is GetProducts.
            Dim results() As Object = Me.Invoke("GetProducts", New Object() {License, ProjectId})
            ' The product list arrives as one array in element 0, and is cast to
            ' CLS_ProductoSatelliteInfo().
            Return CType(results(0),CLS_ProductoSatelliteInfo())
        End Function
        
        '''<remarks/>
        Public Overloads Sub GetProductsAsync(ByVal License As String, ByVal ProjectId As Integer)
            Me.GetProductsAsync(License, ProjectId, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub GetProductsAsync(ByVal License As String, ByVal ProjectId As Integer, ByVal userState As Object)
            If (Me.GetProductsOperationCompleted Is Nothing) Then
                Me.GetProductsOperationCompleted = AddressOf Me.OnGetProductsOperationCompleted
            End If
            Me.InvokeAsync("GetProducts", New Object() {License, ProjectId}, Me.GetProductsOperationCompleted, userState)
        End Sub
        
        Private Sub OnGetProductsOperationCompleted(ByVal arg As Object)
            If (Not (Me.GetProductsCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent GetProductsCompleted(Me, New GetProductsCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapHeaderAttribute("AuthHeaderValue"),  _
         System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/DeleteProduct", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function DeleteProduct(ByVal License As String, ByVal ProjectId As Integer, ByVal ProductName As String) As Integer
            ' Takes the same three arguments as GetProduct. The service's Integer reply is
            ' returned without being interpreted here.
            Dim results() As Object = Me.Invoke("DeleteProduct", New Object() {License, ProjectId, ProductName})
            Return CType(results(0),Integer)
        End Function
        
        '''<remarks/>
        Public Overloads Sub DeleteProductAsync(ByVal License As String, ByVal ProjectId As Integer, ByVal ProductName As String)
            Me.DeleteProductAsync(License, ProjectId, ProductName, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub DeleteProductAsync(ByVal License As String, ByVal ProjectId As Integer, ByVal ProductName As String, ByVal userState As Object)
            ' The delegate is created once, even when many deletes are started.
            If (Me.DeleteProductOperationCompleted Is Nothing) Then
                Me.DeleteProductOperationCompleted = AddressOf Me.OnDeleteProductOperationCompleted
            End If
            Me.InvokeAsync("DeleteProduct", New Object() {License, ProjectId, ProductName}, Me.DeleteProductOperationCompleted, userState)
        End Sub
        
        Private Sub OnDeleteProductOperationCompleted(ByVal arg As Object)
            ' Without a DeleteProductCompleted handler, the outcome of an async delete, including
            ' any error, goes unobserved.
            If (Not (Me.DeleteProductCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent DeleteProductCompleted(Me, New DeleteProductCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        Public Shadows Sub CancelAsync(ByVal userState As Object)
            ' Cancels the pending async call started with this same userState object. A call
            ' started through an overload without a state passed Nothing as its token.
            MyBase.CancelAsync(userState)
        End Sub
        
        ''' <summary>
        ''' Decides whether a URL points at a local service on a high port. The constructor uses it
        ''' to turn default credentials on, and the Url setter uses it to turn them off again.
        ''' </summary>
        Private Function IsLocalFileSystemWebService(ByVal url As String) As Boolean
            ' Null or empty input counts as not local, and returns before System.Uri is built.
            If ((url Is Nothing)  _
                        OrElse (url Is String.Empty)) Then
                Return false
            End If
            ' System.Uri needs an absolute URI here. A relative or malformed string makes the
            ' constructor throw, so such a value given to Url or read from settings fails at this
            ' point.
            Dim wsUri As System.Uri = New System.Uri(url)
            If ((wsUri.Port >= 1024)  _
                        AndAlso (String.Compare(wsUri.Host, "localHost", System.StringComparison.OrdinalIgnoreCase) = 0)) Then
                Return true
            End If
            ' Any other host or a port below 1024 counts as not local.
            Return false
        End Function
    End Class
    
End Namespace
