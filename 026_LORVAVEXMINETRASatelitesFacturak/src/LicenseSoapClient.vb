' Wraps a SOAP web service so the rest of the program can call its operations as ordinary methods,
' either blocking or in the background. Each operation has three parts. A synchronous function
' sends its argument array through the base class's Invoke and casts element 0 of the reply. Two
' async overloads go through InvokeAsync, and a private callback forwards the outcome to a handler
' list the caller fills with the Add and Remove methods. Every call shares the instance's URL,
' credential setting and authentication header, so set those before calling. The constructor,
' SetUrl and SetUseDefaultCredentials work together, using IsLocalFileSystemWebService, to decide
' whether default credentials travel with requests.
Option Strict Off
Option Explicit On

Imports System
Imports System.ComponentModel
Imports System.Diagnostics
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports LORVAVEX.MINETRA.Satelites.Facturak.mx.com.minetra.www

''' <summary>
''' The binding namespace and each SOAP action string must match the service description exactly, or
''' the server rejects the request. DebuggerStepThrough makes the debugger step over these members.
''' Each instance keeps its own URL, header value, credentials and handler lists.
''' </summary>
<System.Web.Services.WebServiceBindingAttribute(Name:="ServiceSoap", [Namespace]:="http://tempuri.org/"),  _
 System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.3761.0"),  _
 System.Diagnostics.DebuggerStepThroughAttribute()>  _
Public NotInheritable Class LicenseSoapClient
    Inherits System.Web.Services.Protocols.SoapHttpClientProtocol
    
    ''' <summary>
    ''' Backing store for AuthSoapHdValue. Each operation's header attribute names the property, not
    ''' this field, so the SOAP layer reaches the value only through the property's getter and
    ''' setter.
    ''' </summary>
    Private AuthSoapHdValueField As AuthSoapHd
    
    ''' <summary>
    ''' One completion callback per operation, created on the first async call and reused by later
    ''' calls. Each one routes the InvokeAsync result to the matching handler list.
    ''' </summary>
    Private HelloWorldOperationCompleted As System.Threading.SendOrPostCallback
    
    ''' <summary>
    ''' Stays Nothing until GetLicenseOwnerAsync first runs, which points it at
    ''' OnGetLicenseOwnerOperationCompleted before calling InvokeAsync. Every other
    ''' OperationCompleted field below follows the same lazy pattern with its own callback.
    ''' </summary>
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
    
    ''' <summary>
    ''' The last of the lazily created callbacks. Like the others, it is only written by its own
    ''' async method and only read as the third argument to InvokeAsync.
    ''' </summary>
    Private RegisterTellMeOperationCompleted As System.Threading.SendOrPostCallback
    
    ''' <summary>
    ''' While False, UseDefaultCredentials was turned on only because the starting URL was local,
    ''' and SetUrl may turn it off again. It becomes True once a caller sets credentials through
    ''' SetUseDefaultCredentials, or when the starting URL was not local.
    ''' </summary>
    Private useDefaultCredentialsSetExplicitly As Boolean
    
    ''' <summary>
    ''' One multicast handler list per operation, each typed to that operation's result args.
    ''' Nothing means no listener, and completed results are then discarded.
    ''' </summary>
    Private HelloWorldCompletedHandler As CallbackHandler32
    
    ''' <summary>
    ''' Typed to CallbackHandler21 so that only handlers of that delegate type can be added.
    ''' OnGetLicenseOwnerOperationCompleted passes a ClientInfoResultCompletedEventArgs through it.
    ''' </summary>
    Private GetLicenseOwnerCompletedHandler As CallbackHandler21
    
    ''' <summary>
    ''' OnCreateProjectOperationCompleted invokes this list with a CreateProjectCompletedEventArgs
    ''' built from the raw Results array.
    ''' </summary>
    Private CreateProjectCompletedHandler As CallbackHandler03
    
    Private UpdateProjectVersionCompletedHandler As CallbackHandler18
    
    Private GetProjectsCompletedHandler As CallbackHandler27
    
    Private GetLicenseCompletedHandler As CallbackHandler19
    
    ''' <summary>
    ''' Receives a BooleanResultCompletedEventArgs. Several Boolean operations use different args
    ''' classes and delegate types, so a handler written for one cannot be attached to another.
    ''' </summary>
    Private CanCreateNewProjectCompletedHandler As CallbackHandler37
    
    Private VerifyLicenseExpirationCompletedHandler As CallbackHandler20
    
    ''' <summary>
    ''' Receives a BoolCompletedArgs, which differs from the args classes used by the other Boolean
    ''' results such as CanCreateNewProject and RecoverSecurityCode.
    ''' </summary>
    Private SaveSecurityInfoCompletedHandler As CallbackHandler12
    
    Private RecoverSecurityCodeCompletedHandler As CallbackHandler38
    
    ''' <summary>
    ''' Receives a ServerInfoCompletedArgs from its completion callback. The operation behind it
    ''' sends no arguments.
    ''' </summary>
    Private GetMinetraConnectionInfoCompletedHandler As CallbackHandler11
    
    Private GetDatabaseUseCompletedHandler As CallbackHandler13
    
    Private DeleteProjectCompletedHandler As CallbackHandler07
    
    Private GetProjectCompletedHandler As CallbackHandler25
    
    Private GetProjectByCodeCompletedHandler As CallbackHandler24
    
    Private LoadBlacklistCompletedHandler As CallbackHandler35
    
    Private LoadBlacklistIndividualCompletedHandler As CallbackHandler36
    
    Private ExistsRFCCompletedHandler As CallbackHandler09
    
    Private ListasRFCCompletedHandler As CallbackHandler34
    
    Private CreateDemoLicenseCompletedHandler As CallbackHandler01
    
    ''' <summary>
    ''' Receives a SerialKeyInfoCompletedEventArgs for the single-record result. The array form,
    ''' from GetProjectSerialKey, goes through a different handler and args class.
    ''' </summary>
    Private GetSatelliteSerialKeyCompletedHandler As CallbackHandler28
    
    Private RegisterSatelliteCompletedHandler As CallbackHandler02
    
    Private UnregisterSatelliteCompletedHandler As CallbackHandler16
    
    Private SatelliteSerialIsValidForRegisterCompletedHandler As CallbackHandler08
    
    Private RegisterSatelliteSerialKeyCompletedHandler As CallbackHandler04
    
    Private GetProjectSerialKeyCompletedHandler As CallbackHandler26
    
    Private GetTrainingSatellitesCompletedHandler As CallbackHandler30
    
    Private CreateTrainingProjectCompletedHandler As CallbackHandler05
    
    Private GetObtenerVersionCompletedHandler As CallbackHandler23
    
    Private GetVersionByLicenseAndProjectCompletedHandler As CallbackHandler31
    
    Private GetObtenerUrlDescargaCompletedHandler As CallbackHandler22
    
    Private GetFoliosLicenseCompletedHandler As CallbackHandler17
    
    Private SetFoliosLicenseCompletedHandler As CallbackHandler14
    
    Private GetFoliosDescargadosCompletedHandler As CallbackHandler15
    
    Private SaveInfoCambioCFDI33CompletedHandler As CallbackHandler10
    
    Private GetTellMeProjectsCompletedHandler As CallbackHandler29
    
    ''' <summary>
    ''' The last handler list. Like every other one here, it is Nothing until the matching Add
    ''' method is first called with a non-Nothing handler.
    ''' </summary>
    Private RegisterTellMeCompletedHandler As CallbackHandler06
    
    ''' <summary>
    ''' Creates a client pointed at the address in settings and decides the starting credential
    ''' mode. No request is sent here, but a malformed address from settings throws while the URL is
    ''' checked.
    ''' </summary>
    Public Sub New()
        ' The base constructor runs first, so Url and UseDefaultCredentials already hold their
        ' defaults when SetUrl reads MyBase.Url on the next line. On that first SetUrl the
        ' credential branch can at most write False, which is already the base default, so only
        ' the address changes.
        MyBase.New
        ' The service address comes from application settings. It is applied through SetUrl while
        ' useDefaultCredentialsSetExplicitly still has its initial False value.
        Me.SetUrl(My.MySettings.GetInstance().eFacturas_mx_com_minetra_www_Service)
        ' Only a localhost URL on a port of 1024 or higher makes the request carry the current
        ' user's default credentials.
        If (Me.IsLocalFileSystemWebService(Me.GetUrl()) = true) Then
            Me.SetUseDefaultCredentials(true)
            ' SetUseDefaultCredentials on the line above always marks the choice as explicit, so
            ' the flag is cleared afterwards. Swapping these two lines would stop SetUrl from
            ' dropping the local-only credentials when the URL later moves to a remote host.
            Me.useDefaultCredentialsSetExplicitly = false
        Else
            ' When the starting URL is not local, the flag is set so that SetUrl never changes
            ' UseDefaultCredentials by itself. The base default stays until a caller sets it.
            Me.useDefaultCredentialsSetExplicitly = true
        End If
    End Sub
    
    ''' <summary>
    ''' Holds the authentication header that every operation in this class sends. It is Nothing
    ''' until assigned.
    ''' </summary>
    Public Property AuthSoapHdValue() As AuthSoapHd
        Get
            ' Returns the stored reference itself, so a caller can change members of the header
            ' object in place without assigning the property again.
            Return Me.AuthSoapHdValueField
        End Get
        Set
            ' Only the reference is stored. Changing members of the assigned object afterwards
            ' also changes what later calls send, because every operation reads the same object.
            Me.AuthSoapHdValueField = value
        End Set
    End Property
    
    ''' <summary>
    ''' Returns the base Url, which may still hold the value read from settings in the constructor.
    ''' </summary>
    Public Function GetUrl() As String
        ' Reads the base property directly, so it reports whatever was last stored, whether
        ' through SetUrl or by a direct write to the base Url.
        Return MyBase.Url
    End Function
    
    ''' <summary>
    ''' Change the address through this method rather than the base Url property. Only this path
    ''' applies the default-credential rule below.
    ''' </summary>
    Public Sub SetUrl(ByVal value As String)
        ' All three tests must hold: the old URL is local, credentials were never chosen
        ' explicitly, and the new URL is not local. Example: the constructor started at localhost
        ' port 8080, so default credentials are on and the flag is False. Moving to a remote host
        ' meets all three tests and turns them off. Moving to localhost port 9090 fails the third
        ' test and keeps them on.
        If (((Me.IsLocalFileSystemWebService(MyBase.Url) = true)  _
                    AndAlso (Me.useDefaultCredentialsSetExplicitly = false))  _
                    AndAlso (Me.IsLocalFileSystemWebService(value) = false)) Then
            ' Only False is ever written here. SetUrl never turns default credentials on, even
            ' when the address moves from a remote host to a local one.
            MyBase.UseDefaultCredentials = false
        End If
        ' The address is stored only after the check, because the check needs the old value still
        ' in MyBase.Url. Assigning first would test the new URL as both local and not local, and
        ' the branch could never run.
        MyBase.Url = value
    End Sub
    
    ''' <summary>
    ''' Reports the base property, whose value may come from the constructor, from SetUrl, or from
    ''' SetUseDefaultCredentials.
    ''' </summary>
    Public Function GetUseDefaultCredentials() As Boolean
        Return MyBase.UseDefaultCredentials
    End Function
    
    ''' <summary>
    ''' Any call here, True or False, marks the credentials as chosen. From then on SetUrl never
    ''' changes them.
    ''' </summary>
    Public Sub SetUseDefaultCredentials(ByVal value As Boolean)
        ' Writes the base property directly, so no URL test is applied. A caller can turn default
        ' credentials on for a remote address this way.
        MyBase.UseDefaultCredentials = value
        ' Set after the write and without condition. The constructor depends on this and clears
        ' the flag right after its own call, so that its local-only choice stays open to SetUrl.
        Me.useDefaultCredentialsSetExplicitly = true
    End Sub
    
    ''' <summary>
    ''' Delegate.Combine appends to the list, so adding the same handler twice makes it run twice
    ''' per completion. Adding Nothing leaves the list as it was.
    ''' </summary>
    Public Sub AddHelloWorldCompleted(ByVal handler As CallbackHandler32)
        ' Delegate.Combine returns the base Delegate type, so CType casts it back. Both operands
        ' are CallbackHandler32, so the cast cannot fail. When the field is Nothing, Combine
        ' returns the new handler itself, so the first Add needs no special case.
        Me.HelloWorldCompletedHandler = CType([Delegate].Combine(Me.HelloWorldCompletedHandler, handler), CallbackHandler32)
    End Sub
    
    ''' <summary>
    ''' Delegate.Remove takes out the last matching occurrence. Removing a handler that is not in
    ''' the list changes nothing. Removing the only handler leaves the field Nothing, and the
    ''' completion callback then skips the call.
    ''' </summary>
    Public Sub RemoveHelloWorldCompleted(ByVal handler As CallbackHandler32)
        ' CType of Nothing gives Nothing, so removing the last handler does not throw. It leaves
        ' the field empty, and later results are dropped.
        Me.HelloWorldCompletedHandler = CType([Delegate].Remove(Me.HelloWorldCompletedHandler, handler), CallbackHandler32)
    End Sub
    
    ''' <summary>
    ''' The handlers added here run from OnGetLicenseOwnerOperationCompleted, once for each
    ''' GetLicenseOwnerAsync call that completes while they are still registered.
    ''' </summary>
    Public Sub AddGetLicenseOwnerCompleted(ByVal handler As CallbackHandler21)
        Me.GetLicenseOwnerCompletedHandler = CType([Delegate].Combine(Me.GetLicenseOwnerCompletedHandler, handler), CallbackHandler21)
    End Sub
    
    ''' <summary>
    ''' Takes the handler out by delegate equality, meaning the same target object and method. A new
    ''' delegate made from the same method on the same object still matches.
    ''' </summary>
    Public Sub RemoveGetLicenseOwnerCompleted(ByVal handler As CallbackHandler21)
        Me.GetLicenseOwnerCompletedHandler = CType([Delegate].Remove(Me.GetLicenseOwnerCompletedHandler, handler), CallbackHandler21)
    End Sub
    
    ''' <summary>
    ''' Handlers added here run once for each CreateProjectAsync completion. They are not called for
    ''' the blocking CreateProject, which returns its result directly.
    ''' </summary>
    Public Sub AddCreateProjectCompleted(ByVal handler As CallbackHandler03)
        Me.CreateProjectCompletedHandler = CType([Delegate].Combine(Me.CreateProjectCompletedHandler, handler), CallbackHandler03)
    End Sub
    
    ''' <summary>
    ''' If the same handler was added twice, one call here removes only one copy, and it keeps
    ''' running once per completion.
    ''' </summary>
    Public Sub RemoveCreateProjectCompleted(ByVal handler As CallbackHandler03)
        Me.CreateProjectCompletedHandler = CType([Delegate].Remove(Me.CreateProjectCompletedHandler, handler), CallbackHandler03)
    End Sub
    
    ''' <summary>
    ''' Handlers added here get FlagResultCompletedEventArgs, the args class used for the
    ''' UpdateProjectVersion result.
    ''' </summary>
    Public Sub AddUpdateProjectVersionCompleted(ByVal handler As CallbackHandler18)
        Me.UpdateProjectVersionCompletedHandler = CType([Delegate].Combine(Me.UpdateProjectVersionCompletedHandler, handler), CallbackHandler18)
    End Sub
    
    Public Sub RemoveUpdateProjectVersionCompleted(ByVal handler As CallbackHandler18)
        Me.UpdateProjectVersionCompletedHandler = CType([Delegate].Remove(Me.UpdateProjectVersionCompletedHandler, handler), CallbackHandler18)
    End Sub
    
    ''' <summary>
    ''' Handlers added here run when a GetProjectsAsync call completes. The project array reaches
    ''' them through ProjectInfoCompletedEventArgs3.
    ''' </summary>
    Public Sub AddGetProjectsCompleted(ByVal handler As CallbackHandler27)
        Me.GetProjectsCompletedHandler = CType([Delegate].Combine(Me.GetProjectsCompletedHandler, handler), CallbackHandler27)
    End Sub
    
    Public Sub RemoveGetProjectsCompleted(ByVal handler As CallbackHandler27)
        Me.GetProjectsCompletedHandler = CType([Delegate].Remove(Me.GetProjectsCompletedHandler, handler), CallbackHandler27)
    End Sub
    
    ''' <summary>
    ''' Handlers added here are invoked with this client as the sender, so one handler attached to
    ''' several client instances can tell them apart.
    ''' </summary>
    Public Sub AddGetLicenseCompleted(ByVal handler As CallbackHandler19)
        Me.GetLicenseCompletedHandler = CType([Delegate].Combine(Me.GetLicenseCompletedHandler, handler), CallbackHandler19)
    End Sub
    
    Public Sub RemoveGetLicenseCompleted(ByVal handler As CallbackHandler19)
        Me.GetLicenseCompletedHandler = CType([Delegate].Remove(Me.GetLicenseCompletedHandler, handler), CallbackHandler19)
    End Sub
    
    ''' <summary>
    ''' Adding the handler after CanCreateNewProjectAsync has started but before it completes still
    ''' delivers that result, because the list is read only at completion.
    ''' </summary>
    Public Sub AddCanCreateNewProjectCompleted(ByVal handler As CallbackHandler37)
        Me.CanCreateNewProjectCompletedHandler = CType([Delegate].Combine(Me.CanCreateNewProjectCompletedHandler, handler), CallbackHandler37)
    End Sub
    
    Public Sub RemoveCanCreateNewProjectCompleted(ByVal handler As CallbackHandler37)
        Me.CanCreateNewProjectCompletedHandler = CType([Delegate].Remove(Me.CanCreateNewProjectCompletedHandler, handler), CallbackHandler37)
    End Sub
    
    ''' <summary>
    ''' Handlers added here receive VerifyLicenseExpiration's string answer through
    ''' TextResultCompletedEventArgs.
    ''' </summary>
    Public Sub AddVerifyLicenseExpirationCompleted(ByVal handler As CallbackHandler20)
        Me.VerifyLicenseExpirationCompletedHandler = CType([Delegate].Combine(Me.VerifyLicenseExpirationCompletedHandler, handler), CallbackHandler20)
    End Sub
    
    Public Sub RemoveVerifyLicenseExpirationCompleted(ByVal handler As CallbackHandler20)
        Me.VerifyLicenseExpirationCompletedHandler = CType([Delegate].Remove(Me.VerifyLicenseExpirationCompletedHandler, handler), CallbackHandler20)
    End Sub
    
    ''' <summary>
    ''' Handlers added here run when a SaveSecurityInfoAsync call completes, with the Boolean answer
    ''' wrapped in BoolCompletedArgs.
    ''' </summary>
    Public Sub AddSaveSecurityInfoCompleted(ByVal handler As CallbackHandler12)
        Me.SaveSecurityInfoCompletedHandler = CType([Delegate].Combine(Me.SaveSecurityInfoCompletedHandler, handler), CallbackHandler12)
    End Sub
    
    Public Sub RemoveSaveSecurityInfoCompleted(ByVal handler As CallbackHandler12)
        Me.SaveSecurityInfoCompletedHandler = CType([Delegate].Remove(Me.SaveSecurityInfoCompletedHandler, handler), CallbackHandler12)
    End Sub
    
    ''' <summary>
    ''' Handlers added here get BooleanResultAsyncCompletedEventArgs for the RecoverSecurityCode
    ''' result.
    ''' </summary>
    Public Sub AddRecoverSecurityCodeCompleted(ByVal handler As CallbackHandler38)
        Me.RecoverSecurityCodeCompletedHandler = CType([Delegate].Combine(Me.RecoverSecurityCodeCompletedHandler, handler), CallbackHandler38)
    End Sub
    
    Public Sub RemoveRecoverSecurityCodeCompleted(ByVal handler As CallbackHandler38)
        Me.RecoverSecurityCodeCompletedHandler = CType([Delegate].Remove(Me.RecoverSecurityCodeCompletedHandler, handler), CallbackHandler38)
    End Sub
    
    ''' <summary>
    ''' Handlers added here run when the no-argument connection-info call started by the matching
    ''' async method completes.
    ''' </summary>
    Public Sub AddGetMinetraConnectionInfoCompleted(ByVal handler As CallbackHandler11)
        Me.GetMinetraConnectionInfoCompletedHandler = CType([Delegate].Combine(Me.GetMinetraConnectionInfoCompletedHandler, handler), CallbackHandler11)
    End Sub
    
    Public Sub RemoveGetMinetraConnectionInfoCompleted(ByVal handler As CallbackHandler11)
        Me.GetMinetraConnectionInfoCompletedHandler = CType([Delegate].Remove(Me.GetMinetraConnectionInfoCompletedHandler, handler), CallbackHandler11)
    End Sub
    
    ''' <summary>
    ''' Handlers added here receive GetDatabaseUse's Integer answer through NumberCompletedArgs.
    ''' </summary>
    Public Sub AddGetDatabaseUseCompleted(ByVal handler As CallbackHandler13)
        Me.GetDatabaseUseCompletedHandler = CType([Delegate].Combine(Me.GetDatabaseUseCompletedHandler, handler), CallbackHandler13)
    End Sub
    
    Public Sub RemoveGetDatabaseUseCompleted(ByVal handler As CallbackHandler13)
        Me.GetDatabaseUseCompletedHandler = CType([Delegate].Remove(Me.GetDatabaseUseCompletedHandler, handler), CallbackHandler13)
    End Sub
    
    ''' <summary>
    ''' Handlers added here run once for each DeleteProjectAsync completion, including completions
    ''' that carry an Error instead of a result.
    ''' </summary>
    Public Sub AddDeleteProjectCompleted(ByVal handler As CallbackHandler07)
        Me.DeleteProjectCompletedHandler = CType([Delegate].Combine(Me.DeleteProjectCompletedHandler, handler), CallbackHandler07)
    End Sub
    
    Public Sub RemoveDeleteProjectCompleted(ByVal handler As CallbackHandler07)
        Me.DeleteProjectCompletedHandler = CType([Delegate].Remove(Me.DeleteProjectCompletedHandler, handler), CallbackHandler07)
    End Sub
    
    ''' <summary>
    ''' Handlers added here get ProjectInfoCompletedEventArgs2. GetProjectByCode uses a different
    ''' args class for the same record type.
    ''' </summary>
    Public Sub AddGetProjectCompleted(ByVal handler As CallbackHandler25)
        Me.GetProjectCompletedHandler = CType([Delegate].Combine(Me.GetProjectCompletedHandler, handler), CallbackHandler25)
    End Sub
    
    Public Sub RemoveGetProjectCompleted(ByVal handler As CallbackHandler25)
        Me.GetProjectCompletedHandler = CType([Delegate].Remove(Me.GetProjectCompletedHandler, handler), CallbackHandler25)
    End Sub
    
    ''' <summary>
    ''' Handlers added here get the unnumbered ProjectInfoCompletedEventArgs for the
    ''' GetProjectByCode result.
    ''' </summary>
    Public Sub AddGetProjectByCodeCompleted(ByVal handler As CallbackHandler24)
        Me.GetProjectByCodeCompletedHandler = CType([Delegate].Combine(Me.GetProjectByCodeCompletedHandler, handler), CallbackHandler24)
    End Sub
    
    Public Sub RemoveGetProjectByCodeCompleted(ByVal handler As CallbackHandler24)
        Me.GetProjectByCodeCompletedHandler = CType([Delegate].Remove(Me.GetProjectByCodeCompletedHandler, handler), CallbackHandler24)
    End Sub
    
    ''' <summary>
    ''' Handlers added here receive LoadBlacklist's Integer through IntegerResultEventArgs.
    ''' </summary>
    Public Sub AddLoadBlacklistCompleted(ByVal handler As CallbackHandler35)
        Me.LoadBlacklistCompletedHandler = CType([Delegate].Combine(Me.LoadBlacklistCompletedHandler, handler), CallbackHandler35)
    End Sub
    
    Public Sub RemoveLoadBlacklistCompleted(ByVal handler As CallbackHandler35)
        Me.LoadBlacklistCompletedHandler = CType([Delegate].Remove(Me.LoadBlacklistCompletedHandler, handler), CallbackHandler35)
    End Sub
    
    ''' <summary>
    ''' Handlers added here run when the no-argument LoadBlacklistIndividualAsync call completes.
    ''' </summary>
    Public Sub AddLoadBlacklistIndividualCompleted(ByVal handler As CallbackHandler36)
        Me.LoadBlacklistIndividualCompletedHandler = CType([Delegate].Combine(Me.LoadBlacklistIndividualCompletedHandler, handler), CallbackHandler36)
    End Sub
    
    Public Sub RemoveLoadBlacklistIndividualCompleted(ByVal handler As CallbackHandler36)
        Me.LoadBlacklistIndividualCompletedHandler = CType([Delegate].Remove(Me.LoadBlacklistIndividualCompletedHandler, handler), CallbackHandler36)
    End Sub
    
    ''' <summary>
    ''' Handlers added here receive ExistsRFC's Integer through IntCompletedArgs.
    ''' </summary>
    Public Sub AddExistsRFCCompleted(ByVal handler As CallbackHandler09)
        Me.ExistsRFCCompletedHandler = CType([Delegate].Combine(Me.ExistsRFCCompletedHandler, handler), CallbackHandler09)
    End Sub
    
    Public Sub RemoveExistsRFCCompleted(ByVal handler As CallbackHandler09)
        Me.ExistsRFCCompletedHandler = CType([Delegate].Remove(Me.ExistsRFCCompletedHandler, handler), CallbackHandler09)
    End Sub
    
    ''' <summary>
    ''' Handlers added here receive the ListasRFC string array through ListasRFCCompletedEventArgs.
    ''' </summary>
    Public Sub AddListasRFCCompleted(ByVal handler As CallbackHandler34)
        Me.ListasRFCCompletedHandler = CType([Delegate].Combine(Me.ListasRFCCompletedHandler, handler), CallbackHandler34)
    End Sub
    
    Public Sub RemoveListasRFCCompleted(ByVal handler As CallbackHandler34)
        Me.ListasRFCCompletedHandler = CType([Delegate].Remove(Me.ListasRFCCompletedHandler, handler), CallbackHandler34)
    End Sub
    
    ''' <summary>
    ''' Handlers added here run for each CreateDemoLicenseAsync completion, with the license record
    ''' wrapped in CreateDemoLicenseCompletedEventArgs.
    ''' </summary>
    Public Sub AddCreateDemoLicenseCompleted(ByVal handler As CallbackHandler01)
        Me.CreateDemoLicenseCompletedHandler = CType([Delegate].Combine(Me.CreateDemoLicenseCompletedHandler, handler), CallbackHandler01)
    End Sub
    
    Public Sub RemoveCreateDemoLicenseCompleted(ByVal handler As CallbackHandler01)
        Me.CreateDemoLicenseCompletedHandler = CType([Delegate].Remove(Me.CreateDemoLicenseCompletedHandler, handler), CallbackHandler01)
    End Sub
    
    ''' <summary>
    ''' Handlers added here get SerialKeyInfoCompletedEventArgs for the single record from
    ''' GetSatelliteSerialKey.
    ''' </summary>
    Public Sub AddGetSatelliteSerialKeyCompleted(ByVal handler As CallbackHandler28)
        Me.GetSatelliteSerialKeyCompletedHandler = CType([Delegate].Combine(Me.GetSatelliteSerialKeyCompletedHandler, handler), CallbackHandler28)
    End Sub
    
    Public Sub RemoveGetSatelliteSerialKeyCompleted(ByVal handler As CallbackHandler28)
        Me.GetSatelliteSerialKeyCompletedHandler = CType([Delegate].Remove(Me.GetSatelliteSerialKeyCompletedHandler, handler), CallbackHandler28)
    End Sub
    
    ''' <summary>
    ''' Handlers added here receive RegisterSatellite's Long result through
    ''' RegisterSatelliteCompletedEventArgs.
    ''' </summary>
    Public Sub AddRegisterSatelliteCompleted(ByVal handler As CallbackHandler02)
        Me.RegisterSatelliteCompletedHandler = CType([Delegate].Combine(Me.RegisterSatelliteCompletedHandler, handler), CallbackHandler02)
    End Sub
    
    Public Sub RemoveRegisterSatelliteCompleted(ByVal handler As CallbackHandler02)
        Me.RegisterSatelliteCompletedHandler = CType([Delegate].Remove(Me.RegisterSatelliteCompletedHandler, handler), CallbackHandler02)
    End Sub
    
    ''' <summary>
    ''' Handlers added here receive UnregisterSatellite's Boolean through
    ''' BoolResultCompletedEventArgs.
    ''' </summary>
    Public Sub AddUnregisterSatelliteCompleted(ByVal handler As CallbackHandler16)
        Me.UnregisterSatelliteCompletedHandler = CType([Delegate].Combine(Me.UnregisterSatelliteCompletedHandler, handler), CallbackHandler16)
    End Sub
    
    Public Sub RemoveUnregisterSatelliteCompleted(ByVal handler As CallbackHandler16)
        Me.UnregisterSatelliteCompletedHandler = CType([Delegate].Remove(Me.UnregisterSatelliteCompletedHandler, handler), CallbackHandler16)
    End Sub
    
    ''' <summary>
    ''' Handlers added here receive the string answer of SatelliteSerialIsValidForRegister, not a
    ''' Boolean.
    ''' </summary>
    Public Sub AddSatelliteSerialIsValidForRegisterCompleted(ByVal handler As CallbackHandler08)
        Me.SatelliteSerialIsValidForRegisterCompletedHandler = CType([Delegate].Combine(Me.SatelliteSerialIsValidForRegisterCompletedHandler, handler), CallbackHandler08)
    End Sub
    
    Public Sub RemoveSatelliteSerialIsValidForRegisterCompleted(ByVal handler As CallbackHandler08)
        Me.SatelliteSerialIsValidForRegisterCompletedHandler = CType([Delegate].Remove(Me.SatelliteSerialIsValidForRegisterCompletedHandler, handler), CallbackHandler08)
    End Sub
    
    ''' <summary>
    ''' Handlers added here run when RegisterSatelliteSerialKeyAsync completes.
    ''' </summary>
    Public Sub AddRegisterSatelliteSerialKeyCompleted(ByVal handler As CallbackHandler04)
        Me.RegisterSatelliteSerialKeyCompletedHandler = CType([Delegate].Combine(Me.RegisterSatelliteSerialKeyCompletedHandler, handler), CallbackHandler04)
    End Sub
    
    Public Sub RemoveRegisterSatelliteSerialKeyCompleted(ByVal handler As CallbackHandler04)
        Me.RegisterSatelliteSerialKeyCompletedHandler = CType([Delegate].Remove(Me.RegisterSatelliteSerialKeyCompletedHandler, handler), CallbackHandler04)
    End Sub
    
    ''' <summary>
    ''' Handlers added here get SatelliteSerialKeyInfoCompletedEventArgs for the array returned by
    ''' GetProjectSerialKey.
    ''' </summary>
    Public Sub AddGetProjectSerialKeyCompleted(ByVal handler As CallbackHandler26)
        Me.GetProjectSerialKeyCompletedHandler = CType([Delegate].Combine(Me.GetProjectSerialKeyCompletedHandler, handler), CallbackHandler26)
    End Sub
    
    Public Sub RemoveGetProjectSerialKeyCompleted(ByVal handler As CallbackHandler26)
        Me.GetProjectSerialKeyCompletedHandler = CType([Delegate].Remove(Me.GetProjectSerialKeyCompletedHandler, handler), CallbackHandler26)
    End Sub
    
    ''' <summary>
    ''' Handlers added here receive the training satellite array through
    ''' SatelliteInfoCompletedEventArgs.
    ''' </summary>
    Public Sub AddGetTrainingSatellitesCompleted(ByVal handler As CallbackHandler30)
        Me.GetTrainingSatellitesCompletedHandler = CType([Delegate].Combine(Me.GetTrainingSatellitesCompletedHandler, handler), CallbackHandler30)
    End Sub
    
    Public Sub RemoveGetTrainingSatellitesCompleted(ByVal handler As CallbackHandler30)
        Me.GetTrainingSatellitesCompletedHandler = CType([Delegate].Remove(Me.GetTrainingSatellitesCompletedHandler, handler), CallbackHandler30)
    End Sub
    
    ''' <summary>
    ''' Handlers added here run when CreateTrainingProjectAsync completes with its Integer result.
    ''' </summary>
    Public Sub AddCreateTrainingProjectCompleted(ByVal handler As CallbackHandler05)
        Me.CreateTrainingProjectCompletedHandler = CType([Delegate].Combine(Me.CreateTrainingProjectCompletedHandler, handler), CallbackHandler05)
    End Sub
    
    Public Sub RemoveCreateTrainingProjectCompleted(ByVal handler As CallbackHandler05)
        Me.CreateTrainingProjectCompletedHandler = CType([Delegate].Remove(Me.CreateTrainingProjectCompletedHandler, handler), CallbackHandler05)
    End Sub
    
    ''' <summary>
    ''' Handlers added here get the DataTable result through TableResultCompletedEventArgs.
    ''' </summary>
    Public Sub AddGetObtenerVersionCompleted(ByVal handler As CallbackHandler23)
        Me.GetObtenerVersionCompletedHandler = CType([Delegate].Combine(Me.GetObtenerVersionCompletedHandler, handler), CallbackHandler23)
    End Sub
    
    Public Sub RemoveGetObtenerVersionCompleted(ByVal handler As CallbackHandler23)
        Me.GetObtenerVersionCompletedHandler = CType([Delegate].Remove(Me.GetObtenerVersionCompletedHandler, handler), CallbackHandler23)
    End Sub
    
    ''' <summary>
    ''' Handlers added here get the DataTable result of GetVersionByLicenseAndProject through its
    ''' own args class, distinct from TableResultCompletedEventArgs.
    ''' </summary>
    Public Sub AddGetVersionByLicenseAndProjectCompleted(ByVal handler As CallbackHandler31)
        Me.GetVersionByLicenseAndProjectCompletedHandler = CType([Delegate].Combine(Me.GetVersionByLicenseAndProjectCompletedHandler, handler), CallbackHandler31)
    End Sub
    
    Public Sub RemoveGetVersionByLicenseAndProjectCompleted(ByVal handler As CallbackHandler31)
        Me.GetVersionByLicenseAndProjectCompletedHandler = CType([Delegate].Remove(Me.GetVersionByLicenseAndProjectCompletedHandler, handler), CallbackHandler31)
    End Sub
    
    ''' <summary>
    ''' Handlers added here receive the string result through ValueTextResultCompletedEventArgs.
    ''' </summary>
    Public Sub AddGetObtenerUrlDescargaCompleted(ByVal handler As CallbackHandler22)
        Me.GetObtenerUrlDescargaCompletedHandler = CType([Delegate].Combine(Me.GetObtenerUrlDescargaCompletedHandler, handler), CallbackHandler22)
    End Sub
    
    Public Sub RemoveGetObtenerUrlDescargaCompleted(ByVal handler As CallbackHandler22)
        Me.GetObtenerUrlDescargaCompletedHandler = CType([Delegate].Remove(Me.GetObtenerUrlDescargaCompletedHandler, handler), CallbackHandler22)
    End Sub
    
    ''' <summary>
    ''' Handlers added here receive GetFoliosLicense's Integer through
    ''' IntegerResultCompletedEventArgs.
    ''' </summary>
    Public Sub AddGetFoliosLicenseCompleted(ByVal handler As CallbackHandler17)
        Me.GetFoliosLicenseCompletedHandler = CType([Delegate].Combine(Me.GetFoliosLicenseCompletedHandler, handler), CallbackHandler17)
    End Sub
    
    Public Sub RemoveGetFoliosLicenseCompleted(ByVal handler As CallbackHandler17)
        Me.GetFoliosLicenseCompletedHandler = CType([Delegate].Remove(Me.GetFoliosLicenseCompletedHandler, handler), CallbackHandler17)
    End Sub
    
    ''' <summary>
    ''' Handlers added here receive SetFoliosLicense's string reply through
    ''' StringResultCompletedEventArgs.
    ''' </summary>
    Public Sub AddSetFoliosLicenseCompleted(ByVal handler As CallbackHandler14)
        Me.SetFoliosLicenseCompletedHandler = CType([Delegate].Combine(Me.SetFoliosLicenseCompletedHandler, handler), CallbackHandler14)
    End Sub
    
    Public Sub RemoveSetFoliosLicenseCompleted(ByVal handler As CallbackHandler14)
        Me.SetFoliosLicenseCompletedHandler = CType([Delegate].Remove(Me.SetFoliosLicenseCompletedHandler, handler), CallbackHandler14)
    End Sub
    
    ''' <summary>
    ''' Handlers added here get the DataTable from GetFoliosDescargados through
    ''' DataTableResultCompletedEventArgs.
    ''' </summary>
    Public Sub AddGetFoliosDescargadosCompleted(ByVal handler As CallbackHandler15)
        Me.GetFoliosDescargadosCompletedHandler = CType([Delegate].Combine(Me.GetFoliosDescargadosCompletedHandler, handler), CallbackHandler15)
    End Sub
    
    Public Sub RemoveGetFoliosDescargadosCompleted(ByVal handler As CallbackHandler15)
        Me.GetFoliosDescargadosCompletedHandler = CType([Delegate].Remove(Me.GetFoliosDescargadosCompletedHandler, handler), CallbackHandler15)
    End Sub
    
    ''' <summary>
    ''' Handlers added here receive SaveInfoCambioCFDI33's Integer through IntegerCompletedArgs.
    ''' </summary>
    Public Sub AddSaveInfoCambioCFDI33Completed(ByVal handler As CallbackHandler10)
        Me.SaveInfoCambioCFDI33CompletedHandler = CType([Delegate].Combine(Me.SaveInfoCambioCFDI33CompletedHandler, handler), CallbackHandler10)
    End Sub
    
    Public Sub RemoveSaveInfoCambioCFDI33Completed(ByVal handler As CallbackHandler10)
        Me.SaveInfoCambioCFDI33CompletedHandler = CType([Delegate].Remove(Me.SaveInfoCambioCFDI33CompletedHandler, handler), CallbackHandler10)
    End Sub
    
    ''' <summary>
    ''' Handlers added here run for each GetTellMeProjectsAsync completion.
    ''' </summary>
    Public Sub AddGetTellMeProjectsCompleted(ByVal handler As CallbackHandler29)
        Me.GetTellMeProjectsCompletedHandler = CType([Delegate].Combine(Me.GetTellMeProjectsCompletedHandler, handler), CallbackHandler29)
    End Sub
    
    Public Sub RemoveGetTellMeProjectsCompleted(ByVal handler As CallbackHandler29)
        Me.GetTellMeProjectsCompletedHandler = CType([Delegate].Remove(Me.GetTellMeProjectsCompletedHandler, handler), CallbackHandler29)
    End Sub
    
    ''' <summary>
    ''' Handlers added here receive RegisterTellMe's Long result through
    ''' RegisterTellMeCompletedEventArgs.
    ''' </summary>
    Public Sub AddRegisterTellMeCompleted(ByVal handler As CallbackHandler06)
        Me.RegisterTellMeCompletedHandler = CType([Delegate].Combine(Me.RegisterTellMeCompletedHandler, handler), CallbackHandler06)
    End Sub
    
    Public Sub RemoveRegisterTellMeCompleted(ByVal handler As CallbackHandler06)
        Me.RegisterTellMeCompletedHandler = CType([Delegate].Remove(Me.RegisterTellMeCompletedHandler, handler), CallbackHandler06)
    End Sub
    
    ''' <summary>
    ''' The header attribute names the AuthSoapHdValue property by string, and every operation in
    ''' this class carries it. Renaming the property without updating each attribute breaks the
    ''' header binding. The header is read from the property when the call is made, so assign
    ''' AuthSoapHdValue before calling. With wrapped literal style the method name and each
    ''' parameter name become XML element names, so renaming a parameter changes the request the
    ''' server receives.
    ''' </summary>
    <System.Web.Services.Protocols.SoapHeaderAttribute("AuthSoapHdValue"),  _
     System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/HelloWorld", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
    Public Function HelloWorld() As String
        ' Invoke looks up this method's SOAP attributes by the name string, so the string must
        ' equal the method's own name. The array must list the arguments in parameter order. New
        ' Object(-1) {} is a zero-length array because this operation takes no arguments.
        ' results(0) holds the return value. The call blocks the calling thread until the response
        ' arrives or Timeout passes. A SOAP fault is thrown as SoapException and a transport
        ' failure as WebException.
        Dim results() As Object = Me.Invoke("HelloWorld", New Object(-1) {})
        ' CType of a Nothing result gives Nothing for String, so a missing return value reaches
        ' the caller as Nothing instead of throwing.
        Return CType(results(0),String)
    End Function
    
    Public Overloads Sub HelloWorldAsync()
        ' Forwards to the two-argument overload, so the lazy callback setup exists in one place
        ' for this operation.
        Me.HelloWorldAsync(Nothing)
    End Sub
    
    ''' <summary>
    ''' InvokeAsync returns at once. The completion delegate is created on the first async call and
    ''' reused after that. The result is posted back through the synchronization context captured
    ''' when the call starts. In Windows Forms that is the UI thread, if the call was started there.
    ''' </summary>
    Public Overloads Sub HelloWorldAsync(ByVal userState As Object)
        If (Me.HelloWorldOperationCompleted Is Nothing) Then
            ' AddressOf binds to this instance, so the callback later reads this client's handler
            ' field, not another client's.
            Me.HelloWorldOperationCompleted = AddressOf Me.OnHelloWorldOperationCompleted
        End If
        ' userState is handed unchanged to the completion args, and it is the key CancelAsync
        ' matches on. The overload without it passes Nothing. Give each concurrent call a distinct
        ' userState so their results can be told apart.
        Me.InvokeAsync("HelloWorld", New Object(-1) {}, Me.HelloWorldOperationCompleted, userState)
    End Sub
    
    ''' <summary>
    ''' The Object parameter is required by the SendOrPostCallback signature. The real type is known
    ''' only through the cast below.
    ''' </summary>
    Private Sub OnHelloWorldOperationCompleted(ByVal arg As Object)
        ' The handler list is checked when the call completes, not when it starts. A handler added
        ' in between still receives the result, and one removed in between does not. With no
        ' handler the result is dropped, including any error.
        If (Not (Me.HelloWorldCompletedHandler) Is Nothing) Then
            ' arg is the InvokeCompletedEventArgs that InvokeAsync passes to its callback. Its
            ' Results array holds the return value at index 0.
            Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
            ' Errors and cancellation are not thrown here. They arrive as Error and Cancelled on
            ' the args, so a handler needs to look at them before reading the result.
            Me.HelloWorldCompletedHandler.Invoke(Me, New HelloWorldCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
        End If
    End Sub
    
    ''' <summary>
    ''' LicenseId goes out as an integer element named LicenseId.
    ''' </summary>
    <System.Web.Services.Protocols.SoapHeaderAttribute("AuthSoapHdValue"),  _
     System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/GetLicenseOwner", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
    Public Function GetLicenseOwner(ByVal LicenseId As Integer) As CLS_ClientInfo
        ' Under Option Strict Off a caller may pass a Double or Long as LicenseId. It is narrowed
        ' to Integer with banker's rounding before this line runs, so 2.5 becomes 2 and 3.5
        ' becomes 4. A value outside the Integer range throws OverflowException before any request
        ' is sent.
        Dim results() As Object = Me.Invoke("GetLicenseOwner", New Object() {LicenseId})
        ' If results(0) is Nothing the cast returns Nothing, so a caller must check before reading
        ' members of the returned client record.
        Return CType(results(0),CLS_ClientInfo)
    End Function
    
    Public Overloads Sub GetLicenseOwnerAsync(ByVal LicenseId As Integer)
        Me.GetLicenseOwnerAsync(LicenseId, Nothing)
    End Sub
    
    Public Overloads Sub GetLicenseOwnerAsync(ByVal LicenseId As Integer, ByVal userState As Object)
        If (Me.GetLicenseOwnerOperationCompleted Is Nothing) Then
            Me.GetLicenseOwnerOperationCompleted = AddressOf Me.OnGetLicenseOwnerOperationCompleted
        End If
        ' The Integer is boxed into a new array here, so it keeps its value at call time. Changing
        ' the caller's variable afterwards does not change the request.
        Me.InvokeAsync("GetLicenseOwner", New Object() {LicenseId}, Me.GetLicenseOwnerOperationCompleted, userState)
    End Sub
    
    Private Sub OnGetLicenseOwnerOperationCompleted(ByVal arg As Object)
        If (Not (Me.GetLicenseOwnerCompletedHandler) Is Nothing) Then
            Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
            ' The args class gets the raw Results array and reads the client record out of it, so
            ' this method does no cast of the result itself.
            Me.GetLicenseOwnerCompletedHandler.Invoke(Me, New ClientInfoResultCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
        End If
    End Sub
    
    ''' <summary>
    ''' The whole ProjectInfo object is serialized as one element named ProjectInfo. The Integer
    ''' result comes from results(0).
    ''' </summary>
    <System.Web.Services.Protocols.SoapHeaderAttribute("AuthSoapHdValue"),  _
     System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/CreateProject", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
    Public Function CreateProject(ByVal ProjectInfo As CLS_ProjectInfo) As Integer
        Dim results() As Object = Me.Invoke("CreateProject", New Object() {ProjectInfo})
        ' In Visual Basic, CType of Nothing to Integer gives 0, so a missing result element cannot
        ' be told apart from a returned 0.
        Return CType(results(0),Integer)
    End Function
    
    Public Overloads Sub CreateProjectAsync(ByVal ProjectInfo As CLS_ProjectInfo)
        Me.CreateProjectAsync(ProjectInfo, Nothing)
    End Sub
    
    Public Overloads Sub CreateProjectAsync(ByVal ProjectInfo As CLS_ProjectInfo, ByVal userState As Object)
        If (Me.CreateProjectOperationCompleted Is Nothing) Then
            Me.CreateProjectOperationCompleted = AddressOf Me.OnCreateProjectOperationCompleted
        End If
        ' Only a reference to ProjectInfo goes into the array. The object is not copied here.
        Me.InvokeAsync("CreateProject", New Object() {ProjectInfo}, Me.CreateProjectOperationCompleted, userState)
    End Sub
    
    Private Sub OnCreateProjectOperationCompleted(ByVal arg As Object)
        If (Not (Me.CreateProjectCompletedHandler) Is Nothing) Then
            Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
            ' CreateProjectCompletedEventArgs receives Results, Error, Cancelled and UserState
            ' unchanged from the InvokeCompletedEventArgs.
            Me.CreateProjectCompletedHandler.Invoke(Me, New CreateProjectCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
        End If
    End Sub
    
    ''' <summary>
    ''' Sends ProjectId and ProductVersion in this order, matching the array in the body.
    ''' </summary>
    <System.Web.Services.Protocols.SoapHeaderAttribute("AuthSoapHdValue"),  _
     System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/UpdateProjectVersion", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
    Public Function UpdateProjectVersion(ByVal ProjectId As Integer, ByVal ProductVersion As String) As Boolean
        Dim results() As Object = Me.Invoke("UpdateProjectVersion", New Object() {ProjectId, ProductVersion})
        ' CType of Nothing to Boolean gives False, so a missing result element looks the same as a
        ' False answer.
        Return CType(results(0),Boolean)
    End Function
    
    Public Overloads Sub UpdateProjectVersionAsync(ByVal ProjectId As Integer, ByVal ProductVersion As String)
        Me.UpdateProjectVersionAsync(ProjectId, ProductVersion, Nothing)
    End Sub
    
    Public Overloads Sub UpdateProjectVersionAsync(ByVal ProjectId As Integer, ByVal ProductVersion As String, ByVal userState As Object)
        If (Me.UpdateProjectVersionOperationCompleted Is Nothing) Then
            Me.UpdateProjectVersionOperationCompleted = AddressOf Me.OnUpdateProjectVersionOperationCompleted
        End If
        ' Both values are captured in the array now. ProductVersion is a String, which cannot be
        ' changed in place, so later changes by the caller do not reach the request.
        Me.InvokeAsync("UpdateProjectVersion", New Object() {ProjectId, ProductVersion}, Me.UpdateProjectVersionOperationCompleted, userState)
    End Sub
    
    Private Sub OnUpdateProjectVersionOperationCompleted(ByVal arg As Object)
        If (Not (Me.UpdateProjectVersionCompletedHandler) Is Nothing) Then
            Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
            ' FlagResultCompletedEventArgs is specific to this operation. The other Boolean
            ' operations each pass their own args class through a different delegate type.
            Me.UpdateProjectVersionCompletedHandler.Invoke(Me, New FlagResultCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
        End If
    End Sub
    
    ''' <summary>
    ''' Attribute order makes no difference; the header is still sent. The array result is cast
    ''' straight from results(0).
    ''' </summary>
    <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/GetProjects", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped),  _
     System.Web.Services.Protocols.SoapHeaderAttribute("AuthSoapHdValue")>  _
    Public Function GetProjects(ByVal SerialKey As String) As CLS_ProjectInfo()
        Dim results() As Object = Me.Invoke("GetProjects", New Object() {SerialKey})
        ' A Nothing result casts to Nothing rather than to an empty array, so a caller looping
        ' over the projects must check for Nothing first.
        Return CType(results(0),CLS_ProjectInfo())
    End Function
    
    Public Overloads Sub GetProjectsAsync(ByVal SerialKey As String)
        Me.GetProjectsAsync(SerialKey, Nothing)
    End Sub
    
    Public Overloads Sub GetProjectsAsync(ByVal SerialKey As String, ByVal userState As Object)
        If (Me.GetProjectsOperationCompleted Is Nothing) Then
            Me.GetProjectsOperationCompleted = AddressOf Me.OnGetProjectsOperationCompleted
        End If
        ' SerialKey is placed in the array exactly as given, including Nothing or surrounding
        ' spaces. Nothing is checked on this side.
        Me.InvokeAsync("GetProjects", New Object() {SerialKey}, Me.GetProjectsOperationCompleted, userState)
    End Sub
    
    Private Sub OnGetProjectsOperationCompleted(ByVal arg As Object)
        If (Not (Me.GetProjectsCompletedHandler) Is Nothing) Then
            Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
            ' GetProjects, GetProject and GetProjectByCode use three different project-info args
            ' classes: 3, 2 and the unnumbered one. Each callback must keep its own class.
            Me.GetProjectsCompletedHandler.Invoke(Me, New ProjectInfoCompletedEventArgs3(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
        End If
    End Sub
    
    ''' <summary>
    ''' Same call shape as GetProjects: one SerialKey string in, one object out. Only the result
    ''' type and the SOAP action differ.
    ''' </summary>
    <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/GetLicense", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped),  _
     System.Web.Services.Protocols.SoapHeaderAttribute("AuthSoapHdValue")>  _
    Public Function GetLicense(ByVal SerialKey As String) As CLS_LicenseInfo
        Dim results() As Object = Me.Invoke("GetLicense", New Object() {SerialKey})
        ' The license record is returned as deserialized. A Nothing result reaches the caller as
        ' Nothing.
        Return CType(results(0),CLS_LicenseInfo)
    End Function
    
    Public Overloads Sub GetLicenseAsync(ByVal SerialKey As String)
        Me.GetLicenseAsync(SerialKey, Nothing)
    End Sub
    
    Public Overloads Sub GetLicenseAsync(ByVal SerialKey As String, ByVal userState As Object)
        If (Me.GetLicenseOperationCompleted Is Nothing) Then
            Me.GetLicenseOperationCompleted = AddressOf Me.OnGetLicenseOperationCompleted
        End If
        ' The callback field is checked before each call, but after the first call it already
        ' holds a delegate, so the assignment runs once per instance.
        Me.InvokeAsync("GetLicense", New Object() {SerialKey}, Me.GetLicenseOperationCompleted, userState)
    End Sub
    
    Private Sub OnGetLicenseOperationCompleted(ByVal arg As Object)
        If (Not (Me.GetLicenseCompletedHandler) Is Nothing) Then
            Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
            ' LicenseInfoResultCompletedEventArgs wraps the same Results array that the blocking
            ' GetLicense would have cast.
            Me.GetLicenseCompletedHandler.Invoke(Me, New LicenseInfoResultCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
        End If
    End Sub
    
    ''' <summary>
    ''' The serial key alone decides the question. No project or license id is sent with it.
    ''' </summary>
    <System.Web.Services.Protocols.SoapHeaderAttribute("AuthSoapHdValue"),  _
     System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/CanCreateNewProject", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
    Public Function CanCreateNewProject(ByVal SerialKey As String) As Boolean
        Dim results() As Object = Me.Invoke("CanCreateNewProject", New Object() {SerialKey})
        ' A Nothing result element casts to False, which a caller cannot tell apart from the
        ' server refusing.
        Return CType(results(0),Boolean)
    End Function
    
    Public Overloads Sub CanCreateNewProjectAsync(ByVal SerialKey As String)
        Me.CanCreateNewProjectAsync(SerialKey, Nothing)
    End Sub
    
    Public Overloads Sub CanCreateNewProjectAsync(ByVal SerialKey As String, ByVal userState As Object)
        If (Me.CanCreateNewProjectOperationCompleted Is Nothing) Then
            Me.CanCreateNewProjectOperationCompleted = AddressOf Me.OnCanCreateNewProjectOperationCompleted
        End If
        ' A second CanCreateNewProjectAsync started before the first finishes reuses the same
        ' callback delegate. Only userState separates the two completions in the handlers.
        Me.InvokeAsync("CanCreateNewProject", New Object() {SerialKey}, Me.CanCreateNewProjectOperationCompleted, userState)
    End Sub
    
    Private Sub OnCanCreateNewProjectOperationCompleted(ByVal arg As Object)
        If (Not (Me.CanCreateNewProjectCompletedHandler) Is Nothing) Then
            Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
            ' The Boolean answer reaches handlers through BooleanResultCompletedEventArgs.
            Me.CanCreateNewProjectCompletedHandler.Invoke(Me, New BooleanResultCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
        End If
    End Sub
    
    ''' <summary>
    ''' The answer comes back as text, not as a date or a flag, so any reading of it happens in the
    ''' caller.
    ''' </summary>
    <System.Web.Services.Protocols.SoapHeaderAttribute("AuthSoapHdValue"),  _
     System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/VerifyLicenseExpiration", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
    Public Function VerifyLicenseExpiration(ByVal SerialKey As String) As String
        Dim results() As Object = Me.Invoke("VerifyLicenseExpiration", New Object() {SerialKey})
        ' CType to String of a Nothing element gives Nothing, not an empty string.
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
        If (Not (Me.VerifyLicenseExpirationCompletedHandler) Is Nothing) Then
            Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
            Me.VerifyLicenseExpirationCompletedHandler.Invoke(Me, New TextResultCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
        End If
    End Sub
    
    ''' <summary>
    ''' All five values travel in the request body in parameter order, alongside the authentication
    ''' header.
    ''' </summary>
    <System.Web.Services.Protocols.SoapHeaderAttribute("AuthSoapHdValue"),  _
     System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/SaveSecurityInfo", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
    Public Function SaveSecurityInfo(ByVal LicenseId As Integer, ByVal SecurityCode As String, ByVal Email As String, ByVal SecretQuestion As String, ByVal SecretAnswer As String) As Boolean
        ' Under Option Strict Off a number passed for a string parameter is converted to its text,
        ' so 1234 given as SecurityCode goes out as the text 1234. A string passed for LicenseId
        ' must parse as an Integer, or InvalidCastException is thrown before sending.
        Dim results() As Object = Me.Invoke("SaveSecurityInfo", New Object() {LicenseId, SecurityCode, Email, SecretQuestion, SecretAnswer})
        ' A Nothing result element casts to False.
        Return CType(results(0),Boolean)
    End Function
    
    Public Overloads Sub SaveSecurityInfoAsync(ByVal LicenseId As Integer, ByVal SecurityCode As String, ByVal Email As String, ByVal SecretQuestion As String, ByVal SecretAnswer As String)
        Me.SaveSecurityInfoAsync(LicenseId, SecurityCode, Email, SecretQuestion, SecretAnswer, Nothing)
    End Sub
    
    Public Overloads Sub SaveSecurityInfoAsync(ByVal LicenseId As Integer, ByVal SecurityCode As String, ByVal Email As String, ByVal SecretQuestion As String, ByVal SecretAnswer As String, ByVal userState As Object)
        If (Me.SaveSecurityInfoOperationCompleted Is Nothing) Then
            Me.SaveSecurityInfoOperationCompleted = AddressOf Me.OnSaveSecurityInfoOperationCompleted
        End If
        ' All five values are copied into the array at call time. The four strings cannot change
        ' afterwards because .NET strings are immutable.
        Me.InvokeAsync("SaveSecurityInfo", New Object() {LicenseId, SecurityCode, Email, SecretQuestion, SecretAnswer}, Me.SaveSecurityInfoOperationCompleted, userState)
    End Sub
    
    Private Sub OnSaveSecurityInfoOperationCompleted(ByVal arg As Object)
        If (Not (Me.SaveSecurityInfoCompletedHandler) Is Nothing) Then
            Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
            ' BoolCompletedArgs carries this result. It is a different class from the ones the
            ' other Boolean operations use.
            Me.SaveSecurityInfoCompletedHandler.Invoke(Me, New BoolCompletedArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
        End If
    End Sub
    
    <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/RecoverSecurityCode", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped),  _
     System.Web.Services.Protocols.SoapHeaderAttribute("AuthSoapHdValue")>  _
    Public Function RecoverSecurityCode(ByVal LicenseId As Integer) As Boolean
        Dim results() As Object = Me.Invoke("RecoverSecurityCode", New Object() {LicenseId})
        ' A Nothing result element reads as False after the cast.
        Return CType(results(0),Boolean)
    End Function
    
    Public Overloads Sub RecoverSecurityCodeAsync(ByVal LicenseId As Integer)
        Me.RecoverSecurityCodeAsync(LicenseId, Nothing)
    End Sub
    
    Public Overloads Sub RecoverSecurityCodeAsync(ByVal LicenseId As Integer, ByVal userState As Object)
        If (Me.RecoverSecurityCodeOperationCompleted Is Nothing) Then
            Me.RecoverSecurityCodeOperationCompleted = AddressOf Me.OnRecoverSecurityCodeOperationCompleted
        End If
        ' Uses the same argument shape as the blocking call: a single boxed LicenseId.
        Me.InvokeAsync("RecoverSecurityCode", New Object() {LicenseId}, Me.RecoverSecurityCodeOperationCompleted, userState)
    End Sub
    
    Private Sub OnRecoverSecurityCodeOperationCompleted(ByVal arg As Object)
        If (Not (Me.RecoverSecurityCodeCompletedHandler) Is Nothing) Then
            Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
            ' BooleanResultAsyncCompletedEventArgs is the args class for this operation's
            ' handlers.
            Me.RecoverSecurityCodeCompletedHandler.Invoke(Me, New BooleanResultAsyncCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
        End If
    End Sub
    
    ''' <summary>
    ''' Takes no arguments. The header is still sent, so AuthSoapHdValue applies here too.
    ''' </summary>
    <System.Web.Services.Protocols.SoapHeaderAttribute("AuthSoapHdValue"),  _
     System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/GetMinetraConnectionInfo", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
    Public Function GetMinetraConnectionInfo() As CLS_ServerInfo
        ' Sends an empty body wrapper, with only the SOAP action and the header identifying the
        ' request.
        Dim results() As Object = Me.Invoke("GetMinetraConnectionInfo", New Object(-1) {})
        ' The server-info record is cast straight from results(0). Nothing passes through as
        ' Nothing.
        Return CType(results(0),CLS_ServerInfo)
    End Function
    
    Public Overloads Sub GetMinetraConnectionInfoAsync()
        Me.GetMinetraConnectionInfoAsync(Nothing)
    End Sub
    
    Public Overloads Sub GetMinetraConnectionInfoAsync(ByVal userState As Object)
        If (Me.GetMinetraConnectionInfoOperationCompleted Is Nothing) Then
            Me.GetMinetraConnectionInfoOperationCompleted = AddressOf Me.OnGetMinetraConnectionInfoOperationCompleted
        End If
        ' The empty array is built again on each call. InvokeAsync receives no shared argument
        ' object.
        Me.InvokeAsync("GetMinetraConnectionInfo", New Object(-1) {}, Me.GetMinetraConnectionInfoOperationCompleted, userState)
    End Sub
    
    Private Sub OnGetMinetraConnectionInfoOperationCompleted(ByVal arg As Object)
        If (Not (Me.GetMinetraConnectionInfoCompletedHandler) Is Nothing) Then
            Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
            ' ServerInfoCompletedArgs wraps the raw Results for this operation's handlers.
            Me.GetMinetraConnectionInfoCompletedHandler.Invoke(Me, New ServerInfoCompletedArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
        End If
    End Sub
    
    ''' <summary>
    ''' The Integer result is cast from results(0) without further checks.
    ''' </summary>
    <System.Web.Services.Protocols.SoapHeaderAttribute("AuthSoapHdValue"),  _
     System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/GetDatabaseUse", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
    Public Function GetDatabaseUse(ByVal ProjectId As Integer) As Integer
        Dim results() As Object = Me.Invoke("GetDatabaseUse", New Object() {ProjectId})
        ' If results(0) is Nothing, the Integer cast yields 0.
        Return CType(results(0),Integer)
    End Function
    
    Public Overloads Sub GetDatabaseUseAsync(ByVal ProjectId As Integer)
        Me.GetDatabaseUseAsync(ProjectId, Nothing)
    End Sub
    
    Public Overloads Sub GetDatabaseUseAsync(ByVal ProjectId As Integer, ByVal userState As Object)
        If (Me.GetDatabaseUseOperationCompleted Is Nothing) Then
            Me.GetDatabaseUseOperationCompleted = AddressOf Me.OnGetDatabaseUseOperationCompleted
        End If
        ' ProjectId is captured by value in the argument array.
        Me.InvokeAsync("GetDatabaseUse", New Object() {ProjectId}, Me.GetDatabaseUseOperationCompleted, userState)
    End Sub
    
    Private Sub OnGetDatabaseUseOperationCompleted(ByVal arg As Object)
        If (Not (Me.GetDatabaseUseCompletedHandler) Is Nothing) Then
            Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
            ' NumberCompletedArgs carries the Integer to handlers.
            Me.GetDatabaseUseCompletedHandler.Invoke(Me, New NumberCompletedArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
        End If
    End Sub
    
    ''' <summary>
    ''' Header attribute after the method attribute, as for several other operations. Attribute
    ''' order has no effect on the request.
    ''' </summary>
    <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/DeleteProject", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped),  _
     System.Web.Services.Protocols.SoapHeaderAttribute("AuthSoapHdValue")>  _
    Public Function DeleteProject(ByVal ProjectId As Integer) As Boolean
        Dim results() As Object = Me.Invoke("DeleteProject", New Object() {ProjectId})
        ' The blocking form returns only after the server has replied, so the Boolean describes a
        ' finished request. A Nothing element gives False.
        Return CType(results(0),Boolean)
    End Function
    
    Public Overloads Sub DeleteProjectAsync(ByVal ProjectId As Integer)
        Me.DeleteProjectAsync(ProjectId, Nothing)
    End Sub
    
    Public Overloads Sub DeleteProjectAsync(ByVal ProjectId As Integer, ByVal userState As Object)
        If (Me.DeleteProjectOperationCompleted Is Nothing) Then
            Me.DeleteProjectOperationCompleted = AddressOf Me.OnDeleteProjectOperationCompleted
        End If
        ' Starting a delete asynchronously returns at once. The outcome is known only when
        ' DeleteProjectCompletedEventArgs reaches the handlers.
        Me.InvokeAsync("DeleteProject", New Object() {ProjectId}, Me.DeleteProjectOperationCompleted, userState)
    End Sub
    
    Private Sub OnDeleteProjectOperationCompleted(ByVal arg As Object)
        If (Not (Me.DeleteProjectCompletedHandler) Is Nothing) Then
            Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
            ' DeleteProjectCompletedEventArgs is this operation's args class. Errors arrive in its
            ' Error property rather than being thrown.
            Me.DeleteProjectCompletedHandler.Invoke(Me, New DeleteProjectCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
        End If
    End Sub
    
    ''' <summary>
    ''' Looks a project up by its numeric id. GetProjectByCode looks one up by serial key and code
    ''' instead.
    ''' </summary>
    <System.Web.Services.Protocols.SoapHeaderAttribute("AuthSoapHdValue"),  _
     System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/GetProject", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
    Public Function GetProject(ByVal ProjectId As Integer) As CLS_ProjectInfo
        Dim results() As Object = Me.Invoke("GetProject", New Object() {ProjectId})
        ' A Nothing record passes through unchanged. A caller should check before reading its
        ' members.
        Return CType(results(0),CLS_ProjectInfo)
    End Function
    
    Public Overloads Sub GetProjectAsync(ByVal ProjectId As Integer)
        Me.GetProjectAsync(ProjectId, Nothing)
    End Sub
    
    Public Overloads Sub GetProjectAsync(ByVal ProjectId As Integer, ByVal userState As Object)
        If (Me.GetProjectOperationCompleted Is Nothing) Then
            Me.GetProjectOperationCompleted = AddressOf Me.OnGetProjectOperationCompleted
        End If
        ' ProjectId is boxed into the array at call time.
        Me.InvokeAsync("GetProject", New Object() {ProjectId}, Me.GetProjectOperationCompleted, userState)
    End Sub
    
    Private Sub OnGetProjectOperationCompleted(ByVal arg As Object)
        If (Not (Me.GetProjectCompletedHandler) Is Nothing) Then
            Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
            ' ProjectInfoCompletedEventArgs2 is the args class for this operation.
            Me.GetProjectCompletedHandler.Invoke(Me, New ProjectInfoCompletedEventArgs2(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
        End If
    End Sub
    
    ''' <summary>
    ''' Both strings are sent as separate elements, SerialKey first.
    ''' </summary>
    <System.Web.Services.Protocols.SoapHeaderAttribute("AuthSoapHdValue"),  _
     System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/GetProjectByCode", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
    Public Function GetProjectByCode(ByVal SerialKey As String, ByVal ProjectCode As String) As CLS_ProjectInfo
        Dim results() As Object = Me.Invoke("GetProjectByCode", New Object() {SerialKey, ProjectCode})
        ' Same record type as GetProject. Only the way the project is found differs.
        Return CType(results(0),CLS_ProjectInfo)
    End Function
    
    Public Overloads Sub GetProjectByCodeAsync(ByVal SerialKey As String, ByVal ProjectCode As String)
        Me.GetProjectByCodeAsync(SerialKey, ProjectCode, Nothing)
    End Sub
    
    Public Overloads Sub GetProjectByCodeAsync(ByVal SerialKey As String, ByVal ProjectCode As String, ByVal userState As Object)
        If (Me.GetProjectByCodeOperationCompleted Is Nothing) Then
            Me.GetProjectByCodeOperationCompleted = AddressOf Me.OnGetProjectByCodeOperationCompleted
        End If
        ' SerialKey is first and ProjectCode second in the array. GetSatelliteSerialKey takes its
        ' two strings in the opposite role order, ProgramCode first.
        Me.InvokeAsync("GetProjectByCode", New Object() {SerialKey, ProjectCode}, Me.GetProjectByCodeOperationCompleted, userState)
    End Sub
    
    Private Sub OnGetProjectByCodeOperationCompleted(ByVal arg As Object)
        If (Not (Me.GetProjectByCodeCompletedHandler) Is Nothing) Then
            Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
            ' The unnumbered ProjectInfoCompletedEventArgs is used here.
            Me.GetProjectByCodeCompletedHandler.Invoke(Me, New ProjectInfoCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
        End If
    End Sub
    
    ''' <summary>
    ''' No arguments. The Integer result is cast from results(0).
    ''' </summary>
    <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/LoadBlacklist", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped),  _
     System.Web.Services.Protocols.SoapHeaderAttribute("AuthSoapHdValue")>  _
    Public Function LoadBlacklist() As Integer
        Dim results() As Object = Me.Invoke("LoadBlacklist", New Object(-1) {})
        ' CType of Nothing to Integer gives 0.
        Return CType(results(0),Integer)
    End Function
    
    Public Overloads Sub LoadBlacklistAsync()
        Me.LoadBlacklistAsync(Nothing)
    End Sub
    
    Public Overloads Sub LoadBlacklistAsync(ByVal userState As Object)
        If (Me.LoadBlacklistOperationCompleted Is Nothing) Then
            Me.LoadBlacklistOperationCompleted = AddressOf Me.OnLoadBlacklistOperationCompleted
        End If
        ' No arguments, so only the header and the action reach the server.
        Me.InvokeAsync("LoadBlacklist", New Object(-1) {}, Me.LoadBlacklistOperationCompleted, userState)
    End Sub
    
    Private Sub OnLoadBlacklistOperationCompleted(ByVal arg As Object)
        If (Not (Me.LoadBlacklistCompletedHandler) Is Nothing) Then
            Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
            ' IntegerResultEventArgs carries the count to handlers.
            Me.LoadBlacklistCompletedHandler.Invoke(Me, New IntegerResultEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
        End If
    End Sub
    
    ''' <summary>
    ''' Same shape as LoadBlacklist: no arguments and an Integer result.
    ''' </summary>
    <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/LoadBlacklistIndividual", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped),  _
     System.Web.Services.Protocols.SoapHeaderAttribute("AuthSoapHdValue")>  _
    Public Function LoadBlacklistIndividual() As Integer
        Dim results() As Object = Me.Invoke("LoadBlacklistIndividual", New Object(-1) {})
        ' A Nothing element casts to 0.
        Return CType(results(0),Integer)
    End Function
    
    Public Overloads Sub LoadBlacklistIndividualAsync()
        Me.LoadBlacklistIndividualAsync(Nothing)
    End Sub
    
    Public Overloads Sub LoadBlacklistIndividualAsync(ByVal userState As Object)
        If (Me.LoadBlacklistIndividualOperationCompleted Is Nothing) Then
            Me.LoadBlacklistIndividualOperationCompleted = AddressOf Me.OnLoadBlacklistIndividualOperationCompleted
        End If
        ' Uses its own callback field, so LoadBlacklist and LoadBlacklistIndividual calls can run
        ' together without sharing completion handlers.
        Me.InvokeAsync("LoadBlacklistIndividual", New Object(-1) {}, Me.LoadBlacklistIndividualOperationCompleted, userState)
    End Sub
    
    Private Sub OnLoadBlacklistIndividualOperationCompleted(ByVal arg As Object)
        If (Not (Me.LoadBlacklistIndividualCompletedHandler) Is Nothing) Then
            Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
            ' LoadBlacklistIndividualCompletedEventArgs is the args class here.
            Me.LoadBlacklistIndividualCompletedHandler.Invoke(Me, New LoadBlacklistIndividualCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
        End If
    End Sub
    
    ''' <summary>
    ''' The RFC string is sent as given, with no trimming or case change on this side.
    ''' </summary>
    <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/ExistsRFC", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped),  _
     System.Web.Services.Protocols.SoapHeaderAttribute("AuthSoapHdValue")>  _
    Public Function ExistsRFC(ByVal RFC As String) As Integer
        ' Under Option Strict Off a non-string argument is converted to text before it is put into
        ' the array.
        Dim results() As Object = Me.Invoke("ExistsRFC", New Object() {RFC})
        ' The Integer result is cast from results(0). A Nothing element gives 0.
        Return CType(results(0),Integer)
    End Function
    
    Public Overloads Sub ExistsRFCAsync(ByVal RFC As String)
        Me.ExistsRFCAsync(RFC, Nothing)
    End Sub
    
    Public Overloads Sub ExistsRFCAsync(ByVal RFC As String, ByVal userState As Object)
        If (Me.ExistsRFCOperationCompleted Is Nothing) Then
            Me.ExistsRFCOperationCompleted = AddressOf Me.OnExistsRFCOperationCompleted
        End If
        ' RFC is captured as given in the argument array.
        Me.InvokeAsync("ExistsRFC", New Object() {RFC}, Me.ExistsRFCOperationCompleted, userState)
    End Sub
    
    Private Sub OnExistsRFCOperationCompleted(ByVal arg As Object)
        If (Not (Me.ExistsRFCCompletedHandler) Is Nothing) Then
            Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
            ' IntCompletedArgs carries the Integer to handlers.
            Me.ExistsRFCCompletedHandler.Invoke(Me, New IntCompletedArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
        End If
    End Sub
    
    ''' <summary>
    ''' The result is a string array taken as a whole from results(0).
    ''' </summary>
    <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/ListasRFC", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped),  _
     System.Web.Services.Protocols.SoapHeaderAttribute("AuthSoapHdValue")>  _
    Public Function ListasRFC(ByVal RFC As String) As String()
        Dim results() As Object = Me.Invoke("ListasRFC", New Object() {RFC})
        ' A Nothing reply casts to Nothing, not to an empty array, so callers must check before
        ' reading Length.
        Return CType(results(0),String())
    End Function
    
    Public Overloads Sub ListasRFCAsync(ByVal RFC As String)
        Me.ListasRFCAsync(RFC, Nothing)
    End Sub
    
    Public Overloads Sub ListasRFCAsync(ByVal RFC As String, ByVal userState As Object)
        If (Me.ListasRFCOperationCompleted Is Nothing) Then
            Me.ListasRFCOperationCompleted = AddressOf Me.OnListasRFCOperationCompleted
        End If
        ' Same single-string argument shape as ExistsRFC, but the reply is a list instead of a
        ' number.
        Me.InvokeAsync("ListasRFC", New Object() {RFC}, Me.ListasRFCOperationCompleted, userState)
    End Sub
    
    Private Sub OnListasRFCOperationCompleted(ByVal arg As Object)
        If (Not (Me.ListasRFCCompletedHandler) Is Nothing) Then
            Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
            ' ListasRFCCompletedEventArgs wraps the raw Results for this operation.
            Me.ListasRFCCompletedHandler.Invoke(Me, New ListasRFCCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
        End If
    End Sub
    
    ''' <summary>
    ''' The whole ClientInfo object is serialized as one element named ClientInfo.
    ''' </summary>
    <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/CreateDemoLicense", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped),  _
     System.Web.Services.Protocols.SoapHeaderAttribute("AuthSoapHdValue")>  _
    Public Function CreateDemoLicense(ByVal ClientInfo As CLS_ClientInfo) As CLS_LicenseInfo
        ' CLS_ClientInfo is also the type GetLicenseOwner returns, so a record read there can be
        ' sent back here unchanged.
        Dim results() As Object = Me.Invoke("CreateDemoLicense", New Object() {ClientInfo})
        ' Returns the same license record type as GetLicense. A Nothing element passes through as
        ' Nothing.
        Return CType(results(0),CLS_LicenseInfo)
    End Function
    
    Public Overloads Sub CreateDemoLicenseAsync(ByVal ClientInfo As CLS_ClientInfo)
        Me.CreateDemoLicenseAsync(ClientInfo, Nothing)
    End Sub
    
    Public Overloads Sub CreateDemoLicenseAsync(ByVal ClientInfo As CLS_ClientInfo, ByVal userState As Object)
        If (Me.CreateDemoLicenseOperationCompleted Is Nothing) Then
            Me.CreateDemoLicenseOperationCompleted = AddressOf Me.OnCreateDemoLicenseOperationCompleted
        End If
        ' Only the reference to ClientInfo is stored in the array. The object is not copied.
        Me.InvokeAsync("CreateDemoLicense", New Object() {ClientInfo}, Me.CreateDemoLicenseOperationCompleted, userState)
    End Sub
    
    Private Sub OnCreateDemoLicenseOperationCompleted(ByVal arg As Object)
        If (Not (Me.CreateDemoLicenseCompletedHandler) Is Nothing) Then
            Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
            ' CreateDemoLicenseCompletedEventArgs is the args class here, distinct from the one
            ' GetLicense uses for the same record type.
            Me.CreateDemoLicenseCompletedHandler.Invoke(Me, New CreateDemoLicenseCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
        End If
    End Sub
    
    ''' <summary>
    ''' Returns one serial-key record. GetProjectSerialKey returns an array of the same type for a
    ''' whole project.
    ''' </summary>
    <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/GetSatelliteSerialKey", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped),  _
     System.Web.Services.Protocols.SoapHeaderAttribute("AuthSoapHdValue")>  _
    Public Function GetSatelliteSerialKey(ByVal ProgramCode As String, ByVal SerialKey As String) As CLS_SatelliteSerialKeyInfo
        ' ProgramCode comes first and SerialKey second. Passing them the other way round compiles,
        ' because both are strings, but sends each value under the other element name.
        Dim results() As Object = Me.Invoke("GetSatelliteSerialKey", New Object() {ProgramCode, SerialKey})
        ' A Nothing reply passes through as Nothing.
        Return CType(results(0),CLS_SatelliteSerialKeyInfo)
    End Function
    
    Public Overloads Sub GetSatelliteSerialKeyAsync(ByVal ProgramCode As String, ByVal SerialKey As String)
        Me.GetSatelliteSerialKeyAsync(ProgramCode, SerialKey, Nothing)
    End Sub
    
    Public Overloads Sub GetSatelliteSerialKeyAsync(ByVal ProgramCode As String, ByVal SerialKey As String, ByVal userState As Object)
        If (Me.GetSatelliteSerialKeyOperationCompleted Is Nothing) Then
            Me.GetSatelliteSerialKeyOperationCompleted = AddressOf Me.OnGetSatelliteSerialKeyOperationCompleted
        End If
        ' Both strings are captured at call time in the order ProgramCode, SerialKey.
        Me.InvokeAsync("GetSatelliteSerialKey", New Object() {ProgramCode, SerialKey}, Me.GetSatelliteSerialKeyOperationCompleted, userState)
    End Sub
    
    Private Sub OnGetSatelliteSerialKeyOperationCompleted(ByVal arg As Object)
        If (Not (Me.GetSatelliteSerialKeyCompletedHandler) Is Nothing) Then
            Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
            ' SerialKeyInfoCompletedEventArgs carries the single record.
            Me.GetSatelliteSerialKeyCompletedHandler.Invoke(Me, New SerialKeyInfoCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
        End If
    End Sub
    
    ''' <summary>
    ''' ProjectId is Decimal here, while most operations take it as Integer. The declared type
    ''' decides how the value is written to XML, so it has to match the server's definition. The
    ''' result is a Long.
    ''' </summary>
    <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/RegisterSatellite", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped),  _
     System.Web.Services.Protocols.SoapHeaderAttribute("AuthSoapHdValue")>  _
    Public Function RegisterSatellite(ByVal ProjectId As Decimal, ByVal ProgramCode As String) As Long
        ' An Integer project id widens to Decimal with no loss, so 42 goes out as 42. A fractional
        ' Decimal such as 42.5 is also accepted here and sent as is.
        Dim results() As Object = Me.Invoke("RegisterSatellite", New Object() {ProjectId, ProgramCode})
        ' The Long result is cast from results(0). CType of Nothing to Long gives 0.
        Return CType(results(0),Long)
    End Function
    
    Public Overloads Sub RegisterSatelliteAsync(ByVal ProjectId As Decimal, ByVal ProgramCode As String)
        Me.RegisterSatelliteAsync(ProjectId, ProgramCode, Nothing)
    End Sub
    
    Public Overloads Sub RegisterSatelliteAsync(ByVal ProjectId As Decimal, ByVal ProgramCode As String, ByVal userState As Object)
        If (Me.RegisterSatelliteOperationCompleted Is Nothing) Then
            Me.RegisterSatelliteOperationCompleted = AddressOf Me.OnRegisterSatelliteOperationCompleted
        End If
        ' The Decimal is boxed into the array, so the exact Decimal value is what gets serialized.
        Me.InvokeAsync("RegisterSatellite", New Object() {ProjectId, ProgramCode}, Me.RegisterSatelliteOperationCompleted, userState)
    End Sub
    
    Private Sub OnRegisterSatelliteOperationCompleted(ByVal arg As Object)
        If (Not (Me.RegisterSatelliteCompletedHandler) Is Nothing) Then
            Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
            ' RegisterSatelliteCompletedEventArgs carries the Long to handlers.
            Me.RegisterSatelliteCompletedHandler.Invoke(Me, New RegisterSatelliteCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
        End If
    End Sub
    
    ''' <summary>
    ''' Takes ProjectId as Decimal, like RegisterSatellite, and returns Boolean.
    ''' </summary>
    <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/UnregisterSatellite", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped),  _
     System.Web.Services.Protocols.SoapHeaderAttribute("AuthSoapHdValue")>  _
    Public Function UnregisterSatellite(ByVal ProjectId As Decimal, ByVal ProgramCode As String) As Boolean
        ' Same arguments as RegisterSatellite, Decimal id then ProgramCode, but the result is
        ' Boolean.
        Dim results() As Object = Me.Invoke("UnregisterSatellite", New Object() {ProjectId, ProgramCode})
        ' A Nothing element casts to False.
        Return CType(results(0),Boolean)
    End Function
    
    Public Overloads Sub UnregisterSatelliteAsync(ByVal ProjectId As Decimal, ByVal ProgramCode As String)
        Me.UnregisterSatelliteAsync(ProjectId, ProgramCode, Nothing)
    End Sub
    
    Public Overloads Sub UnregisterSatelliteAsync(ByVal ProjectId As Decimal, ByVal ProgramCode As String, ByVal userState As Object)
        If (Me.UnregisterSatelliteOperationCompleted Is Nothing) Then
            Me.UnregisterSatelliteOperationCompleted = AddressOf Me.OnUnregisterSatelliteOperationCompleted
        End If
        ' Uses its own callback field, so a register and an unregister in flight at the same time
        ' complete through separate handler lists.
        Me.InvokeAsync("UnregisterSatellite", New Object() {ProjectId, ProgramCode}, Me.UnregisterSatelliteOperationCompleted, userState)
    End Sub
    
    Private Sub OnUnregisterSatelliteOperationCompleted(ByVal arg As Object)
        If (Not (Me.UnregisterSatelliteCompletedHandler) Is Nothing) Then
            Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
            ' BoolResultCompletedEventArgs is the args class here.
            Me.UnregisterSatelliteCompletedHandler.Invoke(Me, New BoolResultCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
        End If
    End Sub
    
    ''' <summary>
    ''' The name reads like a yes or no check, but the result is a String, so callers must compare
    ''' text rather than test a Boolean.
    ''' </summary>
    <System.Web.Services.Protocols.SoapHeaderAttribute("AuthSoapHdValue"),  _
     System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/SatelliteSerialIsValidForRegister", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
    Public Function SatelliteSerialIsValidForRegister(ByVal ProgramCode As String, ByVal SerialKey As String) As String
        Dim results() As Object = Me.Invoke("SatelliteSerialIsValidForRegister", New Object() {ProgramCode, SerialKey})
        ' CType to String returns Nothing when the element is Nothing.
        Return CType(results(0),String)
    End Function
    
    Public Overloads Sub SatelliteSerialIsValidForRegisterAsync(ByVal ProgramCode As String, ByVal SerialKey As String)
        Me.SatelliteSerialIsValidForRegisterAsync(ProgramCode, SerialKey, Nothing)
    End Sub
    
    Public Overloads Sub SatelliteSerialIsValidForRegisterAsync(ByVal ProgramCode As String, ByVal SerialKey As String, ByVal userState As Object)
        If (Me.SatelliteSerialIsValidForRegisterOperationCompleted Is Nothing) Then
            Me.SatelliteSerialIsValidForRegisterOperationCompleted = AddressOf Me.OnSatelliteSerialIsValidForRegisterOperationCompleted
        End If
        ' ProgramCode first, then SerialKey, the same order as GetSatelliteSerialKey.
        Me.InvokeAsync("SatelliteSerialIsValidForRegister", New Object() {ProgramCode, SerialKey}, Me.SatelliteSerialIsValidForRegisterOperationCompleted, userState)
    End Sub
    
    Private Sub OnSatelliteSerialIsValidForRegisterOperationCompleted(ByVal arg As Object)
        If (Not (Me.SatelliteSerialIsValidForRegisterCompletedHandler) Is Nothing) Then
            Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
            ' SatelliteSerialIsValidForRegisterCompletedEventArgs wraps the string result.
            Me.SatelliteSerialIsValidForRegisterCompletedHandler.Invoke(Me, New SatelliteSerialIsValidForRegisterCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
        End If
    End Sub
    
    ''' <summary>
    ''' ProjectId is Integer here, unlike RegisterSatellite and UnregisterSatellite. Arguments are
    ''' sent in the order ProjectId, ProgramCode, SerialKey.
    ''' </summary>
    <System.Web.Services.Protocols.SoapHeaderAttribute("AuthSoapHdValue"),  _
     System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/RegisterSatelliteSerialKey", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
    Public Function RegisterSatelliteSerialKey(ByVal ProjectId As Integer, ByVal ProgramCode As String, ByVal SerialKey As String) As Boolean
        ' ProjectId is Integer here, so a Decimal id used with RegisterSatellite is narrowed under
        ' Option Strict Off with banker's rounding: 7.5 becomes 8 and 6.5 becomes 6. A whole
        ' number such as 42 passes unchanged.
        Dim results() As Object = Me.Invoke("RegisterSatelliteSerialKey", New Object() {ProjectId, ProgramCode, SerialKey})
        ' A Nothing element casts to False.
        Return CType(results(0),Boolean)
    End Function
    
    Public Overloads Sub RegisterSatelliteSerialKeyAsync(ByVal ProjectId As Integer, ByVal ProgramCode As String, ByVal SerialKey As String)
        Me.RegisterSatelliteSerialKeyAsync(ProjectId, ProgramCode, SerialKey, Nothing)
    End Sub
    
    Public Overloads Sub RegisterSatelliteSerialKeyAsync(ByVal ProjectId As Integer, ByVal ProgramCode As String, ByVal SerialKey As String, ByVal userState As Object)
        If (Me.RegisterSatelliteSerialKeyOperationCompleted Is Nothing) Then
            Me.RegisterSatelliteSerialKeyOperationCompleted = AddressOf Me.OnRegisterSatelliteSerialKeyOperationCompleted
        End If
        ' All three values are captured at call time, in the same order as the blocking call.
        Me.InvokeAsync("RegisterSatelliteSerialKey", New Object() {ProjectId, ProgramCode, SerialKey}, Me.RegisterSatelliteSerialKeyOperationCompleted, userState)
    End Sub
    
    Private Sub OnRegisterSatelliteSerialKeyOperationCompleted(ByVal arg As Object)
        If (Not (Me.RegisterSatelliteSerialKeyCompletedHandler) Is Nothing) Then
            Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
            ' RegisterSatelliteSerialKeyCompletedEventArgs carries the Boolean to handlers.
            Me.RegisterSatelliteSerialKeyCompletedHandler.Invoke(Me, New RegisterSatelliteSerialKeyCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
        End If
    End Sub
    
    ''' <summary>
    ''' Returns an array of serial-key records, cast as a whole from results(0).
    ''' </summary>
    <System.Web.Services.Protocols.SoapHeaderAttribute("AuthSoapHdValue"),  _
     System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/GetProjectSerialKey", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
    Public Function GetProjectSerialKey(ByVal ProjectId As Integer) As CLS_SatelliteSerialKeyInfo()
        Dim results() As Object = Me.Invoke("GetProjectSerialKey", New Object() {ProjectId})
        ' A Nothing reply gives Nothing, not an empty array. A caller must check before looping.
        Return CType(results(0),CLS_SatelliteSerialKeyInfo())
    End Function
    
    Public Overloads Sub GetProjectSerialKeyAsync(ByVal ProjectId As Integer)
        Me.GetProjectSerialKeyAsync(ProjectId, Nothing)
    End Sub
    
    Public Overloads Sub GetProjectSerialKeyAsync(ByVal ProjectId As Integer, ByVal userState As Object)
        If (Me.GetProjectSerialKeyOperationCompleted Is Nothing) Then
            Me.GetProjectSerialKeyOperationCompleted = AddressOf Me.OnGetProjectSerialKeyOperationCompleted
        End If
        ' ProjectId is captured by value.
        Me.InvokeAsync("GetProjectSerialKey", New Object() {ProjectId}, Me.GetProjectSerialKeyOperationCompleted, userState)
    End Sub
    
    Private Sub OnGetProjectSerialKeyOperationCompleted(ByVal arg As Object)
        If (Not (Me.GetProjectSerialKeyCompletedHandler) Is Nothing) Then
            Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
            ' SatelliteSerialKeyInfoCompletedEventArgs wraps the array for handlers.
            Me.GetProjectSerialKeyCompletedHandler.Invoke(Me, New SatelliteSerialKeyInfoCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
        End If
    End Sub
    
    ''' <summary>
    ''' Takes no input, so the reply can depend only on the header and server-side data.
    ''' </summary>
    <System.Web.Services.Protocols.SoapHeaderAttribute("AuthSoapHdValue"),  _
     System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/GetTrainingSatellites", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
    Public Function GetTrainingSatellites() As CLS_SatelliteInfo()
        Dim results() As Object = Me.Invoke("GetTrainingSatellites", New Object(-1) {})
        ' The array is cast as a whole. A Nothing element returns Nothing.
        Return CType(results(0),CLS_SatelliteInfo())
    End Function
    
    Public Overloads Sub GetTrainingSatellitesAsync()
        Me.GetTrainingSatellitesAsync(Nothing)
    End Sub
    
    Public Overloads Sub GetTrainingSatellitesAsync(ByVal userState As Object)
        If (Me.GetTrainingSatellitesOperationCompleted Is Nothing) Then
            Me.GetTrainingSatellitesOperationCompleted = AddressOf Me.OnGetTrainingSatellitesOperationCompleted
        End If
        ' The empty argument array matches the blocking call.
        Me.InvokeAsync("GetTrainingSatellites", New Object(-1) {}, Me.GetTrainingSatellitesOperationCompleted, userState)
    End Sub
    
    Private Sub OnGetTrainingSatellitesOperationCompleted(ByVal arg As Object)
        If (Not (Me.GetTrainingSatellitesCompletedHandler) Is Nothing) Then
            Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
            ' SatelliteInfoCompletedEventArgs carries the array to handlers.
            Me.GetTrainingSatellitesCompletedHandler.Invoke(Me, New SatelliteInfoCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
        End If
    End Sub
    
    ''' <summary>
    ''' TrainingProjectId is sent first and SerialKey second. The Integer result comes back like
    ''' CreateProject's.
    ''' </summary>
    <System.Web.Services.Protocols.SoapHeaderAttribute("AuthSoapHdValue"),  _
     System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/CreateTrainingProject", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
    Public Function CreateTrainingProject(ByVal TrainingProjectId As Integer, ByVal SerialKey As String) As Integer
        Dim results() As Object = Me.Invoke("CreateTrainingProject", New Object() {TrainingProjectId, SerialKey})
        ' CType of Nothing to Integer gives 0.
        Return CType(results(0),Integer)
    End Function
    
    Public Overloads Sub CreateTrainingProjectAsync(ByVal TrainingProjectId As Integer, ByVal SerialKey As String)
        Me.CreateTrainingProjectAsync(TrainingProjectId, SerialKey, Nothing)
    End Sub
    
    Public Overloads Sub CreateTrainingProjectAsync(ByVal TrainingProjectId As Integer, ByVal SerialKey As String, ByVal userState As Object)
        If (Me.CreateTrainingProjectOperationCompleted Is Nothing) Then
            Me.CreateTrainingProjectOperationCompleted = AddressOf Me.OnCreateTrainingProjectOperationCompleted
        End If
        ' Both values are captured in the array at call time.
        Me.InvokeAsync("CreateTrainingProject", New Object() {TrainingProjectId, SerialKey}, Me.CreateTrainingProjectOperationCompleted, userState)
    End Sub
    
    Private Sub OnCreateTrainingProjectOperationCompleted(ByVal arg As Object)
        If (Not (Me.CreateTrainingProjectCompletedHandler) Is Nothing) Then
            Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
            ' CreateTrainingProjectCompletedEventArgs is the args class here.
            Me.CreateTrainingProjectCompletedHandler.Invoke(Me, New CreateTrainingProjectCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
        End If
    End Sub
    
    ''' <summary>
    ''' The DataTable is rebuilt on this side from the response's schema and rows.
    ''' </summary>
    <System.Web.Services.Protocols.SoapHeaderAttribute("AuthSoapHdValue"),  _
     System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/GetObtenerVersion", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
    Public Function GetObtenerVersion() As System.Data.DataTable
        Dim results() As Object = Me.Invoke("GetObtenerVersion", New Object(-1) {})
        ' The cast requires the deserialized value to be a DataTable. If results(0) is Nothing,
        ' the method returns Nothing.
        Return CType(results(0),System.Data.DataTable)
    End Function
    
    Public Overloads Sub GetObtenerVersionAsync()
        Me.GetObtenerVersionAsync(Nothing)
    End Sub
    
    Public Overloads Sub GetObtenerVersionAsync(ByVal userState As Object)
        If (Me.GetObtenerVersionOperationCompleted Is Nothing) Then
            Me.GetObtenerVersionOperationCompleted = AddressOf Me.OnGetObtenerVersionOperationCompleted
        End If
        ' No arguments are sent. The DataTable arrives only in the completion args.
        Me.InvokeAsync("GetObtenerVersion", New Object(-1) {}, Me.GetObtenerVersionOperationCompleted, userState)
    End Sub
    
    Private Sub OnGetObtenerVersionOperationCompleted(ByVal arg As Object)
        If (Not (Me.GetObtenerVersionCompletedHandler) Is Nothing) Then
            Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
            ' TableResultCompletedEventArgs carries the DataTable.
            Me.GetObtenerVersionCompletedHandler.Invoke(Me, New TableResultCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
        End If
    End Sub
    
    ''' <summary>
    ''' Both arguments are strings, License first, then Project.
    ''' </summary>
    <System.Web.Services.Protocols.SoapHeaderAttribute("AuthSoapHdValue"),  _
     System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/GetVersionByLicenseAndProject", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
    Public Function GetVersionByLicenseAndProject(ByVal License As String, ByVal Project As String) As System.Data.DataTable
        Dim results() As Object = Me.Invoke("GetVersionByLicenseAndProject", New Object() {License, Project})
        ' A Nothing element returns Nothing, so callers must check before reading Rows.
        Return CType(results(0),System.Data.DataTable)
    End Function
    
    Public Overloads Sub GetVersionByLicenseAndProjectAsync(ByVal License As String, ByVal Project As String)
        Me.GetVersionByLicenseAndProjectAsync(License, Project, Nothing)
    End Sub
    
    Public Overloads Sub GetVersionByLicenseAndProjectAsync(ByVal License As String, ByVal Project As String, ByVal userState As Object)
        If (Me.GetVersionByLicenseAndProjectOperationCompleted Is Nothing) Then
            Me.GetVersionByLicenseAndProjectOperationCompleted = AddressOf Me.OnGetVersionByLicenseAndProjectOperationCompleted
        End If
        ' License and Project are captured as strings in that order.
        Me.InvokeAsync("GetVersionByLicenseAndProject", New Object() {License, Project}, Me.GetVersionByLicenseAndProjectOperationCompleted, userState)
    End Sub
    
    Private Sub OnGetVersionByLicenseAndProjectOperationCompleted(ByVal arg As Object)
        If (Not (Me.GetVersionByLicenseAndProjectCompletedHandler) Is Nothing) Then
            Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
            ' GetVersionByLicenseAndProjectCompletedEventArgs wraps the table.
            Me.GetVersionByLicenseAndProjectCompletedHandler.Invoke(Me, New GetVersionByLicenseAndProjectCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
        End If
    End Sub
    
    ''' <summary>
    ''' One string argument in, one string out. The element name Version_Solicitada keeps its
    ''' underscore on the wire.
    ''' </summary>
    <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/GetObtenerUrlDescarga", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped),  _
     System.Web.Services.Protocols.SoapHeaderAttribute("AuthSoapHdValue")>  _
    Public Function GetObtenerUrlDescarga(ByVal Version_Solicitada As String) As String
        Dim results() As Object = Me.Invoke("GetObtenerUrlDescarga", New Object() {Version_Solicitada})
        ' A Nothing element gives Nothing.
        Return CType(results(0),String)
    End Function
    
    Public Overloads Sub GetObtenerUrlDescargaAsync(ByVal Version_Solicitada As String)
        Me.GetObtenerUrlDescargaAsync(Version_Solicitada, Nothing)
    End Sub
    
    Public Overloads Sub GetObtenerUrlDescargaAsync(ByVal Version_Solicitada As String, ByVal userState As Object)
        If (Me.GetObtenerUrlDescargaOperationCompleted Is Nothing) Then
            Me.GetObtenerUrlDescargaOperationCompleted = AddressOf Me.OnGetObtenerUrlDescargaOperationCompleted
        End If
        ' The requested version string is captured unchanged.
        Me.InvokeAsync("GetObtenerUrlDescarga", New Object() {Version_Solicitada}, Me.GetObtenerUrlDescargaOperationCompleted, userState)
    End Sub
    
    Private Sub OnGetObtenerUrlDescargaOperationCompleted(ByVal arg As Object)
        If (Not (Me.GetObtenerUrlDescargaCompletedHandler) Is Nothing) Then
            Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
            ' ValueTextResultCompletedEventArgs carries the string to handlers.
            Me.GetObtenerUrlDescargaCompletedHandler.Invoke(Me, New ValueTextResultCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
        End If
    End Sub
    
    ''' <summary>
    ''' Takes the license as a String, while GetFoliosDescargados takes a license id as Integer.
    ''' </summary>
    <System.Web.Services.Protocols.SoapHeaderAttribute("AuthSoapHdValue"),  _
     System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/GetFoliosLicense", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
    Public Function GetFoliosLicense(ByVal License As String) As Integer
        Dim results() As Object = Me.Invoke("GetFoliosLicense", New Object() {License})
        ' A Nothing element casts to 0, the same as a returned zero.
        Return CType(results(0),Integer)
    End Function
    
    Public Overloads Sub GetFoliosLicenseAsync(ByVal License As String)
        Me.GetFoliosLicenseAsync(License, Nothing)
    End Sub
    
    Public Overloads Sub GetFoliosLicenseAsync(ByVal License As String, ByVal userState As Object)
        If (Me.GetFoliosLicenseOperationCompleted Is Nothing) Then
            Me.GetFoliosLicenseOperationCompleted = AddressOf Me.OnGetFoliosLicenseOperationCompleted
        End If
        ' License is placed in the array as given, with no trimming.
        Me.InvokeAsync("GetFoliosLicense", New Object() {License}, Me.GetFoliosLicenseOperationCompleted, userState)
    End Sub
    
    Private Sub OnGetFoliosLicenseOperationCompleted(ByVal arg As Object)
        If (Not (Me.GetFoliosLicenseCompletedHandler) Is Nothing) Then
            Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
            ' IntegerResultCompletedEventArgs carries the count.
            Me.GetFoliosLicenseCompletedHandler.Invoke(Me, New IntegerResultCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
        End If
    End Sub
    
    ''' <summary>
    ''' The Movimiento object is serialized as one element named Movimiento. The String result comes
    ''' from results(0).
    ''' </summary>
    <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/SetFoliosLicense", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped),  _
     System.Web.Services.Protocols.SoapHeaderAttribute("AuthSoapHdValue")>  _
    Public Function SetFoliosLicense(ByVal Movimiento As CLS_FoliosControlInfo) As String
        Dim results() As Object = Me.Invoke("SetFoliosLicense", New Object() {Movimiento})
        ' A Nothing element returns Nothing.
        Return CType(results(0),String)
    End Function
    
    Public Overloads Sub SetFoliosLicenseAsync(ByVal Movimiento As CLS_FoliosControlInfo)
        Me.SetFoliosLicenseAsync(Movimiento, Nothing)
    End Sub
    
    Public Overloads Sub SetFoliosLicenseAsync(ByVal Movimiento As CLS_FoliosControlInfo, ByVal userState As Object)
        If (Me.SetFoliosLicenseOperationCompleted Is Nothing) Then
            Me.SetFoliosLicenseOperationCompleted = AddressOf Me.OnSetFoliosLicenseOperationCompleted
        End If
        ' Only the reference to Movimiento is captured. The object is not copied.
        Me.InvokeAsync("SetFoliosLicense", New Object() {Movimiento}, Me.SetFoliosLicenseOperationCompleted, userState)
    End Sub
    
    Private Sub OnSetFoliosLicenseOperationCompleted(ByVal arg As Object)
        If (Not (Me.SetFoliosLicenseCompletedHandler) Is Nothing) Then
            Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
            ' StringResultCompletedEventArgs carries the reply.
            Me.SetFoliosLicenseCompletedHandler.Invoke(Me, New StringResultCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
        End If
    End Sub
    
    ''' <summary>
    ''' IdLicencia and IdProyecto are sent as integers in that order. The result is a DataTable.
    ''' </summary>
    <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/GetFoliosDescargados", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped),  _
     System.Web.Services.Protocols.SoapHeaderAttribute("AuthSoapHdValue")>  _
    Public Function GetFoliosDescargados(ByVal IdLicencia As Integer, ByVal IdProyecto As Integer) As System.Data.DataTable
        Dim results() As Object = Me.Invoke("GetFoliosDescargados", New Object() {IdLicencia, IdProyecto})
        ' A Nothing element returns Nothing rather than an empty table.
        Return CType(results(0),System.Data.DataTable)
    End Function
    
    Public Overloads Sub GetFoliosDescargadosAsync(ByVal IdLicencia As Integer, ByVal IdProyecto As Integer)
        Me.GetFoliosDescargadosAsync(IdLicencia, IdProyecto, Nothing)
    End Sub
    
    Public Overloads Sub GetFoliosDescargadosAsync(ByVal IdLicencia As Integer, ByVal IdProyecto As Integer, ByVal userState As Object)
        If (Me.GetFoliosDescargadosOperationCompleted Is Nothing) Then
            Me.GetFoliosDescargadosOperationCompleted = AddressOf Me.OnGetFoliosDescargadosOperationCompleted
        End If
        ' Both ids are boxed at call time, IdLicencia first.
        Me.InvokeAsync("GetFoliosDescargados", New Object() {IdLicencia, IdProyecto}, Me.GetFoliosDescargadosOperationCompleted, userState)
    End Sub
    
    Private Sub OnGetFoliosDescargadosOperationCompleted(ByVal arg As Object)
        If (Not (Me.GetFoliosDescargadosCompletedHandler) Is Nothing) Then
            Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
            ' DataTableResultCompletedEventArgs wraps the table for handlers.
            Me.GetFoliosDescargadosCompletedHandler.Invoke(Me, New DataTableResultCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
        End If
    End Sub
    
    ''' <summary>
    ''' The single string goes out unchanged as paramsString.
    ''' </summary>
    <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/SaveInfoCambioCFDI33", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped),  _
     System.Web.Services.Protocols.SoapHeaderAttribute("AuthSoapHdValue")>  _
    Public Function SaveInfoCambioCFDI33(ByVal paramsString As String) As Integer
        ' Whatever inner format the string has is built by the caller. This method adds nothing to
        ' it.
        Dim results() As Object = Me.Invoke("SaveInfoCambioCFDI33", New Object() {paramsString})
        ' A Nothing element casts to 0.
        Return CType(results(0),Integer)
    End Function
    
    Public Overloads Sub SaveInfoCambioCFDI33Async(ByVal paramsString As String)
        Me.SaveInfoCambioCFDI33Async(paramsString, Nothing)
    End Sub
    
    Public Overloads Sub SaveInfoCambioCFDI33Async(ByVal paramsString As String, ByVal userState As Object)
        If (Me.SaveInfoCambioCFDI33OperationCompleted Is Nothing) Then
            Me.SaveInfoCambioCFDI33OperationCompleted = AddressOf Me.OnSaveInfoCambioCFDI33OperationCompleted
        End If
        ' paramsString is captured as is.
        Me.InvokeAsync("SaveInfoCambioCFDI33", New Object() {paramsString}, Me.SaveInfoCambioCFDI33OperationCompleted, userState)
    End Sub
    
    Private Sub OnSaveInfoCambioCFDI33OperationCompleted(ByVal arg As Object)
        If (Not (Me.SaveInfoCambioCFDI33CompletedHandler) Is Nothing) Then
            Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
            ' IntegerCompletedArgs carries the Integer to handlers.
            Me.SaveInfoCambioCFDI33CompletedHandler.Invoke(Me, New IntegerCompletedArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
        End If
    End Sub
    
    <System.Web.Services.Protocols.SoapHeaderAttribute("AuthSoapHdValue"),  _
     System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/GetTellMeProjects", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
    Public Function GetTellMeProjects(ByVal SerialKey As String) As CLS_ProjectTellMeInfo()
        Dim results() As Object = Me.Invoke("GetTellMeProjects", New Object() {SerialKey})
        ' The array is cast as a whole. Nothing passes through as Nothing.
        Return CType(results(0),CLS_ProjectTellMeInfo())
    End Function
    
    Public Overloads Sub GetTellMeProjectsAsync(ByVal SerialKey As String)
        Me.GetTellMeProjectsAsync(SerialKey, Nothing)
    End Sub
    
    Public Overloads Sub GetTellMeProjectsAsync(ByVal SerialKey As String, ByVal userState As Object)
        If (Me.GetTellMeProjectsOperationCompleted Is Nothing) Then
            Me.GetTellMeProjectsOperationCompleted = AddressOf Me.OnGetTellMeProjectsOperationCompleted
        End If
        ' Uses the same single SerialKey argument as GetProjects, but a different result type and
        ' handler list.
        Me.InvokeAsync("GetTellMeProjects", New Object() {SerialKey}, Me.GetTellMeProjectsOperationCompleted, userState)
    End Sub
    
    Private Sub OnGetTellMeProjectsOperationCompleted(ByVal arg As Object)
        If (Not (Me.GetTellMeProjectsCompletedHandler) Is Nothing) Then
            Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
            ' GetTellMeProjectsCompletedEventArgs wraps the array.
            Me.GetTellMeProjectsCompletedHandler.Invoke(Me, New GetTellMeProjectsCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
        End If
    End Sub
    
    ''' <summary>
    ''' ProjectId is Decimal, as in RegisterSatellite, and the result is a Long.
    ''' </summary>
    <System.Web.Services.Protocols.SoapHeaderAttribute("AuthSoapHdValue"),  _
     System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/RegisterTellMe", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
    Public Function RegisterTellMe(ByVal ProjectId As Decimal, ByVal URL As String) As Long
        ' URL here is a body argument sent under the element name URL. It is unrelated to the
        ' client's own Url and does not change where the request goes.
        Dim results() As Object = Me.Invoke("RegisterTellMe", New Object() {ProjectId, URL})
        ' CType of Nothing to Long gives 0.
        Return CType(results(0),Long)
    End Function
    
    Public Overloads Sub RegisterTellMeAsync(ByVal ProjectId As Decimal, ByVal URL As String)
        Me.RegisterTellMeAsync(ProjectId, URL, Nothing)
    End Sub
    
    Public Overloads Sub RegisterTellMeAsync(ByVal ProjectId As Decimal, ByVal URL As String, ByVal userState As Object)
        If (Me.RegisterTellMeOperationCompleted Is Nothing) Then
            Me.RegisterTellMeOperationCompleted = AddressOf Me.OnRegisterTellMeOperationCompleted
        End If
        ' ProjectId as Decimal and URL as String are captured in that order.
        Me.InvokeAsync("RegisterTellMe", New Object() {ProjectId, URL}, Me.RegisterTellMeOperationCompleted, userState)
    End Sub
    
    Private Sub OnRegisterTellMeOperationCompleted(ByVal arg As Object)
        If (Not (Me.RegisterTellMeCompletedHandler) Is Nothing) Then
            Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
            ' RegisterTellMeCompletedEventArgs carries the Long to handlers.
            Me.RegisterTellMeCompletedHandler.Invoke(Me, New RegisterTellMeCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
        End If
    End Sub
    
    ''' <summary>
    ''' Shadows makes the base class's protected CancelAsync public. It cancels the pending async
    ''' call that was started with the same userState.
    ''' </summary>
    Public Shadows Sub CancelAsync(ByVal userState As Object)
        ' When the completion callback runs for a cancelled call, it forwards Cancelled as True in
        ' the args, so handlers must check it before reading the result.
        MyBase.CancelAsync(userState)
    End Sub
    
    ''' <summary>
    ''' Called only from the constructor and from SetUrl, where it decides whether default
    ''' credentials belong to the current address.
    ''' </summary>
    Private Function IsLocalFileSystemWebService(ByVal url As String) As Boolean
        ' Nothing and the empty string return False before System.Uri is built, because the Uri
        ' constructor would throw on them.
        If ((url Is Nothing)  _
                    OrElse (url Is String.Empty)) Then
            ' Returning False here means a missing URL is never treated as local, so SetUrl's
            ' credential rule leaves such a value alone.
            Return false
        End If
        ' A relative or malformed URL throws UriFormatException here. That exception passes out of
        ' the constructor or SetUrl, whichever reached this call.
        Dim wsUri As System.Uri = New System.Uri(url)
        ' Port is the URL's explicit port, or the scheme default when none is given (80 for http,
        ' 443 for https). Localhost URLs without an explicit high port therefore fail this test.
        If ((wsUri.Port >= 1024)  _
                    AndAlso (String.Compare(wsUri.Host, "localHost", System.StringComparison.OrdinalIgnoreCase) = 0)) Then
            ' Example: a URL on host LOCALHOST with port 1024 returns True, because the host test
            ' ignores case and the port test includes 1024. Port 8080 on localhost also returns
            ' True.
            Return true
        End If
        Return false
    End Function
End Class
