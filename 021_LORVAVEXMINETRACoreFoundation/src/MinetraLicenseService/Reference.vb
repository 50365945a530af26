' Client-side data shapes for a license web service, plus the argument object delivered when an
' asynchronous CanCreateNewProject call completes. The event-args class keeps the raw results
' array and converts its first element to a Boolean only when Result is read, after checking for
' an error or a cancellation. Every other class is a mutable property bag that XmlSerializer fills
' from, or writes to, the service's XML: each public read/write property maps to an element with
' the same name. Nothing is shared between the types and no call order matters. The one rule is
' that Result is meaningful only once the operation has finished without error or cancellation.
Option Strict Off
Option Explicit On

Imports System
Imports System.ComponentModel
Imports System.Diagnostics
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.Xml.Serialization

Namespace MinetraLicenseService

    ''' <summary>
    ''' Completion argument for the asynchronous CanCreateNewProject operation. Error, Cancelled and
    ''' UserState come from AsyncCompletedEventArgs; this class adds only the typed Result accessor
    ''' over the raw reply array.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.3761.0")>  _
    Public Class CanCreateNewProjectCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs

        ''' <summary>
        ''' Hidden from debugger variable windows, so inspecting the object does not show the raw
        ''' array and bypass the error check that Result performs.
        ''' </summary>
        <System.Diagnostics.DebuggerBrowsableAttribute(System.Diagnostics.DebuggerBrowsableState.Never)>  _
        Private results() As Object

        ''' <summary>
        ''' Friend scope means only code in this assembly can build the argument, and it must pass
        ''' the reply array together with the outcome flags.
        ''' </summary>
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            ' Error, Cancelled and UserState are stored by the base class, and
            ' RaiseExceptionIfNecessary in Result later reads them from there.
            MyBase.New(exception, cancelled, userState)
            ' The array is kept as passed and is not examined here, so a Nothing or empty array
            ' causes no failure until Result is read.
            Me.results = results
        End Sub

        '''<remarks/>
        Public ReadOnly Property Result() As Boolean
            Get
                ' Reading Result after a failed call throws a TargetInvocationException that wraps
                ' Error. After a cancelled call it throws an InvalidOperationException. Callers
                ' should check Error and Cancelled first, or be ready to catch either exception.
                Me.RaiseExceptionIfNecessary
                ' Only element 0 is used. Any later elements are ignored. An empty array throws
                ' IndexOutOfRangeException. With Option Strict Off, a Nothing element converts to
                ' False, and a value such as the string "True" is converted instead of being
                ' rejected.
                Return CType(Me.results(0),Boolean)
            End Get
        End Property
    End Class

    '''<remarks/>
    <System.SerializableAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.3761.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://tempuri.org/")>  _
    Public Class CLS_FoliosControlInfo

        ''' <summary>
        ''' Folio movement record with a charge and a credit against a license and a product. Its
        ''' fields are written only by XmlSerializer or by callers through the matching properties,
        ''' and the setters store values without any check. This is the backing field for id, which
        ''' stays 0 when the element is missing from the XML.
        ''' </summary>
        Private idField As Integer

        ''' <summary>
        ''' Single keeps about seven significant digits. Whole numbers above 16,777,216 are not
        ''' always exact: 16,777,217 assigned here reads back as 16,777,216. IdProducto and OrderId
        ''' have the same limit.
        ''' </summary>
        Private idLicenciaField As Single

        Private idProductoField As Single

        ''' <summary>
        ''' Cargo and Credito are both Single, so a decimal amount such as 0.1 is stored as the
        ''' nearest binary value. Sums of many movements can drift by small fractions.
        ''' </summary>
        Private cargoField As Single

        Private creditoField As Single

        ''' <summary>
        ''' A string field stays Nothing when its element is absent from the XML. Code that reads
        ''' Referencia, Origen, UsrMovimiento or the two descriptions must allow for Nothing, not
        ''' only for an empty string.
        ''' </summary>
        Private referenciaField As String

        Private origenField As String

        Private usrMovimientoField As String

        ''' <summary>
        ''' Held as Single like the other identifiers here, so the precision limit noted for
        ''' IdLicencia also applies to order numbers.
        ''' </summary>
        Private orderIdField As Single

        Private descLicenciaField As String

        Private descProductoField As String

        '''<remarks/>
        Public Property id() As Integer
            Get
                ' This property is lowercase id, unlike Id in the other classes. XML element names
                ' are case sensitive, so the serialized element is id, and changing the casing
                ' would stop it matching the service's XML.
                Return Me.idField
            End Get
            Set
            Me.idField = Value
            End Set
        End Property

        '''<remarks/>
        Public Property IdLicencia() As Single
            Get
                Return Me.idLicenciaField
            End Get
            Set
            Me.idLicenciaField = Value
            End Set
        End Property

        '''<remarks/>
        Public Property IdProducto() As Single
            Get
                Return Me.idProductoField
            End Get
            Set
            Me.idProductoField = Value
            End Set
        End Property

        '''<remarks/>
        Public Property Cargo() As Single
            Get
                Return Me.cargoField
            End Get
            Set
            Me.cargoField = Value
            End Set
        End Property

        '''<remarks/>
        Public Property Credito() As Single
            Get
                Return Me.creditoField
            End Get
            Set
            Me.creditoField = Value
            End Set
        End Property

        '''<remarks/>
        Public Property Referencia() As String
            Get
                Return Me.referenciaField
            End Get
            Set
            Me.referenciaField = Value
            End Set
        End Property

        '''<remarks/>
        Public Property Origen() As String
            Get
                Return Me.origenField
            End Get
            Set
            Me.origenField = Value
            End Set
        End Property

        '''<remarks/>
        Public Property UsrMovimiento() As String
            Get
                Return Me.usrMovimientoField
            End Get
            Set
            Me.usrMovimientoField = Value
            End Set
        End Property

        '''<remarks/>
        Public Property OrderId() As Single
            Get
                Return Me.orderIdField
            End Get
            Set
            Me.orderIdField = Value
            End Set
        End Property

        '''<remarks/>
        Public Property DescLicencia() As String
            Get
                Return Me.descLicenciaField
            End Get
            Set
            Me.descLicenciaField = Value
            End Set
        End Property

        '''<remarks/>
        Public Property DescProducto() As String
            Get
                Return Me.descProductoField
            End Get
            Set
            Me.descProductoField = Value
            End Set
        End Property
    End Class

    '''<remarks/>
    <System.SerializableAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.3761.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://tempuri.org/")>  _
    Public Class CLS_LicenseInfo

        ''' <summary>
        ''' License record that combines key strings, limits, dates, status flags and contact
        ''' recovery data. Like the other classes, it is filled field by field by XmlSerializer.
        ''' This is the backing field for Id, which is 0 when the element is absent.
        ''' </summary>
        Private idField As Integer

        Private serialKeyField As String

        Private clientIdField As Integer

        ''' <summary>
        ''' A Date field left unset holds Date.MinValue. A missing CreationDate, ExpirationDate or
        ''' VerificationDate therefore looks like a very early date, not an empty value, so
        ''' comparisons against it need care.
        ''' </summary>
        Private creationDateField As Date

        Private expirationDateField As Date

        ''' <summary>
        ''' MaximumProjects and MaximumUsers are plain Integers with no range check. A missing
        ''' element leaves 0, and negative values are stored as given.
        ''' </summary>
        Private maximumProjectsField As Integer

        Private maximumUsersField As Integer

        ''' <summary>
        ''' The enum types are referenced through the full namespace path. XmlSerializer writes an
        ''' enum as its member name, so a value the enum does not define fails serialization, and an
        ''' unknown name in incoming XML fails deserialization.
        ''' </summary>
        Private statusField As LORVAVEX.MINETRA.CoreFoundation.MinetraLicenseService.eStatus

        Private verificationDateField As Date

        ''' <summary>
        ''' LicenseType follows the same enum rules as Status. When the element is missing it holds
        ''' the enum's value 0.
        ''' </summary>
        Private licenseTypeField As LORVAVEX.MINETRA.CoreFoundation.MinetraLicenseService.eType

        Private licenseKeyField As String

        ''' <summary>
        ''' HasNeverBeenUsed, IsLibrary and IsMaster default to False, so a missing element cannot
        ''' be told apart from an explicit False.
        ''' </summary>
        Private hasNeverBeenUsedField As Boolean

        Private securityCodeField As String

        Private emailField As String

        ''' <summary>
        ''' SecretQuestion and SecretAnswer are ordinary string properties. They are serialized with
        ''' the rest of the record wherever an instance is written.
        ''' </summary>
        Private secretQuestionField As String

        Private secretAnswerField As String

        Private isLibraryField As Boolean

        ''' <summary>
        ''' LibraryName is a separate string from IsLibrary. Nothing here keeps the two consistent,
        ''' so a name can be present while IsLibrary is False.
        ''' </summary>
        Private libraryNameField As String

        Private commentField As String

        Private isMasterField As Boolean

        ''' <summary>
        ''' The client type uses the same enum serialization rules as Status and LicenseType.
        ''' </summary>
        Private clientTypeField As LORVAVEX.MINETRA.CoreFoundation.MinetraLicenseService.eClientType

        '''<remarks/>
        Public Property Id() As Integer
            Get
                Return Me.idField
            End Get
            Set
            Me.idField = Value
            End Set
        End Property

        '''<remarks/>
        Public Property SerialKey() As String
            Get
                Return Me.serialKeyField
            End Get
            Set
            Me.serialKeyField = Value
            End Set
        End Property

        '''<remarks/>
        Public Property ClientId() As Integer
            Get
                Return Me.clientIdField
            End Get
            Set
            Me.clientIdField = Value
            End Set
        End Property

        '''<remarks/>
        Public Property CreationDate() As Date
            Get
                Return Me.creationDateField
            End Get
            Set
            Me.creationDateField = Value
            End Set
        End Property

        '''<remarks/>
        Public Property ExpirationDate() As Date
            Get
                Return Me.expirationDateField
            End Get
            Set
            Me.expirationDateField = Value
            End Set
        End Property

        '''<remarks/>
        Public Property MaximumProjects() As Integer
            Get
                Return Me.maximumProjectsField
            End Get
            Set
            Me.maximumProjectsField = Value
            End Set
        End Property

        '''<remarks/>
        Public Property MaximumUsers() As Integer
            Get
                Return Me.maximumUsersField
            End Get
            Set
            Me.maximumUsersField = Value
            End Set
        End Property

        '''<remarks/>
        Public Property Status() As LORVAVEX.MINETRA.CoreFoundation.MinetraLicenseService.eStatus
            Get
                Return Me.statusField
            End Get
            Set
            Me.statusField = Value
            End Set
        End Property

        '''<remarks/>
        Public Property VerificationDate() As Date
            Get
                Return Me.verificationDateField
            End Get
            Set
            Me.verificationDateField = Value
            End Set
        End Property

        '''<remarks/>
        Public Property LicenseType() As LORVAVEX.MINETRA.CoreFoundation.MinetraLicenseService.eType
            Get
                Return Me.licenseTypeField
            End Get
            Set
            Me.licenseTypeField = Value
            End Set
        End Property

        '''<remarks/>
        Public Property LicenseKey() As String
            Get
                Return Me.licenseKeyField
            End Get
            Set
            Me.licenseKeyField = Value
            End Set
        End Property

        '''<remarks/>
        Public Property HasNeverBeenUsed() As Boolean
            Get
                Return Me.hasNeverBeenUsedField
            End Get
            Set
            Me.hasNeverBeenUsedField = Value
            End Set
        End Property

        '''<remarks/>
        Public Property SecurityCode() As String
            Get
                Return Me.securityCodeField
            End Get
            Set
            Me.securityCodeField = Value
            End Set
        End Property

        '''<remarks/>
        Public Property Email() As String
            Get
                Return Me.emailField
            End Get
            Set
            Me.emailField = Value
            End Set
        End Property

        '''<remarks/>
        Public Property SecretQuestion() As String
            Get
                Return Me.secretQuestionField
            End Get
            Set
            Me.secretQuestionField = Value
            End Set
        End Property

        '''<remarks/>
        Public Property SecretAnswer() As String
            Get
                Return Me.secretAnswerField
            End Get
            Set
            Me.secretAnswerField = Value
            End Set
        End Property

        '''<remarks/>
        Public Property IsLibrary() As Boolean
            Get
                Return Me.isLibraryField
            End Get
            Set
            Me.isLibraryField = Value
            End Set
        End Property

        '''<remarks/>
        Public Property LibraryName() As String
            Get
                Return Me.libraryNameField
            End Get
            Set
            Me.libraryNameField = Value
            End Set
        End Property

        '''<remarks/>
        Public Property Comment() As String
            Get
                Return Me.commentField
            End Get
            Set
            Me.commentField = Value
            End Set
        End Property

        '''<remarks/>
        Public Property IsMaster() As Boolean
            Get
                Return Me.isMasterField
            End Get
            Set
            Me.isMasterField = Value
            End Set
        End Property

        '''<remarks/>
        Public Property ClientType() As LORVAVEX.MINETRA.CoreFoundation.MinetraLicenseService.eClientType
            Get
                Return Me.clientTypeField
            End Get
            Set
            Me.clientTypeField = Value
            End Set
        End Property
    End Class

    '''<remarks/>
    <System.SerializableAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.3761.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://tempuri.org/")>  _
    Public Class CLS_ProjectInfo

        ''' <summary>
        ''' Project configuration record. It holds three parallel sets of server, database, user and
        ''' password strings, one set for each of the Password, Estuder and Ebook prefixes. Each set
        ''' is independent, and any member may be Nothing. This is the backing field for Id.
        ''' </summary>
        Private idField As Integer

        Private clientIdField As Integer

        ''' <summary>
        ''' The first of the three server fields. Each server string is paired with the database,
        ''' user and password fields that share its prefix.
        ''' </summary>
        Private passwordServerField As String

        Private estuderServerField As String

        Private ebookServerField As String

        Private passwordDatabaseField As String

        ''' <summary>
        ''' The field and its property keep the spelling EstuderDatabsase. The XML element takes the
        ''' property name, so correcting the spelling would change the element and break matching
        ''' with the service.
        ''' </summary>
        Private estuderDatabsaseField As String

        Private ebookDatabaseField As String

        Private passwordUserField As String

        Private estuderUserField As String

        Private ebookUserField As String

        ''' <summary>
        ''' PasswordPassword is the password field of the Password-prefixed set, following the same
        ''' prefix-plus-role naming as the other eleven connection fields.
        ''' </summary>
        Private passwordPasswordField As String

        Private estuderPasswordField As String

        Private ebookPasswordField As String

        Private configurationNameField As String

        Private creationDateField As Date

        ''' <summary>
        ''' LicenseId is an Integer, unlike the Single license identifier in CLS_FoliosControlInfo.
        ''' Values passed between the two records are converted and limited by Single precision.
        ''' </summary>
        Private licenseIdField As Integer

        Private commentField As String

        Private projectCodeField As String

        ''' <summary>
        ''' LibraryCategory and LibraryPrice default to 0 when absent, so a zero price cannot be
        ''' told apart from a missing one.
        ''' </summary>
        Private libraryCategoryField As Integer

        ''' <summary>
        ''' Decimal keeps base-ten amounts exact. For example, 19.99 reads back as 19.99, unlike the
        ''' Single amounts in the folio record.
        ''' </summary>
        Private libraryPriceField As Decimal

        Private libraryNameField As String

        ''' <summary>
        ''' ProductVersion is a free string. Nothing here parses or compares it as a version number.
        ''' </summary>
        Private productVersionField As String

        ''' <summary>
        ''' LicenseObjectId and SerialKey are strings with no format check. Nothing in this class
        ''' requires them to match the linked LicenseId.
        ''' </summary>
        Private licenseObjectIdField As String

        Private serialKeyField As String

        '''<remarks/>
        Public Property Id() As Integer
            Get
                Return Me.idField
            End Get
            Set
            Me.idField = Value
            End Set
        End Property

        '''<remarks/>
        Public Property ClientId() As Integer
            Get
                Return Me.clientIdField
            End Get
            Set
            Me.clientIdField = Value
            End Set
        End Property

        '''<remarks/>
        Public Property PasswordServer() As String
            Get
                Return Me.passwordServerField
            End Get
            Set
            Me.passwordServerField = Value
            End Set
        End Property

        '''<remarks/>
        Public Property EstuderServer() As String
            Get
                Return Me.estuderServerField
            End Get
            Set
            Me.estuderServerField = Value
            End Set
        End Property

        '''<remarks/>
        Public Property EbookServer() As String
            Get
                Return Me.ebookServerField
            End Get
            Set
            Me.ebookServerField = Value
            End Set
        End Property

        '''<remarks/>
        Public Property PasswordDatabase() As String
            Get
                Return Me.passwordDatabaseField
            End Get
            Set
            Me.passwordDatabaseField = Value
            End Set
        End Property

        '''<remarks/>
        Public Property EstuderDatabsase() As String
            Get
                Return Me.estuderDatabsaseField
            End Get
            Set
            Me.estuderDatabsaseField = Value
            End Set
        End Property

        '''<remarks/>
        Public Property EbookDatabase() As String
            Get
                Return Me.ebookDatabaseField
            End Get
            Set
            Me.ebookDatabaseField = Value
            End Set
        End Property

        '''<remarks/>
        Public Property PasswordUser() As String
            Get
                Return Me.passwordUserField
            End Get
            Set
            Me.passwordUserField = Value
            End Set
        End Property

        '''<remarks/>
        Public Property EstuderUser() As String
            Get
                Return Me.estuderUserField
            End Get
            Set
            Me.estuderUserField = Value
            End Set
        End Property

        '''<remarks/>
        Public Property EbookUser() As String
            Get
                Return Me.ebookUserField
            End Get
            Set
            Me.ebookUserField = Value
            End Set
        End Property

        '''<remarks/>
        Public Property PasswordPassword() As String
            Get
                Return Me.passwordPasswordField
            End Get
            Set
            Me.passwordPasswordField = Value
            End Set
        End Property

        '''<remarks/>
        Public Property EstuderPassword() As String
            Get
                Return Me.estuderPasswordField
            End Get
            Set
            Me.estuderPasswordField = Value
            End Set
        End Property

        '''<remarks/>
        Public Property EbookPassword() As String
            Get
                Return Me.ebookPasswordField
            End Get
            Set
            Me.ebookPasswordField = Value
            End Set
        End Property

        '''<remarks/>
        Public Property ConfigurationName() As String
            Get
                Return Me.configurationNameField
            End Get
            Set
            Me.configurationNameField = Value
            End Set
        End Property

        '''<remarks/>
        Public Property CreationDate() As Date
            Get
                Return Me.creationDateField
            End Get
            Set
            Me.creationDateField = Value
            End Set
        End Property

        '''<remarks/>
        Public Property LicenseId() As Integer
            Get
                Return Me.licenseIdField
            End Get
            Set
            Me.licenseIdField = Value
            End Set
        End Property

        '''<remarks/>
        Public Property Comment() As String
            Get
                Return Me.commentField
            End Get
            Set
            Me.commentField = Value
            End Set
        End Property

        '''<remarks/>
        Public Property ProjectCode() As String
            Get
                Return Me.projectCodeField
            End Get
            Set
            Me.projectCodeField = Value
            End Set
        End Property

        '''<remarks/>
        Public Property LibraryCategory() As Integer
            Get
                Return Me.libraryCategoryField
            End Get
            Set
            Me.libraryCategoryField = Value
            End Set
        End Property

        '''<remarks/>
        Public Property LibraryPrice() As Decimal
            Get
                Return Me.libraryPriceField
            End Get
            Set
            Me.libraryPriceField = Value
            End Set
        End Property

        '''<remarks/>
        Public Property LibraryName() As String
            Get
                Return Me.libraryNameField
            End Get
            Set
            Me.libraryNameField = Value
            End Set
        End Property

        '''<remarks/>
        Public Property ProductVersion() As String
            Get
                Return Me.productVersionField
            End Get
            Set
            Me.productVersionField = Value
            End Set
        End Property

        '''<remarks/>
        Public Property LicenseObjectId() As String
            Get
                Return Me.licenseObjectIdField
            End Get
            Set
            Me.licenseObjectIdField = Value
            End Set
        End Property

        '''<remarks/>
        Public Property SerialKey() As String
            Get
                Return Me.serialKeyField
            End Get
            Set
            Me.serialKeyField = Value
            End Set
        End Property
    End Class

    '''<remarks/>
    <System.SerializableAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.3761.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://tempuri.org/")>  _
    Public Class CLS_ProjectTellMeInfo

        ''' <summary>
        ''' Small record that links an integer Id to a configuration name and a URL string. The URL
        ''' is stored as text and is not validated or parsed.
        ''' </summary>
        Private idField As Integer

        Private configurationNameField As String

        Private urlField As String

        '''<remarks/>
        Public Property Id() As Integer
            Get
                Return Me.idField
            End Get
            Set
            ' As with every setter in this file, the value is stored directly with no check.
            Me.idField = Value
            End Set
        End Property

        '''<remarks/>
        Public Property ConfigurationName() As String
            Get
                Return Me.configurationNameField
            End Get
            Set
            Me.configurationNameField = Value
            End Set
        End Property

        '''<remarks/>
        Public Property Url() As String
            Get
                Return Me.urlField
            End Get
            Set
            Me.urlField = Value
            End Set
        End Property
    End Class

    '''<remarks/>
    <System.SerializableAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.3761.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://tempuri.org/")>  _
    Public Class CLS_SatelliteInfo

        ''' <summary>
        ''' Program record keyed by the ProgramCode string. It carries activity and training
        ''' details, and none of its fields depends on another.
        ''' </summary>
        Private programCodeField As String

        Private descriptionField As String

        Private creationDateField As Date

        ''' <summary>
        ''' IsActive defaults to False when the element is missing, so an absent flag reads as
        ''' inactive.
        ''' </summary>
        Private isActiveField As Boolean

        ''' <summary>
        ''' The training video URL is kept as a plain string, and Nothing is allowed.
        ''' </summary>
        Private urlTrainingVideoField As String

        ''' <summary>
        ''' TrainingProject is an Integer, while TrainingProjectVersion is a separate string. The
        ''' two are stored apart, and neither is checked against the other.
        ''' </summary>
        Private trainingProjectField As Integer

        Private trainingProjectVersionField As String

        '''<remarks/>
        Public Property ProgramCode() As String
            Get
                Return Me.programCodeField
            End Get
            Set
            Me.programCodeField = Value
            End Set
        End Property

        '''<remarks/>
        Public Property Description() As String
            Get
                Return Me.descriptionField
            End Get
            Set
            Me.descriptionField = Value
            End Set
        End Property

        '''<remarks/>
        Public Property CreationDate() As Date
            Get
                Return Me.creationDateField
            End Get
            Set
            Me.creationDateField = Value
            End Set
        End Property

        '''<remarks/>
        Public Property IsActive() As Boolean
            Get
                Return Me.isActiveField
            End Get
            Set
            Me.isActiveField = Value
            End Set
        End Property

        '''<remarks/>
        Public Property UrlTrainingVideo() As String
            Get
                Return Me.urlTrainingVideoField
            End Get
            Set
            Me.urlTrainingVideoField = Value
            End Set
        End Property

        '''<remarks/>
        Public Property TrainingProject() As Integer
            Get
                Return Me.trainingProjectField
            End Get
            Set
            Me.trainingProjectField = Value
            End Set
        End Property

        '''<remarks/>
        Public Property TrainingProjectVersion() As String
            Get
                Return Me.trainingProjectVersionField
            End Get
            Set
            Me.trainingProjectVersionField = Value
            End Set
        End Property
    End Class

    '''<remarks/>
    <System.SerializableAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.3761.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://tempuri.org/")>  _
    Public Class CLS_SatelliteSerialKeyInfo

        ''' <summary>
        ''' Serial key issued for a program. ProgramCode links it by string to CLS_SatelliteInfo,
        ''' but this class does not enforce that link.
        ''' </summary>
        Private programCodeField As String

        Private serialKeyField As String

        Private creationDateField As Date

        ''' <summary>
        ''' IsActive and ExpirationDate are independent. A record can be active with an expiration
        ''' date already past, or with Date.MinValue when the element is missing.
        ''' </summary>
        Private isActiveField As Boolean

        Private expirationDateField As Date

        Private saleCodeField As String

        ''' <summary>
        ''' SaleQuantity is a Double and may hold fractional amounts. A value like 2.5 survives as
        ''' is, while a decimal such as 0.1 is stored as the nearest binary value.
        ''' </summary>
        Private saleQuantityField As Double

        ''' <summary>
        ''' IsDelivered defaults to False, just as IsActive does.
        ''' </summary>
        Private isDeliveredField As Boolean

        '''<remarks/>
        Public Property ProgramCode() As String
            Get
                Return Me.programCodeField
            End Get
            Set
            Me.programCodeField = Value
            End Set
        End Property

        '''<remarks/>
        Public Property SerialKey() As String
            Get
                Return Me.serialKeyField
            End Get
            Set
            Me.serialKeyField = Value
            End Set
        End Property

        '''<remarks/>
        Public Property CreationDate() As Date
            Get
                Return Me.creationDateField
            End Get
            Set
            Me.creationDateField = Value
            End Set
        End Property

        '''<remarks/>
        Public Property IsActive() As Boolean
            Get
                Return Me.isActiveField
            End Get
            Set
            Me.isActiveField = Value
            End Set
        End Property

        '''<remarks/>
        Public Property ExpirationDate() As Date
            Get
                Return Me.expirationDateField
            End Get
            Set
            Me.expirationDateField = Value
            End Set
        End Property

        '''<remarks/>
        Public Property SaleCode() As String
            Get
                Return Me.saleCodeField
            End Get
            Set
            Me.saleCodeField = Value
            End Set
        End Property

        '''<remarks/>
        Public Property SaleQuantity() As Double
            Get
                Return Me.saleQuantityField
            End Get
            Set
            Me.saleQuantityField = Value
            End Set
        End Property

        '''<remarks/>
        Public Property IsDelivered() As Boolean
            Get
                Return Me.isDeliveredField
            End Get
            Set
            Me.isDeliveredField = Value
            End Set
        End Property
    End Class

    '''<remarks/>
    <System.SerializableAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.3761.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://tempuri.org/")>  _
    Public Class CLS_ServerInfo

        ''' <summary>
        ''' Server connection triple of host, user name and password strings. Each field may be
        ''' Nothing, and none is checked.
        ''' </summary>
        Private serverField As String

        Private userNameField As String

        Private passwordField As String

        '''<remarks/>
        Public Property Server() As String
            Get
                Return Me.serverField
            End Get
            Set
            ' The setter stores any string as is, including Nothing or an empty string.
            Me.serverField = Value
            End Set
        End Property

        '''<remarks/>
        Public Property UserName() As String
            Get
                Return Me.userNameField
            End Get
            Set
            Me.userNameField = Value
            End Set
        End Property

        '''<remarks/>
        Public Property Password() As String
            Get
                Return Me.passwordField
            End Get
            Set
            ' The password is kept in memory as an ordinary string and is serialized with the
            ' other two fields.
            Me.passwordField = Value
            End Set
        End Property
    End Class
End Namespace
