' Calls a remote SOAP license service over HTTP. Each operation has a blocking method that passes
' its name and an ordered argument array to the base Invoke and casts element 0 of the reply. Each
' also has a pair of async starters that share one lazily created callback, plus a private handler
' that republishes the base completion as a typed Completed event. All operations attach the
' AuthSoapHdValue header. The constructor reads the endpoint from application settings, and the
' Url and UseDefaultCredentials overloads share a flag that decides when default Windows
' credentials are dropped.
Option Strict Off
Option Explicit On

Imports System
Imports System.ComponentModel
Imports System.Data
Imports System.Diagnostics
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.Xml.Serialization

Namespace MinetraMxLicenseService
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.3761.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.Web.Services.WebServiceBindingAttribute(Name:="ServiceSoap", [Namespace]:="http://tempuri.org/")>  _
    Partial Public Class Service
        Inherits System.Web.Services.Protocols.SoapHttpClientProtocol
        
        ''' <summary>
        ''' Proxy for the ServiceSoap binding. Every web method below is marked
        ''' SoapHeaderAttribute("AuthSoapHdValue"), and that attribute finds this header by member
        ''' name through reflection. Renaming the AuthSoapHdValue property therefore breaks every
        ''' call. Assign the header before the first call that needs it, because it is read when
        ''' each request is built.
        ''' </summary>
        Private AuthSoapHdValueField As AuthSoapHd
        
        ''' <summary>
        ''' One cached completion delegate per operation. It is created on the first async call of
        ''' that operation and reused afterwards, so every pending call of the operation shares it.
        ''' Calls are told apart only by the userState they were started with.
        ''' </summary>
        Private HelloWorldOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' Assigned in one place only, the two-argument GetLicenseOwnerAsync, which the
        ''' one-argument overload reaches by forwarding. A client that only ever calls the blocking
        ''' GetLicenseOwner leaves this field Nothing for its whole life.
        ''' </summary>
        Private GetLicenseOwnerOperationCompleted As System.Threading.SendOrPostCallback
        
        Private CreateProjectOperationCompleted As System.Threading.SendOrPostCallback
        
        Private UpdateProjectVersionOperationCompleted As System.Threading.SendOrPostCallback
        
        Private GetProjectsOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' Kept separate from GetProjectsOperationCompleted even though both operations take the
        ''' same SerialKey. A GetLicense completion is therefore reported only through
        ''' GetLicenseCompleted and never through GetProjectsCompleted.
        ''' </summary>
        Private GetLicenseOperationCompleted As System.Threading.SendOrPostCallback
        
        Private CanCreateNewProjectOperationCompleted As System.Threading.SendOrPostCallback
        
        Private VerifyLicenseExpirationOperationCompleted As System.Threading.SendOrPostCallback
        
        Private SaveSecurityInfoOperationCompleted As System.Threading.SendOrPostCallback
        
        Private RecoverSecurityCodeOperationCompleted As System.Threading.SendOrPostCallback
        
        Private GetMinetraConnectionInfoOperationCompleted As System.Threading.SendOrPostCallback
        
        Private GetDatabaseUseOperationCompleted As System.Threading.SendOrPostCallback
        
        Private DeleteProjectOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' GetProject and GetProjectByCode return the same CLS_ProjectInfo type but keep their own
        ''' callback fields. Handlers attached to one of their Completed events never see the other
        ''' operation's results.
        ''' </summary>
        Private GetProjectOperationCompleted As System.Threading.SendOrPostCallback
        
        Private GetProjectByCodeOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' LoadBlacklist and LoadBlacklistIndividual have the same empty argument list and Integer
        ''' result. Pointing both at one field would send every completion of either to whichever
        ''' handler was assigned to that field first.
        ''' </summary>
        Private LoadBlacklistOperationCompleted As System.Threading.SendOrPostCallback
        
        Private LoadBlacklistIndividualOperationCompleted As System.Threading.SendOrPostCallback
        
        Private ExistsRFCOperationCompleted As System.Threading.SendOrPostCallback
        
        Private ListasRFCOperationCompleted As System.Threading.SendOrPostCallback
        
        Private CreateDemoLicenseOperationCompleted As System.Threading.SendOrPostCallback
        
        Private GetSatelliteSerialKeyOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' Shared by both RegisterSatelliteAsync overloads. It is the only route by which the Long
        ''' result of an async RegisterSatellite call reaches RegisterSatelliteCompleted.
        ''' </summary>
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
        
        ''' <summary>
        ''' GetFoliosLicense and SetFoliosLicense each keep a callback of their own. A pending read
        ''' and a pending write on the same client therefore report through different events and
        ''' cannot be mixed up.
        ''' </summary>
        Private GetFoliosLicenseOperationCompleted As System.Threading.SendOrPostCallback
        
        Private SetFoliosLicenseOperationCompleted As System.Threading.SendOrPostCallback
        
        Private GetFoliosDescargadosOperationCompleted As System.Threading.SendOrPostCallback
        
        Private SaveInfoCambioCFDI33OperationCompleted As System.Threading.SendOrPostCallback
        
        Private GetTellMeProjectsOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' Last of the callback fields. A new operation added to this class needs a field of this
        ''' kind plus a Completed event, two async overloads and an OnXxxOperationCompleted handler.
        ''' Without the field, its async starter has no callback to pass to InvokeAsync.
        ''' </summary>
        Private RegisterTellMeOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' Records whether UseDefaultCredentials was chosen by a caller rather than switched on by
        ''' the constructor. The Url setter only clears default credentials that were switched on
        ''' automatically. It never clears credentials a caller set.
        ''' </summary>
        Private useDefaultCredentialsSetExplicitly As Boolean
        
        ''' <summary>
        ''' The endpoint comes from application settings. A localhost URL on port 1024 or above gets
        ''' the current Windows credentials automatically. Any other URL leaves credentials at the
        ''' base default and marks the choice as explicit, so later Url changes never touch them.
        ''' </summary>
        Public Sub New()
            ' Runs the SoapHttpClientProtocol constructor first, so the base Url and
            ' UseDefaultCredentials hold their base defaults when the assignment below reads
            ' MyBase.Url.
            MyBase.New
            ' This assignment goes through the overloaded Url setter. MyBase.Url is still Nothing
            ' at this point, and IsLocalFileSystemWebService maps Nothing to False. So the
            ' setter's clearing branch cannot fire on this first assignment.
            Me.Url = Global.LORVAVEX.MINETRA.CoreFoundation.My.Settings.PrivoRia_MinetraLicenseService_Service
            If (Me.IsLocalFileSystemWebService(Me.Url) = true) Then
                ' The overloaded UseDefaultCredentials setter marks the value as explicit, and the
                ' next line undoes that. Keep the two lines in this order. If they were swapped,
                ' the flag would stay True, and a later move to a remote URL would keep sending
                ' default credentials.
                Me.UseDefaultCredentials = true
                ' After this line the object is in the one state in which a later Url assignment
                ' can switch default credentials back off: UseDefaultCredentials True, flag False,
                ' current URL local.
                Me.useDefaultCredentialsSetExplicitly = false
            Else
                ' Remote endpoint. Only the flag is set; UseDefaultCredentials keeps its
                ' base-class default.
                Me.useDefaultCredentialsSetExplicitly = true
            End If
        End Sub
        
        ''' <summary>
        ''' This value is sent as the SOAP header of every call in this class. It is read at call
        ''' time, so a change affects only requests started after the change.
        ''' </summary>
        Public Property AuthSoapHdValue() As AuthSoapHd
            Get
                ' Returns whatever the setter last stored. That is Nothing until a caller assigns
                ' a header, because the constructor never sets one.
                Return Me.AuthSoapHdValueField
            End Get
            Set
                ' No check is made: Nothing is stored like any other value. The setter touches no
                ' other state, so changing the header never affects Url or the credential flag.
                Me.AuthSoapHdValueField = value
            End Set
        End Property
        
        ''' <summary>
        ''' Overloads the base Url so that moving from an automatically credentialed local endpoint
        ''' to a remote one drops those credentials. Example: built against localhost:8080 with no
        ''' explicit choice, then Url set to a remote host, gives UseDefaultCredentials = False.
        ''' Built against a remote host, the value never changes here.
        ''' </summary>
        Public Overloads Property Url() As String
            Get
                ' Only the setter adds behaviour; the getter reports the base value. Right after
                ' construction that value is the endpoint taken from application settings.
                Return MyBase.Url
            End Get
            Set
                ' The test reads MyBase.Url before it is overwritten below. Assigning first would
                ' compare the new URL with itself, and the credentials would never be cleared. All
                ' three conditions must hold: old URL local, no explicit choice, new URL not
                ' local.
                If (((Me.IsLocalFileSystemWebService(MyBase.Url) = true)  _
                            AndAlso (Me.useDefaultCredentialsSetExplicitly = false))  _
                            AndAlso (Me.IsLocalFileSystemWebService(value) = false)) Then
                    ' Writes the base property directly so the explicit flag stays False. Going
                    ' through Me.UseDefaultCredentials would mark the value as explicit and freeze
                    ' it.
                    MyBase.UseDefaultCredentials = false
                End If
                ' Runs in every case, after the credential test. Example: old URL localhost:8080,
                ' flag False, new URL localhost:9000. The new URL is also local, so the If fails,
                ' default credentials stay on, and only the address changes.
                MyBase.Url = value
            End Set
        End Property
        
        ''' <summary>
        ''' Any assignment by a caller, True or False, pins the value. After that the Url setter
        ''' never changes it.
        ''' </summary>
        Public Overloads Property UseDefaultCredentials() As Boolean
            Get
                ' Reports the base value. The constructor may have switched it on, or the Url
                ' setter may have switched it off, without this flag changing, so the getter alone
                ' cannot tell which path set it.
                Return MyBase.UseDefaultCredentials
            End Get
            Set
                ' Writes the base first and then pins the flag. Example: a caller sets False while
                ' on localhost:8080, so the flag becomes True. A later move to a remote host
                ' leaves False in place, and a move back to localhost does not turn it on, because
                ' only the constructor switches it on automatically.
                MyBase.UseDefaultCredentials = value
                ' Set on True and False alike. The only place that puts this flag back to False is
                ' the constructor's local branch, so once a caller has assigned the property, no
                ' later Url change in this class alters it.
                Me.useDefaultCredentialsSetExplicitly = true
            End Set
        End Property
        
        ''' <summary>
        ''' Each Completed event fires once per async call, carrying that call's userState. VB backs
        ''' each event with a hidden field named after it plus "Event", and the
        ''' OnXxxOperationCompleted handlers test that field. Renaming an event therefore means
        ''' renaming that reference too.
        ''' </summary>
        Public Event HelloWorldCompleted As HelloWorldCompletedEventHandler
        
        ''' <summary>
        ''' Attach handlers before starting GetLicenseOwnerAsync. The completion handler reads this
        ''' event's backing field only when the completion runs, so a handler added after that point
        ''' misses the result.
        ''' </summary>
        Public Event GetLicenseOwnerCompleted As GetLicenseOwnerCompletedEventHandler
        
        ''' <summary>
        ''' Raised only by async CreateProject calls. The blocking CreateProject returns its Integer
        ''' directly and raises nothing.
        ''' </summary>
        Public Event CreateProjectCompleted As CreateProjectCompletedEventHandler
        
        ''' <summary>
        ''' With several handlers attached, RaiseEvent calls them in the order they were added, all
        ''' with the same sender and the same args object.
        ''' </summary>
        Public Event UpdateProjectVersionCompleted As UpdateProjectVersionCompletedEventHandler
        
        ''' <summary>
        ''' If one handler throws, the handlers after it are not called. The exception then leaves
        ''' OnGetProjectsOperationCompleted on the thread to which the completion was posted.
        ''' </summary>
        Public Event GetProjectsCompleted As GetProjectsCompletedEventHandler
        
        ''' <summary>
        ''' The sender is always this client instance. A handler shared by several clients can
        ''' therefore tell them apart by sender as well as by userState.
        ''' </summary>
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
        
        ''' <summary>
        ''' Handlers get the DataTable only through the event args. The client keeps no reference to
        ''' it after raising the event.
        ''' </summary>
        Public Event GetObtenerVersionCompleted As GetObtenerVersionCompletedEventHandler
        
        Public Event GetVersionByLicenseAndProjectCompleted As GetVersionByLicenseAndProjectCompletedEventHandler
        
        Public Event GetObtenerUrlDescargaCompleted As GetObtenerUrlDescargaCompletedEventHandler
        
        Public Event GetFoliosLicenseCompleted As GetFoliosLicenseCompletedEventHandler
        
        Public Event SetFoliosLicenseCompleted As SetFoliosLicenseCompletedEventHandler
        
        Public Event GetFoliosDescargadosCompleted As GetFoliosDescargadosCompletedEventHandler
        
        Public Event SaveInfoCambioCFDI33Completed As SaveInfoCambioCFDI33CompletedEventHandler
        
        Public Event GetTellMeProjectsCompleted As GetTellMeProjectsCompletedEventHandler
        
        ''' <summary>
        ''' Detach handlers with RemoveHandler when a subscriber should be released before the
        ''' client. An attached handler keeps its target object reachable for as long as the client
        ''' is.
        ''' </summary>
        Public Event RegisterTellMeCompleted As RegisterTellMeCompletedEventHandler
        
        ''' <summary>
        ''' Takes no arguments and returns the server's string unchanged. The auth header is still
        ''' attached.
        ''' </summary>
        <System.Web.Services.Protocols.SoapHeaderAttribute("AuthSoapHdValue"),  _
         System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/HelloWorld", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function HelloWorld() As String
            ' New Object(-1) {} is an empty argument array: the upper bound is -1, so it holds
            ' zero elements. Operations without parameters pass this array.
            Dim results() As Object = Me.Invoke("HelloWorld", New Object(-1) {})
            ' With the Wrapped parameter style the return value is always element 0 of results.
            ' The String cast leaves Nothing as Nothing and throws InvalidCastException for any
            ' other type.
            Return CType(results(0),String)
        End Function
        
        ''' <summary>
        ''' Passes Nothing as userState. A caller that needs to cancel the call, or tell it apart
        ''' from another pending call, uses the overload below.
        ''' </summary>
        Public Overloads Sub HelloWorldAsync()
            Me.HelloWorldAsync(Nothing)
        End Sub
        
        ''' <summary>
        ''' Event-based async pattern: completion is posted through the synchronization context
        ''' captured when this is called. When started on a UI thread, the Completed event is raised
        ''' on that thread. Calls pending at the same time need distinct userState objects; reusing
        ''' one that is still pending throws ArgumentException.
        ''' </summary>
        Public Overloads Sub HelloWorldAsync(ByVal userState As Object)
            ' Creates the delegate lazily, once per client instance. Later calls reuse it.
            If (Me.HelloWorldOperationCompleted Is Nothing) Then
                ' The private handler is reached only through this delegate. Nothing else in the
                ' class calls OnHelloWorldOperationCompleted directly.
                Me.HelloWorldOperationCompleted = AddressOf Me.OnHelloWorldOperationCompleted
            End If
            ' Returns once the request has been started, and the string arrives later only through
            ' HelloWorldCompleted. A SOAP fault or network failure of this call does not escape
            ' here; it comes back as the event's Error.
            Me.InvokeAsync("HelloWorld", New Object(-1) {}, Me.HelloWorldOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' Runs once for each call that completes, fails or is cancelled. If no handler is
        ''' attached, the result and any error are dropped silently.
        ''' </summary>
        Private Sub OnHelloWorldOperationCompleted(ByVal arg As Object)
            ' Reads the hidden HelloWorldCompletedEvent field. When no handler is attached, no
            ' event args object is built at all.
            If (Not (Me.HelloWorldCompletedEvent) Is Nothing) Then
                ' Callbacks handed to InvokeAsync always receive an InvokeCompletedEventArgs, so
                ' this cast holds for every call started above.
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Results, Error, Cancelled and UserState are passed on unchanged. Error holds the
                ' SOAP fault or transport failure of that call; Results is only meaningful when
                ' Error is Nothing and Cancelled is False.
                RaiseEvent HelloWorldCompleted(Me, New HelloWorldCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' In the Wrapped document/literal style, the parameter names of this signature become the
        ''' XML element names of the request. Renaming LicenseId changes the wire format. The Object
        ''' array must list the arguments in signature order. A server fault is thrown as
        ''' SoapException and a transport failure as WebException.
        ''' </summary>
        <System.Web.Services.Protocols.SoapHeaderAttribute("AuthSoapHdValue"),  _
         System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/GetLicenseOwner", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function GetLicenseOwner(ByVal LicenseId As Integer) As CLS_ClientInfo
            ' The string must equal this method's own name, because Invoke uses it to look up the
            ' method's SOAP attributes and parameter list. Renaming GetLicenseOwner without
            ' updating the string makes the call fail. Invoke blocks the calling thread until the
            ' reply arrives or the Timeout property elapses.
            Dim results() As Object = Me.Invoke("GetLicenseOwner", New Object() {LicenseId})
            ' Reference cast. A nil response gives Nothing, which callers must check before
            ' reading any member.
            Return CType(results(0),CLS_ClientInfo)
        End Function
        
        ''' <summary>
        ''' Shares the callback field and the GetLicenseOwnerCompleted event with the overload
        ''' below, because it does nothing but forward to it.
        ''' </summary>
        Public Overloads Sub GetLicenseOwnerAsync(ByVal LicenseId As Integer)
            ' Forwarding instead of repeating the InvokeAsync call keeps the operation name and
            ' argument order in one place for both overloads.
            Me.GetLicenseOwnerAsync(LicenseId, Nothing)
        End Sub
        
        ''' <summary>
        ''' LicenseId is boxed into the argument array when this runs, so its value is fixed at the
        ''' start of the call.
        ''' </summary>
        Public Overloads Sub GetLicenseOwnerAsync(ByVal LicenseId As Integer, ByVal userState As Object)
            If (Me.GetLicenseOwnerOperationCompleted Is Nothing) Then
                Me.GetLicenseOwnerOperationCompleted = AddressOf Me.OnGetLicenseOwnerOperationCompleted
            End If
            ' Operation name and argument order match the blocking GetLicenseOwner. The two
            ' methods and the signature must be kept in step.
            Me.InvokeAsync("GetLicenseOwner", New Object() {LicenseId}, Me.GetLicenseOwnerOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' The Object parameter is dictated by the SendOrPostCallback delegate type, which is why
        ''' the argument has to be cast before use.
        ''' </summary>
        Private Sub OnGetLicenseOwnerOperationCompleted(ByVal arg As Object)
            ' Not ... Is Nothing is true when at least one handler is attached to
            ' GetLicenseOwnerCompleted.
            If (Not (Me.GetLicenseOwnerCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Hands on the whole Results array, not the element 0 that the blocking method
                ' returns.
                RaiseEvent GetLicenseOwnerCompleted(Me, New GetLicenseOwnerCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' The whole CLS_ProjectInfo is serialized by XmlSerializer as one element named
        ''' ProjectInfo. Only its public read/write members and fields travel.
        ''' </summary>
        <System.Web.Services.Protocols.SoapHeaderAttribute("AuthSoapHdValue"),  _
         System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/CreateProject", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function CreateProject(ByVal ProjectInfo As CLS_ProjectInfo) As Integer
            ' ProjectInfo fills the one slot of the array, and its public members are written out
            ' when Invoke builds the request. A Nothing ProjectInfo is not rejected by this
            ' method.
            Dim results() As Object = Me.Invoke("CreateProject", New Object() {ProjectInfo})
            ' Option Strict Off lets CType turn an Object holding Nothing into 0 instead of
            ' throwing. A zero here therefore cannot be told apart from an empty result.
            Return CType(results(0),Integer)
        End Function
        
        Public Overloads Sub CreateProjectAsync(ByVal ProjectInfo As CLS_ProjectInfo)
            Me.CreateProjectAsync(ProjectInfo, Nothing)
        End Sub
        
        ''' <summary>
        ''' The ProjectInfo reference is captured when the call starts and serialized on a worker
        ''' path. Changing the object before completion can change what is sent.
        ''' </summary>
        Public Overloads Sub CreateProjectAsync(ByVal ProjectInfo As CLS_ProjectInfo, ByVal userState As Object)
            If (Me.CreateProjectOperationCompleted Is Nothing) Then
                Me.CreateProjectOperationCompleted = AddressOf Me.OnCreateProjectOperationCompleted
            End If
            ' Passes the same single-element array shape as the blocking CreateProject. The
            ' Integer result reaches callers only inside the CreateProjectCompleted args.
            Me.InvokeAsync("CreateProject", New Object() {ProjectInfo}, Me.CreateProjectOperationCompleted, userState)
        End Sub
        
        Private Sub OnCreateProjectOperationCompleted(ByVal arg As Object)
            If (Not (Me.CreateProjectCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent CreateProjectCompleted(Me, New CreateProjectCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' The attribute order differs from the neighbouring methods, but it has no effect. The
        ''' element names ProjectId and ProductVersion come from the parameter names.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/UpdateProjectVersion", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped),  _
         System.Web.Services.Protocols.SoapHeaderAttribute("AuthSoapHdValue")>  _
        Public Function UpdateProjectVersion(ByVal ProjectId As Integer, ByVal ProductVersion As String) As Boolean
            ' The Object array is not type-checked at compile time. Putting ProductVersion before
            ' ProjectId would still compile and would fail only when the request is serialized.
            Dim results() As Object = Me.Invoke("UpdateProjectVersion", New Object() {ProjectId, ProductVersion})
            ' CType of an Object holding Nothing to Boolean gives False, so False also covers an
            ' empty result.
            Return CType(results(0),Boolean)
        End Function
        
        Public Overloads Sub UpdateProjectVersionAsync(ByVal ProjectId As Integer, ByVal ProductVersion As String)
            Me.UpdateProjectVersionAsync(ProjectId, ProductVersion, Nothing)
        End Sub
        
        Public Overloads Sub UpdateProjectVersionAsync(ByVal ProjectId As Integer, ByVal ProductVersion As String, ByVal userState As Object)
            If (Me.UpdateProjectVersionOperationCompleted Is Nothing) Then
                Me.UpdateProjectVersionOperationCompleted = AddressOf Me.OnUpdateProjectVersionOperationCompleted
            End If
            ' ProductVersion is sent as given, including Nothing. Neither this starter nor the
            ' blocking method checks it.
            Me.InvokeAsync("UpdateProjectVersion", New Object() {ProjectId, ProductVersion}, Me.UpdateProjectVersionOperationCompleted, userState)
        End Sub
        
        Private Sub OnUpdateProjectVersionOperationCompleted(ByVal arg As Object)
            If (Not (Me.UpdateProjectVersionCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent UpdateProjectVersionCompleted(Me, New UpdateProjectVersionCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Returns an array. The cast keeps Nothing as Nothing, so check the result before
        ''' iterating.
        ''' </summary>
        <System.Web.Services.Protocols.SoapHeaderAttribute("AuthSoapHdValue"),  _
         System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/GetProjects", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function GetProjects(ByVal SerialKey As String) As CLS_ProjectInfo()
            ' Same one-string argument shape as GetLicense, CanCreateNewProject and
            ' VerifyLicenseExpiration. Only the operation name and the result type differ.
            Dim results() As Object = Me.Invoke("GetProjects", New Object() {SerialKey})
            ' CType to an array type is a reference conversion. The array the serializer built is
            ' returned as is, without copying its elements.
            Return CType(results(0),CLS_ProjectInfo())
        End Function
        
        Public Overloads Sub GetProjectsAsync(ByVal SerialKey As String)
            Me.GetProjectsAsync(SerialKey, Nothing)
        End Sub
        
        Public Overloads Sub GetProjectsAsync(ByVal SerialKey As String, ByVal userState As Object)
            If (Me.GetProjectsOperationCompleted Is Nothing) Then
                Me.GetProjectsOperationCompleted = AddressOf Me.OnGetProjectsOperationCompleted
            End If
            ' The array result of an async call is not cast here. It reaches handlers inside the
            ' GetProjectsCompleted args.
            Me.InvokeAsync("GetProjects", New Object() {SerialKey}, Me.GetProjectsOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' Runs once per completed GetProjectsAsync call, on the context captured when that call
        ''' started.
        ''' </summary>
        Private Sub OnGetProjectsOperationCompleted(ByVal arg As Object)
            If (Not (Me.GetProjectsCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent GetProjectsCompleted(Me, New GetProjectsCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' GetLicense and GetProjects both take the same SerialKey string. Neither trims or
        ''' validates it here; it travels as given.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/GetLicense", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped),  _
         System.Web.Services.Protocols.SoapHeaderAttribute("AuthSoapHdValue")>  _
        Public Function GetLicense(ByVal SerialKey As String) As CLS_LicenseInfo
            Dim results() As Object = Me.Invoke("GetLicense", New Object() {SerialKey})
            ' A Nothing result is returned to the caller without any check or substitute object.
            Return CType(results(0),CLS_LicenseInfo)
        End Function
        
        Public Overloads Sub GetLicenseAsync(ByVal SerialKey As String)
            Me.GetLicenseAsync(SerialKey, Nothing)
        End Sub
        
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
        
        ''' <summary>
        ''' Boolean result; see the note on CType and Nothing above.
        ''' </summary>
        <System.Web.Services.Protocols.SoapHeaderAttribute("AuthSoapHdValue"),  _
         System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/CanCreateNewProject", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function CanCreateNewProject(ByVal SerialKey As String) As Boolean
            ' Blocks until the answer arrives. An exception from Invoke leaves this method before
            ' the cast, so a failed call never returns a default False.
            Dim results() As Object = Me.Invoke("CanCreateNewProject", New Object() {SerialKey})
            Return CType(results(0),Boolean)
        End Function
        
        Public Overloads Sub CanCreateNewProjectAsync(ByVal SerialKey As String)
            Me.CanCreateNewProjectAsync(SerialKey, Nothing)
        End Sub
        
        Public Overloads Sub CanCreateNewProjectAsync(ByVal SerialKey As String, ByVal userState As Object)
            If (Me.CanCreateNewProjectOperationCompleted Is Nothing) Then
                Me.CanCreateNewProjectOperationCompleted = AddressOf Me.OnCanCreateNewProjectOperationCompleted
            End If
            ' Async calls started on one client are independent. This call and any call started
            ' before its completion may finish in either order, so work that depends on this
            ' answer belongs in the CanCreateNewProjectCompleted handler.
            Me.InvokeAsync("CanCreateNewProject", New Object() {SerialKey}, Me.CanCreateNewProjectOperationCompleted, userState)
        End Sub
        
        Private Sub OnCanCreateNewProjectOperationCompleted(ByVal arg As Object)
            If (Not (Me.CanCreateNewProjectCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent CanCreateNewProjectCompleted(Me, New CanCreateNewProjectCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Returns a String whose content is produced by the server. This proxy does not parse it.
        ''' </summary>
        <System.Web.Services.Protocols.SoapHeaderAttribute("AuthSoapHdValue"),  _
         System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/VerifyLicenseExpiration", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function VerifyLicenseExpiration(ByVal SerialKey As String) As String
            ' Only SerialKey is sent. Blocking behaviour and header handling are the same as for
            ' GetLicense.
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
            Me.InvokeAsync("VerifyLicenseExpiration", New Object() {SerialKey}, Me.VerifyLicenseExpirationOperationCompleted, userState)
        End Sub
        
        Private Sub OnVerifyLicenseExpirationOperationCompleted(ByVal arg As Object)
            If (Not (Me.VerifyLicenseExpirationCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Builds a new args object for every completion. A handler may keep it, and a
                ' later call's completion will not overwrite it.
                RaiseEvent VerifyLicenseExpirationCompleted(Me, New VerifyLicenseExpirationCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Five arguments, sent in this order as elements named after the parameters. SecurityCode,
        ''' Email, SecretQuestion and SecretAnswer are all strings, so swapping two of them compiles
        ''' and sends the wrong values. The values go into the request body exactly as given.
        ''' </summary>
        <System.Web.Services.Protocols.SoapHeaderAttribute("AuthSoapHdValue"),  _
         System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/SaveSecurityInfo", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function SaveSecurityInfo(ByVal LicenseId As Integer, ByVal SecurityCode As String, ByVal Email As String, ByVal SecretQuestion As String, ByVal SecretAnswer As String) As Boolean
            ' This array and the one in the six-argument async overload each list the same five
            ' values independently. If a parameter is added or reordered, both must be changed
            ' together.
            Dim results() As Object = Me.Invoke("SaveSecurityInfo", New Object() {LicenseId, SecurityCode, Email, SecretQuestion, SecretAnswer})
            ' Returned directly. None of the four strings is echoed back, so this Boolean is the
            ' only feedback the caller gets.
            Return CType(results(0),Boolean)
        End Function
        
        Public Overloads Sub SaveSecurityInfoAsync(ByVal LicenseId As Integer, ByVal SecurityCode As String, ByVal Email As String, ByVal SecretQuestion As String, ByVal SecretAnswer As String)
            Me.SaveSecurityInfoAsync(LicenseId, SecurityCode, Email, SecretQuestion, SecretAnswer, Nothing)
        End Sub
        
        ''' <summary>
        ''' Takes the same five values plus userState. The string references are captured when the
        ''' call starts, and strings cannot change afterwards, so the request content is fixed at
        ''' this point.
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
        
        ''' <summary>
        ''' Takes only the LicenseId. Its Boolean result follows the CType rule above.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/RecoverSecurityCode", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped),  _
         System.Web.Services.Protocols.SoapHeaderAttribute("AuthSoapHdValue")>  _
        Public Function RecoverSecurityCode(ByVal LicenseId As Integer) As Boolean
            ' Only LicenseId travels. SaveSecurityInfo and RecoverSecurityCode both send the
            ' Integer id under the element name LicenseId.
            Dim results() As Object = Me.Invoke("RecoverSecurityCode", New Object() {LicenseId})
            ' Read the same way as SaveSecurityInfo's result; no other value from the reply is
            ' kept.
            Return CType(results(0),Boolean)
        End Function
        
        Public Overloads Sub RecoverSecurityCodeAsync(ByVal LicenseId As Integer)
            Me.RecoverSecurityCodeAsync(LicenseId, Nothing)
        End Sub
        
        Public Overloads Sub RecoverSecurityCodeAsync(ByVal LicenseId As Integer, ByVal userState As Object)
            If (Me.RecoverSecurityCodeOperationCompleted Is Nothing) Then
                Me.RecoverSecurityCodeOperationCompleted = AddressOf Me.OnRecoverSecurityCodeOperationCompleted
            End If
            Me.InvokeAsync("RecoverSecurityCode", New Object() {LicenseId}, Me.RecoverSecurityCodeOperationCompleted, userState)
        End Sub
        
        Private Sub OnRecoverSecurityCodeOperationCompleted(ByVal arg As Object)
            If (Not (Me.RecoverSecurityCodeCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent RecoverSecurityCodeCompleted(Me, New RecoverSecurityCodeCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' No arguments; returns a CLS_ServerInfo reference, which may be Nothing.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/GetMinetraConnectionInfo", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped),  _
         System.Web.Services.Protocols.SoapHeaderAttribute("AuthSoapHdValue")>  _
        Public Function GetMinetraConnectionInfo() As CLS_ServerInfo
            ' An empty array is still required: Invoke expects one element per parameter, and this
            ' method has none.
            Dim results() As Object = Me.Invoke("GetMinetraConnectionInfo", New Object(-1) {})
            Return CType(results(0),CLS_ServerInfo)
        End Function
        
        Public Overloads Sub GetMinetraConnectionInfoAsync()
            Me.GetMinetraConnectionInfoAsync(Nothing)
        End Sub
        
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
        
        ''' <summary>
        ''' Integer result. A zero may also mean an empty response, under the CType rule above.
        ''' </summary>
        <System.Web.Services.Protocols.SoapHeaderAttribute("AuthSoapHdValue"),  _
         System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/GetDatabaseUse", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function GetDatabaseUse(ByVal ProjectId As Integer) As Integer
            ' ProjectId is boxed as Integer, matching this parameter. The satellite operations
            ' that declare Decimal need a Decimal in their arrays instead.
            Dim results() As Object = Me.Invoke("GetDatabaseUse", New Object() {ProjectId})
            ' Returned without range checks; a negative value from the server passes through
            ' unchanged.
            Return CType(results(0),Integer)
        End Function
        
        Public Overloads Sub GetDatabaseUseAsync(ByVal ProjectId As Integer)
            Me.GetDatabaseUseAsync(ProjectId, Nothing)
        End Sub
        
        Public Overloads Sub GetDatabaseUseAsync(ByVal ProjectId As Integer, ByVal userState As Object)
            If (Me.GetDatabaseUseOperationCompleted Is Nothing) Then
                Me.GetDatabaseUseOperationCompleted = AddressOf Me.OnGetDatabaseUseOperationCompleted
            End If
            Me.InvokeAsync("GetDatabaseUse", New Object() {ProjectId}, Me.GetDatabaseUseOperationCompleted, userState)
        End Sub
        
        Private Sub OnGetDatabaseUseOperationCompleted(ByVal arg As Object)
            If (Not (Me.GetDatabaseUseCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent GetDatabaseUseCompleted(Me, New GetDatabaseUseCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Boolean result; False also covers an empty response.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/DeleteProject", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped),  _
         System.Web.Services.Protocols.SoapHeaderAttribute("AuthSoapHdValue")>  _
        Public Function DeleteProject(ByVal ProjectId As Integer) As Boolean
            ' A SOAP fault or transport failure throws out of Invoke, so the Boolean cast below is
            ' reached only when a reply was read.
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
            ' Like every async starter here, this returns before the server has acted. The outcome
            ' is known only in DeleteProjectCompleted.
            Me.InvokeAsync("DeleteProject", New Object() {ProjectId}, Me.DeleteProjectOperationCompleted, userState)
        End Sub
        
        Private Sub OnDeleteProjectOperationCompleted(ByVal arg As Object)
            If (Not (Me.DeleteProjectCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent DeleteProjectCompleted(Me, New DeleteProjectCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' GetProject looks up by integer id, and GetProjectByCode below looks up by serial key
        ''' plus code. Both return a single CLS_ProjectInfo that may be Nothing.
        ''' </summary>
        <System.Web.Services.Protocols.SoapHeaderAttribute("AuthSoapHdValue"),  _
         System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/GetProject", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function GetProject(ByVal ProjectId As Integer) As CLS_ProjectInfo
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
            ' The table of pending userState tokens belongs to the client instance. A token still
            ' pending on any operation of this client cannot be reused here either.
            Me.InvokeAsync("GetProject", New Object() {ProjectId}, Me.GetProjectOperationCompleted, userState)
        End Sub
        
        Private Sub OnGetProjectOperationCompleted(ByVal arg As Object)
            If (Not (Me.GetProjectCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' UserState is passed back unchanged: it is the same object reference the caller
                ' gave to GetProjectAsync.
                RaiseEvent GetProjectCompleted(Me, New GetProjectCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' SerialKey comes first and ProjectCode second. Both are strings, so a swapped call
        ''' compiles.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/GetProjectByCode", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped),  _
         System.Web.Services.Protocols.SoapHeaderAttribute("AuthSoapHdValue")>  _
        Public Function GetProjectByCode(ByVal SerialKey As String, ByVal ProjectCode As String) As CLS_ProjectInfo
            ' The array repeats the signature order, SerialKey then ProjectCode. Invoke pairs
            ' elements with parameters by position only.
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
            Me.InvokeAsync("GetProjectByCode", New Object() {SerialKey, ProjectCode}, Me.GetProjectByCodeOperationCompleted, userState)
        End Sub
        
        Private Sub OnGetProjectByCodeOperationCompleted(ByVal arg As Object)
            If (Not (Me.GetProjectByCodeCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent GetProjectByCodeCompleted(Me, New GetProjectByCodeCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' No arguments; returns an Integer. LoadBlacklist and LoadBlacklistIndividual share this
        ''' shape, and only the operation name differs.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/LoadBlacklist", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped),  _
         System.Web.Services.Protocols.SoapHeaderAttribute("AuthSoapHdValue")>  _
        Public Function LoadBlacklist() As Integer
            ' Sends only the operation name and the auth header. No request values come from the
            ' caller.
            Dim results() As Object = Me.Invoke("LoadBlacklist", New Object(-1) {})
            ' The Integer comes back unchanged. What its value means is decided by the server, not
            ' here.
            Return CType(results(0),Integer)
        End Function
        
        Public Overloads Sub LoadBlacklistAsync()
            Me.LoadBlacklistAsync(Nothing)
        End Sub
        
        Public Overloads Sub LoadBlacklistAsync(ByVal userState As Object)
            If (Me.LoadBlacklistOperationCompleted Is Nothing) Then
                Me.LoadBlacklistOperationCompleted = AddressOf Me.OnLoadBlacklistOperationCompleted
            End If
            Me.InvokeAsync("LoadBlacklist", New Object(-1) {}, Me.LoadBlacklistOperationCompleted, userState)
        End Sub
        
        Private Sub OnLoadBlacklistOperationCompleted(ByVal arg As Object)
            If (Not (Me.LoadBlacklistCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent LoadBlacklistCompleted(Me, New LoadBlacklistCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Same shape as LoadBlacklist, with a separate SOAP action. The action strings here must
        ''' match the server's exactly.
        ''' </summary>
        <System.Web.Services.Protocols.SoapHeaderAttribute("AuthSoapHdValue"),  _
         System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/LoadBlacklistIndividual", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function LoadBlacklistIndividual() As Integer
            ' Differs from LoadBlacklist only in the name string. Reusing "LoadBlacklist" here
            ' would still compile, and Invoke would then call the other operation.
            Dim results() As Object = Me.Invoke("LoadBlacklistIndividual", New Object(-1) {})
            ' Returned as is. Callers tell the two blacklist results apart only by which method
            ' they called.
            Return CType(results(0),Integer)
        End Function
        
        Public Overloads Sub LoadBlacklistIndividualAsync()
            Me.LoadBlacklistIndividualAsync(Nothing)
        End Sub
        
        Public Overloads Sub LoadBlacklistIndividualAsync(ByVal userState As Object)
            If (Me.LoadBlacklistIndividualOperationCompleted Is Nothing) Then
                Me.LoadBlacklistIndividualOperationCompleted = AddressOf Me.OnLoadBlacklistIndividualOperationCompleted
            End If
            Me.InvokeAsync("LoadBlacklistIndividual", New Object(-1) {}, Me.LoadBlacklistIndividualOperationCompleted, userState)
        End Sub
        
        Private Sub OnLoadBlacklistIndividualOperationCompleted(ByVal arg As Object)
            If (Not (Me.LoadBlacklistIndividualCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent LoadBlacklistIndividualCompleted(Me, New LoadBlacklistIndividualCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Integer result; see the CType rule above for how an empty response reads.
        ''' </summary>
        <System.Web.Services.Protocols.SoapHeaderAttribute("AuthSoapHdValue"),  _
         System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/ExistsRFC", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function ExistsRFC(ByVal RFC As String) As Integer
            ' RFC is sent as a single string element named RFC; ListasRFC below takes the same
            ' argument.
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
            Me.InvokeAsync("ExistsRFC", New Object() {RFC}, Me.ExistsRFCOperationCompleted, userState)
        End Sub
        
        Private Sub OnExistsRFCOperationCompleted(ByVal arg As Object)
            If (Not (Me.ExistsRFCCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent ExistsRFCCompleted(Me, New ExistsRFCCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Returns String(), which may be Nothing; check it before indexing.
        ''' </summary>
        <System.Web.Services.Protocols.SoapHeaderAttribute("AuthSoapHdValue"),  _
         System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/ListasRFC", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function ListasRFC(ByVal RFC As String) As String()
            Dim results() As Object = Me.Invoke("ListasRFC", New Object() {RFC})
            ' Returns the deserialized String array itself. Its length is set by the reply, so
            ' index only within its bounds.
            Return CType(results(0),String())
        End Function
        
        Public Overloads Sub ListasRFCAsync(ByVal RFC As String)
            Me.ListasRFCAsync(RFC, Nothing)
        End Sub
        
        Public Overloads Sub ListasRFCAsync(ByVal RFC As String, ByVal userState As Object)
            If (Me.ListasRFCOperationCompleted Is Nothing) Then
                Me.ListasRFCOperationCompleted = AddressOf Me.OnListasRFCOperationCompleted
            End If
            Me.InvokeAsync("ListasRFC", New Object() {RFC}, Me.ListasRFCOperationCompleted, userState)
        End Sub
        
        Private Sub OnListasRFCOperationCompleted(ByVal arg As Object)
            If (Not (Me.ListasRFCCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent ListasRFCCompleted(Me, New ListasRFCCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Sends a CLS_ClientInfo and receives a CLS_LicenseInfo. These are the same types
        ''' GetLicenseOwner returns and GetLicense returns.
        ''' </summary>
        <System.Web.Services.Protocols.SoapHeaderAttribute("AuthSoapHdValue"),  _
         System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/CreateDemoLicense", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function CreateDemoLicense(ByVal ClientInfo As CLS_ClientInfo) As CLS_LicenseInfo
            ' ClientInfo is serialized from its public members as they stand when Invoke builds
            ' the request.
            Dim results() As Object = Me.Invoke("CreateDemoLicense", New Object() {ClientInfo})
            ' The returned license object is a new object built from the reply, of a different
            ' type from the ClientInfo sent and not linked to it.
            Return CType(results(0),CLS_LicenseInfo)
        End Function
        
        Public Overloads Sub CreateDemoLicenseAsync(ByVal ClientInfo As CLS_ClientInfo)
            Me.CreateDemoLicenseAsync(ClientInfo, Nothing)
        End Sub
        
        Public Overloads Sub CreateDemoLicenseAsync(ByVal ClientInfo As CLS_ClientInfo, ByVal userState As Object)
            If (Me.CreateDemoLicenseOperationCompleted Is Nothing) Then
                Me.CreateDemoLicenseOperationCompleted = AddressOf Me.OnCreateDemoLicenseOperationCompleted
            End If
            ' The ClientInfo reference goes into the array at start. As with CreateProjectAsync,
            ' changes to that object before the request is written can alter what is sent.
            Me.InvokeAsync("CreateDemoLicense", New Object() {ClientInfo}, Me.CreateDemoLicenseOperationCompleted, userState)
        End Sub
        
        Private Sub OnCreateDemoLicenseOperationCompleted(ByVal arg As Object)
            If (Not (Me.CreateDemoLicenseCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent CreateDemoLicenseCompleted(Me, New CreateDemoLicenseCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' ProgramCode comes first and SerialKey second. SatelliteSerialIsValidForRegister uses the
        ''' same order, and RegisterSatelliteSerialKey puts ProjectId before both.
        ''' </summary>
        <System.Web.Services.Protocols.SoapHeaderAttribute("AuthSoapHdValue"),  _
         System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/GetSatelliteSerialKey", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function GetSatelliteSerialKey(ByVal ProgramCode As String, ByVal SerialKey As String) As CLS_SatelliteSerialKeyInfo
            ' Both arguments are strings, so a swapped pair compiles and reaches the server with
            ' the values in the wrong elements.
            Dim results() As Object = Me.Invoke("GetSatelliteSerialKey", New Object() {ProgramCode, SerialKey})
            ' Returned as received, possibly Nothing. No key is built locally from ProgramCode or
            ' SerialKey.
            Return CType(results(0),CLS_SatelliteSerialKeyInfo)
        End Function
        
        Public Overloads Sub GetSatelliteSerialKeyAsync(ByVal ProgramCode As String, ByVal SerialKey As String)
            Me.GetSatelliteSerialKeyAsync(ProgramCode, SerialKey, Nothing)
        End Sub
        
        Public Overloads Sub GetSatelliteSerialKeyAsync(ByVal ProgramCode As String, ByVal SerialKey As String, ByVal userState As Object)
            If (Me.GetSatelliteSerialKeyOperationCompleted Is Nothing) Then
                Me.GetSatelliteSerialKeyOperationCompleted = AddressOf Me.OnGetSatelliteSerialKeyOperationCompleted
            End If
            Me.InvokeAsync("GetSatelliteSerialKey", New Object() {ProgramCode, SerialKey}, Me.GetSatelliteSerialKeyOperationCompleted, userState)
        End Sub
        
        Private Sub OnGetSatelliteSerialKeyOperationCompleted(ByVal arg As Object)
            If (Not (Me.GetSatelliteSerialKeyCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent GetSatelliteSerialKeyCompleted(Me, New GetSatelliteSerialKeyCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' ProjectId is Decimal here, sent as xs:decimal, while most other operations take Integer.
        ''' An Integer id widens to Decimal implicitly at the call site. The Long result reads as 0
        ''' when the response is empty.
        ''' </summary>
        <System.Web.Services.Protocols.SoapHeaderAttribute("AuthSoapHdValue"),  _
         System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/RegisterSatellite", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function RegisterSatellite(ByVal ProjectId As Decimal, ByVal ProgramCode As String) As Long
            ' Example: an Integer id 42 widens to Decimal 42 at the call. The boxed element is
            ' therefore a Decimal, which matches the parameter type the serializer expects.
            Dim results() As Object = Me.Invoke("RegisterSatellite", New Object() {ProjectId, ProgramCode})
            ' The reply is deserialized as Long before this cast, so the cast only unboxes it.
            Return CType(results(0),Long)
        End Function
        
        ''' <summary>
        ''' Decimal ProjectId as in the sync method. Integer arguments widen to Decimal without a
        ''' cast.
        ''' </summary>
        Public Overloads Sub RegisterSatelliteAsync(ByVal ProjectId As Decimal, ByVal ProgramCode As String)
            Me.RegisterSatelliteAsync(ProjectId, ProgramCode, Nothing)
        End Sub
        
        Public Overloads Sub RegisterSatelliteAsync(ByVal ProjectId As Decimal, ByVal ProgramCode As String, ByVal userState As Object)
            If (Me.RegisterSatelliteOperationCompleted Is Nothing) Then
                Me.RegisterSatelliteOperationCompleted = AddressOf Me.OnRegisterSatelliteOperationCompleted
            End If
            ' The Decimal boxed here has the async overload's own parameter type. No conversion
            ' happens between the start of the call and serialization.
            Me.InvokeAsync("RegisterSatellite", New Object() {ProjectId, ProgramCode}, Me.RegisterSatelliteOperationCompleted, userState)
        End Sub
        
        Private Sub OnRegisterSatelliteOperationCompleted(ByVal arg As Object)
            If (Not (Me.RegisterSatelliteCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent RegisterSatelliteCompleted(Me, New RegisterSatelliteCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Takes the same Decimal ProjectId and ProgramCode pair as RegisterSatellite, but returns
        ''' a Boolean instead of a Long.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/UnregisterSatellite", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped),  _
         System.Web.Services.Protocols.SoapHeaderAttribute("AuthSoapHdValue")>  _
        Public Function UnregisterSatellite(ByVal ProjectId As Decimal, ByVal ProgramCode As String) As Boolean
            ' Uses the same Decimal boxing as RegisterSatellite. An Integer passed by the caller
            ' has already widened by the time it reaches this array.
            Dim results() As Object = Me.Invoke("UnregisterSatellite", New Object() {ProjectId, ProgramCode})
            ' True or False as received, with False also covering a reply with no value.
            Return CType(results(0),Boolean)
        End Function
        
        Public Overloads Sub UnregisterSatelliteAsync(ByVal ProjectId As Decimal, ByVal ProgramCode As String)
            Me.UnregisterSatelliteAsync(ProjectId, ProgramCode, Nothing)
        End Sub
        
        Public Overloads Sub UnregisterSatelliteAsync(ByVal ProjectId As Decimal, ByVal ProgramCode As String, ByVal userState As Object)
            If (Me.UnregisterSatelliteOperationCompleted Is Nothing) Then
                Me.UnregisterSatelliteOperationCompleted = AddressOf Me.OnUnregisterSatelliteOperationCompleted
            End If
            Me.InvokeAsync("UnregisterSatellite", New Object() {ProjectId, ProgramCode}, Me.UnregisterSatelliteOperationCompleted, userState)
        End Sub
        
        Private Sub OnUnregisterSatelliteOperationCompleted(ByVal arg As Object)
            If (Not (Me.UnregisterSatelliteCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent UnregisterSatelliteCompleted(Me, New UnregisterSatelliteCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Returns a String, not a Boolean, so a caller has to interpret the text the server sends.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/SatelliteSerialIsValidForRegister", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped),  _
         System.Web.Services.Protocols.SoapHeaderAttribute("AuthSoapHdValue")>  _
        Public Function SatelliteSerialIsValidForRegister(ByVal ProgramCode As String, ByVal SerialKey As String) As String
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
            Me.InvokeAsync("SatelliteSerialIsValidForRegister", New Object() {ProgramCode, SerialKey}, Me.SatelliteSerialIsValidForRegisterOperationCompleted, userState)
        End Sub
        
        Private Sub OnSatelliteSerialIsValidForRegisterOperationCompleted(ByVal arg As Object)
            If (Not (Me.SatelliteSerialIsValidForRegisterCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent SatelliteSerialIsValidForRegisterCompleted(Me, New SatelliteSerialIsValidForRegisterCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' ProjectId is Integer here, although RegisterSatellite and UnregisterSatellite take
        ''' Decimal. The XML element name is ProjectId in all three.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/RegisterSatelliteSerialKey", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped),  _
         System.Web.Services.Protocols.SoapHeaderAttribute("AuthSoapHdValue")>  _
        Public Function RegisterSatelliteSerialKey(ByVal ProjectId As Integer, ByVal ProgramCode As String, ByVal SerialKey As String) As Boolean
            ' ProjectId is boxed as Integer here. The same Integer variable can be passed to
            ' RegisterSatellite and to this method without casts, but the two arrays carry
            ' different boxed types.
            Dim results() As Object = Me.Invoke("RegisterSatelliteSerialKey", New Object() {ProjectId, ProgramCode, SerialKey})
            ' Read like UnregisterSatellite's result; none of the three arguments is returned.
            Return CType(results(0),Boolean)
        End Function
        
        Public Overloads Sub RegisterSatelliteSerialKeyAsync(ByVal ProjectId As Integer, ByVal ProgramCode As String, ByVal SerialKey As String)
            Me.RegisterSatelliteSerialKeyAsync(ProjectId, ProgramCode, SerialKey, Nothing)
        End Sub
        
        Public Overloads Sub RegisterSatelliteSerialKeyAsync(ByVal ProjectId As Integer, ByVal ProgramCode As String, ByVal SerialKey As String, ByVal userState As Object)
            If (Me.RegisterSatelliteSerialKeyOperationCompleted Is Nothing) Then
                Me.RegisterSatelliteSerialKeyOperationCompleted = AddressOf Me.OnRegisterSatelliteSerialKeyOperationCompleted
            End If
            Me.InvokeAsync("RegisterSatelliteSerialKey", New Object() {ProjectId, ProgramCode, SerialKey}, Me.RegisterSatelliteSerialKeyOperationCompleted, userState)
        End Sub
        
        Private Sub OnRegisterSatelliteSerialKeyOperationCompleted(ByVal arg As Object)
            If (Not (Me.RegisterSatelliteSerialKeyCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent RegisterSatelliteSerialKeyCompleted(Me, New RegisterSatelliteSerialKeyCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Returns an array of CLS_SatelliteSerialKeyInfo, the same element type
        ''' GetSatelliteSerialKey returns singly.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/GetProjectSerialKey", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped),  _
         System.Web.Services.Protocols.SoapHeaderAttribute("AuthSoapHdValue")>  _
        Public Function GetProjectSerialKey(ByVal ProjectId As Integer) As CLS_SatelliteSerialKeyInfo()
            ' Takes the Integer ProjectId, whereas GetSatelliteSerialKey looks a key up by the
            ' ProgramCode and SerialKey strings.
            Dim results() As Object = Me.Invoke("GetProjectSerialKey", New Object() {ProjectId})
            ' Returns the deserialized array without copying, so its elements are the objects the
            ' reply produced.
            Return CType(results(0),CLS_SatelliteSerialKeyInfo())
        End Function
        
        Public Overloads Sub GetProjectSerialKeyAsync(ByVal ProjectId As Integer)
            Me.GetProjectSerialKeyAsync(ProjectId, Nothing)
        End Sub
        
        Public Overloads Sub GetProjectSerialKeyAsync(ByVal ProjectId As Integer, ByVal userState As Object)
            If (Me.GetProjectSerialKeyOperationCompleted Is Nothing) Then
                Me.GetProjectSerialKeyOperationCompleted = AddressOf Me.OnGetProjectSerialKeyOperationCompleted
            End If
            Me.InvokeAsync("GetProjectSerialKey", New Object() {ProjectId}, Me.GetProjectSerialKeyOperationCompleted, userState)
        End Sub
        
        Private Sub OnGetProjectSerialKeyOperationCompleted(ByVal arg As Object)
            If (Not (Me.GetProjectSerialKeyCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent GetProjectSerialKeyCompleted(Me, New GetProjectSerialKeyCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' No arguments. The cast keeps Nothing, so check the array before iterating.
        ''' </summary>
        <System.Web.Services.Protocols.SoapHeaderAttribute("AuthSoapHdValue"),  _
         System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/GetTrainingSatellites", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function GetTrainingSatellites() As CLS_SatelliteInfo()
            ' Parameterless, like GetObtenerVersion and LoadBlacklist. The header is the only
            ' caller-supplied content of the request.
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
            Me.InvokeAsync("GetTrainingSatellites", New Object(-1) {}, Me.GetTrainingSatellitesOperationCompleted, userState)
        End Sub
        
        Private Sub OnGetTrainingSatellitesOperationCompleted(ByVal arg As Object)
            If (Not (Me.GetTrainingSatellitesCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent GetTrainingSatellitesCompleted(Me, New GetTrainingSatellitesCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' TrainingProjectId is an Integer sent alongside the SerialKey. The Integer result follows
        ''' the CType rule above.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/CreateTrainingProject", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped),  _
         System.Web.Services.Protocols.SoapHeaderAttribute("AuthSoapHdValue")>  _
        Public Function CreateTrainingProject(ByVal TrainingProjectId As Integer, ByVal SerialKey As String) As Integer
            ' Integer first, string second, as in the signature. Because the types differ, a
            ' swapped array compiles but fails when the request is serialized.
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
            Me.InvokeAsync("CreateTrainingProject", New Object() {TrainingProjectId, SerialKey}, Me.CreateTrainingProjectOperationCompleted, userState)
        End Sub
        
        Private Sub OnCreateTrainingProjectOperationCompleted(ByVal arg As Object)
            If (Not (Me.CreateTrainingProjectCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent CreateTrainingProjectCompleted(Me, New CreateTrainingProjectCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Returns a DataTable deserialized from the schema and data in the response. Each call
        ''' yields a new table instance, not attached to any DataSet.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/GetObtenerVersion", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped),  _
         System.Web.Services.Protocols.SoapHeaderAttribute("AuthSoapHdValue")>  _
        Public Function GetObtenerVersion() As DataTable
            ' The table is built from the schema and rows in the reply. It is not filled into any
            ' table the caller already holds.
            Dim results() As Object = Me.Invoke("GetObtenerVersion", New Object(-1) {})
            Return CType(results(0),DataTable)
        End Function
        
        Public Overloads Sub GetObtenerVersionAsync()
            Me.GetObtenerVersionAsync(Nothing)
        End Sub
        
        Public Overloads Sub GetObtenerVersionAsync(ByVal userState As Object)
            If (Me.GetObtenerVersionOperationCompleted Is Nothing) Then
                Me.GetObtenerVersionOperationCompleted = AddressOf Me.OnGetObtenerVersionOperationCompleted
            End If
            Me.InvokeAsync("GetObtenerVersion", New Object(-1) {}, Me.GetObtenerVersionOperationCompleted, userState)
        End Sub
        
        Private Sub OnGetObtenerVersionOperationCompleted(ByVal arg As Object)
            If (Not (Me.GetObtenerVersionCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent GetObtenerVersionCompleted(Me, New GetObtenerVersionCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' License and Project are strings here, whereas GetFoliosDescargados takes integer ids.
        ''' Pass the form each operation declares.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/GetVersionByLicenseAndProject", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped),  _
         System.Web.Services.Protocols.SoapHeaderAttribute("AuthSoapHdValue")>  _
        Public Function GetVersionByLicenseAndProject(ByVal License As String, ByVal Project As String) As DataTable
            ' License then Project, both strings; as with GetProjectByCode, a swapped call
            ' compiles.
            Dim results() As Object = Me.Invoke("GetVersionByLicenseAndProject", New Object() {License, Project})
            ' The table returned is the one just deserialized, separate from any table
            ' GetObtenerVersion returned earlier.
            Return CType(results(0),DataTable)
        End Function
        
        Public Overloads Sub GetVersionByLicenseAndProjectAsync(ByVal License As String, ByVal Project As String)
            Me.GetVersionByLicenseAndProjectAsync(License, Project, Nothing)
        End Sub
        
        Public Overloads Sub GetVersionByLicenseAndProjectAsync(ByVal License As String, ByVal Project As String, ByVal userState As Object)
            If (Me.GetVersionByLicenseAndProjectOperationCompleted Is Nothing) Then
                Me.GetVersionByLicenseAndProjectOperationCompleted = AddressOf Me.OnGetVersionByLicenseAndProjectOperationCompleted
            End If
            Me.InvokeAsync("GetVersionByLicenseAndProject", New Object() {License, Project}, Me.GetVersionByLicenseAndProjectOperationCompleted, userState)
        End Sub
        
        Private Sub OnGetVersionByLicenseAndProjectOperationCompleted(ByVal arg As Object)
            If (Not (Me.GetVersionByLicenseAndProjectCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent GetVersionByLicenseAndProjectCompleted(Me, New GetVersionByLicenseAndProjectCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' The parameter name Version_Solicitada is the XML element name on the wire, so keep it as
        ''' it is. The String result is returned as received.
        ''' </summary>
        <System.Web.Services.Protocols.SoapHeaderAttribute("AuthSoapHdValue"),  _
         System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/GetObtenerUrlDescarga", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function GetObtenerUrlDescarga(ByVal Version_Solicitada As String) As String
            ' One string in, one string out. A Nothing Version_Solicitada is passed on without a
            ' check.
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
            Me.InvokeAsync("GetObtenerUrlDescarga", New Object() {Version_Solicitada}, Me.GetObtenerUrlDescargaOperationCompleted, userState)
        End Sub
        
        Private Sub OnGetObtenerUrlDescargaOperationCompleted(ByVal arg As Object)
            If (Not (Me.GetObtenerUrlDescargaCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent GetObtenerUrlDescargaCompleted(Me, New GetObtenerUrlDescargaCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Takes the License as a string and returns an Integer. An empty response reads as 0 under
        ''' the CType rule above.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/GetFoliosLicense", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped),  _
         System.Web.Services.Protocols.SoapHeaderAttribute("AuthSoapHdValue")>  _
        Public Function GetFoliosLicense(ByVal License As String) As Integer
            ' Declared String, like the License parameter of GetVersionByLicenseAndProject, and
            ' unlike the Integer LicenseId of GetLicenseOwner and SaveSecurityInfo.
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
            Me.InvokeAsync("GetFoliosLicense", New Object() {License}, Me.GetFoliosLicenseOperationCompleted, userState)
        End Sub
        
        Private Sub OnGetFoliosLicenseOperationCompleted(ByVal arg As Object)
            If (Not (Me.GetFoliosLicenseCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent GetFoliosLicenseCompleted(Me, New GetFoliosLicenseCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Sends one CLS_FoliosControlInfo as an element named Movimiento and returns the server's
        ''' String as received.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/SetFoliosLicense", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped),  _
         System.Web.Services.Protocols.SoapHeaderAttribute("AuthSoapHdValue")>  _
        Public Function SetFoliosLicense(ByVal Movimiento As CLS_FoliosControlInfo) As String
            ' Movimiento is the only argument. Its public members are serialized when Invoke
            ' builds the request, so edits made before that point are sent.
            Dim results() As Object = Me.Invoke("SetFoliosLicense", New Object() {Movimiento})
            ' The reply String is returned as read, and the Movimiento object is not updated from
            ' it.
            Return CType(results(0),String)
        End Function
        
        Public Overloads Sub SetFoliosLicenseAsync(ByVal Movimiento As CLS_FoliosControlInfo)
            Me.SetFoliosLicenseAsync(Movimiento, Nothing)
        End Sub
        
        Public Overloads Sub SetFoliosLicenseAsync(ByVal Movimiento As CLS_FoliosControlInfo, ByVal userState As Object)
            If (Me.SetFoliosLicenseOperationCompleted Is Nothing) Then
                Me.SetFoliosLicenseOperationCompleted = AddressOf Me.OnSetFoliosLicenseOperationCompleted
            End If
            ' As with the other object-taking starters, the array holds the caller's object
            ' reference until the request is written.
            Me.InvokeAsync("SetFoliosLicense", New Object() {Movimiento}, Me.SetFoliosLicenseOperationCompleted, userState)
        End Sub
        
        Private Sub OnSetFoliosLicenseOperationCompleted(ByVal arg As Object)
            If (Not (Me.SetFoliosLicenseCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent SetFoliosLicenseCompleted(Me, New SetFoliosLicenseCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' IdLicencia comes first and IdProyecto second. Both are Integer, so a swapped call
        ''' compiles. The result is a new DataTable for each call.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/GetFoliosDescargados", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped),  _
         System.Web.Services.Protocols.SoapHeaderAttribute("AuthSoapHdValue")>  _
        Public Function GetFoliosDescargados(ByVal IdLicencia As Integer, ByVal IdProyecto As Integer) As DataTable
            ' Both Integer values are boxed in signature order. Nothing here checks that either id
            ' is positive or nonzero.
            Dim results() As Object = Me.Invoke("GetFoliosDescargados", New Object() {IdLicencia, IdProyecto})
            Return CType(results(0),DataTable)
        End Function
        
        Public Overloads Sub GetFoliosDescargadosAsync(ByVal IdLicencia As Integer, ByVal IdProyecto As Integer)
            Me.GetFoliosDescargadosAsync(IdLicencia, IdProyecto, Nothing)
        End Sub
        
        Public Overloads Sub GetFoliosDescargadosAsync(ByVal IdLicencia As Integer, ByVal IdProyecto As Integer, ByVal userState As Object)
            If (Me.GetFoliosDescargadosOperationCompleted Is Nothing) Then
                Me.GetFoliosDescargadosOperationCompleted = AddressOf Me.OnGetFoliosDescargadosOperationCompleted
            End If
            Me.InvokeAsync("GetFoliosDescargados", New Object() {IdLicencia, IdProyecto}, Me.GetFoliosDescargadosOperationCompleted, userState)
        End Sub
        
        Private Sub OnGetFoliosDescargadosOperationCompleted(ByVal arg As Object)
            If (Not (Me.GetFoliosDescargadosCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent GetFoliosDescargadosCompleted(Me, New GetFoliosDescargadosCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' paramsString is passed through unchanged as a single element. This proxy builds no
        ''' format for it.
        ''' </summary>
        <System.Web.Services.Protocols.SoapHeaderAttribute("AuthSoapHdValue"),  _
         System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/SaveInfoCambioCFDI33", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function SaveInfoCambioCFDI33(ByVal paramsString As String) As Integer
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
            ' Uses the same one-element array as the blocking method. The string cannot change
            ' after this point, so the request content is fixed when the call starts.
            Me.InvokeAsync("SaveInfoCambioCFDI33", New Object() {paramsString}, Me.SaveInfoCambioCFDI33OperationCompleted, userState)
        End Sub
        
        Private Sub OnSaveInfoCambioCFDI33OperationCompleted(ByVal arg As Object)
            If (Not (Me.SaveInfoCambioCFDI33CompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent SaveInfoCambioCFDI33Completed(Me, New SaveInfoCambioCFDI33CompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Returns an array of CLS_ProjectTellMeInfo, which may be Nothing.
        ''' </summary>
        <System.Web.Services.Protocols.SoapHeaderAttribute("AuthSoapHdValue"),  _
         System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/GetTellMeProjects", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function GetTellMeProjects(ByVal SerialKey As String) As CLS_ProjectTellMeInfo()
            ' Takes the same one-string SerialKey argument as GetProjects. The two operations
            ' differ in the element type of the returned array.
            Dim results() As Object = Me.Invoke("GetTellMeProjects", New Object() {SerialKey})
            ' Cast like the other array results: Nothing passes through, and a present array is
            ' returned without copying.
            Return CType(results(0),CLS_ProjectTellMeInfo())
        End Function
        
        Public Overloads Sub GetTellMeProjectsAsync(ByVal SerialKey As String)
            Me.GetTellMeProjectsAsync(SerialKey, Nothing)
        End Sub
        
        Public Overloads Sub GetTellMeProjectsAsync(ByVal SerialKey As String, ByVal userState As Object)
            If (Me.GetTellMeProjectsOperationCompleted Is Nothing) Then
                Me.GetTellMeProjectsOperationCompleted = AddressOf Me.OnGetTellMeProjectsOperationCompleted
            End If
            Me.InvokeAsync("GetTellMeProjects", New Object() {SerialKey}, Me.GetTellMeProjectsOperationCompleted, userState)
        End Sub
        
        Private Sub OnGetTellMeProjectsOperationCompleted(ByVal arg As Object)
            If (Not (Me.GetTellMeProjectsCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent GetTellMeProjectsCompleted(Me, New GetTellMeProjectsCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' The parameter named URL becomes the request element name; it is unrelated to this
        ''' client's Url property. ProjectId is Decimal and the result is Long, as in
        ''' RegisterSatellite.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/RegisterTellMe", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped),  _
         System.Web.Services.Protocols.SoapHeaderAttribute("AuthSoapHdValue")>  _
        Public Function RegisterTellMe(ByVal ProjectId As Decimal, ByVal URL As String) As Long
            ' Example: RegisterTellMe(7, someUrl) widens 7 to Decimal 7 at the call, and the URL
            ' string is boxed beside it in signature order.
            Dim results() As Object = Me.Invoke("RegisterTellMe", New Object() {ProjectId, URL})
            ' Unboxes the Long read from the reply; no conversion from Decimal happens on the way
            ' back.
            Return CType(results(0),Long)
        End Function
        
        Public Overloads Sub RegisterTellMeAsync(ByVal ProjectId As Decimal, ByVal URL As String)
            Me.RegisterTellMeAsync(ProjectId, URL, Nothing)
        End Sub
        
        Public Overloads Sub RegisterTellMeAsync(ByVal ProjectId As Decimal, ByVal URL As String, ByVal userState As Object)
            If (Me.RegisterTellMeOperationCompleted Is Nothing) Then
                Me.RegisterTellMeOperationCompleted = AddressOf Me.OnRegisterTellMeOperationCompleted
            End If
            Me.InvokeAsync("RegisterTellMe", New Object() {ProjectId, URL}, Me.RegisterTellMeOperationCompleted, userState)
        End Sub
        
        Private Sub OnRegisterTellMeOperationCompleted(ByVal arg As Object)
            If (Not (Me.RegisterTellMeCompletedEvent) Is Nothing) Then
                ' Last of the OnXxxOperationCompleted handlers. Each one follows the same test,
                ' cast and raise steps, and they differ only in the event and args type.
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent RegisterTellMeCompleted(Me, New RegisterTellMeCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Cancels the pending call that was started with this userState. Its Completed event then
        ''' reports Cancelled = True. The Shadows declaration only forwards to the base method.
        ''' </summary>
        Public Shadows Sub CancelAsync(ByVal userState As Object)
            ' Callers holding the object as Service reach this public member. It adds nothing
            ' beyond the base call.
            MyBase.CancelAsync(userState)
        End Sub
        
        ''' <summary>
        ''' Decides whether a URL counts as local for the credential rules: host name localhost in
        ''' any letter case, with a port of 1024 or above. The constructor and the Url setter are
        ''' its only callers.
        ''' </summary>
        Private Function IsLocalFileSystemWebService(ByVal url As String) As Boolean
            ' Returns early for Nothing, because New Uri(Nothing) throws. The constructor's first
            ' Url assignment reaches this with MyBase.Url still Nothing.
            If ((url Is Nothing)  _
                        OrElse (url Is String.Empty)) Then
                ' Nothing and String.Empty count as not local, so the Url setter treats an unset
                ' old URL like a remote one.
                Return false
            End If
            ' A relative or malformed URL throws UriFormatException here. That exception then
            ' escapes from the Url setter or the constructor.
            Dim wsUri As System.Uri = New System.Uri(url)
            ' A URL with no explicit port uses its scheme default, 80 for http and 443 for https,
            ' so it never qualifies.
            If ((wsUri.Port >= 1024)  _
                        AndAlso (String.Compare(wsUri.Host, "localHost", System.StringComparison.OrdinalIgnoreCase) = 0)) Then
                ' Example: localhost:8080 passes both tests. LOCALHOST:1024 passes too, because
                ' the bound is inclusive and case is ignored. localhost:1023 fails the port test,
                ' and myhost:8080 fails the host test.
                Return true
            End If
            ' Reached for every parsed URL that fails either test, including the loopback address
            ' written as digits, since only the host name is compared.
            Return false
        End Function
    End Class
    
End Namespace
