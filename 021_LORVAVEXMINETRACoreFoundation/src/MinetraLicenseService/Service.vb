Imports System.ComponentModel
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.Xml.Serialization

Namespace MinetraLicenseService

    ''' <summary>
    ''' The binding name ServiceSoap is what the WebServiceBinding attribute declares, and every
    ''' operation below inherits that binding; DebuggerStepThrough tells the debugger to step over
    ''' these members rather than into them when stepping through caller code.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.3761.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.Web.Services.WebServiceBindingAttribute(Name:="ServiceSoap", [Namespace]:="http://tempuri.org/")>  _
    Public Class Service
        Inherits System.Web.Services.Protocols.SoapHttpClientProtocol

        ''' <summary>
        ''' Backing store for AuthSoapHdValue; it starts as Nothing and keeps whatever object was
        ''' last assigned, which the SOAP machinery reads by way of the property when it builds a
        ''' request.
        ''' </summary>
        Private AuthSoapHdValueField As AuthSoapHd

        ''' <summary>
        ''' Cached completion callbacks, one per operation: each stays Nothing until the first
        ''' asynchronous call of its operation creates it, and every later call of that operation
        ''' reuses the same delegate.
        ''' </summary>
        Private HelloWorldOperationCompleted As System.Threading.SendOrPostCallback

        Private GetLicenseOwnerOperationCompleted As System.Threading.SendOrPostCallback

        Private CreateProjectOperationCompleted As System.Threading.SendOrPostCallback

        Private UpdateProjectVersionOperationCompleted As System.Threading.SendOrPostCallback

        Private GetProjectsOperationCompleted As System.Threading.SendOrPostCallback

        Private GetLicenseOperationCompleted As System.Threading.SendOrPostCallback

        Private CanCreateNewProjectOperationCompleted As System.Threading.SendOrPostCallback

        Private VerifyLicenseExpirationOperationCompleted As System.Threading.SendOrPostCallback

        Private SaveSecurityInfoOperationCompleted As System.Threading.SendOrPostCallback

        Private RecoverSecurityCodeOperationCompleted As System.Threading.SendOrPostCallback

        Private GetMinetraConnectionInfoOperationCompleted As System.Threading.SendOrPostCallback

        Private GetDatabaseUseOperationCompleted As System.Threading.SendOrPostCallback

        Private DeleteProjectOperationCompleted As System.Threading.SendOrPostCallback

        Private GetProjectOperationCompleted As System.Threading.SendOrPostCallback

        Private GetProjectByCodeOperationCompleted As System.Threading.SendOrPostCallback

        Private LoadBlacklistOperationCompleted As System.Threading.SendOrPostCallback

        Private LoadBlacklistIndividualOperationCompleted As System.Threading.SendOrPostCallback

        Private ExistsRFCOperationCompleted As System.Threading.SendOrPostCallback

        Private ListasRFCOperationCompleted As System.Threading.SendOrPostCallback

        Private CreateDemoLicenseOperationCompleted As System.Threading.SendOrPostCallback

        Private GetSatelliteSerialKeyOperationCompleted As System.Threading.SendOrPostCallback

        Private RegisterSatelliteOperationCompleted As System.Threading.SendOrPostCallback

        Private UnregisterSatelliteOperationCompleted As System.Threading.SendOrPostCallback

        Private SatelliteSerialIsValidForRegisterOperationCompleted As System.Threading.SendOrPostCallback

        Private RegisterSatelliteSerialKeyOperationCompleted As System.Threading.SendOrPostCallback

        Private GetProjectSerialKeyOperationCompleted As System.Threading.SendOrPostCallback

        Private GetTrainingSatellitesOperationCompleted As System.Threading.SendOrPostCallback

        Private CreateTrainingProjectOperationCompleted As System.Threading.SendOrPostCallback

        Private GetObtenerVersionOperationCompleted As System.Threading.SendOrPostCallback

        Private GetVersionByLicenseAndProjectOperationCompleted As System.Threading.SendOrPostCallback

        Private GetObtenerUrlDescargaOperationCompleted As System.Threading.SendOrPostCallback

        Private GetFoliosLicenseOperationCompleted As System.Threading.SendOrPostCallback

        Private SetFoliosLicenseOperationCompleted As System.Threading.SendOrPostCallback

        Private GetFoliosDescargadosOperationCompleted As System.Threading.SendOrPostCallback

        Private SaveInfoCambioCFDI33OperationCompleted As System.Threading.SendOrPostCallback

        Private GetTellMeProjectsOperationCompleted As System.Threading.SendOrPostCallback

        Private RegisterTellMeOperationCompleted As System.Threading.SendOrPostCallback

        ''' <summary>
        ''' False only when the constructor itself switched default credentials on for a local
        ''' endpoint. A non-local endpoint at construction, or any assignment through the public
        ''' UseDefaultCredentials setter, makes it True, and once True the Url setter never clears
        ''' the credentials.
        ''' </summary>
        Private useDefaultCredentialsSetExplicitly As Boolean

        ''' <summary>
        ''' Sets the endpoint from application settings and chooses the credential mode from that
        ''' endpoint, in an order the two branches below depend on.
        ''' </summary>
        Public Sub New()
            MyBase.New
            ' Assignment goes through the shadowed Url setter below, so its credential check runs
            ' against the base Url held before this line.
            Me.Url = My.MySettings.Default.PrivoRia_MinetraLicenseService_Service
            ' A local endpoint, meaning host localhost with a port of 1024 or more, gets default
            ' credentials; a relative or malformed settings value makes New Uri in the check
            ' throw, so construction fails with UriFormatException.
            If (Me.IsLocalFileSystemWebService(Me.Url) = true) Then
                ' This goes through the shadowed setter, which marks the choice as explicit, so
                ' the next line has to come after it.
                Me.UseDefaultCredentials = true
                ' Resets the flag to mark the credentials as automatic; with these two lines
                ' swapped the flag would stay True and a later move to a remote endpoint would
                ' keep sending default credentials.
                Me.useDefaultCredentialsSetExplicitly = false
            Else
                ' For a non-local endpoint the flag is set at once, so the base default for
                ' UseDefaultCredentials stands and no later Url change alters it.
                Me.useDefaultCredentialsSetExplicitly = true
            End If
        End Sub

        ''' <summary>
        ''' Every SoapHeader attribute in this class names this property by string, so renaming it
        ''' means changing all those strings too. Assign it before starting a call; a value set
        ''' later is not part of a request already on its way.
        ''' </summary>
        Public Property AuthSoapHdValue() As AuthSoapHd
            Get
                Return Me.AuthSoapHdValueField
            End Get
            Set
                Me.AuthSoapHdValueField = value
            End Set
        End Property

        ''' <summary>
        ''' Shadows, not Overrides, so the credential bookkeeping runs only when the proxy is used
        ''' through a variable of this class's type; code holding it as its base class type sets the
        ''' base Url without it.
        ''' </summary>
        Public Shadows Property Url() As String
            Get
                Return MyBase.Url
            End Get
            Set
                ' All three tests must hold: the old endpoint is local, the credentials were
                ' turned on by the constructor, and the new endpoint is not local. Example: built
                ' for localhost on port 8080, then pointed at a host named server on port 80,
                ' gives True, True, True and credentials go off; pointing it at localhost on port
                ' 9000 instead keeps them. AndAlso stops early, so a malformed new value is
                ' parsed, and throws, only when the first two tests pass.
                If (((Me.IsLocalFileSystemWebService(MyBase.Url) = true)  _
                            AndAlso (Me.useDefaultCredentialsSetExplicitly = false))  _
                            AndAlso (Me.IsLocalFileSystemWebService(value) = false)) Then
                    ' Writes the base property directly so that the explicit-choice flag stays
                    ' False.
                    MyBase.UseDefaultCredentials = false
                End If
                ' Stored in every case; the check above has to run first because it inspects the
                ' old base Url before this line replaces it.
                MyBase.Url = value
            End Set
        End Property

        ''' <summary>
        ''' Shadows the base property so that any assignment, even one that repeats the current
        ''' value, is recorded as an explicit choice.
        ''' </summary>
        Public Shadows Property UseDefaultCredentials() As Boolean
            Get
                Return MyBase.UseDefaultCredentials
            End Get
            Set
                MyBase.UseDefaultCredentials = value
                ' From here on the Url setter leaves the credentials alone, whatever endpoints are
                ' assigned afterwards.
                Me.useDefaultCredentialsSetExplicitly = true
            End Set
        End Property

        ''' <summary>
        ''' Raised when HelloWorldAsync finishes; with no handler attached the outcome, including an
        ''' error or a cancellation, is dropped without notice.
        ''' </summary>
        Public Event HelloWorldCompleted As HelloWorldCompletedEventHandler

        ''' <summary>
        ''' Each event in this block pairs with one asynchronous operation further down; InvokeAsync
        ''' records the synchronization context of the thread that starts the call, so on a UI
        ''' thread the handlers run back on that thread.
        ''' </summary>
        Public Event GetLicenseOwnerCompleted As GetLicenseOwnerCompletedEventHandler

        Public Event CreateProjectCompleted As CreateProjectCompletedEventHandler

        Public Event UpdateProjectVersionCompleted As UpdateProjectVersionCompletedEventHandler

        Public Event GetProjectsCompleted As GetProjectsCompletedEventHandler

        Public Event GetLicenseCompleted As GetLicenseCompletedEventHandler

        Public Event CanCreateNewProjectCompleted As CanCreateNewProjectCompletedEventHandler

        Public Event VerifyLicenseExpirationCompleted As VerifyLicenseExpirationCompletedEventHandler

        Public Event SaveSecurityInfoCompleted As SaveSecurityInfoCompletedEventHandler

        Public Event RecoverSecurityCodeCompleted As RecoverSecurityCodeCompletedEventHandler

        Public Event GetMinetraConnectionInfoCompleted As GetMinetraConnectionInfoCompletedEventHandler

        Public Event GetDatabaseUseCompleted As GetDatabaseUseCompletedEventHandler

        Public Event DeleteProjectCompleted As DeleteProjectCompletedEventHandler

        Public Event GetProjectCompleted As GetProjectCompletedEventHandler

        Public Event GetProjectByCodeCompleted As GetProjectByCodeCompletedEventHandler

        Public Event LoadBlacklistCompleted As LoadBlacklistCompletedEventHandler

        Public Event LoadBlacklistIndividualCompleted As LoadBlacklistIndividualCompletedEventHandler

        Public Event ExistsRFCCompleted As ExistsRFCCompletedEventHandler

        Public Event ListasRFCCompleted As ListasRFCCompletedEventHandler

        Public Event CreateDemoLicenseCompleted As CreateDemoLicenseCompletedEventHandler

        Public Event GetSatelliteSerialKeyCompleted As GetSatelliteSerialKeyCompletedEventHandler

        Public Event RegisterSatelliteCompleted As RegisterSatelliteCompletedEventHandler

        Public Event UnregisterSatelliteCompleted As UnregisterSatelliteCompletedEventHandler

        Public Event SatelliteSerialIsValidForRegisterCompleted As SatelliteSerialIsValidForRegisterCompletedEventHandler

        Public Event RegisterSatelliteSerialKeyCompleted As RegisterSatelliteSerialKeyCompletedEventHandler

        Public Event GetProjectSerialKeyCompleted As GetProjectSerialKeyCompletedEventHandler

        Public Event GetTrainingSatellitesCompleted As GetTrainingSatellitesCompletedEventHandler

        Public Event CreateTrainingProjectCompleted As CreateTrainingProjectCompletedEventHandler

        Public Event GetObtenerVersionCompleted As GetObtenerVersionCompletedEventHandler

        Public Event GetVersionByLicenseAndProjectCompleted As GetVersionByLicenseAndProjectCompletedEventHandler

        Public Event GetObtenerUrlDescargaCompleted As GetObtenerUrlDescargaCompletedEventHandler

        Public Event GetFoliosLicenseCompleted As GetFoliosLicenseCompletedEventHandler

        Public Event SetFoliosLicenseCompleted As SetFoliosLicenseCompletedEventHandler

        Public Event GetFoliosDescargadosCompleted As GetFoliosDescargadosCompletedEventHandler

        Public Event SaveInfoCambioCFDI33Completed As SaveInfoCambioCFDI33CompletedEventHandler

        Public Event GetTellMeProjectsCompleted As GetTellMeProjectsCompletedEventHandler

        ''' <summary>
        ''' Last event of the block, paired with RegisterTellMeAsync; like the others it carries
        ''' results, error, cancellation and user state in one arguments object.
        ''' </summary>
        Public Event RegisterTellMeCompleted As RegisterTellMeCompletedEventHandler

        ''' <summary>
        ''' Document style with literal use and wrapped parameters means the arguments travel as
        ''' child elements of one element named after the operation, and the reply is read the same
        ''' way; the first string is the SOAPAction value sent with the request.
        ''' </summary>
        <System.Web.Services.Protocols.SoapHeaderAttribute("AuthSoapHdValue"),  _
         System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/HelloWorld", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function HelloWorld() As String
            ' Invoke looks up the method named by this string to read its attributes, serializes
            ' the arguments, posts the request and blocks until the reply is read. A SOAP fault
            ' comes back as SoapException and a transport failure as WebException. New Object(-1)
            ' {} is a zero-length array, as this operation takes no arguments.
            Dim results() As Object = Me.Invoke("HelloWorld", New Object(-1) {})
            ' Element 0 of the result array holds the operation's return value, already
            ' deserialized; CType only converts it to String, and a Nothing reply stays Nothing.
            Return CType(results(0),String)
        End Function

        ''' <summary>
        ''' Convenience overload that passes Nothing as the user state, so the completion event
        ''' reports Nothing in UserState.
        ''' </summary>
        Public Overloads Sub HelloWorldAsync()
            Me.HelloWorldAsync(Nothing)
        End Sub

        ''' <summary>
        ''' Returns at once; the request runs in the background, its outcome reaches
        ''' OnHelloWorldOperationCompleted and from there the HelloWorldCompleted event. userState
        ''' is handed back unchanged in the event arguments and is the object CancelAsync uses to
        ''' find this call.
        ''' </summary>
        Public Overloads Sub HelloWorldAsync(ByVal userState As Object)
            ' Lazy creation: the field is filled on the first call and reused afterwards, which is
            ' enough because the delegate only points at this instance's handler.
            If (Me.HelloWorldOperationCompleted Is Nothing) Then
                Me.HelloWorldOperationCompleted = AddressOf Me.OnHelloWorldOperationCompleted
            End If
            Me.InvokeAsync("HelloWorld", New Object(-1) {}, Me.HelloWorldOperationCompleted, userState)
        End Sub

        ''' <summary>
        ''' Runs when the background call ends, whether it succeeded, failed or was cancelled; arg
        ''' carries the base class's InvokeCompletedEventArgs.
        ''' </summary>
        Private Sub OnHelloWorldOperationCompleted(ByVal arg As Object)
            ' HelloWorldCompletedEvent is the hidden delegate field Visual Basic creates for the
            ' HelloWorldCompleted event; testing it skips building arguments when nobody listens.
            If (Not (Me.HelloWorldCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Copies Results, Error, Cancelled and UserState into the operation's own
                ' arguments; a failure is not thrown here but travels inside these arguments to
                ' the handler.
                RaiseEvent HelloWorldCompleted(Me, New HelloWorldCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub

        ''' <summary>
        ''' Looks up the client record for a license id; the Integer is boxed into the argument
        ''' array and the reply becomes a CLS_ClientInfo.
        ''' </summary>
        <System.Web.Services.Protocols.SoapHeaderAttribute("AuthSoapHdValue"),  _
         System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/GetLicenseOwner", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function GetLicenseOwner(ByVal LicenseId As Integer) As CLS_ClientInfo
            Dim results() As Object = Me.Invoke("GetLicenseOwner", New Object() {LicenseId})
            ' CType to a class type passes Nothing through unchanged, so an empty reply reaches
            ' the caller as Nothing rather than as an exception.
            Return CType(results(0),CLS_ClientInfo)
        End Function

        Public Overloads Sub GetLicenseOwnerAsync(ByVal LicenseId As Integer)
            Me.GetLicenseOwnerAsync(LicenseId, Nothing)
        End Sub

        ''' <summary>
        ''' LicenseId is copied into a new argument array when this line runs, so the caller's
        ''' variable can change afterwards without affecting the request.
        ''' </summary>
        Public Overloads Sub GetLicenseOwnerAsync(ByVal LicenseId As Integer, ByVal userState As Object)
            If (Me.GetLicenseOwnerOperationCompleted Is Nothing) Then
                Me.GetLicenseOwnerOperationCompleted = AddressOf Me.OnGetLicenseOwnerOperationCompleted
            End If
            Me.InvokeAsync("GetLicenseOwner", New Object() {LicenseId}, Me.GetLicenseOwnerOperationCompleted, userState)
        End Sub

        Private Sub OnGetLicenseOwnerOperationCompleted(ByVal arg As Object)
            ' Same guard as in the HelloWorld handler, here on the hidden field behind
            ' GetLicenseOwnerCompleted.
            If (Not (Me.GetLicenseOwnerCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent GetLicenseOwnerCompleted(Me, New GetLicenseOwnerCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub

        ''' <summary>
        ''' The method attribute stands before the header attribute here, unlike most operations;
        ''' attribute order has no effect, and the header is still sent.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/CreateProject", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped),  _
         System.Web.Services.Protocols.SoapHeaderAttribute("AuthSoapHdValue")>  _
        Public Function CreateProject(ByVal ProjectInfo As CLS_ProjectInfo) As Integer
            ' The whole CLS_ProjectInfo object is serialized to XML while this blocking call runs,
            ' so changes made to it after the call returns are not sent.
            Dim results() As Object = Me.Invoke("CreateProject", New Object() {ProjectInfo})
            ' The reply's boxed number is converted to Integer; under Visual Basic conversion
            ' rules a Nothing element would become 0.
            Return CType(results(0),Integer)
        End Function

        Public Overloads Sub CreateProjectAsync(ByVal ProjectInfo As CLS_ProjectInfo)
            Me.CreateProjectAsync(ProjectInfo, Nothing)
        End Sub

        ''' <summary>
        ''' Starts project creation in the background; the created value arrives through
        ''' CreateProjectCompleted, not as a return value.
        ''' </summary>
        Public Overloads Sub CreateProjectAsync(ByVal ProjectInfo As CLS_ProjectInfo, ByVal userState As Object)
            If (Me.CreateProjectOperationCompleted Is Nothing) Then
                Me.CreateProjectOperationCompleted = AddressOf Me.OnCreateProjectOperationCompleted
            End If
            Me.InvokeAsync("CreateProject", New Object() {ProjectInfo}, Me.CreateProjectOperationCompleted, userState)
        End Sub

        Private Sub OnCreateProjectOperationCompleted(ByVal arg As Object)
            If (Not (Me.CreateProjectCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent CreateProjectCompleted(Me, New CreateProjectCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub

        <System.Web.Services.Protocols.SoapHeaderAttribute("AuthSoapHdValue"),  _
         System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/UpdateProjectVersion", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function UpdateProjectVersion(ByVal ProjectId As Integer, ByVal ProductVersion As String) As Boolean
            ' The array order must match the method's parameters, ProjectId then ProductVersion,
            ' because Invoke pairs array elements with the parameters of the method named by the
            ' string by position.
            Dim results() As Object = Me.Invoke("UpdateProjectVersion", New Object() {ProjectId, ProductVersion})
            ' Boolean reply; under CType a Nothing element would become False.
            Return CType(results(0),Boolean)
        End Function

        Public Overloads Sub UpdateProjectVersionAsync(ByVal ProjectId As Integer, ByVal ProductVersion As String)
            Me.UpdateProjectVersionAsync(ProjectId, ProductVersion, Nothing)
        End Sub

        ''' <summary>
        ''' The three-argument form is the one every overload funnels into; the callback field check
        ''' below is identical for all operations.
        ''' </summary>
        Public Overloads Sub UpdateProjectVersionAsync(ByVal ProjectId As Integer, ByVal ProductVersion As String, ByVal userState As Object)
            If (Me.UpdateProjectVersionOperationCompleted Is Nothing) Then
                Me.UpdateProjectVersionOperationCompleted = AddressOf Me.OnUpdateProjectVersionOperationCompleted
            End If
            Me.InvokeAsync("UpdateProjectVersion", New Object() {ProjectId, ProductVersion}, Me.UpdateProjectVersionOperationCompleted, userState)
        End Sub

        Private Sub OnUpdateProjectVersionOperationCompleted(ByVal arg As Object)
            If (Not (Me.UpdateProjectVersionCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent UpdateProjectVersionCompleted(Me, New UpdateProjectVersionCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub

        ''' <summary>
        ''' Lists projects for a serial key; the header attribute again follows the method
        ''' attribute, with no difference in behaviour.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/GetProjects", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped),  _
         System.Web.Services.Protocols.SoapHeaderAttribute("AuthSoapHdValue")>  _
        Public Function GetProjects(ByVal SerialKey As String) As CLS_ProjectInfo()
            Dim results() As Object = Me.Invoke("GetProjects", New Object() {SerialKey})
            ' The cast needs the exact array type CLS_ProjectInfo(), which the serializer builds
            ' from this method's declared return type.
            Return CType(results(0),CLS_ProjectInfo())
        End Function

        Public Overloads Sub GetProjectsAsync(ByVal SerialKey As String)
            Me.GetProjectsAsync(SerialKey, Nothing)
        End Sub

        ''' <summary>
        ''' GetProjectsCompleted delivers the same array type that the blocking call returns.
        ''' </summary>
        Public Overloads Sub GetProjectsAsync(ByVal SerialKey As String, ByVal userState As Object)
            If (Me.GetProjectsOperationCompleted Is Nothing) Then
                Me.GetProjectsOperationCompleted = AddressOf Me.OnGetProjectsOperationCompleted
            End If
            Me.InvokeAsync("GetProjects", New Object() {SerialKey}, Me.GetProjectsOperationCompleted, userState)
        End Sub

        Private Sub OnGetProjectsOperationCompleted(ByVal arg As Object)
            If (Not (Me.GetProjectsCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent GetProjectsCompleted(Me, New GetProjectsCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub

        <System.Web.Services.Protocols.SoapHeaderAttribute("AuthSoapHdValue"),  _
         System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/GetLicense", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function GetLicense(ByVal SerialKey As String) As CLS_LicenseInfo
            ' Takes the same SerialKey argument as GetProjects and CanCreateNewProject but returns
            ' one CLS_LicenseInfo record.
            Dim results() As Object = Me.Invoke("GetLicense", New Object() {SerialKey})
            Return CType(results(0),CLS_LicenseInfo)
        End Function

        Public Overloads Sub GetLicenseAsync(ByVal SerialKey As String)
            Me.GetLicenseAsync(SerialKey, Nothing)
        End Sub

        ''' <summary>
        ''' Renaming the Visual Basic method without changing the string passed to InvokeAsync would
        ''' break the lookup, because the string has to name a method of this class.
        ''' </summary>
        Public Overloads Sub GetLicenseAsync(ByVal SerialKey As String, ByVal userState As Object)
            If (Me.GetLicenseOperationCompleted Is Nothing) Then
                Me.GetLicenseOperationCompleted = AddressOf Me.OnGetLicenseOperationCompleted
            End If
            Me.InvokeAsync("GetLicense", New Object() {SerialKey}, Me.GetLicenseOperationCompleted, userState)
        End Sub

        Private Sub OnGetLicenseOperationCompleted(ByVal arg As Object)
            If (Not (Me.GetLicenseCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent GetLicenseCompleted(Me, New GetLicenseCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub

        <System.Web.Services.Protocols.SoapHeaderAttribute("AuthSoapHdValue"),  _
         System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/CanCreateNewProject", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function CanCreateNewProject(ByVal SerialKey As String) As Boolean
            ' Asks the service, by serial key, whether a new project may be created; the proxy
            ' itself applies no rule.
            Dim results() As Object = Me.Invoke("CanCreateNewProject", New Object() {SerialKey})
            ' Boolean conversion of the reply; a Nothing element would read as False, the same as
            ' a refusal.
            Return CType(results(0),Boolean)
        End Function

        Public Overloads Sub CanCreateNewProjectAsync(ByVal SerialKey As String)
            Me.CanCreateNewProjectAsync(SerialKey, Nothing)
        End Sub

        Public Overloads Sub CanCreateNewProjectAsync(ByVal SerialKey As String, ByVal userState As Object)
            If (Me.CanCreateNewProjectOperationCompleted Is Nothing) Then
                Me.CanCreateNewProjectOperationCompleted = AddressOf Me.OnCanCreateNewProjectOperationCompleted
            End If
            ' The serial key is sent as given; the proxy does no trimming or validation before the
            ' request.
            Me.InvokeAsync("CanCreateNewProject", New Object() {SerialKey}, Me.CanCreateNewProjectOperationCompleted, userState)
        End Sub

        Private Sub OnCanCreateNewProjectOperationCompleted(ByVal arg As Object)
            If (Not (Me.CanCreateNewProjectCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent CanCreateNewProjectCompleted(Me, New CanCreateNewProjectCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub

        <System.Web.Services.Protocols.SoapHeaderAttribute("AuthSoapHdValue"),  _
         System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/VerifyLicenseExpiration", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function VerifyLicenseExpiration(ByVal SerialKey As String) As String
            ' The reply text is returned as is; the proxy attaches no meaning to its content.
            Dim results() As Object = Me.Invoke("VerifyLicenseExpiration", New Object() {SerialKey})
            Return CType(results(0),String)
        End Function

        Public Overloads Sub VerifyLicenseExpirationAsync(ByVal SerialKey As String)
            Me.VerifyLicenseExpirationAsync(SerialKey, Nothing)
        End Sub

        Public Overloads Sub VerifyLicenseExpirationAsync(ByVal SerialKey As String, ByVal userState As Object)
            If (Me.VerifyLicenseExpirationOperationCompleted Is Nothing) Then
                Me.VerifyLicenseExpirationOperationCompleted = AddressOf Me.OnVerifyLicenseExpirationOperationCompleted
            End If
            ' The same pattern as the blocking call, with the String result surfacing through
            ' VerifyLicenseExpirationCompleted.
            Me.InvokeAsync("VerifyLicenseExpiration", New Object() {SerialKey}, Me.VerifyLicenseExpirationOperationCompleted, userState)
        End Sub

        Private Sub OnVerifyLicenseExpirationOperationCompleted(ByVal arg As Object)
            If (Not (Me.VerifyLicenseExpirationCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent VerifyLicenseExpirationCompleted(Me, New VerifyLicenseExpirationCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub

        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/SaveSecurityInfo", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped),  _
         System.Web.Services.Protocols.SoapHeaderAttribute("AuthSoapHdValue")>  _
        Public Function SaveSecurityInfo(ByVal LicenseId As Integer, ByVal SecurityCode As String, ByVal Email As String, ByVal SecretQuestion As String, ByVal SecretAnswer As String) As Boolean
            ' Five values go in exactly this order: LicenseId, SecurityCode, Email,
            ' SecretQuestion, SecretAnswer. Reordering the array without the parameters, or the
            ' reverse, sends values under the wrong element names, and since four of them are
            ' String the compiler cannot catch it.
            Dim results() As Object = Me.Invoke("SaveSecurityInfo", New Object() {LicenseId, SecurityCode, Email, SecretQuestion, SecretAnswer})
            Return CType(results(0),Boolean)
        End Function

        Public Overloads Sub SaveSecurityInfoAsync(ByVal LicenseId As Integer, ByVal SecurityCode As String, ByVal Email As String, ByVal SecretQuestion As String, ByVal SecretAnswer As String)
            Me.SaveSecurityInfoAsync(LicenseId, SecurityCode, Email, SecretQuestion, SecretAnswer, Nothing)
        End Sub

        ''' <summary>
        ''' The sixth argument, userState, is not sent to the service; it stays local and comes back
        ''' in the completion event.
        ''' </summary>
        Public Overloads Sub SaveSecurityInfoAsync(ByVal LicenseId As Integer, ByVal SecurityCode As String, ByVal Email As String, ByVal SecretQuestion As String, ByVal SecretAnswer As String, ByVal userState As Object)
            If (Me.SaveSecurityInfoOperationCompleted Is Nothing) Then
                Me.SaveSecurityInfoOperationCompleted = AddressOf Me.OnSaveSecurityInfoOperationCompleted
            End If
            Me.InvokeAsync("SaveSecurityInfo", New Object() {LicenseId, SecurityCode, Email, SecretQuestion, SecretAnswer}, Me.SaveSecurityInfoOperationCompleted, userState)
        End Sub

        Private Sub OnSaveSecurityInfoOperationCompleted(ByVal arg As Object)
            If (Not (Me.SaveSecurityInfoCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent SaveSecurityInfoCompleted(Me, New SaveSecurityInfoCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub

        <System.Web.Services.Protocols.SoapHeaderAttribute("AuthSoapHdValue"),  _
         System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/RecoverSecurityCode", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function RecoverSecurityCode(ByVal LicenseId As Integer) As Boolean
            ' Takes only the license id; the Boolean reply is the only result the proxy passes on.
            Dim results() As Object = Me.Invoke("RecoverSecurityCode", New Object() {LicenseId})
            Return CType(results(0),Boolean)
        End Function

        Public Overloads Sub RecoverSecurityCodeAsync(ByVal LicenseId As Integer)
            Me.RecoverSecurityCodeAsync(LicenseId, Nothing)
        End Sub

        Public Overloads Sub RecoverSecurityCodeAsync(ByVal LicenseId As Integer, ByVal userState As Object)
            If (Me.RecoverSecurityCodeOperationCompleted Is Nothing) Then
                Me.RecoverSecurityCodeOperationCompleted = AddressOf Me.OnRecoverSecurityCodeOperationCompleted
            End If
            ' LicenseId is the only payload; as in every other operation here, the header comes
            ' from AuthSoapHdValue.
            Me.InvokeAsync("RecoverSecurityCode", New Object() {LicenseId}, Me.RecoverSecurityCodeOperationCompleted, userState)
        End Sub

        Private Sub OnRecoverSecurityCodeOperationCompleted(ByVal arg As Object)
            If (Not (Me.RecoverSecurityCodeCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent RecoverSecurityCodeCompleted(Me, New RecoverSecurityCodeCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub

        <System.Web.Services.Protocols.SoapHeaderAttribute("AuthSoapHdValue"),  _
         System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/GetMinetraConnectionInfo", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function GetMinetraConnectionInfo() As CLS_ServerInfo
            ' No arguments, like HelloWorld; the reply is deserialized into a CLS_ServerInfo and
            ' handed back as is.
            Dim results() As Object = Me.Invoke("GetMinetraConnectionInfo", New Object(-1) {})
            Return CType(results(0),CLS_ServerInfo)
        End Function

        Public Overloads Sub GetMinetraConnectionInfoAsync()
            Me.GetMinetraConnectionInfoAsync(Nothing)
        End Sub

        ''' <summary>
        ''' Several calls of this operation may run at once with distinct userState objects, all
        ''' sharing the one cached callback field.
        ''' </summary>
        Public Overloads Sub GetMinetraConnectionInfoAsync(ByVal userState As Object)
            If (Me.GetMinetraConnectionInfoOperationCompleted Is Nothing) Then
                Me.GetMinetraConnectionInfoOperationCompleted = AddressOf Me.OnGetMinetraConnectionInfoOperationCompleted
            End If
            Me.InvokeAsync("GetMinetraConnectionInfo", New Object(-1) {}, Me.GetMinetraConnectionInfoOperationCompleted, userState)
        End Sub

        Private Sub OnGetMinetraConnectionInfoOperationCompleted(ByVal arg As Object)
            If (Not (Me.GetMinetraConnectionInfoCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent GetMinetraConnectionInfoCompleted(Me, New GetMinetraConnectionInfoCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub

        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/GetDatabaseUse", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped),  _
         System.Web.Services.Protocols.SoapHeaderAttribute("AuthSoapHdValue")>  _
        Public Function GetDatabaseUse(ByVal ProjectId As Integer) As Integer
            ' Sends a project id and returns the service's Integer unchanged.
            Dim results() As Object = Me.Invoke("GetDatabaseUse", New Object() {ProjectId})
            Return CType(results(0),Integer)
        End Function

        Public Overloads Sub GetDatabaseUseAsync(ByVal ProjectId As Integer)
            Me.GetDatabaseUseAsync(ProjectId, Nothing)
        End Sub

        Public Overloads Sub GetDatabaseUseAsync(ByVal ProjectId As Integer, ByVal userState As Object)
            If (Me.GetDatabaseUseOperationCompleted Is Nothing) Then
                Me.GetDatabaseUseOperationCompleted = AddressOf Me.OnGetDatabaseUseOperationCompleted
            End If
            ' The boxed ProjectId is the only element of the argument array.
            Me.InvokeAsync("GetDatabaseUse", New Object() {ProjectId}, Me.GetDatabaseUseOperationCompleted, userState)
        End Sub

        Private Sub OnGetDatabaseUseOperationCompleted(ByVal arg As Object)
            If (Not (Me.GetDatabaseUseCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent GetDatabaseUseCompleted(Me, New GetDatabaseUseCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub

        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/DeleteProject", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped),  _
         System.Web.Services.Protocols.SoapHeaderAttribute("AuthSoapHdValue")>  _
        Public Function DeleteProject(ByVal ProjectId As Integer) As Boolean
            ' Deletion by project id; besides an exception, the Boolean reply is the only outcome
            ' the proxy reports.
            Dim results() As Object = Me.Invoke("DeleteProject", New Object() {ProjectId})
            Return CType(results(0),Boolean)
        End Function

        Public Overloads Sub DeleteProjectAsync(ByVal ProjectId As Integer)
            Me.DeleteProjectAsync(ProjectId, Nothing)
        End Sub

        Public Overloads Sub DeleteProjectAsync(ByVal ProjectId As Integer, ByVal userState As Object)
            If (Me.DeleteProjectOperationCompleted Is Nothing) Then
                Me.DeleteProjectOperationCompleted = AddressOf Me.OnDeleteProjectOperationCompleted
            End If
            ' Cancelling a pending delete with CancelAsync stops waiting for the reply on this
            ' side; the proxy cannot show whether the service had already acted.
            Me.InvokeAsync("DeleteProject", New Object() {ProjectId}, Me.DeleteProjectOperationCompleted, userState)
        End Sub

        Private Sub OnDeleteProjectOperationCompleted(ByVal arg As Object)
            If (Not (Me.DeleteProjectCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent DeleteProjectCompleted(Me, New DeleteProjectCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub

        <System.Web.Services.Protocols.SoapHeaderAttribute("AuthSoapHdValue"),  _
         System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/GetProject", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function GetProject(ByVal ProjectId As Integer) As CLS_ProjectInfo
            ' Fetches a single project by numeric id; returns Nothing when the reply holds no
            ' project element.
            Dim results() As Object = Me.Invoke("GetProject", New Object() {ProjectId})
            Return CType(results(0),CLS_ProjectInfo)
        End Function

        Public Overloads Sub GetProjectAsync(ByVal ProjectId As Integer)
            Me.GetProjectAsync(ProjectId, Nothing)
        End Sub

        Public Overloads Sub GetProjectAsync(ByVal ProjectId As Integer, ByVal userState As Object)
            If (Me.GetProjectOperationCompleted Is Nothing) Then
                Me.GetProjectOperationCompleted = AddressOf Me.OnGetProjectOperationCompleted
            End If
            Me.InvokeAsync("GetProject", New Object() {ProjectId}, Me.GetProjectOperationCompleted, userState)
        End Sub

        Private Sub OnGetProjectOperationCompleted(ByVal arg As Object)
            If (Not (Me.GetProjectCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent GetProjectCompleted(Me, New GetProjectCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub

        <System.Web.Services.Protocols.SoapHeaderAttribute("AuthSoapHdValue"),  _
         System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/GetProjectByCode", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function GetProjectByCode(ByVal SerialKey As String, ByVal ProjectCode As String) As CLS_ProjectInfo
            ' SerialKey comes first and ProjectCode second; both are String, so swapped arguments
            ' compile and go out under the wrong element names.
            Dim results() As Object = Me.Invoke("GetProjectByCode", New Object() {SerialKey, ProjectCode})
            Return CType(results(0),CLS_ProjectInfo)
        End Function

        Public Overloads Sub GetProjectByCodeAsync(ByVal SerialKey As String, ByVal ProjectCode As String)
            Me.GetProjectByCodeAsync(SerialKey, ProjectCode, Nothing)
        End Sub

        Public Overloads Sub GetProjectByCodeAsync(ByVal SerialKey As String, ByVal ProjectCode As String, ByVal userState As Object)
            If (Me.GetProjectByCodeOperationCompleted Is Nothing) Then
                Me.GetProjectByCodeOperationCompleted = AddressOf Me.OnGetProjectByCodeOperationCompleted
            End If
            ' Argument order here matches the blocking call exactly, as the pairing by position
            ' requires.
            Me.InvokeAsync("GetProjectByCode", New Object() {SerialKey, ProjectCode}, Me.GetProjectByCodeOperationCompleted, userState)
        End Sub

        Private Sub OnGetProjectByCodeOperationCompleted(ByVal arg As Object)
            If (Not (Me.GetProjectByCodeCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent GetProjectByCodeCompleted(Me, New GetProjectByCodeCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub

        <System.Web.Services.Protocols.SoapHeaderAttribute("AuthSoapHdValue"),  _
         System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/LoadBlacklist", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function LoadBlacklist() As Integer
            ' No arguments; the Integer reply is passed through without interpretation.
            Dim results() As Object = Me.Invoke("LoadBlacklist", New Object(-1) {})
            Return CType(results(0),Integer)
        End Function

        Public Overloads Sub LoadBlacklistAsync()
            Me.LoadBlacklistAsync(Nothing)
        End Sub

        Public Overloads Sub LoadBlacklistAsync(ByVal userState As Object)
            If (Me.LoadBlacklistOperationCompleted Is Nothing) Then
                Me.LoadBlacklistOperationCompleted = AddressOf Me.OnLoadBlacklistOperationCompleted
            End If
            ' The empty argument array, New Object(-1) {}, is the form used by every parameterless
            ' operation here.
            Me.InvokeAsync("LoadBlacklist", New Object(-1) {}, Me.LoadBlacklistOperationCompleted, userState)
        End Sub

        Private Sub OnLoadBlacklistOperationCompleted(ByVal arg As Object)
            If (Not (Me.LoadBlacklistCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent LoadBlacklistCompleted(Me, New LoadBlacklistCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub

        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/LoadBlacklistIndividual", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped),  _
         System.Web.Services.Protocols.SoapHeaderAttribute("AuthSoapHdValue")>  _
        Public Function LoadBlacklistIndividual() As Integer
            ' Same shape as LoadBlacklist, but it targets its own operation name and its own
            ' SOAPAction.
            Dim results() As Object = Me.Invoke("LoadBlacklistIndividual", New Object(-1) {})
            Return CType(results(0),Integer)
        End Function

        Public Overloads Sub LoadBlacklistIndividualAsync()
            Me.LoadBlacklistIndividualAsync(Nothing)
        End Sub

        Public Overloads Sub LoadBlacklistIndividualAsync(ByVal userState As Object)
            If (Me.LoadBlacklistIndividualOperationCompleted Is Nothing) Then
                Me.LoadBlacklistIndividualOperationCompleted = AddressOf Me.OnLoadBlacklistIndividualOperationCompleted
            End If
            ' Uses its own callback field and event, so its completions never mix with those of
            ' LoadBlacklistAsync.
            Me.InvokeAsync("LoadBlacklistIndividual", New Object(-1) {}, Me.LoadBlacklistIndividualOperationCompleted, userState)
        End Sub

        Private Sub OnLoadBlacklistIndividualOperationCompleted(ByVal arg As Object)
            If (Not (Me.LoadBlacklistIndividualCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent LoadBlacklistIndividualCompleted(Me, New LoadBlacklistIndividualCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub

        <System.Web.Services.Protocols.SoapHeaderAttribute("AuthSoapHdValue"),  _
         System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/ExistsRFC", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function ExistsRFC(ByVal RFC As String) As Integer
            ' The reply is an Integer, not a Boolean, and the proxy passes the number on without
            ' reading any meaning into it.
            Dim results() As Object = Me.Invoke("ExistsRFC", New Object() {RFC})
            Return CType(results(0),Integer)
        End Function

        Public Overloads Sub ExistsRFCAsync(ByVal RFC As String)
            Me.ExistsRFCAsync(RFC, Nothing)
        End Sub

        Public Overloads Sub ExistsRFCAsync(ByVal RFC As String, ByVal userState As Object)
            If (Me.ExistsRFCOperationCompleted Is Nothing) Then
                Me.ExistsRFCOperationCompleted = AddressOf Me.OnExistsRFCOperationCompleted
            End If
            ' The RFC string is sent exactly as supplied.
            Me.InvokeAsync("ExistsRFC", New Object() {RFC}, Me.ExistsRFCOperationCompleted, userState)
        End Sub

        Private Sub OnExistsRFCOperationCompleted(ByVal arg As Object)
            If (Not (Me.ExistsRFCCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent ExistsRFCCompleted(Me, New ExistsRFCCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub

        <System.Web.Services.Protocols.SoapHeaderAttribute("AuthSoapHdValue"),  _
         System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/ListasRFC", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function ListasRFC(ByVal RFC As String) As String()
            ' Returns a String array deserialized from the reply; the cast needs the exact
            ' String() type.
            Dim results() As Object = Me.Invoke("ListasRFC", New Object() {RFC})
            Return CType(results(0),String())
        End Function

        Public Overloads Sub ListasRFCAsync(ByVal RFC As String)
            Me.ListasRFCAsync(RFC, Nothing)
        End Sub

        Public Overloads Sub ListasRFCAsync(ByVal RFC As String, ByVal userState As Object)
            If (Me.ListasRFCOperationCompleted Is Nothing) Then
                Me.ListasRFCOperationCompleted = AddressOf Me.OnListasRFCOperationCompleted
            End If
            ' ListasRFCCompleted carries the array once the call finishes.
            Me.InvokeAsync("ListasRFC", New Object() {RFC}, Me.ListasRFCOperationCompleted, userState)
        End Sub

        Private Sub OnListasRFCOperationCompleted(ByVal arg As Object)
            If (Not (Me.ListasRFCCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent ListasRFCCompleted(Me, New ListasRFCCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub

        <System.Web.Services.Protocols.SoapHeaderAttribute("AuthSoapHdValue"),  _
         System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/CreateDemoLicense", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function CreateDemoLicense(ByVal ClientInfo As CLS_ClientInfo) As CLS_LicenseInfo
            ' Takes a CLS_ClientInfo, the type GetLicenseOwner returns, and returns a
            ' CLS_LicenseInfo, the type GetLicense returns.
            Dim results() As Object = Me.Invoke("CreateDemoLicense", New Object() {ClientInfo})
            Return CType(results(0),CLS_LicenseInfo)
        End Function

        Public Overloads Sub CreateDemoLicenseAsync(ByVal ClientInfo As CLS_ClientInfo)
            Me.CreateDemoLicenseAsync(ClientInfo, Nothing)
        End Sub

        Public Overloads Sub CreateDemoLicenseAsync(ByVal ClientInfo As CLS_ClientInfo, ByVal userState As Object)
            If (Me.CreateDemoLicenseOperationCompleted Is Nothing) Then
                Me.CreateDemoLicenseOperationCompleted = AddressOf Me.OnCreateDemoLicenseOperationCompleted
            End If
            ' The client object is serialized into the request when the asynchronous call is sent.
            Me.InvokeAsync("CreateDemoLicense", New Object() {ClientInfo}, Me.CreateDemoLicenseOperationCompleted, userState)
        End Sub

        Private Sub OnCreateDemoLicenseOperationCompleted(ByVal arg As Object)
            If (Not (Me.CreateDemoLicenseCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent CreateDemoLicenseCompleted(Me, New CreateDemoLicenseCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub

        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/GetSatelliteSerialKey", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped),  _
         System.Web.Services.Protocols.SoapHeaderAttribute("AuthSoapHdValue")>  _
        Public Function GetSatelliteSerialKey(ByVal ProgramCode As String, ByVal SerialKey As String) As CLS_SatelliteSerialKeyInfo
            ' ProgramCode comes before SerialKey here, the reverse of GetProjectByCode, and both
            ' are String, so a swap compiles and still sends.
            Dim results() As Object = Me.Invoke("GetSatelliteSerialKey", New Object() {ProgramCode, SerialKey})
            Return CType(results(0),CLS_SatelliteSerialKeyInfo)
        End Function

        Public Overloads Sub GetSatelliteSerialKeyAsync(ByVal ProgramCode As String, ByVal SerialKey As String)
            Me.GetSatelliteSerialKeyAsync(ProgramCode, SerialKey, Nothing)
        End Sub

        Public Overloads Sub GetSatelliteSerialKeyAsync(ByVal ProgramCode As String, ByVal SerialKey As String, ByVal userState As Object)
            If (Me.GetSatelliteSerialKeyOperationCompleted Is Nothing) Then
                Me.GetSatelliteSerialKeyOperationCompleted = AddressOf Me.OnGetSatelliteSerialKeyOperationCompleted
            End If
            ' Same argument order as the blocking call, ProgramCode then SerialKey.
            Me.InvokeAsync("GetSatelliteSerialKey", New Object() {ProgramCode, SerialKey}, Me.GetSatelliteSerialKeyOperationCompleted, userState)
        End Sub

        Private Sub OnGetSatelliteSerialKeyOperationCompleted(ByVal arg As Object)
            If (Not (Me.GetSatelliteSerialKeyCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent GetSatelliteSerialKeyCompleted(Me, New GetSatelliteSerialKeyCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub

        <System.Web.Services.Protocols.SoapHeaderAttribute("AuthSoapHdValue"),  _
         System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/RegisterSatellite", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function RegisterSatellite(ByVal ProjectId As Decimal, ByVal ProgramCode As String) As Long
            ' ProjectId is Decimal here while most operations use Integer; an Integer argument
            ' widens to Decimal implicitly. The reply is converted to Long.
            Dim results() As Object = Me.Invoke("RegisterSatellite", New Object() {ProjectId, ProgramCode})
            ' A Nothing element would become 0 under CType to Long.
            Return CType(results(0),Long)
        End Function

        Public Overloads Sub RegisterSatelliteAsync(ByVal ProjectId As Decimal, ByVal ProgramCode As String)
            Me.RegisterSatelliteAsync(ProjectId, ProgramCode, Nothing)
        End Sub

        Public Overloads Sub RegisterSatelliteAsync(ByVal ProjectId As Decimal, ByVal ProgramCode As String, ByVal userState As Object)
            If (Me.RegisterSatelliteOperationCompleted Is Nothing) Then
                Me.RegisterSatelliteOperationCompleted = AddressOf Me.OnRegisterSatelliteOperationCompleted
            End If
            ' The Decimal value is boxed and sent as given.
            Me.InvokeAsync("RegisterSatellite", New Object() {ProjectId, ProgramCode}, Me.RegisterSatelliteOperationCompleted, userState)
        End Sub

        Private Sub OnRegisterSatelliteOperationCompleted(ByVal arg As Object)
            If (Not (Me.RegisterSatelliteCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent RegisterSatelliteCompleted(Me, New RegisterSatelliteCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub

        <System.Web.Services.Protocols.SoapHeaderAttribute("AuthSoapHdValue"),  _
         System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/UnregisterSatellite", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function UnregisterSatellite(ByVal ProjectId As Decimal, ByVal ProgramCode As String) As Boolean
            ' Pairs with RegisterSatellite: the same Decimal project id and program code, but a
            ' Boolean reply.
            Dim results() As Object = Me.Invoke("UnregisterSatellite", New Object() {ProjectId, ProgramCode})
            Return CType(results(0),Boolean)
        End Function

        Public Overloads Sub UnregisterSatelliteAsync(ByVal ProjectId As Decimal, ByVal ProgramCode As String)
            Me.UnregisterSatelliteAsync(ProjectId, ProgramCode, Nothing)
        End Sub

        Public Overloads Sub UnregisterSatelliteAsync(ByVal ProjectId As Decimal, ByVal ProgramCode As String, ByVal userState As Object)
            If (Me.UnregisterSatelliteOperationCompleted Is Nothing) Then
                Me.UnregisterSatelliteOperationCompleted = AddressOf Me.OnUnregisterSatelliteOperationCompleted
            End If
            ' The argument order matches RegisterSatellite's, which the service side pairs by
            ' element name.
            Me.InvokeAsync("UnregisterSatellite", New Object() {ProjectId, ProgramCode}, Me.UnregisterSatelliteOperationCompleted, userState)
        End Sub

        Private Sub OnUnregisterSatelliteOperationCompleted(ByVal arg As Object)
            If (Not (Me.UnregisterSatelliteCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent UnregisterSatelliteCompleted(Me, New UnregisterSatelliteCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub

        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/SatelliteSerialIsValidForRegister", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped),  _
         System.Web.Services.Protocols.SoapHeaderAttribute("AuthSoapHdValue")>  _
        Public Function SatelliteSerialIsValidForRegister(ByVal ProgramCode As String, ByVal SerialKey As String) As String
            ' The reply is String, not Boolean; the proxy hands back the text untouched.
            Dim results() As Object = Me.Invoke("SatelliteSerialIsValidForRegister", New Object() {ProgramCode, SerialKey})
            Return CType(results(0),String)
        End Function

        Public Overloads Sub SatelliteSerialIsValidForRegisterAsync(ByVal ProgramCode As String, ByVal SerialKey As String)
            Me.SatelliteSerialIsValidForRegisterAsync(ProgramCode, SerialKey, Nothing)
        End Sub

        Public Overloads Sub SatelliteSerialIsValidForRegisterAsync(ByVal ProgramCode As String, ByVal SerialKey As String, ByVal userState As Object)
            If (Me.SatelliteSerialIsValidForRegisterOperationCompleted Is Nothing) Then
                Me.SatelliteSerialIsValidForRegisterOperationCompleted = AddressOf Me.OnSatelliteSerialIsValidForRegisterOperationCompleted
            End If
            ' ProgramCode first, SerialKey second, as in GetSatelliteSerialKey.
            Me.InvokeAsync("SatelliteSerialIsValidForRegister", New Object() {ProgramCode, SerialKey}, Me.SatelliteSerialIsValidForRegisterOperationCompleted, userState)
        End Sub

        Private Sub OnSatelliteSerialIsValidForRegisterOperationCompleted(ByVal arg As Object)
            If (Not (Me.SatelliteSerialIsValidForRegisterCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent SatelliteSerialIsValidForRegisterCompleted(Me, New SatelliteSerialIsValidForRegisterCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub

        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/RegisterSatelliteSerialKey", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped),  _
         System.Web.Services.Protocols.SoapHeaderAttribute("AuthSoapHdValue")>  _
        Public Function RegisterSatelliteSerialKey(ByVal ProjectId As Integer, ByVal ProgramCode As String, ByVal SerialKey As String) As Boolean
            ' Three arguments in order ProjectId, ProgramCode, SerialKey; unlike
            ' RegisterSatellite, ProjectId is Integer here.
            Dim results() As Object = Me.Invoke("RegisterSatelliteSerialKey", New Object() {ProjectId, ProgramCode, SerialKey})
            Return CType(results(0),Boolean)
        End Function

        Public Overloads Sub RegisterSatelliteSerialKeyAsync(ByVal ProjectId As Integer, ByVal ProgramCode As String, ByVal SerialKey As String)
            Me.RegisterSatelliteSerialKeyAsync(ProjectId, ProgramCode, SerialKey, Nothing)
        End Sub

        Public Overloads Sub RegisterSatelliteSerialKeyAsync(ByVal ProjectId As Integer, ByVal ProgramCode As String, ByVal SerialKey As String, ByVal userState As Object)
            If (Me.RegisterSatelliteSerialKeyOperationCompleted Is Nothing) Then
                Me.RegisterSatelliteSerialKeyOperationCompleted = AddressOf Me.OnRegisterSatelliteSerialKeyOperationCompleted
            End If
            ' The two String arguments follow ProjectId in the same order as the blocking call.
            Me.InvokeAsync("RegisterSatelliteSerialKey", New Object() {ProjectId, ProgramCode, SerialKey}, Me.RegisterSatelliteSerialKeyOperationCompleted, userState)
        End Sub

        Private Sub OnRegisterSatelliteSerialKeyOperationCompleted(ByVal arg As Object)
            If (Not (Me.RegisterSatelliteSerialKeyCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent RegisterSatelliteSerialKeyCompleted(Me, New RegisterSatelliteSerialKeyCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub

        <System.Web.Services.Protocols.SoapHeaderAttribute("AuthSoapHdValue"),  _
         System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/GetProjectSerialKey", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function GetProjectSerialKey(ByVal ProjectId As Integer) As CLS_SatelliteSerialKeyInfo()
            ' Returns an array of the CLS_SatelliteSerialKeyInfo type that GetSatelliteSerialKey
            ' returns singly.
            Dim results() As Object = Me.Invoke("GetProjectSerialKey", New Object() {ProjectId})
            Return CType(results(0),CLS_SatelliteSerialKeyInfo())
        End Function

        Public Overloads Sub GetProjectSerialKeyAsync(ByVal ProjectId As Integer)
            Me.GetProjectSerialKeyAsync(ProjectId, Nothing)
        End Sub

        Public Overloads Sub GetProjectSerialKeyAsync(ByVal ProjectId As Integer, ByVal userState As Object)
            If (Me.GetProjectSerialKeyOperationCompleted Is Nothing) Then
                Me.GetProjectSerialKeyOperationCompleted = AddressOf Me.OnGetProjectSerialKeyOperationCompleted
            End If
            ' Only the project id is sent; the array arrives through GetProjectSerialKeyCompleted.
            Me.InvokeAsync("GetProjectSerialKey", New Object() {ProjectId}, Me.GetProjectSerialKeyOperationCompleted, userState)
        End Sub

        Private Sub OnGetProjectSerialKeyOperationCompleted(ByVal arg As Object)
            If (Not (Me.GetProjectSerialKeyCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent GetProjectSerialKeyCompleted(Me, New GetProjectSerialKeyCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub

        <System.Web.Services.Protocols.SoapHeaderAttribute("AuthSoapHdValue"),  _
         System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/GetTrainingSatellites", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function GetTrainingSatellites() As CLS_SatelliteInfo()
            ' No arguments; the reply is converted to a CLS_SatelliteInfo array.
            Dim results() As Object = Me.Invoke("GetTrainingSatellites", New Object(-1) {})
            Return CType(results(0),CLS_SatelliteInfo())
        End Function

        Public Overloads Sub GetTrainingSatellitesAsync()
            Me.GetTrainingSatellitesAsync(Nothing)
        End Sub

        Public Overloads Sub GetTrainingSatellitesAsync(ByVal userState As Object)
            If (Me.GetTrainingSatellitesOperationCompleted Is Nothing) Then
                Me.GetTrainingSatellitesOperationCompleted = AddressOf Me.OnGetTrainingSatellitesOperationCompleted
            End If
            ' Starts the parameterless request in the background with the cached callback.
            Me.InvokeAsync("GetTrainingSatellites", New Object(-1) {}, Me.GetTrainingSatellitesOperationCompleted, userState)
        End Sub

        Private Sub OnGetTrainingSatellitesOperationCompleted(ByVal arg As Object)
            If (Not (Me.GetTrainingSatellitesCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent GetTrainingSatellitesCompleted(Me, New GetTrainingSatellitesCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub

        <System.Web.Services.Protocols.SoapHeaderAttribute("AuthSoapHdValue"),  _
         System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/CreateTrainingProject", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function CreateTrainingProject(ByVal TrainingProjectId As Integer, ByVal SerialKey As String) As Integer
            ' TrainingProjectId comes first, then SerialKey; the Integer reply is passed through.
            Dim results() As Object = Me.Invoke("CreateTrainingProject", New Object() {TrainingProjectId, SerialKey})
            Return CType(results(0),Integer)
        End Function

        Public Overloads Sub CreateTrainingProjectAsync(ByVal TrainingProjectId As Integer, ByVal SerialKey As String)
            Me.CreateTrainingProjectAsync(TrainingProjectId, SerialKey, Nothing)
        End Sub

        Public Overloads Sub CreateTrainingProjectAsync(ByVal TrainingProjectId As Integer, ByVal SerialKey As String, ByVal userState As Object)
            If (Me.CreateTrainingProjectOperationCompleted Is Nothing) Then
                Me.CreateTrainingProjectOperationCompleted = AddressOf Me.OnCreateTrainingProjectOperationCompleted
            End If
            ' Argument order follows the blocking call.
            Me.InvokeAsync("CreateTrainingProject", New Object() {TrainingProjectId, SerialKey}, Me.CreateTrainingProjectOperationCompleted, userState)
        End Sub

        Private Sub OnCreateTrainingProjectOperationCompleted(ByVal arg As Object)
            If (Not (Me.CreateTrainingProjectCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent CreateTrainingProjectCompleted(Me, New CreateTrainingProjectCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub

        <System.Web.Services.Protocols.SoapHeaderAttribute("AuthSoapHdValue"),  _
         System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/GetObtenerVersion", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function GetObtenerVersion() As System.Data.DataTable
            ' The reply is a DataTable that the serializer rebuilds from the schema and rows in
            ' the response.
            Dim results() As Object = Me.Invoke("GetObtenerVersion", New Object(-1) {})
            Return CType(results(0),System.Data.DataTable)
        End Function

        Public Overloads Sub GetObtenerVersionAsync()
            Me.GetObtenerVersionAsync(Nothing)
        End Sub

        Public Overloads Sub GetObtenerVersionAsync(ByVal userState As Object)
            If (Me.GetObtenerVersionOperationCompleted Is Nothing) Then
                Me.GetObtenerVersionOperationCompleted = AddressOf Me.OnGetObtenerVersionOperationCompleted
            End If
            ' GetObtenerVersionCompleted carries the rebuilt table.
            Me.InvokeAsync("GetObtenerVersion", New Object(-1) {}, Me.GetObtenerVersionOperationCompleted, userState)
        End Sub

        Private Sub OnGetObtenerVersionOperationCompleted(ByVal arg As Object)
            If (Not (Me.GetObtenerVersionCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent GetObtenerVersionCompleted(Me, New GetObtenerVersionCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub

        <System.Web.Services.Protocols.SoapHeaderAttribute("AuthSoapHdValue"),  _
         System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/GetVersionByLicenseAndProject", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function GetVersionByLicenseAndProject(ByVal License As String, ByVal Project As String) As System.Data.DataTable
            ' License and Project are String here, while other operations identify them with
            ' numeric ids.
            Dim results() As Object = Me.Invoke("GetVersionByLicenseAndProject", New Object() {License, Project})
            Return CType(results(0),System.Data.DataTable)
        End Function

        Public Overloads Sub GetVersionByLicenseAndProjectAsync(ByVal License As String, ByVal Project As String)
            Me.GetVersionByLicenseAndProjectAsync(License, Project, Nothing)
        End Sub

        Public Overloads Sub GetVersionByLicenseAndProjectAsync(ByVal License As String, ByVal Project As String, ByVal userState As Object)
            If (Me.GetVersionByLicenseAndProjectOperationCompleted Is Nothing) Then
                Me.GetVersionByLicenseAndProjectOperationCompleted = AddressOf Me.OnGetVersionByLicenseAndProjectOperationCompleted
            End If
            ' Both strings are sent in the order License, Project.
            Me.InvokeAsync("GetVersionByLicenseAndProject", New Object() {License, Project}, Me.GetVersionByLicenseAndProjectOperationCompleted, userState)
        End Sub

        Private Sub OnGetVersionByLicenseAndProjectOperationCompleted(ByVal arg As Object)
            If (Not (Me.GetVersionByLicenseAndProjectCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent GetVersionByLicenseAndProjectCompleted(Me, New GetVersionByLicenseAndProjectCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub

        <System.Web.Services.Protocols.SoapHeaderAttribute("AuthSoapHdValue"),  _
         System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/GetObtenerUrlDescarga", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function GetObtenerUrlDescarga(ByVal Version_Solicitada As String) As String
            ' Sends the requested version text and returns the service's String reply unchanged.
            Dim results() As Object = Me.Invoke("GetObtenerUrlDescarga", New Object() {Version_Solicitada})
            Return CType(results(0),String)
        End Function

        Public Overloads Sub GetObtenerUrlDescargaAsync(ByVal Version_Solicitada As String)
            Me.GetObtenerUrlDescargaAsync(Version_Solicitada, Nothing)
        End Sub

        Public Overloads Sub GetObtenerUrlDescargaAsync(ByVal Version_Solicitada As String, ByVal userState As Object)
            If (Me.GetObtenerUrlDescargaOperationCompleted Is Nothing) Then
                Me.GetObtenerUrlDescargaOperationCompleted = AddressOf Me.OnGetObtenerUrlDescargaOperationCompleted
            End If
            ' The single String argument is the whole payload.
            Me.InvokeAsync("GetObtenerUrlDescarga", New Object() {Version_Solicitada}, Me.GetObtenerUrlDescargaOperationCompleted, userState)
        End Sub

        Private Sub OnGetObtenerUrlDescargaOperationCompleted(ByVal arg As Object)
            If (Not (Me.GetObtenerUrlDescargaCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent GetObtenerUrlDescargaCompleted(Me, New GetObtenerUrlDescargaCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub

        <System.Web.Services.Protocols.SoapHeaderAttribute("AuthSoapHdValue"),  _
         System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/GetFoliosLicense", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function GetFoliosLicense(ByVal License As String) As Integer
            ' Takes the license as a String and returns an Integer from the service.
            Dim results() As Object = Me.Invoke("GetFoliosLicense", New Object() {License})
            Return CType(results(0),Integer)
        End Function

        Public Overloads Sub GetFoliosLicenseAsync(ByVal License As String)
            Me.GetFoliosLicenseAsync(License, Nothing)
        End Sub

        Public Overloads Sub GetFoliosLicenseAsync(ByVal License As String, ByVal userState As Object)
            If (Me.GetFoliosLicenseOperationCompleted Is Nothing) Then
                Me.GetFoliosLicenseOperationCompleted = AddressOf Me.OnGetFoliosLicenseOperationCompleted
            End If
            ' Same argument as the blocking call.
            Me.InvokeAsync("GetFoliosLicense", New Object() {License}, Me.GetFoliosLicenseOperationCompleted, userState)
        End Sub

        Private Sub OnGetFoliosLicenseOperationCompleted(ByVal arg As Object)
            If (Not (Me.GetFoliosLicenseCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent GetFoliosLicenseCompleted(Me, New GetFoliosLicenseCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub

        <System.Web.Services.Protocols.SoapHeaderAttribute("AuthSoapHdValue"),  _
         System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/SetFoliosLicense", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function SetFoliosLicense(ByVal Movimiento As CLS_FoliosControlInfo) As String
            ' The CLS_FoliosControlInfo object is serialized whole into the request; the String
            ' reply is returned without interpretation.
            Dim results() As Object = Me.Invoke("SetFoliosLicense", New Object() {Movimiento})
            Return CType(results(0),String)
        End Function

        Public Overloads Sub SetFoliosLicenseAsync(ByVal Movimiento As CLS_FoliosControlInfo)
            Me.SetFoliosLicenseAsync(Movimiento, Nothing)
        End Sub

        Public Overloads Sub SetFoliosLicenseAsync(ByVal Movimiento As CLS_FoliosControlInfo, ByVal userState As Object)
            If (Me.SetFoliosLicenseOperationCompleted Is Nothing) Then
                Me.SetFoliosLicenseOperationCompleted = AddressOf Me.OnSetFoliosLicenseOperationCompleted
            End If
            ' The object is serialized into the request when the asynchronous call is sent.
            Me.InvokeAsync("SetFoliosLicense", New Object() {Movimiento}, Me.SetFoliosLicenseOperationCompleted, userState)
        End Sub

        Private Sub OnSetFoliosLicenseOperationCompleted(ByVal arg As Object)
            If (Not (Me.SetFoliosLicenseCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent SetFoliosLicenseCompleted(Me, New SetFoliosLicenseCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub

        <System.Web.Services.Protocols.SoapHeaderAttribute("AuthSoapHdValue"),  _
         System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/GetFoliosDescargados", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function GetFoliosDescargados(ByVal IdLicencia As Integer, ByVal IdProyecto As Integer) As System.Data.DataTable
            ' IdLicencia then IdProyecto, both Integer, so a swap compiles silently; the reply is
            ' a DataTable rebuilt from the response.
            Dim results() As Object = Me.Invoke("GetFoliosDescargados", New Object() {IdLicencia, IdProyecto})
            Return CType(results(0),System.Data.DataTable)
        End Function

        Public Overloads Sub GetFoliosDescargadosAsync(ByVal IdLicencia As Integer, ByVal IdProyecto As Integer)
            Me.GetFoliosDescargadosAsync(IdLicencia, IdProyecto, Nothing)
        End Sub

        Public Overloads Sub GetFoliosDescargadosAsync(ByVal IdLicencia As Integer, ByVal IdProyecto As Integer, ByVal userState As Object)
            If (Me.GetFoliosDescargadosOperationCompleted Is Nothing) Then
                Me.GetFoliosDescargadosOperationCompleted = AddressOf Me.OnGetFoliosDescargadosOperationCompleted
            End If
            ' Argument order matches the blocking call.
            Me.InvokeAsync("GetFoliosDescargados", New Object() {IdLicencia, IdProyecto}, Me.GetFoliosDescargadosOperationCompleted, userState)
        End Sub

        Private Sub OnGetFoliosDescargadosOperationCompleted(ByVal arg As Object)
            If (Not (Me.GetFoliosDescargadosCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent GetFoliosDescargadosCompleted(Me, New GetFoliosDescargadosCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub

        <System.Web.Services.Protocols.SoapHeaderAttribute("AuthSoapHdValue"),  _
         System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/SaveInfoCambioCFDI33", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function SaveInfoCambioCFDI33(ByVal paramsString As String) As Integer
            ' Sends one string as given; the proxy does nothing beyond the XML escaping the
            ' serializer applies to any text.
            Dim results() As Object = Me.Invoke("SaveInfoCambioCFDI33", New Object() {paramsString})
            Return CType(results(0),Integer)
        End Function

        Public Overloads Sub SaveInfoCambioCFDI33Async(ByVal paramsString As String)
            Me.SaveInfoCambioCFDI33Async(paramsString, Nothing)
        End Sub

        Public Overloads Sub SaveInfoCambioCFDI33Async(ByVal paramsString As String, ByVal userState As Object)
            If (Me.SaveInfoCambioCFDI33OperationCompleted Is Nothing) Then
                Me.SaveInfoCambioCFDI33OperationCompleted = AddressOf Me.OnSaveInfoCambioCFDI33OperationCompleted
            End If
            ' The string travels as a single element, whatever its internal format.
            Me.InvokeAsync("SaveInfoCambioCFDI33", New Object() {paramsString}, Me.SaveInfoCambioCFDI33OperationCompleted, userState)
        End Sub

        Private Sub OnSaveInfoCambioCFDI33OperationCompleted(ByVal arg As Object)
            If (Not (Me.SaveInfoCambioCFDI33CompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent SaveInfoCambioCFDI33Completed(Me, New SaveInfoCambioCFDI33CompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub

        <System.Web.Services.Protocols.SoapHeaderAttribute("AuthSoapHdValue"),  _
         System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/GetTellMeProjects", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function GetTellMeProjects(ByVal SerialKey As String) As CLS_ProjectTellMeInfo()
            ' Lists records by serial key as a CLS_ProjectTellMeInfo array.
            Dim results() As Object = Me.Invoke("GetTellMeProjects", New Object() {SerialKey})
            Return CType(results(0),CLS_ProjectTellMeInfo())
        End Function

        Public Overloads Sub GetTellMeProjectsAsync(ByVal SerialKey As String)
            Me.GetTellMeProjectsAsync(SerialKey, Nothing)
        End Sub

        Public Overloads Sub GetTellMeProjectsAsync(ByVal SerialKey As String, ByVal userState As Object)
            If (Me.GetTellMeProjectsOperationCompleted Is Nothing) Then
                Me.GetTellMeProjectsOperationCompleted = AddressOf Me.OnGetTellMeProjectsOperationCompleted
            End If
            ' Same SerialKey argument as the blocking call.
            Me.InvokeAsync("GetTellMeProjects", New Object() {SerialKey}, Me.GetTellMeProjectsOperationCompleted, userState)
        End Sub

        Private Sub OnGetTellMeProjectsOperationCompleted(ByVal arg As Object)
            If (Not (Me.GetTellMeProjectsCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent GetTellMeProjectsCompleted(Me, New GetTellMeProjectsCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub

        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/RegisterTellMe", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped),  _
         System.Web.Services.Protocols.SoapHeaderAttribute("AuthSoapHdValue")>  _
        Public Function RegisterTellMe(ByVal ProjectId As Decimal, ByVal URL As String) As Long
            ' The parameter URL hides the Url property inside this method because Visual Basic
            ' names ignore case; it is only data in the request body, while the endpoint is still
            ' the base Url.
            Dim results() As Object = Me.Invoke("RegisterTellMe", New Object() {ProjectId, URL})
            ' The reply is converted to Long; a Nothing element would become 0.
            Return CType(results(0),Long)
        End Function

        Public Overloads Sub RegisterTellMeAsync(ByVal ProjectId As Decimal, ByVal URL As String)
            Me.RegisterTellMeAsync(ProjectId, URL, Nothing)
        End Sub

        Public Overloads Sub RegisterTellMeAsync(ByVal ProjectId As Decimal, ByVal URL As String, ByVal userState As Object)
            If (Me.RegisterTellMeOperationCompleted Is Nothing) Then
                Me.RegisterTellMeOperationCompleted = AddressOf Me.OnRegisterTellMeOperationCompleted
            End If
            ' Here too URL is the parameter, not the endpoint.
            Me.InvokeAsync("RegisterTellMe", New Object() {ProjectId, URL}, Me.RegisterTellMeOperationCompleted, userState)
        End Sub

        Private Sub OnRegisterTellMeOperationCompleted(ByVal arg As Object)
            If (Not (Me.RegisterTellMeCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent RegisterTellMeCompleted(Me, New RegisterTellMeCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub

        ''' <summary>
        ''' Makes the base class cancellation callable from outside; userState must be the object
        ''' passed to the Async overload. A cancelled call still reaches its OnXxxOperationCompleted
        ''' handler, with Cancelled set to True.
        ''' </summary>
        Public Shadows Sub CancelAsync(ByVal userState As Object)
            MyBase.CancelAsync(userState)
        End Sub

        ''' <summary>
        ''' Treats an endpoint as local by host name and port alone: True when the host is localhost
        ''' in any letter case and the port is 1024 or more.
        ''' </summary>
        Private Function IsLocalFileSystemWebService(ByVal url As String) As Boolean
            ' Nothing or empty means no endpoint is set yet, which counts as not local and keeps
            ' the constructor and the Url setter from parsing it.
            If ((url Is Nothing)  _
                        OrElse (url Is String.Empty)) Then
                Return false
            End If
            ' Requires an absolute URI; relative or malformed text raises UriFormatException here,
            ' and it propagates to the constructor or the Url setter that called.
            Dim wsUri As System.Uri = New System.Uri(url)
            ' Examples: localhost on port 8080 gives True; localhost with no port under http uses
            ' the default port 80 and gives False; a numeric loopback address on 8080 gives False,
            ' since only the host name is compared.
            If ((wsUri.Port >= 1024)  _
                        AndAlso (String.Compare(wsUri.Host, "localHost", System.StringComparison.OrdinalIgnoreCase) = 0)) Then
                Return true
            End If
            Return false
        End Function
    End Class

End Namespace
