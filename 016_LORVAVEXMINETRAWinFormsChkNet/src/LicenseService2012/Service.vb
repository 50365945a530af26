' Wraps a SOAP licensing web service so Windows Forms code can call each remote operation either
' as a blocking method or as an asynchronous call that reports back through an event. Each
' blocking method packs its parameters into an object array in declared order, hands it to Invoke,
' and casts the first entry of the reply to the declared return type. Each asynchronous pair
' caches a completion callback on first use and hands the same array to InvokeAsync; the private
' handler then re-raises the result as a typed Completed event. State shared by every call on an
' instance is the AuthSoapHdValue header, the endpoint URL and the default-credentials choice. The
' constructor and the Url setter use a localhost check to turn the current Windows credentials on
' or off, unless a caller has set them directly. Assign the header and attach Completed handlers
' before starting calls, because a call reads the header when it is sent and its handler runs only
' if attached when the call completes.
Option Strict Off
Option Explicit On

Imports System
Imports System.ComponentModel
Imports System.Data
Imports System.Diagnostics
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.Xml.Serialization

Namespace LicenseService2012
    
    ''' <summary>
    ''' This is the client for the licensing SOAP service. Every public operation goes through
    ''' Invoke or InvokeAsync, which look up that operation's SOAP metadata on this class by the
    ''' method-name string they are given. That string must therefore stay equal to the VB method
    ''' name. The binding name "ServiceSoap" and the namespace must match the service description,
    ''' or the server will not recognise the messages. DebuggerStepThrough makes the debugger step
    ''' over these members when stepping into a call.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.3761.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.Web.Services.WebServiceBindingAttribute(Name:="ServiceSoap", [Namespace]:="http://tempuri.org/")>  _
    Public Class Service
        Inherits System.Web.Services.Protocols.SoapHttpClientProtocol
        
        ''' <summary>
        ''' This backs AuthSoapHdValue and is Nothing until a caller assigns the property.
        ''' </summary>
        Private AuthSoapHdValueField As AuthSoapHd
        
        ''' <summary>
        ''' There is one completion callback per operation. Each stays Nothing until that operation
        ''' is first called asynchronously.
        ''' </summary>
        Private HelloWorldOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' Only the two-argument GetLicenseOwnerAsync assigns this, the first time it runs; the
        ''' one-argument overload reaches it by delegating. It is never set back to Nothing, so a
        ''' non-Nothing value means only that an asynchronous call was started once, not that one is
        ''' pending.
        ''' </summary>
        Private GetLicenseOwnerOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' Filled lazily by CreateProjectAsync and then reused. Because AddressOf binds to this
        ''' instance, the cached delegate keeps a reference to the client that created it.
        ''' </summary>
        Private CreateProjectOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' Cached for UpdateProjectVersionAsync. Each Service instance has its own copy, so two
        ''' clients never share completion callbacks.
        ''' </summary>
        Private UpdateProjectVersionOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' Assigned on the first GetProjectsAsync call and never cleared afterwards; later calls
        ''' pass the same delegate to InvokeAsync.
        ''' </summary>
        Private GetProjectsOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' Holds the callback for GetLicenseAsync once one has been started. While it is Nothing,
        ''' no GetLicense call has been started asynchronously on this instance.
        ''' </summary>
        Private GetLicenseOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' Lazily set by CanCreateNewProjectAsync; it points at
        ''' OnCanCreateNewProjectOperationCompleted and nothing else.
        ''' </summary>
        Private CanCreateNewProjectOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' Cached delegate for VerifyLicenseExpirationAsync, created on first use so that instances
        ''' that only call the blocking methods never allocate it.
        ''' </summary>
        Private VerifyLicenseExpirationOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' Set the first time SaveSecurityInfoAsync runs with its six arguments, which the
        ''' five-argument overload also reaches.
        ''' </summary>
        Private SaveSecurityInfoOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' Completion callback for RecoverSecurityCodeAsync. It is created once per instance and
        ''' kept for the instance's lifetime.
        ''' </summary>
        Private RecoverSecurityCodeOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' Cached for GetMinetraConnectionInfoAsync, the parameterless operation whose handler
        ''' raises GetMinetraConnectionInfoCompleted.
        ''' </summary>
        Private GetMinetraConnectionInfoOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' Assigned lazily by GetDatabaseUseAsync; a Nothing value only means no asynchronous
        ''' GetDatabaseUse has been started yet.
        ''' </summary>
        Private GetDatabaseUseOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' Delegate for DeleteProjectAsync completions. Once set, it is reused for every later
        ''' DeleteProject call on this instance.
        ''' </summary>
        Private DeleteProjectOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' Cached callback for GetProjectAsync, the lookup by Integer id, which is kept separate
        ''' from the GetProjectByCode callback below.
        ''' </summary>
        Private GetProjectOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' Set on the first GetProjectByCodeAsync call; the two-string lookup has its own handler
        ''' and event.
        ''' </summary>
        Private GetProjectByCodeOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' Completion delegate for LoadBlacklistAsync, created on demand.
        ''' </summary>
        Private LoadBlacklistOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' Cached for LoadBlacklistIndividualAsync. It is distinct from the LoadBlacklist field, so
        ''' the two operations raise different events.
        ''' </summary>
        Private LoadBlacklistIndividualOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' Filled by ExistsRFCAsync on first use and then reused unchanged.
        ''' </summary>
        Private ExistsRFCOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' Delegate for ListasRFCAsync; it stays Nothing until that operation is first started
        ''' asynchronously.
        ''' </summary>
        Private ListasRFCOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' Cached callback for CreateDemoLicenseAsync, assigned once per instance.
        ''' </summary>
        Private CreateDemoLicenseOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' Completion delegate used by GetSatelliteSerialKeyAsync on every call after the first.
        ''' </summary>
        Private GetSatelliteSerialKeyOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' Set lazily by RegisterSatelliteAsync, whose arguments include a Decimal ProjectId.
        ''' </summary>
        Private RegisterSatelliteOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' Cached for UnregisterSatelliteAsync; it is separate from the RegisterSatellite delegate
        ''' even though the two take the same arguments.
        ''' </summary>
        Private UnregisterSatelliteOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' Delegate for SatelliteSerialIsValidForRegisterAsync completions, created the first time
        ''' that call is started.
        ''' </summary>
        Private SatelliteSerialIsValidForRegisterOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' Cached callback for RegisterSatelliteSerialKeyAsync, the three-argument registration.
        ''' </summary>
        Private RegisterSatelliteSerialKeyOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' Filled on the first GetProjectSerialKeyAsync call and then reused.
        ''' </summary>
        Private GetProjectSerialKeyOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' Completion delegate for GetTrainingSatellitesAsync, the parameterless listing.
        ''' </summary>
        Private GetTrainingSatellitesOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' Cached for CreateTrainingProjectAsync; it is assigned only by that method's userState
        ''' overload.
        ''' </summary>
        Private CreateTrainingProjectOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' Set lazily by GetObtenerVersionAsync and pointed at the handler that raises
        ''' GetObtenerVersionCompleted.
        ''' </summary>
        Private GetObtenerVersionOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' Delegate for GetVersionByLicenseAndProjectAsync, created once per instance.
        ''' </summary>
        Private GetVersionByLicenseAndProjectOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' Cached callback for GetObtenerUrlDescargaAsync.
        ''' </summary>
        Private GetObtenerUrlDescargaOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' Assigned on the first GetFoliosLicenseAsync call; later calls reuse it.
        ''' </summary>
        Private GetFoliosLicenseOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' Completion delegate for SetFoliosLicenseAsync, distinct from the GetFoliosLicense one
        ''' above.
        ''' </summary>
        Private SetFoliosLicenseOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' Cached for GetFoliosDescargadosAsync and never cleared.
        ''' </summary>
        Private GetFoliosDescargadosOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' Delegate for SaveInfoCambioCFDI33Async, created the first time that call is started
        ''' asynchronously.
        ''' </summary>
        Private SaveInfoCambioCFDI33OperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' Set lazily by GetTellMeProjectsAsync.
        ''' </summary>
        Private GetTellMeProjectsOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' Cached callback for RegisterTellMeAsync, the last of the per-operation delegates.
        ''' </summary>
        Private RegisterTellMeOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' This is False only while the constructor's own choice of default credentials for a local
        ''' URL stands. The first assignment to UseDefaultCredentials by anyone makes it True for
        ''' the rest of the instance's life.
        ''' </summary>
        Private useDefaultCredentialsSetExplicitly As Boolean
        
        ''' <summary>
        ''' The endpoint comes from application settings, so the service address changes in
        ''' configuration, not in this class.
        ''' </summary>
        Public Sub New()
            ' VB requires the base constructor call to come first. The base object it builds owns
            ' the Url and credential state that the following lines read through MyBase.
            MyBase.New
            ' This assignment runs through the shadowed Url setter below, which only acts when the
            ' previous MyBase.Url was local. The flag is decided on the following lines, after the
            ' setter has run.
            Me.Url = Global.LORVAVEX.MINETRA.WinForms.Chk_Net.My.MySettings.Default.CHK_NETWinForms_v5_1_0_9_LicenseService2012_Service
            ' Local means host "localhost" on port 1024 or above. Only then does the constructor
            ' turn on the current Windows credentials. It leaves the flag False so that a later
            ' move to a remote URL switches them off again.
            If (Me.IsLocalFileSystemWebService(Me.Url) = true) Then
                ' This assignment goes through the shadowed UseDefaultCredentials setter, which
                ' also sets the explicit flag to True as a side effect. That is why the next line
                ' has to put the flag back to False.
                Me.UseDefaultCredentials = true
                ' Swapping this line with the one above would leave the flag True. A later move to
                ' a remote URL would then keep the current Windows credentials instead of dropping
                ' them.
                Me.useDefaultCredentialsSetExplicitly = false
            Else
                ' For any other endpoint the credentials keep the base default. Marking them
                ' explicit stops the Url setter from ever changing them on this instance.
                Me.useDefaultCredentialsSetExplicitly = true
            End If
        End Sub
        
        ''' <summary>
        ''' This value travels as the AuthSoapHd SOAP header on every operation. Each operation
        ''' names it by the string "AuthSoapHdValue" in its SoapHeaderAttribute, so renaming this
        ''' property breaks every call. Assign it before starting calls that need it.
        ''' </summary>
        Public Property AuthSoapHdValue() As AuthSoapHd
            Get
                ' Returns the stored reference itself. A caller that changes members of the
                ' returned object therefore changes the header sent by every later call on this
                ' instance.
                Return Me.AuthSoapHdValueField
            End Get
            Set
                ' Only the reference is stored here; nothing is serialized until an operation is
                ' invoked. A header assigned after an asynchronous call has started is not
                ' guaranteed to reach that call.
                Me.AuthSoapHdValueField = value
            End Set
        End Property
        
        ''' <summary>
        ''' Shadows hides the base Url so that switching endpoints can also reset credentials.
        ''' Because it shadows rather than overrides, code that holds this object through a base
        ''' type sets the base Url directly and skips this check.
        ''' </summary>
        Public Shadows Property Url() As String
            Get
                ' Reading goes straight to the base. The shadowing adds behaviour only to the
                ' setter.
                Return MyBase.Url
            End Get
            Set
                ' This compares the old MyBase.Url with the new value, so it must run before the
                ' assignment below; after that assignment both sides would be the new URL.
                ' Example: moving from localhost port 8080 to a remote host turns default
                ' credentials off. Moving from localhost port 8080 to localhost port 9090 leaves
                ' them on. If a caller ever assigned UseDefaultCredentials, a URL change never
                ' alters them.
                If (((Me.IsLocalFileSystemWebService(MyBase.Url) = true)  _
                            AndAlso (Me.useDefaultCredentialsSetExplicitly = false))  _
                            AndAlso (Me.IsLocalFileSystemWebService(value) = false)) Then
                    ' This writes the base property rather than the shadowed one, so the explicit
                    ' flag stays False. Nothing in this setter turns default credentials back on
                    ' when a later URL is local again.
                    MyBase.UseDefaultCredentials = false
                End If
                ' Because of AndAlso, the new value is parsed only when the old URL was local and
                ' the flag is False. Only in that case can a non-absolute value throw
                ' UriFormatException before this line, leaving the base Url unchanged.
                MyBase.Url = value
            End Set
        End Property
        
        ''' <summary>
        ''' Any assignment marks the choice as explicit, even one that repeats the current value.
        ''' After that, Url changes leave the credentials alone.
        ''' </summary>
        Public Shadows Property UseDefaultCredentials() As Boolean
            Get
                ' Reading never touches the explicit flag; only the setter does.
                Return MyBase.UseDefaultCredentials
            End Get
            Set
                ' The base value is written before the flag is raised, and both happen on every
                ' assignment. Assigning the same value that the constructor chose still switches
                ' off automatic handling.
                MyBase.UseDefaultCredentials = value
                ' Once this is True, no code in the class sets it back to False. The constructor's
                ' reset runs only once, before any caller can reach this setter.
                Me.useDefaultCredentialsSetExplicitly = true
            End Set
        End Property
        
        ''' <summary>
        ''' Each event of this kind is raised when the matching Async call finishes, with the
        ''' result, error or cancellation in its args. Only handlers attached at completion time see
        ''' it.
        ''' </summary>
        Public Event HelloWorldCompleted As HelloWorldCompletedEventHandler
        
        ''' <summary>
        ''' Raised by OnGetLicenseOwnerOperationCompleted only for GetLicenseOwnerAsync calls. The
        ''' blocking GetLicenseOwner returns the CLS_ClientInfo directly and never raises it.
        ''' </summary>
        Public Event GetLicenseOwnerCompleted As GetLicenseOwnerCompletedEventHandler
        
        ''' <summary>
        ''' Fires when a CreateProjectAsync call finishes. The wrapped Results array has the new
        ''' project's Integer in its first entry when the call succeeded.
        ''' </summary>
        Public Event CreateProjectCompleted As CreateProjectCompletedEventHandler
        
        ''' <summary>
        ''' Raised for UpdateProjectVersionAsync only. Its args wrap a Boolean result together with
        ''' any error or cancellation.
        ''' </summary>
        Public Event UpdateProjectVersionCompleted As UpdateProjectVersionCompletedEventHandler
        
        ''' <summary>
        ''' Reports GetProjectsAsync completions. The first result entry is a CLS_ProjectInfo array,
        ''' which may be Nothing.
        ''' </summary>
        Public Event GetProjectsCompleted As GetProjectsCompletedEventHandler
        
        ''' <summary>
        ''' Raised once per finished GetLicenseAsync call, including failed and cancelled ones,
        ''' provided a handler is attached.
        ''' </summary>
        Public Event GetLicenseCompleted As GetLicenseCompletedEventHandler
        
        ''' <summary>
        ''' Fires for CanCreateNewProjectAsync. A handler must check the error before trusting the
        ''' Boolean, because a failed call arrives here too.
        ''' </summary>
        Public Event CanCreateNewProjectCompleted As CanCreateNewProjectCompletedEventHandler
        
        ''' <summary>
        ''' Raised when VerifyLicenseExpirationAsync ends. The wrapped result is the server's
        ''' String, left for the handler to interpret.
        ''' </summary>
        Public Event VerifyLicenseExpirationCompleted As VerifyLicenseExpirationCompletedEventHandler
        
        ''' <summary>
        ''' Reports the outcome of SaveSecurityInfoAsync, whose five values were sent in one
        ''' request.
        ''' </summary>
        Public Event SaveSecurityInfoCompleted As SaveSecurityInfoCompletedEventHandler
        
        ''' <summary>
        ''' Fires for RecoverSecurityCodeAsync completions only.
        ''' </summary>
        Public Event RecoverSecurityCodeCompleted As RecoverSecurityCodeCompletedEventHandler
        
        ''' <summary>
        ''' Raised after GetMinetraConnectionInfoAsync finishes, carrying a CLS_ServerInfo in the
        ''' first result entry on success.
        ''' </summary>
        Public Event GetMinetraConnectionInfoCompleted As GetMinetraConnectionInfoCompletedEventHandler
        
        ''' <summary>
        ''' Reports GetDatabaseUseAsync completions with the server's Integer.
        ''' </summary>
        Public Event GetDatabaseUseCompleted As GetDatabaseUseCompletedEventHandler
        
        ''' <summary>
        ''' Fires when DeleteProjectAsync ends. The Boolean in the args is the only report of what
        ''' the server did.
        ''' </summary>
        Public Event DeleteProjectCompleted As DeleteProjectCompletedEventHandler
        
        ''' <summary>
        ''' Raised for GetProjectAsync, the lookup by Integer id. GetProjectByCodeAsync raises the
        ''' event below instead.
        ''' </summary>
        Public Event GetProjectCompleted As GetProjectCompletedEventHandler
        
        ''' <summary>
        ''' Reports completions of GetProjectByCodeAsync only.
        ''' </summary>
        Public Event GetProjectByCodeCompleted As GetProjectByCodeCompletedEventHandler
        
        ''' <summary>
        ''' Fires after LoadBlacklistAsync. Its handler is independent of the
        ''' LoadBlacklistIndividual one.
        ''' </summary>
        Public Event LoadBlacklistCompleted As LoadBlacklistCompletedEventHandler
        
        ''' <summary>
        ''' Raised for LoadBlacklistIndividualAsync, which has the same Integer-result shape as
        ''' LoadBlacklist.
        ''' </summary>
        Public Event LoadBlacklistIndividualCompleted As LoadBlacklistIndividualCompletedEventHandler
        
        ''' <summary>
        ''' Reports ExistsRFCAsync completions with the Integer the server returns.
        ''' </summary>
        Public Event ExistsRFCCompleted As ExistsRFCCompletedEventHandler
        
        ''' <summary>
        ''' Fires for ListasRFCAsync. The first result entry is a String array, or Nothing.
        ''' </summary>
        Public Event ListasRFCCompleted As ListasRFCCompletedEventHandler
        
        ''' <summary>
        ''' Raised when CreateDemoLicenseAsync finishes, carrying a CLS_LicenseInfo on success.
        ''' </summary>
        Public Event CreateDemoLicenseCompleted As CreateDemoLicenseCompletedEventHandler
        
        ''' <summary>
        ''' Reports GetSatelliteSerialKeyAsync completions.
        ''' </summary>
        Public Event GetSatelliteSerialKeyCompleted As GetSatelliteSerialKeyCompletedEventHandler
        
        ''' <summary>
        ''' Fires for RegisterSatelliteAsync. The wrapped result is a Long, not an Integer.
        ''' </summary>
        Public Event RegisterSatelliteCompleted As RegisterSatelliteCompletedEventHandler
        
        ''' <summary>
        ''' Raised after UnregisterSatelliteAsync, with a Boolean result.
        ''' </summary>
        Public Event UnregisterSatelliteCompleted As UnregisterSatelliteCompletedEventHandler
        
        ''' <summary>
        ''' Reports SatelliteSerialIsValidForRegisterAsync. The wrapped result is a String whose
        ''' text decides validity.
        ''' </summary>
        Public Event SatelliteSerialIsValidForRegisterCompleted As SatelliteSerialIsValidForRegisterCompletedEventHandler
        
        ''' <summary>
        ''' Fires for RegisterSatelliteSerialKeyAsync completions.
        ''' </summary>
        Public Event RegisterSatelliteSerialKeyCompleted As RegisterSatelliteSerialKeyCompletedEventHandler
        
        ''' <summary>
        ''' Raised after GetProjectSerialKeyAsync, carrying an array of CLS_SatelliteSerialKeyInfo
        ''' on success.
        ''' </summary>
        Public Event GetProjectSerialKeyCompleted As GetProjectSerialKeyCompletedEventHandler
        
        ''' <summary>
        ''' Reports GetTrainingSatellitesAsync completions.
        ''' </summary>
        Public Event GetTrainingSatellitesCompleted As GetTrainingSatellitesCompletedEventHandler
        
        ''' <summary>
        ''' Fires when CreateTrainingProjectAsync ends, with an Integer result.
        ''' </summary>
        Public Event CreateTrainingProjectCompleted As CreateTrainingProjectCompletedEventHandler
        
        ''' <summary>
        ''' Raised for GetObtenerVersionAsync. The wrapped DataTable has whatever columns the
        ''' response described.
        ''' </summary>
        Public Event GetObtenerVersionCompleted As GetObtenerVersionCompletedEventHandler
        
        ''' <summary>
        ''' Reports GetVersionByLicenseAndProjectAsync completions.
        ''' </summary>
        Public Event GetVersionByLicenseAndProjectCompleted As GetVersionByLicenseAndProjectCompletedEventHandler
        
        ''' <summary>
        ''' Fires after GetObtenerUrlDescargaAsync, with a String result.
        ''' </summary>
        Public Event GetObtenerUrlDescargaCompleted As GetObtenerUrlDescargaCompletedEventHandler
        
        ''' <summary>
        ''' Raised for GetFoliosLicenseAsync completions.
        ''' </summary>
        Public Event GetFoliosLicenseCompleted As GetFoliosLicenseCompletedEventHandler
        
        ''' <summary>
        ''' Reports SetFoliosLicenseAsync. Its String result is passed through untouched.
        ''' </summary>
        Public Event SetFoliosLicenseCompleted As SetFoliosLicenseCompletedEventHandler
        
        ''' <summary>
        ''' Fires after GetFoliosDescargadosAsync, carrying a DataTable.
        ''' </summary>
        Public Event GetFoliosDescargadosCompleted As GetFoliosDescargadosCompletedEventHandler
        
        ''' <summary>
        ''' Raised when SaveInfoCambioCFDI33Async finishes.
        ''' </summary>
        Public Event SaveInfoCambioCFDI33Completed As SaveInfoCambioCFDI33CompletedEventHandler
        
        ''' <summary>
        ''' Reports GetTellMeProjectsAsync completions.
        ''' </summary>
        Public Event GetTellMeProjectsCompleted As GetTellMeProjectsCompletedEventHandler
        
        ''' <summary>
        ''' Fires for RegisterTellMeAsync, the last operation, with a Long result.
        ''' </summary>
        Public Event RegisterTellMeCompleted As RegisterTellMeCompletedEventHandler
        
        ''' <summary>
        ''' The first argument is the SOAPAction value the server dispatches on. Literal use with
        ''' Wrapped style places the arguments inside an element named after the operation, one
        ''' child element per VB parameter, named after that parameter. Renaming a parameter in any
        ''' operation here therefore changes the XML the server receives. The SoapHeaderAttribute
        ''' attaches AuthSoapHdValue to this call.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/HelloWorld", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped),  _
         System.Web.Services.Protocols.SoapHeaderAttribute("AuthSoapHdValue")>  _
        Public Function HelloWorld() As String
            ' New Object(-1) {} is an empty array, because an upper bound of -1 gives zero
            ' elements. This matches the operation's zero parameters.
            Dim results() As Object = Me.Invoke("HelloWorld", New Object(-1) {})
            ' Invoke returns the response parts in order, and index 0 is the operation's return
            ' value. The same holds in every operation below.
            Return CType(results(0),String)
        End Function
        
        ''' <summary>
        ''' This starts the call without blocking. The outcome arrives only through
        ''' HelloWorldCompleted.
        ''' </summary>
        Public Overloads Sub HelloWorldAsync()
            ' Routes to the userState overload with Nothing. InvokeAsync tracks pending calls by
            ' userState on this instance and refuses a second pending call with the same state. So
            ' while one call started with Nothing is outstanding, starting another with Nothing,
            ' from any operation's short overload, fails.
            Me.HelloWorldAsync(Nothing)
        End Sub
        
        ''' <summary>
        ''' userState comes back in the completed event args and is the key CancelAsync matches on.
        ''' Give concurrent calls distinct values when they must be told apart or cancelled
        ''' separately.
        ''' </summary>
        Public Overloads Sub HelloWorldAsync(ByVal userState As Object)
            If (Me.HelloWorldOperationCompleted Is Nothing) Then
                ' The callback delegate is created on the first asynchronous call and cached.
                ' Later calls on this instance reuse it instead of allocating a new one.
                Me.HelloWorldOperationCompleted = AddressOf Me.OnHelloWorldOperationCompleted
            End If
            ' Server and network failures come back through the completed event, not as exceptions
            ' from this line. A duplicate userState is refused here, before any request is sent.
            Me.InvokeAsync("HelloWorld", New Object(-1) {}, Me.HelloWorldOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' InvokeAsync calls this through the cached SendOrPostCallback when the call ends. Under
        ''' the event-based pattern it is posted to the synchronization context captured when the
        ''' call started. For a call started on the Windows Forms UI thread, that means it runs on
        ''' that thread.
        ''' </summary>
        Private Sub OnHelloWorldOperationCompleted(ByVal arg As Object)
            ' The implicit event field is Nothing while no handler is attached. In that case the
            ' result, a cancellation or any server or transport error is dropped without notice.
            ' Attach the handler before starting the call.
            If (Not (Me.HelloWorldCompletedEvent) Is Nothing) Then
                ' arg is the InvokeCompletedEventArgs that InvokeAsync supplies. Its Results array
                ' is passed on unchanged, so index 0 is still the return value.
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' sender is this client instance, so one handler attached to several clients can
                ' tell them apart through sender.
                RaiseEvent HelloWorldCompleted(Me, New HelloWorldCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' LicenseId goes out as an int element named LicenseId. The owner comes back as a
        ''' CLS_ClientInfo.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/GetLicenseOwner", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped),  _
         System.Web.Services.Protocols.SoapHeaderAttribute("AuthSoapHdValue")>  _
        Public Function GetLicenseOwner(ByVal LicenseId As Integer) As CLS_ClientInfo
            ' New Object(0) {LicenseId} holds one element, because the number in parentheses is
            ' the last index, not the count.
            Dim results() As Object = Me.Invoke("GetLicenseOwner", New Object(0) {LicenseId})
            ' If results(0) is Nothing, the reference cast returns Nothing without error. Callers
            ' must check for Nothing before reading the owner.
            Return CType(results(0),CLS_ClientInfo)
        End Function
        
        ''' <summary>
        ''' Equivalent to calling the two-argument overload with Nothing as userState.
        ''' </summary>
        Public Overloads Sub GetLicenseOwnerAsync(ByVal LicenseId As Integer)
            ' With Nothing as the state, this call can be cancelled only through
            ' CancelAsync(Nothing), which targets whichever pending call was started without a
            ' state.
            Me.GetLicenseOwnerAsync(LicenseId, Nothing)
        End Sub
        
        ''' <summary>
        ''' The userState is stored with the pending call and handed back unchanged in the completed
        ''' event.
        ''' </summary>
        Public Overloads Sub GetLicenseOwnerAsync(ByVal LicenseId As Integer, ByVal userState As Object)
            ' Only the first asynchronous call on this instance takes this branch. Every later
            ' call skips it and reuses the stored delegate.
            If (Me.GetLicenseOwnerOperationCompleted Is Nothing) Then
                ' AddressOf binds to Me, so the callback always runs the handler of the client
                ' that started the call.
                Me.GetLicenseOwnerOperationCompleted = AddressOf Me.OnGetLicenseOwnerOperationCompleted
            End If
            ' LicenseId is boxed into a fresh one-element array. The method returns at once,
            ' before any reply arrives.
            Me.InvokeAsync("GetLicenseOwner", New Object(0) {LicenseId}, Me.GetLicenseOwnerOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' arg is typed Object because SendOrPostCallback has that signature. The handler casts it
        ''' back below.
        ''' </summary>
        Private Sub OnGetLicenseOwnerOperationCompleted(ByVal arg As Object)
            ' The hidden field GetLicenseOwnerCompletedEvent is generated by VB for the event and
            ' is Nothing while no handler is attached.
            If (Not (Me.GetLicenseOwnerCompletedEvent) Is Nothing) Then
                ' The cast assumes InvokeAsync passed an InvokeCompletedEventArgs. Any other
                ' object would make CType throw InvalidCastException.
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Error, Cancelled and UserState are copied as they are. A handler should test
                ' Error and Cancelled before using the owner, because failed calls arrive here
                ' too.
                RaiseEvent GetLicenseOwnerCompleted(Me, New GetLicenseOwnerCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' The whole CLS_ProjectInfo is serialized into the request, so its public member names and
        ''' types form part of the message. The Integer result is whatever the server returns for
        ''' the new project.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/CreateProject", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped),  _
         System.Web.Services.Protocols.SoapHeaderAttribute("AuthSoapHdValue")>  _
        Public Function CreateProject(ByVal ProjectInfo As CLS_ProjectInfo) As Integer
            ' The array holds exactly one element, the ProjectInfo, matching the single declared
            ' parameter.
            Dim results() As Object = Me.Invoke("CreateProject", New Object(0) {ProjectInfo})
            ' In VB, CType(Nothing, Integer) yields 0. A Nothing result would therefore read as 0
            ' rather than raise an error.
            Return CType(results(0),Integer)
        End Function
        
        Public Overloads Sub CreateProjectAsync(ByVal ProjectInfo As CLS_ProjectInfo)
            ' Both CreateProjectAsync calls made through this overload share the Nothing state, so
            ' a second one cannot start while the first is pending.
            Me.CreateProjectAsync(ProjectInfo, Nothing)
        End Sub
        
        Public Overloads Sub CreateProjectAsync(ByVal ProjectInfo As CLS_ProjectInfo, ByVal userState As Object)
            ' The check and assignment are not locked. If two threads start the first call
            ' together, each may assign a delegate, but both point at the same handler, so either
            ' one left in the field behaves the same.
            If (Me.CreateProjectOperationCompleted Is Nothing) Then
                Me.CreateProjectOperationCompleted = AddressOf Me.OnCreateProjectOperationCompleted
            End If
            ' The operation name and the single-element array must match the synchronous
            ' CreateProject, because both look up the same SOAP metadata through that name.
            Me.InvokeAsync("CreateProject", New Object(0) {ProjectInfo}, Me.CreateProjectOperationCompleted, userState)
        End Sub
        
        Private Sub OnCreateProjectOperationCompleted(ByVal arg As Object)
            If (Not (Me.CreateProjectCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' The Integer in the wrapped results is meaningful only when Error is Nothing and
                ' Cancelled is False.
                RaiseEvent CreateProjectCompleted(Me, New CreateProjectCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Invoke maps the argument array by position. The order in the array must therefore stay
        ''' ProjectId, then ProductVersion, as declared.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/UpdateProjectVersion", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped),  _
         System.Web.Services.Protocols.SoapHeaderAttribute("AuthSoapHdValue")>  _
        Public Function UpdateProjectVersion(ByVal ProjectId As Integer, ByVal ProductVersion As String) As Boolean
            ' New Object(1) holds two elements, index 0 and index 1.
            Dim results() As Object = Me.Invoke("UpdateProjectVersion", New Object(1) {ProjectId, ProductVersion})
            ' In VB, CType(Nothing, Boolean) gives False. A Nothing result could therefore not be
            ' told apart from a refusal.
            Return CType(results(0),Boolean)
        End Function
        
        Public Overloads Sub UpdateProjectVersionAsync(ByVal ProjectId As Integer, ByVal ProductVersion As String)
            ' Forwards both values plus Nothing as userState, keeping the
            ' ProjectId-then-ProductVersion order.
            Me.UpdateProjectVersionAsync(ProjectId, ProductVersion, Nothing)
        End Sub
        
        Public Overloads Sub UpdateProjectVersionAsync(ByVal ProjectId As Integer, ByVal ProductVersion As String, ByVal userState As Object)
            ' This branch creates the delegate once. It is the only place the UpdateProjectVersion
            ' field is written.
            If (Me.UpdateProjectVersionOperationCompleted Is Nothing) Then
                Me.UpdateProjectVersionOperationCompleted = AddressOf Me.OnUpdateProjectVersionOperationCompleted
            End If
            ' The array is built in the same order as in the blocking method. Swapping the two
            ' values would send the version under the ProjectId element, and the request would not
            ' match its schema.
            Me.InvokeAsync("UpdateProjectVersion", New Object(1) {ProjectId, ProductVersion}, Me.UpdateProjectVersionOperationCompleted, userState)
        End Sub
        
        Private Sub OnUpdateProjectVersionOperationCompleted(ByVal arg As Object)
            If (Not (Me.UpdateProjectVersionCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' The Boolean is wrapped together with any error, so a handler cannot assume
                ' success just because the event fired.
                RaiseEvent UpdateProjectVersionCompleted(Me, New UpdateProjectVersionCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' This returns an array of CLS_ProjectInfo for the given serial key. The server decides
        ''' what comes back when no project matches.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/GetProjects", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped),  _
         System.Web.Services.Protocols.SoapHeaderAttribute("AuthSoapHdValue")>  _
        Public Function GetProjects(ByVal SerialKey As String) As CLS_ProjectInfo()
            ' A fresh array is built for each call, so concurrent calls never share argument
            ' storage.
            Dim results() As Object = Me.Invoke("GetProjects", New Object(0) {SerialKey})
            ' The cast is a reference conversion and copies nothing. If results(0) is Nothing, the
            ' method returns Nothing, and a For Each over it throws NullReferenceException.
            Return CType(results(0),CLS_ProjectInfo())
        End Function
        
        Public Overloads Sub GetProjectsAsync(ByVal SerialKey As String)
            ' Equivalent to the two-argument overload with Nothing as userState.
            Me.GetProjectsAsync(SerialKey, Nothing)
        End Sub
        
        Public Overloads Sub GetProjectsAsync(ByVal SerialKey As String, ByVal userState As Object)
            ' The delegate is created on the first asynchronous GetProjects call and reused
            ' afterwards.
            If (Me.GetProjectsOperationCompleted Is Nothing) Then
                Me.GetProjectsOperationCompleted = AddressOf Me.OnGetProjectsOperationCompleted
            End If
            ' Only SerialKey is sent in the body; the header rides along from AuthSoapHdValue.
            Me.InvokeAsync("GetProjects", New Object(0) {SerialKey}, Me.GetProjectsOperationCompleted, userState)
        End Sub
        
        Private Sub OnGetProjectsOperationCompleted(ByVal arg As Object)
            If (Not (Me.GetProjectsCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' The array in the first result entry may be Nothing, so handlers should test it
                ' before enumerating.
                RaiseEvent GetProjectsCompleted(Me, New GetProjectsCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' SerialKey is sent as the only argument, and the result is deserialized into
        ''' CLS_LicenseInfo.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/GetLicense", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped),  _
         System.Web.Services.Protocols.SoapHeaderAttribute("AuthSoapHdValue")>  _
        Public Function GetLicense(ByVal SerialKey As String) As CLS_LicenseInfo
            ' SerialKey is passed through untouched; this class does no trimming or case change.
            Dim results() As Object = Me.Invoke("GetLicense", New Object(0) {SerialKey})
            ' Returns Nothing if results(0) is Nothing. The cast never creates an empty
            ' CLS_LicenseInfo.
            Return CType(results(0),CLS_LicenseInfo)
        End Function
        
        Public Overloads Sub GetLicenseAsync(ByVal SerialKey As String)
            ' The Nothing state makes this call cancellable through CancelAsync(Nothing).
            Me.GetLicenseAsync(SerialKey, Nothing)
        End Sub
        
        Public Overloads Sub GetLicenseAsync(ByVal SerialKey As String, ByVal userState As Object)
            ' Like the other callback fields, this one is assigned only here and never reset.
            If (Me.GetLicenseOperationCompleted Is Nothing) Then
                Me.GetLicenseOperationCompleted = AddressOf Me.OnGetLicenseOperationCompleted
            End If
            ' The call returns as soon as the request has started.
            Me.InvokeAsync("GetLicense", New Object(0) {SerialKey}, Me.GetLicenseOperationCompleted, userState)
        End Sub
        
        Private Sub OnGetLicenseOperationCompleted(ByVal arg As Object)
            If (Not (Me.GetLicenseCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Raised with sender Me and the caller's userState, so overlapping GetLicense
                ' calls can be matched up only if distinct states were supplied.
                RaiseEvent GetLicenseCompleted(Me, New GetLicenseCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' The Boolean comes straight from the server's response; nothing here checks the key
        ''' locally.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/CanCreateNewProject", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped),  _
         System.Web.Services.Protocols.SoapHeaderAttribute("AuthSoapHdValue")>  _
        Public Function CanCreateNewProject(ByVal SerialKey As String) As Boolean
            ' The whole decision is remote; the client only forwards SerialKey.
            Dim results() As Object = Me.Invoke("CanCreateNewProject", New Object(0) {SerialKey})
            ' A Nothing result would become False through CType, which reads the same as a server
            ' refusal.
            Return CType(results(0),Boolean)
        End Function
        
        Public Overloads Sub CanCreateNewProjectAsync(ByVal SerialKey As String)
            ' Passes Nothing, so this call shares the single Nothing state with every other
            ' short-overload call on the instance.
            Me.CanCreateNewProjectAsync(SerialKey, Nothing)
        End Sub
        
        Public Overloads Sub CanCreateNewProjectAsync(ByVal SerialKey As String, ByVal userState As Object)
            ' Skipped after the first asynchronous call, because the delegate is already cached.
            If (Me.CanCreateNewProjectOperationCompleted Is Nothing) Then
                Me.CanCreateNewProjectOperationCompleted = AddressOf Me.OnCanCreateNewProjectOperationCompleted
            End If
            ' The array holds SerialKey only, mirroring the blocking method.
            Me.InvokeAsync("CanCreateNewProject", New Object(0) {SerialKey}, Me.CanCreateNewProjectOperationCompleted, userState)
        End Sub
        
        Private Sub OnCanCreateNewProjectOperationCompleted(ByVal arg As Object)
            If (Not (Me.CanCreateNewProjectCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Handlers must check Error before reading the Boolean, because a failed call also
                ' lands here.
                RaiseEvent CanCreateNewProjectCompleted(Me, New CanCreateNewProjectCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' The result is a String, not a date or a flag. Callers interpret its text.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/VerifyLicenseExpiration", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped),  _
         System.Web.Services.Protocols.SoapHeaderAttribute("AuthSoapHdValue")>  _
        Public Function VerifyLicenseExpiration(ByVal SerialKey As String) As String
            ' SerialKey is the only element sent.
            Dim results() As Object = Me.Invoke("VerifyLicenseExpiration", New Object(0) {SerialKey})
            ' CType(Nothing, String) stays Nothing rather than becoming an empty string. Callers
            ' that compare with an empty string must handle Nothing separately.
            Return CType(results(0),String)
        End Function
        
        Public Overloads Sub VerifyLicenseExpirationAsync(ByVal SerialKey As String)
            ' Delegates with Nothing as userState.
            Me.VerifyLicenseExpirationAsync(SerialKey, Nothing)
        End Sub
        
        Public Overloads Sub VerifyLicenseExpirationAsync(ByVal SerialKey As String, ByVal userState As Object)
            ' The first asynchronous call creates the delegate; later calls reuse it.
            If (Me.VerifyLicenseExpirationOperationCompleted Is Nothing) Then
                Me.VerifyLicenseExpirationOperationCompleted = AddressOf Me.OnVerifyLicenseExpirationOperationCompleted
            End If
            ' The String reply arrives later through VerifyLicenseExpirationCompleted.
            Me.InvokeAsync("VerifyLicenseExpiration", New Object(0) {SerialKey}, Me.VerifyLicenseExpirationOperationCompleted, userState)
        End Sub
        
        Private Sub OnVerifyLicenseExpirationOperationCompleted(ByVal arg As Object)
            If (Not (Me.VerifyLicenseExpirationCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' The wrapped String is the raw server text. This handler does not interpret it.
                RaiseEvent VerifyLicenseExpirationCompleted(Me, New VerifyLicenseExpirationCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' The five arguments are sent as separate elements in the order declared. The array below
        ''' must keep that same order.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/SaveSecurityInfo", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped),  _
         System.Web.Services.Protocols.SoapHeaderAttribute("AuthSoapHdValue")>  _
        Public Function SaveSecurityInfo(ByVal LicenseId As Integer, ByVal SecurityCode As String, ByVal Email As String, ByVal SecretQuestion As String, ByVal SecretAnswer As String) As Boolean
            ' New Object(4) holds five values, LicenseId through SecretAnswer.
            Dim results() As Object = Me.Invoke("SaveSecurityInfo", New Object(4) {LicenseId, SecurityCode, Email, SecretQuestion, SecretAnswer})
            ' As elsewhere, a Nothing result would turn into False here.
            Return CType(results(0),Boolean)
        End Function
        
        Public Overloads Sub SaveSecurityInfoAsync(ByVal LicenseId As Integer, ByVal SecurityCode As String, ByVal Email As String, ByVal SecretQuestion As String, ByVal SecretAnswer As String)
            ' All five values are forwarded unchanged with Nothing as userState.
            Me.SaveSecurityInfoAsync(LicenseId, SecurityCode, Email, SecretQuestion, SecretAnswer, Nothing)
        End Sub
        
        Public Overloads Sub SaveSecurityInfoAsync(ByVal LicenseId As Integer, ByVal SecurityCode As String, ByVal Email As String, ByVal SecretQuestion As String, ByVal SecretAnswer As String, ByVal userState As Object)
            ' Lazily creates the delegate used by every later SaveSecurityInfoAsync call.
            If (Me.SaveSecurityInfoOperationCompleted Is Nothing) Then
                Me.SaveSecurityInfoOperationCompleted = AddressOf Me.OnSaveSecurityInfoOperationCompleted
            End If
            ' The five values must stay in the same order as in the blocking method, because
            ' element position must match the operation's parameter list.
            Me.InvokeAsync("SaveSecurityInfo", New Object(4) {LicenseId, SecurityCode, Email, SecretQuestion, SecretAnswer}, Me.SaveSecurityInfoOperationCompleted, userState)
        End Sub
        
        Private Sub OnSaveSecurityInfoOperationCompleted(ByVal arg As Object)
            If (Not (Me.SaveSecurityInfoCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' The args carry only the server's Boolean plus status. The five values sent are
                ' available to the handler only through userState.
                RaiseEvent SaveSecurityInfoCompleted(Me, New SaveSecurityInfoCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Only LicenseId is sent. The Boolean reports the server's answer.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/RecoverSecurityCode", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped),  _
         System.Web.Services.Protocols.SoapHeaderAttribute("AuthSoapHdValue")>  _
        Public Function RecoverSecurityCode(ByVal LicenseId As Integer) As Boolean
            ' Only the Integer id leaves the client.
            Dim results() As Object = Me.Invoke("RecoverSecurityCode", New Object(0) {LicenseId})
            ' The Boolean comes from the reply; a Nothing result would become False.
            Return CType(results(0),Boolean)
        End Function
        
        Public Overloads Sub RecoverSecurityCodeAsync(ByVal LicenseId As Integer)
            ' Forwards with Nothing as userState.
            Me.RecoverSecurityCodeAsync(LicenseId, Nothing)
        End Sub
        
        Public Overloads Sub RecoverSecurityCodeAsync(ByVal LicenseId As Integer, ByVal userState As Object)
            ' This branch runs once per instance.
            If (Me.RecoverSecurityCodeOperationCompleted Is Nothing) Then
                Me.RecoverSecurityCodeOperationCompleted = AddressOf Me.OnRecoverSecurityCodeOperationCompleted
            End If
            ' The call returns immediately; the outcome arrives through
            ' RecoverSecurityCodeCompleted.
            Me.InvokeAsync("RecoverSecurityCode", New Object(0) {LicenseId}, Me.RecoverSecurityCodeOperationCompleted, userState)
        End Sub
        
        Private Sub OnRecoverSecurityCodeOperationCompleted(ByVal arg As Object)
            If (Not (Me.RecoverSecurityCodeCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Failures and cancellations reach handlers through the same event as successes.
                RaiseEvent RecoverSecurityCodeCompleted(Me, New RecoverSecurityCodeCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' This takes no arguments but still carries the AuthSoapHd header.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/GetMinetraConnectionInfo", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped),  _
         System.Web.Services.Protocols.SoapHeaderAttribute("AuthSoapHdValue")>  _
        Public Function GetMinetraConnectionInfo() As CLS_ServerInfo
            ' New Object(-1) {} is again the empty argument array; the header is the only
            ' caller-supplied input.
            Dim results() As Object = Me.Invoke("GetMinetraConnectionInfo", New Object(-1) {})
            ' Returns Nothing without error when results(0) is Nothing.
            Return CType(results(0),CLS_ServerInfo)
        End Function
        
        Public Overloads Sub GetMinetraConnectionInfoAsync()
            ' Delegates to the userState overload with Nothing.
            Me.GetMinetraConnectionInfoAsync(Nothing)
        End Sub
        
        Public Overloads Sub GetMinetraConnectionInfoAsync(ByVal userState As Object)
            ' The delegate is created on the first asynchronous call.
            If (Me.GetMinetraConnectionInfoOperationCompleted Is Nothing) Then
                Me.GetMinetraConnectionInfoOperationCompleted = AddressOf Me.OnGetMinetraConnectionInfoOperationCompleted
            End If
            ' The request carries no body arguments, only the header.
            Me.InvokeAsync("GetMinetraConnectionInfo", New Object(-1) {}, Me.GetMinetraConnectionInfoOperationCompleted, userState)
        End Sub
        
        Private Sub OnGetMinetraConnectionInfoOperationCompleted(ByVal arg As Object)
            If (Not (Me.GetMinetraConnectionInfoCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' The wrapped first entry is a CLS_ServerInfo on success.
                RaiseEvent GetMinetraConnectionInfoCompleted(Me, New GetMinetraConnectionInfoCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' ProjectId goes out as an int, and the Integer result comes from the server.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/GetDatabaseUse", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped),  _
         System.Web.Services.Protocols.SoapHeaderAttribute("AuthSoapHdValue")>  _
        Public Function GetDatabaseUse(ByVal ProjectId As Integer) As Integer
            ' ProjectId is boxed into the one-element array.
            Dim results() As Object = Me.Invoke("GetDatabaseUse", New Object(0) {ProjectId})
            ' CType(Nothing, Integer) would give 0, so a missing value reads as zero.
            Return CType(results(0),Integer)
        End Function
        
        Public Overloads Sub GetDatabaseUseAsync(ByVal ProjectId As Integer)
            ' Forwards with Nothing as userState.
            Me.GetDatabaseUseAsync(ProjectId, Nothing)
        End Sub
        
        Public Overloads Sub GetDatabaseUseAsync(ByVal ProjectId As Integer, ByVal userState As Object)
            ' Created once and reused by every later GetDatabaseUseAsync call.
            If (Me.GetDatabaseUseOperationCompleted Is Nothing) Then
                Me.GetDatabaseUseOperationCompleted = AddressOf Me.OnGetDatabaseUseOperationCompleted
            End If
            ' Returns before the server answers.
            Me.InvokeAsync("GetDatabaseUse", New Object(0) {ProjectId}, Me.GetDatabaseUseOperationCompleted, userState)
        End Sub
        
        Private Sub OnGetDatabaseUseOperationCompleted(ByVal arg As Object)
            If (Not (Me.GetDatabaseUseCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Handlers should read the Integer only when Error is Nothing.
                RaiseEvent GetDatabaseUseCompleted(Me, New GetDatabaseUseCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' The Boolean result is the only report this call gives. No local state changes here.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/DeleteProject", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped),  _
         System.Web.Services.Protocols.SoapHeaderAttribute("AuthSoapHdValue")>  _
        Public Function DeleteProject(ByVal ProjectId As Integer) As Boolean
            ' Only the id is sent; no local copy of the project is touched.
            Dim results() As Object = Me.Invoke("DeleteProject", New Object(0) {ProjectId})
            ' A Nothing result would become False, the same as a refused deletion.
            Return CType(results(0),Boolean)
        End Function
        
        Public Overloads Sub DeleteProjectAsync(ByVal ProjectId As Integer)
            ' Uses Nothing as userState, so CancelAsync(Nothing) is the only way to cancel this
            ' call.
            Me.DeleteProjectAsync(ProjectId, Nothing)
        End Sub
        
        Public Overloads Sub DeleteProjectAsync(ByVal ProjectId As Integer, ByVal userState As Object)
            ' This branch is entered once per instance.
            If (Me.DeleteProjectOperationCompleted Is Nothing) Then
                Me.DeleteProjectOperationCompleted = AddressOf Me.OnDeleteProjectOperationCompleted
            End If
            ' The deletion request is started here. Its outcome is known only once
            ' DeleteProjectCompleted fires.
            Me.InvokeAsync("DeleteProject", New Object(0) {ProjectId}, Me.DeleteProjectOperationCompleted, userState)
        End Sub
        
        Private Sub OnDeleteProjectOperationCompleted(ByVal arg As Object)
            If (Not (Me.DeleteProjectCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' A cancelled deletion arrives with Cancelled set. Whether the server had already
                ' acted is not reported.
                RaiseEvent DeleteProjectCompleted(Me, New DeleteProjectCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' This looks a project up by its Integer id. GetProjectByCode looks one up by serial key
        ''' plus code.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/GetProject", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped),  _
         System.Web.Services.Protocols.SoapHeaderAttribute("AuthSoapHdValue")>  _
        Public Function GetProject(ByVal ProjectId As Integer) As CLS_ProjectInfo
            ' The Integer id goes out as the only element.
            Dim results() As Object = Me.Invoke("GetProject", New Object(0) {ProjectId})
            ' A Nothing result passes through as Nothing.
            Return CType(results(0),CLS_ProjectInfo)
        End Function
        
        Public Overloads Sub GetProjectAsync(ByVal ProjectId As Integer)
            ' Forwards with Nothing as userState.
            Me.GetProjectAsync(ProjectId, Nothing)
        End Sub
        
        Public Overloads Sub GetProjectAsync(ByVal ProjectId As Integer, ByVal userState As Object)
            ' The delegate is created on first use.
            If (Me.GetProjectOperationCompleted Is Nothing) Then
                Me.GetProjectOperationCompleted = AddressOf Me.OnGetProjectOperationCompleted
            End If
            ' Builds a fresh one-element array for this call.
            Me.InvokeAsync("GetProject", New Object(0) {ProjectId}, Me.GetProjectOperationCompleted, userState)
        End Sub
        
        Private Sub OnGetProjectOperationCompleted(ByVal arg As Object)
            If (Not (Me.GetProjectCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' The wrapped CLS_ProjectInfo may be Nothing even when Error is Nothing.
                RaiseEvent GetProjectCompleted(Me, New GetProjectCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' SerialKey comes first and ProjectCode second in the array, matching the declared order.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/GetProjectByCode", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped),  _
         System.Web.Services.Protocols.SoapHeaderAttribute("AuthSoapHdValue")>  _
        Public Function GetProjectByCode(ByVal SerialKey As String, ByVal ProjectCode As String) As CLS_ProjectInfo
            ' The two strings go out in declared order.
            Dim results() As Object = Me.Invoke("GetProjectByCode", New Object(1) {SerialKey, ProjectCode})
            ' Returns Nothing when results(0) is Nothing.
            Return CType(results(0),CLS_ProjectInfo)
        End Function
        
        Public Overloads Sub GetProjectByCodeAsync(ByVal SerialKey As String, ByVal ProjectCode As String)
            ' Keeps the SerialKey-then-ProjectCode order and adds Nothing as userState.
            Me.GetProjectByCodeAsync(SerialKey, ProjectCode, Nothing)
        End Sub
        
        Public Overloads Sub GetProjectByCodeAsync(ByVal SerialKey As String, ByVal ProjectCode As String, ByVal userState As Object)
            ' Entered only on the first asynchronous call.
            If (Me.GetProjectByCodeOperationCompleted Is Nothing) Then
                Me.GetProjectByCodeOperationCompleted = AddressOf Me.OnGetProjectByCodeOperationCompleted
            End If
            ' The same two-element order as the blocking method is required here.
            Me.InvokeAsync("GetProjectByCode", New Object(1) {SerialKey, ProjectCode}, Me.GetProjectByCodeOperationCompleted, userState)
        End Sub
        
        Private Sub OnGetProjectByCodeOperationCompleted(ByVal arg As Object)
            If (Not (Me.GetProjectByCodeCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Handlers can match overlapping lookups only through userState, because the args
                ' do not echo SerialKey or ProjectCode.
                RaiseEvent GetProjectByCodeCompleted(Me, New GetProjectByCodeCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' This takes no arguments and returns an Integer from the server.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/LoadBlacklist", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped),  _
         System.Web.Services.Protocols.SoapHeaderAttribute("AuthSoapHdValue")>  _
        Public Function LoadBlacklist() As Integer
            ' No body arguments are sent.
            Dim results() As Object = Me.Invoke("LoadBlacklist", New Object(-1) {})
            ' A Nothing result would become 0 through CType.
            Return CType(results(0),Integer)
        End Function
        
        Public Overloads Sub LoadBlacklistAsync()
            ' Forwards with Nothing as userState.
            Me.LoadBlacklistAsync(Nothing)
        End Sub
        
        Public Overloads Sub LoadBlacklistAsync(ByVal userState As Object)
            ' The delegate is created once per instance.
            If (Me.LoadBlacklistOperationCompleted Is Nothing) Then
                Me.LoadBlacklistOperationCompleted = AddressOf Me.OnLoadBlacklistOperationCompleted
            End If
            ' Returns immediately; the Integer comes back through LoadBlacklistCompleted.
            Me.InvokeAsync("LoadBlacklist", New Object(-1) {}, Me.LoadBlacklistOperationCompleted, userState)
        End Sub
        
        Private Sub OnLoadBlacklistOperationCompleted(ByVal arg As Object)
            If (Not (Me.LoadBlacklistCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Raised only for this operation, never for LoadBlacklistIndividual.
                RaiseEvent LoadBlacklistCompleted(Me, New LoadBlacklistCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' This has the same shape as LoadBlacklist but is a separate operation with its own
        ''' SOAPAction.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/LoadBlacklistIndividual", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped),  _
         System.Web.Services.Protocols.SoapHeaderAttribute("AuthSoapHdValue")>  _
        Public Function LoadBlacklistIndividual() As Integer
            ' The operation name must stay LoadBlacklistIndividual. Reusing the LoadBlacklist name
            ' would call the other operation.
            Dim results() As Object = Me.Invoke("LoadBlacklistIndividual", New Object(-1) {})
            ' CType(Nothing, Integer) would give 0.
            Return CType(results(0),Integer)
        End Function
        
        Public Overloads Sub LoadBlacklistIndividualAsync()
            ' Delegates with Nothing as userState.
            Me.LoadBlacklistIndividualAsync(Nothing)
        End Sub
        
        Public Overloads Sub LoadBlacklistIndividualAsync(ByVal userState As Object)
            ' Lazily creates the separate delegate for this operation.
            If (Me.LoadBlacklistIndividualOperationCompleted Is Nothing) Then
                Me.LoadBlacklistIndividualOperationCompleted = AddressOf Me.OnLoadBlacklistIndividualOperationCompleted
            End If
            ' Empty argument array, as in the blocking method.
            Me.InvokeAsync("LoadBlacklistIndividual", New Object(-1) {}, Me.LoadBlacklistIndividualOperationCompleted, userState)
        End Sub
        
        Private Sub OnLoadBlacklistIndividualOperationCompleted(ByVal arg As Object)
            If (Not (Me.LoadBlacklistIndividualCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Its args are independent of any pending LoadBlacklist call.
                RaiseEvent LoadBlacklistIndividualCompleted(Me, New LoadBlacklistIndividualCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' RFC is sent as a string, and the Integer result is returned as received.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/ExistsRFC", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped),  _
         System.Web.Services.Protocols.SoapHeaderAttribute("AuthSoapHdValue")>  _
        Public Function ExistsRFC(ByVal RFC As String) As Integer
            ' RFC is sent as given; no formatting or validation happens here.
            Dim results() As Object = Me.Invoke("ExistsRFC", New Object(0) {RFC})
            ' A Nothing result would turn into 0.
            Return CType(results(0),Integer)
        End Function
        
        Public Overloads Sub ExistsRFCAsync(ByVal RFC As String)
            ' Forwards with Nothing as userState.
            Me.ExistsRFCAsync(RFC, Nothing)
        End Sub
        
        Public Overloads Sub ExistsRFCAsync(ByVal RFC As String, ByVal userState As Object)
            ' Entered on the first asynchronous ExistsRFC call only.
            If (Me.ExistsRFCOperationCompleted Is Nothing) Then
                Me.ExistsRFCOperationCompleted = AddressOf Me.OnExistsRFCOperationCompleted
            End If
            ' The call returns before the reply arrives.
            Me.InvokeAsync("ExistsRFC", New Object(0) {RFC}, Me.ExistsRFCOperationCompleted, userState)
        End Sub
        
        Private Sub OnExistsRFCOperationCompleted(ByVal arg As Object)
            If (Not (Me.ExistsRFCCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' The Integer is usable only when Error is Nothing and Cancelled is False.
                RaiseEvent ExistsRFCCompleted(Me, New ExistsRFCCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' The result is a String array, one entry per item the server lists for the given RFC.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/ListasRFC", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped),  _
         System.Web.Services.Protocols.SoapHeaderAttribute("AuthSoapHdValue")>  _
        Public Function ListasRFC(ByVal RFC As String) As String()
            ' RFC is the single element sent.
            Dim results() As Object = Me.Invoke("ListasRFC", New Object(0) {RFC})
            ' If results(0) is Nothing, so is the returned array. Check it before reading its
            ' Length.
            Return CType(results(0),String())
        End Function
        
        Public Overloads Sub ListasRFCAsync(ByVal RFC As String)
            ' Forwards with Nothing as userState.
            Me.ListasRFCAsync(RFC, Nothing)
        End Sub
        
        Public Overloads Sub ListasRFCAsync(ByVal RFC As String, ByVal userState As Object)
            ' The delegate is created once per instance.
            If (Me.ListasRFCOperationCompleted Is Nothing) Then
                Me.ListasRFCOperationCompleted = AddressOf Me.OnListasRFCOperationCompleted
            End If
            ' A new one-element array is built for each call.
            Me.InvokeAsync("ListasRFC", New Object(0) {RFC}, Me.ListasRFCOperationCompleted, userState)
        End Sub
        
        Private Sub OnListasRFCOperationCompleted(ByVal arg As Object)
            If (Not (Me.ListasRFCCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' The wrapped String array may be Nothing, even on success.
                RaiseEvent ListasRFCCompleted(Me, New ListasRFCCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' The whole CLS_ClientInfo is serialized into the request. The created license comes back
        ''' as CLS_LicenseInfo.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/CreateDemoLicense", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped),  _
         System.Web.Services.Protocols.SoapHeaderAttribute("AuthSoapHdValue")>  _
        Public Function CreateDemoLicense(ByVal ClientInfo As CLS_ClientInfo) As CLS_LicenseInfo
            ' The whole ClientInfo object is serialized as the only element.
            Dim results() As Object = Me.Invoke("CreateDemoLicense", New Object(0) {ClientInfo})
            ' Returns Nothing when results(0) is Nothing; no default license object is made.
            Return CType(results(0),CLS_LicenseInfo)
        End Function
        
        Public Overloads Sub CreateDemoLicenseAsync(ByVal ClientInfo As CLS_ClientInfo)
            ' Delegates with Nothing as userState.
            Me.CreateDemoLicenseAsync(ClientInfo, Nothing)
        End Sub
        
        Public Overloads Sub CreateDemoLicenseAsync(ByVal ClientInfo As CLS_ClientInfo, ByVal userState As Object)
            ' Lazily creates the callback delegate.
            If (Me.CreateDemoLicenseOperationCompleted Is Nothing) Then
                Me.CreateDemoLicenseOperationCompleted = AddressOf Me.OnCreateDemoLicenseOperationCompleted
            End If
            ' The request starts here. The license arrives only through
            ' CreateDemoLicenseCompleted.
            Me.InvokeAsync("CreateDemoLicense", New Object(0) {ClientInfo}, Me.CreateDemoLicenseOperationCompleted, userState)
        End Sub
        
        Private Sub OnCreateDemoLicenseOperationCompleted(ByVal arg As Object)
            If (Not (Me.CreateDemoLicenseCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Handlers should check Error first; a failed creation still raises this event.
                RaiseEvent CreateDemoLicenseCompleted(Me, New CreateDemoLicenseCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' ProgramCode comes first and SerialKey second, matching the declared order. The reverse
        ''' order would send the values under each other's element names.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/GetSatelliteSerialKey", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped),  _
         System.Web.Services.Protocols.SoapHeaderAttribute("AuthSoapHdValue")>  _
        Public Function GetSatelliteSerialKey(ByVal ProgramCode As String, ByVal SerialKey As String) As CLS_SatelliteSerialKeyInfo
            ' The array must stay ProgramCode then SerialKey, as declared.
            Dim results() As Object = Me.Invoke("GetSatelliteSerialKey", New Object(1) {ProgramCode, SerialKey})
            ' A Nothing result passes through as Nothing.
            Return CType(results(0),CLS_SatelliteSerialKeyInfo)
        End Function
        
        Public Overloads Sub GetSatelliteSerialKeyAsync(ByVal ProgramCode As String, ByVal SerialKey As String)
            ' Keeps the two strings in declared order and adds Nothing as userState.
            Me.GetSatelliteSerialKeyAsync(ProgramCode, SerialKey, Nothing)
        End Sub
        
        Public Overloads Sub GetSatelliteSerialKeyAsync(ByVal ProgramCode As String, ByVal SerialKey As String, ByVal userState As Object)
            ' Entered only on the first asynchronous call.
            If (Me.GetSatelliteSerialKeyOperationCompleted Is Nothing) Then
                Me.GetSatelliteSerialKeyOperationCompleted = AddressOf Me.OnGetSatelliteSerialKeyOperationCompleted
            End If
            ' Same order as the blocking method. The two are not interchangeable even though both
            ' are strings.
            Me.InvokeAsync("GetSatelliteSerialKey", New Object(1) {ProgramCode, SerialKey}, Me.GetSatelliteSerialKeyOperationCompleted, userState)
        End Sub
        
        Private Sub OnGetSatelliteSerialKeyOperationCompleted(ByVal arg As Object)
            If (Not (Me.GetSatelliteSerialKeyCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' The args do not echo ProgramCode or SerialKey. Use userState to tell overlapping
                ' calls apart.
                RaiseEvent GetSatelliteSerialKeyCompleted(Me, New GetSatelliteSerialKeyCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' ProjectId is declared Decimal here, as in UnregisterSatellite and RegisterTellMe, but
        ''' Integer in the other operations. The declared type decides the XML schema type that is
        ''' sent, so it must stay in step with the service description. The result is a Long.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/RegisterSatellite", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped),  _
         System.Web.Services.Protocols.SoapHeaderAttribute("AuthSoapHdValue")>  _
        Public Function RegisterSatellite(ByVal ProjectId As Decimal, ByVal ProgramCode As String) As Long
            ' A Decimal ProjectId of 12 is serialized as the text 12. Fractional values are sent
            ' as they are, without rounding.
            Dim results() As Object = Me.Invoke("RegisterSatellite", New Object(1) {ProjectId, ProgramCode})
            ' CType(Nothing, Long) would give 0. Otherwise the boxed Long is unboxed as is.
            Return CType(results(0),Long)
        End Function
        
        Public Overloads Sub RegisterSatelliteAsync(ByVal ProjectId As Decimal, ByVal ProgramCode As String)
            ' Forwards the Decimal and the string with Nothing as userState.
            Me.RegisterSatelliteAsync(ProjectId, ProgramCode, Nothing)
        End Sub
        
        Public Overloads Sub RegisterSatelliteAsync(ByVal ProjectId As Decimal, ByVal ProgramCode As String, ByVal userState As Object)
            ' The delegate is created on first use.
            If (Me.RegisterSatelliteOperationCompleted Is Nothing) Then
                Me.RegisterSatelliteOperationCompleted = AddressOf Me.OnRegisterSatelliteOperationCompleted
            End If
            ' The Decimal is boxed as a Decimal, so the request uses the Decimal schema type here
            ' too.
            Me.InvokeAsync("RegisterSatellite", New Object(1) {ProjectId, ProgramCode}, Me.RegisterSatelliteOperationCompleted, userState)
        End Sub
        
        Private Sub OnRegisterSatelliteOperationCompleted(ByVal arg As Object)
            If (Not (Me.RegisterSatelliteCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' The wrapped result is a Long; handlers reading it as Integer would need a
                ' narrowing conversion.
                RaiseEvent RegisterSatelliteCompleted(Me, New RegisterSatelliteCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' This takes the same Decimal ProjectId and ProgramCode pair as RegisterSatellite but
        ''' returns a Boolean.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/UnregisterSatellite", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped),  _
         System.Web.Services.Protocols.SoapHeaderAttribute("AuthSoapHdValue")>  _
        Public Function UnregisterSatellite(ByVal ProjectId As Decimal, ByVal ProgramCode As String) As Boolean
            ' ProjectId keeps its Decimal type in the array, as in RegisterSatellite.
            Dim results() As Object = Me.Invoke("UnregisterSatellite", New Object(1) {ProjectId, ProgramCode})
            ' A Nothing result would become False.
            Return CType(results(0),Boolean)
        End Function
        
        Public Overloads Sub UnregisterSatelliteAsync(ByVal ProjectId As Decimal, ByVal ProgramCode As String)
            ' Delegates with Nothing as userState.
            Me.UnregisterSatelliteAsync(ProjectId, ProgramCode, Nothing)
        End Sub
        
        Public Overloads Sub UnregisterSatelliteAsync(ByVal ProjectId As Decimal, ByVal ProgramCode As String, ByVal userState As Object)
            ' Entered once per instance.
            If (Me.UnregisterSatelliteOperationCompleted Is Nothing) Then
                Me.UnregisterSatelliteOperationCompleted = AddressOf Me.OnUnregisterSatelliteOperationCompleted
            End If
            ' The call returns at once, before the server replies.
            Me.InvokeAsync("UnregisterSatellite", New Object(1) {ProjectId, ProgramCode}, Me.UnregisterSatelliteOperationCompleted, userState)
        End Sub
        
        Private Sub OnUnregisterSatelliteOperationCompleted(ByVal arg As Object)
            If (Not (Me.UnregisterSatelliteCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' The Boolean here is the only report of the unregister outcome.
                RaiseEvent UnregisterSatelliteCompleted(Me, New UnregisterSatelliteCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' The result is a String, not a Boolean, so callers interpret its text to decide validity.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/SatelliteSerialIsValidForRegister", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped),  _
         System.Web.Services.Protocols.SoapHeaderAttribute("AuthSoapHdValue")>  _
        Public Function SatelliteSerialIsValidForRegister(ByVal ProgramCode As String, ByVal SerialKey As String) As String
            ' ProgramCode comes first and SerialKey second, the same order as
            ' GetSatelliteSerialKey.
            Dim results() As Object = Me.Invoke("SatelliteSerialIsValidForRegister", New Object(1) {ProgramCode, SerialKey})
            ' Returns Nothing, not an empty string, when results(0) is Nothing.
            Return CType(results(0),String)
        End Function
        
        Public Overloads Sub SatelliteSerialIsValidForRegisterAsync(ByVal ProgramCode As String, ByVal SerialKey As String)
            ' Forwards both strings in order, with Nothing as userState.
            Me.SatelliteSerialIsValidForRegisterAsync(ProgramCode, SerialKey, Nothing)
        End Sub
        
        Public Overloads Sub SatelliteSerialIsValidForRegisterAsync(ByVal ProgramCode As String, ByVal SerialKey As String, ByVal userState As Object)
            ' The delegate is created on the first asynchronous call.
            If (Me.SatelliteSerialIsValidForRegisterOperationCompleted Is Nothing) Then
                Me.SatelliteSerialIsValidForRegisterOperationCompleted = AddressOf Me.OnSatelliteSerialIsValidForRegisterOperationCompleted
            End If
            ' The two-element order must match the blocking method.
            Me.InvokeAsync("SatelliteSerialIsValidForRegister", New Object(1) {ProgramCode, SerialKey}, Me.SatelliteSerialIsValidForRegisterOperationCompleted, userState)
        End Sub
        
        Private Sub OnSatelliteSerialIsValidForRegisterOperationCompleted(ByVal arg As Object)
            If (Not (Me.SatelliteSerialIsValidForRegisterCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' The wrapped String must be interpreted by the handler, just as callers of the
                ' blocking method do.
                RaiseEvent SatelliteSerialIsValidForRegisterCompleted(Me, New SatelliteSerialIsValidForRegisterCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' There are three arguments, so the array has upper bound 2. ProjectId here is Integer,
        ''' unlike in RegisterSatellite.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/RegisterSatelliteSerialKey", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped),  _
         System.Web.Services.Protocols.SoapHeaderAttribute("AuthSoapHdValue")>  _
        Public Function RegisterSatelliteSerialKey(ByVal ProjectId As Integer, ByVal ProgramCode As String, ByVal SerialKey As String) As Boolean
            ' New Object(2) holds three values: ProjectId at index 0, ProgramCode at 1 and
            ' SerialKey at 2.
            Dim results() As Object = Me.Invoke("RegisterSatelliteSerialKey", New Object(2) {ProjectId, ProgramCode, SerialKey})
            ' A Nothing result would become False.
            Return CType(results(0),Boolean)
        End Function
        
        Public Overloads Sub RegisterSatelliteSerialKeyAsync(ByVal ProjectId As Integer, ByVal ProgramCode As String, ByVal SerialKey As String)
            ' Forwards all three values in order, with Nothing as userState.
            Me.RegisterSatelliteSerialKeyAsync(ProjectId, ProgramCode, SerialKey, Nothing)
        End Sub
        
        Public Overloads Sub RegisterSatelliteSerialKeyAsync(ByVal ProjectId As Integer, ByVal ProgramCode As String, ByVal SerialKey As String, ByVal userState As Object)
            ' Entered only the first time.
            If (Me.RegisterSatelliteSerialKeyOperationCompleted Is Nothing) Then
                Me.RegisterSatelliteSerialKeyOperationCompleted = AddressOf Me.OnRegisterSatelliteSerialKeyOperationCompleted
            End If
            ' The same three-element order as the blocking method, with the Integer ProjectId
            ' first.
            Me.InvokeAsync("RegisterSatelliteSerialKey", New Object(2) {ProjectId, ProgramCode, SerialKey}, Me.RegisterSatelliteSerialKeyOperationCompleted, userState)
        End Sub
        
        Private Sub OnRegisterSatelliteSerialKeyOperationCompleted(ByVal arg As Object)
            If (Not (Me.RegisterSatelliteSerialKeyCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Failures reach handlers through this event with Error set.
                RaiseEvent RegisterSatelliteSerialKeyCompleted(Me, New RegisterSatelliteSerialKeyCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' This returns an array of CLS_SatelliteSerialKeyInfo for one project.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/GetProjectSerialKey", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped),  _
         System.Web.Services.Protocols.SoapHeaderAttribute("AuthSoapHdValue")>  _
        Public Function GetProjectSerialKey(ByVal ProjectId As Integer) As CLS_SatelliteSerialKeyInfo()
            ' The Integer id is the only element.
            Dim results() As Object = Me.Invoke("GetProjectSerialKey", New Object(0) {ProjectId})
            ' A Nothing result gives a Nothing array; For Each over it would throw.
            Return CType(results(0),CLS_SatelliteSerialKeyInfo())
        End Function
        
        Public Overloads Sub GetProjectSerialKeyAsync(ByVal ProjectId As Integer)
            ' Forwards with Nothing as userState.
            Me.GetProjectSerialKeyAsync(ProjectId, Nothing)
        End Sub
        
        Public Overloads Sub GetProjectSerialKeyAsync(ByVal ProjectId As Integer, ByVal userState As Object)
            ' The delegate is created on first use.
            If (Me.GetProjectSerialKeyOperationCompleted Is Nothing) Then
                Me.GetProjectSerialKeyOperationCompleted = AddressOf Me.OnGetProjectSerialKeyOperationCompleted
            End If
            ' A fresh array is built for each call.
            Me.InvokeAsync("GetProjectSerialKey", New Object(0) {ProjectId}, Me.GetProjectSerialKeyOperationCompleted, userState)
        End Sub
        
        Private Sub OnGetProjectSerialKeyOperationCompleted(ByVal arg As Object)
            If (Not (Me.GetProjectSerialKeyCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' The wrapped array may be Nothing or empty; handlers should test for both.
                RaiseEvent GetProjectSerialKeyCompleted(Me, New GetProjectSerialKeyCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' This takes no arguments and returns CLS_SatelliteInfo entries.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/GetTrainingSatellites", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped),  _
         System.Web.Services.Protocols.SoapHeaderAttribute("AuthSoapHdValue")>  _
        Public Function GetTrainingSatellites() As CLS_SatelliteInfo()
            ' The empty argument array matches this operation having no parameters.
            Dim results() As Object = Me.Invoke("GetTrainingSatellites", New Object(-1) {})
            ' Returns Nothing when results(0) is Nothing.
            Return CType(results(0),CLS_SatelliteInfo())
        End Function
        
        Public Overloads Sub GetTrainingSatellitesAsync()
            ' Delegates with Nothing as userState.
            Me.GetTrainingSatellitesAsync(Nothing)
        End Sub
        
        Public Overloads Sub GetTrainingSatellitesAsync(ByVal userState As Object)
            ' Entered once per instance.
            If (Me.GetTrainingSatellitesOperationCompleted Is Nothing) Then
                Me.GetTrainingSatellitesOperationCompleted = AddressOf Me.OnGetTrainingSatellitesOperationCompleted
            End If
            ' Returns immediately; the list arrives through GetTrainingSatellitesCompleted.
            Me.InvokeAsync("GetTrainingSatellites", New Object(-1) {}, Me.GetTrainingSatellitesOperationCompleted, userState)
        End Sub
        
        Private Sub OnGetTrainingSatellitesOperationCompleted(ByVal arg As Object)
            If (Not (Me.GetTrainingSatellitesCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' The array in the first result entry is meaningful only when Error is Nothing.
                RaiseEvent GetTrainingSatellitesCompleted(Me, New GetTrainingSatellitesCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' TrainingProjectId and SerialKey are sent in that order. The Integer result comes from
        ''' the server.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/CreateTrainingProject", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped),  _
         System.Web.Services.Protocols.SoapHeaderAttribute("AuthSoapHdValue")>  _
        Public Function CreateTrainingProject(ByVal TrainingProjectId As Integer, ByVal SerialKey As String) As Integer
            ' TrainingProjectId must stay first, as declared.
            Dim results() As Object = Me.Invoke("CreateTrainingProject", New Object(1) {TrainingProjectId, SerialKey})
            ' A Nothing result would read as 0.
            Return CType(results(0),Integer)
        End Function
        
        Public Overloads Sub CreateTrainingProjectAsync(ByVal TrainingProjectId As Integer, ByVal SerialKey As String)
            ' Forwards both values in order, with Nothing as userState.
            Me.CreateTrainingProjectAsync(TrainingProjectId, SerialKey, Nothing)
        End Sub
        
        Public Overloads Sub CreateTrainingProjectAsync(ByVal TrainingProjectId As Integer, ByVal SerialKey As String, ByVal userState As Object)
            ' The delegate is created on the first asynchronous call.
            If (Me.CreateTrainingProjectOperationCompleted Is Nothing) Then
                Me.CreateTrainingProjectOperationCompleted = AddressOf Me.OnCreateTrainingProjectOperationCompleted
            End If
            ' Same two-element order as the blocking method.
            Me.InvokeAsync("CreateTrainingProject", New Object(1) {TrainingProjectId, SerialKey}, Me.CreateTrainingProjectOperationCompleted, userState)
        End Sub
        
        Private Sub OnCreateTrainingProjectOperationCompleted(ByVal arg As Object)
            If (Not (Me.CreateTrainingProjectCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' The Integer is wrapped with the call's status; check Error before using it.
                RaiseEvent CreateTrainingProjectCompleted(Me, New CreateTrainingProjectCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' The DataTable is read from the response together with its inline schema. Its columns
        ''' follow what the server sends, so callers should not assume a fixed set.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/GetObtenerVersion", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped),  _
         System.Web.Services.Protocols.SoapHeaderAttribute("AuthSoapHdValue")>  _
        Public Function GetObtenerVersion() As System.Data.DataTable
            ' No arguments are sent.
            Dim results() As Object = Me.Invoke("GetObtenerVersion", New Object(-1) {})
            ' The cast returns the deserialized table as is, or Nothing.
            Return CType(results(0),System.Data.DataTable)
        End Function
        
        Public Overloads Sub GetObtenerVersionAsync()
            ' Delegates with Nothing as userState.
            Me.GetObtenerVersionAsync(Nothing)
        End Sub
        
        Public Overloads Sub GetObtenerVersionAsync(ByVal userState As Object)
            ' Entered only once per instance.
            If (Me.GetObtenerVersionOperationCompleted Is Nothing) Then
                Me.GetObtenerVersionOperationCompleted = AddressOf Me.OnGetObtenerVersionOperationCompleted
            End If
            ' The table arrives later through GetObtenerVersionCompleted.
            Me.InvokeAsync("GetObtenerVersion", New Object(-1) {}, Me.GetObtenerVersionOperationCompleted, userState)
        End Sub
        
        Private Sub OnGetObtenerVersionOperationCompleted(ByVal arg As Object)
            If (Not (Me.GetObtenerVersionCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' A DataTable built from the response is wrapped here; no columns are checked.
                RaiseEvent GetObtenerVersionCompleted(Me, New GetObtenerVersionCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' License and Project are both strings here, unlike the Integer ids elsewhere. The result
        ''' is a DataTable built from the response.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/GetVersionByLicenseAndProject", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped),  _
         System.Web.Services.Protocols.SoapHeaderAttribute("AuthSoapHdValue")>  _
        Public Function GetVersionByLicenseAndProject(ByVal License As String, ByVal Project As String) As System.Data.DataTable
            ' License then Project, both strings, in declared order.
            Dim results() As Object = Me.Invoke("GetVersionByLicenseAndProject", New Object(1) {License, Project})
            ' Returns Nothing when results(0) is Nothing.
            Return CType(results(0),System.Data.DataTable)
        End Function
        
        Public Overloads Sub GetVersionByLicenseAndProjectAsync(ByVal License As String, ByVal Project As String)
            ' Forwards both strings with Nothing as userState.
            Me.GetVersionByLicenseAndProjectAsync(License, Project, Nothing)
        End Sub
        
        Public Overloads Sub GetVersionByLicenseAndProjectAsync(ByVal License As String, ByVal Project As String, ByVal userState As Object)
            ' The delegate is created on first use.
            If (Me.GetVersionByLicenseAndProjectOperationCompleted Is Nothing) Then
                Me.GetVersionByLicenseAndProjectOperationCompleted = AddressOf Me.OnGetVersionByLicenseAndProjectOperationCompleted
            End If
            ' The order must match the blocking method, since both values are strings and a swap
            ' would go unnoticed at compile time.
            Me.InvokeAsync("GetVersionByLicenseAndProject", New Object(1) {License, Project}, Me.GetVersionByLicenseAndProjectOperationCompleted, userState)
        End Sub
        
        Private Sub OnGetVersionByLicenseAndProjectOperationCompleted(ByVal arg As Object)
            If (Not (Me.GetVersionByLicenseAndProjectCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Handlers must check Error before reading the table.
                RaiseEvent GetVersionByLicenseAndProjectCompleted(Me, New GetVersionByLicenseAndProjectCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Version_Solicitada is sent under that exact element name. The String result is returned
        ''' as received.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/GetObtenerUrlDescarga", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped),  _
         System.Web.Services.Protocols.SoapHeaderAttribute("AuthSoapHdValue")>  _
        Public Function GetObtenerUrlDescarga(ByVal Version_Solicitada As String) As String
            ' Version_Solicitada is the single element.
            Dim results() As Object = Me.Invoke("GetObtenerUrlDescarga", New Object(0) {Version_Solicitada})
            ' CType(Nothing, String) stays Nothing.
            Return CType(results(0),String)
        End Function
        
        Public Overloads Sub GetObtenerUrlDescargaAsync(ByVal Version_Solicitada As String)
            ' Delegates with Nothing as userState.
            Me.GetObtenerUrlDescargaAsync(Version_Solicitada, Nothing)
        End Sub
        
        Public Overloads Sub GetObtenerUrlDescargaAsync(ByVal Version_Solicitada As String, ByVal userState As Object)
            ' Entered on the first asynchronous call only.
            If (Me.GetObtenerUrlDescargaOperationCompleted Is Nothing) Then
                Me.GetObtenerUrlDescargaOperationCompleted = AddressOf Me.OnGetObtenerUrlDescargaOperationCompleted
            End If
            ' The call returns before the String is known.
            Me.InvokeAsync("GetObtenerUrlDescarga", New Object(0) {Version_Solicitada}, Me.GetObtenerUrlDescargaOperationCompleted, userState)
        End Sub
        
        Private Sub OnGetObtenerUrlDescargaOperationCompleted(ByVal arg As Object)
            If (Not (Me.GetObtenerUrlDescargaCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' The String result is wrapped exactly as received.
                RaiseEvent GetObtenerUrlDescargaCompleted(Me, New GetObtenerUrlDescargaCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' License is a string here, and the Integer result is returned as received.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/GetFoliosLicense", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped),  _
         System.Web.Services.Protocols.SoapHeaderAttribute("AuthSoapHdValue")>  _
        Public Function GetFoliosLicense(ByVal License As String) As Integer
            ' License is sent as a string.
            Dim results() As Object = Me.Invoke("GetFoliosLicense", New Object(0) {License})
            ' A Nothing result would become 0.
            Return CType(results(0),Integer)
        End Function
        
        Public Overloads Sub GetFoliosLicenseAsync(ByVal License As String)
            ' Forwards with Nothing as userState.
            Me.GetFoliosLicenseAsync(License, Nothing)
        End Sub
        
        Public Overloads Sub GetFoliosLicenseAsync(ByVal License As String, ByVal userState As Object)
            ' The delegate is created once per instance.
            If (Me.GetFoliosLicenseOperationCompleted Is Nothing) Then
                Me.GetFoliosLicenseOperationCompleted = AddressOf Me.OnGetFoliosLicenseOperationCompleted
            End If
            ' A fresh one-element array is built for each call.
            Me.InvokeAsync("GetFoliosLicense", New Object(0) {License}, Me.GetFoliosLicenseOperationCompleted, userState)
        End Sub
        
        Private Sub OnGetFoliosLicenseOperationCompleted(ByVal arg As Object)
            If (Not (Me.GetFoliosLicenseCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Read the Integer only when Error is Nothing.
                RaiseEvent GetFoliosLicenseCompleted(Me, New GetFoliosLicenseCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' The whole CLS_FoliosControlInfo is serialized into the request. The String result is
        ''' returned as received.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/SetFoliosLicense", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped),  _
         System.Web.Services.Protocols.SoapHeaderAttribute("AuthSoapHdValue")>  _
        Public Function SetFoliosLicense(ByVal Movimiento As CLS_FoliosControlInfo) As String
            ' The Movimiento object is serialized as the only element.
            Dim results() As Object = Me.Invoke("SetFoliosLicense", New Object(0) {Movimiento})
            ' Returns Nothing rather than an empty string when results(0) is Nothing.
            Return CType(results(0),String)
        End Function
        
        Public Overloads Sub SetFoliosLicenseAsync(ByVal Movimiento As CLS_FoliosControlInfo)
            ' Delegates with Nothing as userState.
            Me.SetFoliosLicenseAsync(Movimiento, Nothing)
        End Sub
        
        Public Overloads Sub SetFoliosLicenseAsync(ByVal Movimiento As CLS_FoliosControlInfo, ByVal userState As Object)
            ' Entered the first time only.
            If (Me.SetFoliosLicenseOperationCompleted Is Nothing) Then
                Me.SetFoliosLicenseOperationCompleted = AddressOf Me.OnSetFoliosLicenseOperationCompleted
            End If
            ' The request starts here; the String reply arrives through SetFoliosLicenseCompleted.
            Me.InvokeAsync("SetFoliosLicense", New Object(0) {Movimiento}, Me.SetFoliosLicenseOperationCompleted, userState)
        End Sub
        
        Private Sub OnSetFoliosLicenseOperationCompleted(ByVal arg As Object)
            If (Not (Me.SetFoliosLicenseCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' The handler receives the server's String untouched, with any error or
                ' cancellation.
                RaiseEvent SetFoliosLicenseCompleted(Me, New SetFoliosLicenseCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' IdLicencia and IdProyecto are sent in that order as ints. The result is a DataTable
        ''' whose columns come from the response.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/GetFoliosDescargados", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped),  _
         System.Web.Services.Protocols.SoapHeaderAttribute("AuthSoapHdValue")>  _
        Public Function GetFoliosDescargados(ByVal IdLicencia As Integer, ByVal IdProyecto As Integer) As System.Data.DataTable
            ' IdLicencia is at index 0 and IdProyecto at index 1. Both are Integers, so a swap
            ' would not be caught by the compiler.
            Dim results() As Object = Me.Invoke("GetFoliosDescargados", New Object(1) {IdLicencia, IdProyecto})
            ' Returns Nothing when results(0) is Nothing.
            Return CType(results(0),System.Data.DataTable)
        End Function
        
        Public Overloads Sub GetFoliosDescargadosAsync(ByVal IdLicencia As Integer, ByVal IdProyecto As Integer)
            ' Forwards both ids in order, with Nothing as userState.
            Me.GetFoliosDescargadosAsync(IdLicencia, IdProyecto, Nothing)
        End Sub
        
        Public Overloads Sub GetFoliosDescargadosAsync(ByVal IdLicencia As Integer, ByVal IdProyecto As Integer, ByVal userState As Object)
            ' The delegate is created on first use.
            If (Me.GetFoliosDescargadosOperationCompleted Is Nothing) Then
                Me.GetFoliosDescargadosOperationCompleted = AddressOf Me.OnGetFoliosDescargadosOperationCompleted
            End If
            ' The same order as the blocking method is required.
            Me.InvokeAsync("GetFoliosDescargados", New Object(1) {IdLicencia, IdProyecto}, Me.GetFoliosDescargadosOperationCompleted, userState)
        End Sub
        
        Private Sub OnGetFoliosDescargadosOperationCompleted(ByVal arg As Object)
            If (Not (Me.GetFoliosDescargadosCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' The wrapped DataTable may be Nothing; check Error and the table before reading
                ' rows.
                RaiseEvent GetFoliosDescargadosCompleted(Me, New GetFoliosDescargadosCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' paramsString is sent as one string element. Any structure inside it passes through this
        ''' class untouched.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/SaveInfoCambioCFDI33", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped),  _
         System.Web.Services.Protocols.SoapHeaderAttribute("AuthSoapHdValue")>  _
        Public Function SaveInfoCambioCFDI33(ByVal paramsString As String) As Integer
            ' paramsString is the single element.
            Dim results() As Object = Me.Invoke("SaveInfoCambioCFDI33", New Object(0) {paramsString})
            ' A Nothing result would become 0.
            Return CType(results(0),Integer)
        End Function
        
        Public Overloads Sub SaveInfoCambioCFDI33Async(ByVal paramsString As String)
            ' Delegates with Nothing as userState.
            Me.SaveInfoCambioCFDI33Async(paramsString, Nothing)
        End Sub
        
        Public Overloads Sub SaveInfoCambioCFDI33Async(ByVal paramsString As String, ByVal userState As Object)
            ' Entered once per instance.
            If (Me.SaveInfoCambioCFDI33OperationCompleted Is Nothing) Then
                Me.SaveInfoCambioCFDI33OperationCompleted = AddressOf Me.OnSaveInfoCambioCFDI33OperationCompleted
            End If
            ' Returns immediately; the Integer comes back through SaveInfoCambioCFDI33Completed.
            Me.InvokeAsync("SaveInfoCambioCFDI33", New Object(0) {paramsString}, Me.SaveInfoCambioCFDI33OperationCompleted, userState)
        End Sub
        
        Private Sub OnSaveInfoCambioCFDI33OperationCompleted(ByVal arg As Object)
            If (Not (Me.SaveInfoCambioCFDI33CompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Handlers should test Error and Cancelled before reading the Integer.
                RaiseEvent SaveInfoCambioCFDI33Completed(Me, New SaveInfoCambioCFDI33CompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' This returns an array of CLS_ProjectTellMeInfo for the given serial key.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/GetTellMeProjects", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped),  _
         System.Web.Services.Protocols.SoapHeaderAttribute("AuthSoapHdValue")>  _
        Public Function GetTellMeProjects(ByVal SerialKey As String) As CLS_ProjectTellMeInfo()
            ' SerialKey is the single element.
            Dim results() As Object = Me.Invoke("GetTellMeProjects", New Object(0) {SerialKey})
            ' A Nothing result gives a Nothing array.
            Return CType(results(0),CLS_ProjectTellMeInfo())
        End Function
        
        Public Overloads Sub GetTellMeProjectsAsync(ByVal SerialKey As String)
            ' Forwards with Nothing as userState.
            Me.GetTellMeProjectsAsync(SerialKey, Nothing)
        End Sub
        
        Public Overloads Sub GetTellMeProjectsAsync(ByVal SerialKey As String, ByVal userState As Object)
            ' The delegate is created on the first asynchronous call.
            If (Me.GetTellMeProjectsOperationCompleted Is Nothing) Then
                Me.GetTellMeProjectsOperationCompleted = AddressOf Me.OnGetTellMeProjectsOperationCompleted
            End If
            ' A fresh one-element array is built for each call.
            Me.InvokeAsync("GetTellMeProjects", New Object(0) {SerialKey}, Me.GetTellMeProjectsOperationCompleted, userState)
        End Sub
        
        Private Sub OnGetTellMeProjectsOperationCompleted(ByVal arg As Object)
            If (Not (Me.GetTellMeProjectsCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' The wrapped array may be Nothing, even on success.
                RaiseEvent GetTellMeProjectsCompleted(Me, New GetTellMeProjectsCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' ProjectId is Decimal and URL is a string. The element name is "URL", exactly as the
        ''' parameter is spelled. The result is a Long.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/RegisterTellMe", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped),  _
         System.Web.Services.Protocols.SoapHeaderAttribute("AuthSoapHdValue")>  _
        Public Function RegisterTellMe(ByVal ProjectId As Decimal, ByVal URL As String) As Long
            ' The Decimal ProjectId is boxed as a Decimal, then URL; the order must stay as
            ' declared.
            Dim results() As Object = Me.Invoke("RegisterTellMe", New Object(1) {ProjectId, URL})
            ' CType(Nothing, Long) would give 0.
            Return CType(results(0),Long)
        End Function
        
        Public Overloads Sub RegisterTellMeAsync(ByVal ProjectId As Decimal, ByVal URL As String)
            ' Forwards both values with Nothing as userState.
            Me.RegisterTellMeAsync(ProjectId, URL, Nothing)
        End Sub
        
        Public Overloads Sub RegisterTellMeAsync(ByVal ProjectId As Decimal, ByVal URL As String, ByVal userState As Object)
            ' Entered only on the first asynchronous call.
            If (Me.RegisterTellMeOperationCompleted Is Nothing) Then
                Me.RegisterTellMeOperationCompleted = AddressOf Me.OnRegisterTellMeOperationCompleted
            End If
            ' Same two-element order as the blocking method.
            Me.InvokeAsync("RegisterTellMe", New Object(1) {ProjectId, URL}, Me.RegisterTellMeOperationCompleted, userState)
        End Sub
        
        Private Sub OnRegisterTellMeOperationCompleted(ByVal arg As Object)
            If (Not (Me.RegisterTellMeCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' The Long in the wrapped results is valid only when Error is Nothing and
                ' Cancelled is False.
                RaiseEvent RegisterTellMeCompleted(Me, New RegisterTellMeCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' The base CancelAsync on HttpWebClientProtocol is Protected. Shadows republishes it as
        ''' Public so callers can cancel a pending call by the userState they passed.
        ''' </summary>
        Public Shadows Sub CancelAsync(ByVal userState As Object)
            ' Only calls started through the Async methods can be cancelled; the blocking methods
            ' offer no handle. A cancelled call still reaches its completion handler with
            ' Cancelled set, so its event fires if a handler is attached.
            MyBase.CancelAsync(userState)
        End Sub
        
        Private Function IsLocalFileSystemWebService(ByVal url As String) As Boolean
            ' Nothing returns False without parsing. Is compares references, so this test catches
            ' only the String.Empty instance itself, and other empty or relative strings go on to
            ' New Uri.
            If ((url Is Nothing)  _
                        OrElse (url Is String.Empty)) Then
                ' Because Nothing counts as not local, assigning Nothing to Url after a local URL,
                ' with the flag still False, switches default credentials off.
                Return false
            End If
            ' New Uri accepts only an absolute URI and throws UriFormatException otherwise. The
            ' exception leaves through the Url setter, or through the constructor when the
            ' configured setting is not absolute.
            Dim wsUri As System.Uri = New System.Uri(url)
            ' The port threshold is inclusive. Localhost on port 1024 counts as local, and on port
            ' 1023 it does not.
            If ((wsUri.Port >= 1024)  _
                        AndAlso (String.Compare(wsUri.Host, "localHost", System.StringComparison.OrdinalIgnoreCase) = 0)) Then
                Return true
            End If
            Return false
        End Function
    End Class
    
End Namespace
