' Data shapes exchanged with a license web service through XmlSerializer, all placed in one XML
' type namespace. AuthSoapHd travels as a SOAP header carrying a user name and password, and it
' keeps any extra attributes found on that header element. The CLS_ classes for clients, folio
' records, licenses and projects are plain property bags: each public property reads and writes
' one private field with no checks, and the property names become the XML element names. Nothing
' is validated here, so an unset member simply serializes with its type's default value.
Imports System
Imports System.Diagnostics
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.Xml.Serialization

Namespace MinetraMxLicenseService

    ''' <summary>
    ''' Header object for authentication; deriving from SoapHeader lets a client proxy attach it to
    ''' outgoing calls. IsNullable false means a Nothing instance is not written as an xsi:nil
    ''' element.
    ''' </summary>
    <System.Serializable(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.3761.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://tempuri.org/"),  _
     System.Xml.Serialization.XmlRootAttribute([Namespace]:="http://tempuri.org/", IsNullable:=false)>  _
    Public Class AuthSoapHd
        Inherits System.Web.Services.Protocols.SoapHeader

        Private userNameField As String

        Private passwordField As String

        ''' <summary>
        ''' Backing store for attributes on the header element that match no declared member.
        ''' </summary>
        Private anyAttrField() As System.Xml.XmlAttribute

        ''' <summary>
        ''' Both credentials are plain strings passed in and out unchanged. A Nothing value leaves
        ''' the element out of the serialized header.
        ''' </summary>
        Public Property UserName() As String
            Get
                Return Me.userNameField
            End Get
            Set
                Me.userNameField = value
            End Set
        End Property

        Public Property Password() As String
            Get
                Return Me.passwordField
            End Get
            Set
                Me.passwordField = value
            End Set
        End Property

        ''' <summary>
        ''' XmlAnyAttribute makes the serializer gather every unmatched attribute into this array
        ''' when reading, and write them back out when the header is sent again, so they survive a
        ''' round trip. Nothing writes none.
        ''' </summary>
        <System.Xml.Serialization.XmlAnyAttributeAttribute()>  _
        Public Property AnyAttr() As System.Xml.XmlAttribute()
            Get
                Return Me.anyAttrField
            End Get
            Set
                Me.anyAttrField = value
            End Set
        End Property
    End Class

    ''' <summary>
    ''' Client record. Integer and Date members are value types, and no Specified or ShouldSerialize
    ''' members are declared, so XmlSerializer always writes them: an unset Id goes out as 0 and an
    ''' unset CreationDate as Date.MinValue.
    ''' </summary>
    <System.Serializable(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.3761.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://tempuri.org/")>  _
    Public Class CLS_ClientInfo

        ''' <summary>
        ''' These backing fields are what System.Serializable runtime serialization copies, while
        ''' XmlSerializer goes through the public properties. Renaming a field affects only the
        ''' former.
        ''' </summary>
        Private idField As Integer

        Private codeField As String

        Private nameField As String

        Private addressField As String

        Private emailField As String

        Private passwordField As String

        Private commentsField As String

        Private creationDateField As Date

        Private parentIdField As Integer

        Private clientTypeField As eClientType

        Private phoneNumberField As String

        Public Property Id() As Integer
            Get
                Return Me.idField
            End Get
            Set
                Me.idField = value
            End Set
        End Property

        Public Property Code() As String
            Get
                Return Me.codeField
            End Get
            Set
                Me.codeField = value
            End Set
        End Property

        Public Property Name() As String
            Get
                Return Me.nameField
            End Get
            Set
                Me.nameField = value
            End Set
        End Property

        Public Property Address() As String
            Get
                Return Me.addressField
            End Get
            Set
                Me.addressField = value
            End Set
        End Property

        Public Property Email() As String
            Get
                Return Me.emailField
            End Get
            Set
                Me.emailField = value
            End Set
        End Property

        Public Property Password() As String
            Get
                Return Me.passwordField
            End Get
            Set
                Me.passwordField = value
            End Set
        End Property

        Public Property Comments() As String
            Get
                Return Me.commentsField
            End Get
            Set
                Me.commentsField = value
            End Set
        End Property

        Public Property CreationDate() As Date
            Get
                Return Me.creationDateField
            End Get
            Set
                Me.creationDateField = value
            End Set
        End Property

        ''' <summary>
        ''' ParentId is 0 when never set, and after serialization that cannot be told apart from an
        ''' explicit 0.
        ''' </summary>
        Public Property ParentId() As Integer
            Get
                Return Me.parentIdField
            End Get
            Set
                Me.parentIdField = value
            End Set
        End Property

        ''' <summary>
        ''' Left unset, this holds the underlying value 0 of eClientType.
        ''' </summary>
        Public Property ClientType() As eClientType
            Get
                Return Me.clientTypeField
            End Get
            Set
                Me.clientTypeField = value
            End Set
        End Property

        ''' <summary>
        ''' PhoneNumber and the other String members are stored as given. A Nothing value makes
        ''' XmlSerializer omit the element, while any assigned string is written out.
        ''' </summary>
        Public Property PhoneNumber() As String
            Get
                Return Me.phoneNumberField
            End Get
            Set
                Me.phoneNumberField = value
            End Set
        End Property
    End Class

    ''' <summary>
    ''' One folio control record: numeric license, product, amount and order values stored as
    ''' Single, with reference, origin, user and description strings alongside.
    ''' </summary>
    <System.Serializable(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.3761.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://tempuri.org/")>  _
    Public Class CLS_FoliosControlInfo

        Private idField As Integer

        Private idLicenciaField As Single

        Private idProductoField As Single

        Private cargoField As Single

        Private creditoField As Single

        Private referenciaField As String

        Private origenField As String

        Private usrMovimientoField As String

        Private orderIdField As Single

        Private descLicenciaField As String

        Private descProductoField As String

        ''' <summary>
        ''' Unlike the other classes, this property is spelled id. XML element names are case
        ''' sensitive, so it serializes as an id element rather than Id, and renaming it changes the
        ''' wire format.
        ''' </summary>
        Public Property id() As Integer
            Get
                Return Me.idField
            End Get
            Set
                Me.idField = value
            End Set
        End Property

        ''' <summary>
        ''' Single keeps about seven significant digits. Whole numbers up to 16,777,216 are exact,
        ''' but 16,777,217 is stored as 16,777,216, so large identifiers read back from this
        ''' property can differ from what was set.
        ''' </summary>
        Public Property IdLicencia() As Single
            Get
                Return Me.idLicenciaField
            End Get
            Set
                Me.idLicenciaField = value
            End Set
        End Property

        Public Property IdProducto() As Single
            Get
                Return Me.idProductoField
            End Get
            Set
                Me.idProductoField = value
            End Set
        End Property

        ''' <summary>
        ''' Amounts in Single are binary fractions, so a value set as 0.1 is held as the nearest
        ''' float, about 0.100000001, and sums of many such amounts drift in their last digits.
        ''' </summary>
        Public Property Cargo() As Single
            Get
                Return Me.cargoField
            End Get
            Set
                Me.cargoField = value
            End Set
        End Property

        Public Property Credito() As Single
            Get
                Return Me.creditoField
            End Get
            Set
                Me.creditoField = value
            End Set
        End Property

        ''' <summary>
        ''' Referencia, Origen and UsrMovimiento are free text with no length or format limit
        ''' applied here.
        ''' </summary>
        Public Property Referencia() As String
            Get
                Return Me.referenciaField
            End Get
            Set
                Me.referenciaField = value
            End Set
        End Property

        Public Property Origen() As String
            Get
                Return Me.origenField
            End Get
            Set
                Me.origenField = value
            End Set
        End Property

        Public Property UsrMovimiento() As String
            Get
                Return Me.usrMovimientoField
            End Get
            Set
                Me.usrMovimientoField = value
            End Set
        End Property

        ''' <summary>
        ''' OrderId follows the same Single range rule as IdLicencia, so it is exact only up to
        ''' 16,777,216.
        ''' </summary>
        Public Property OrderId() As Single
            Get
                Return Me.orderIdField
            End Get
            Set
                Me.orderIdField = value
            End Set
        End Property

        Public Property DescLicencia() As String
            Get
                Return Me.descLicenciaField
            End Get
            Set
                Me.descLicenciaField = value
            End Set
        End Property

        Public Property DescProducto() As String
            Get
                Return Me.descProductoField
            End Get
            Set
                Me.descProductoField = value
            End Set
        End Property
    End Class

    ''' <summary>
    ''' License record holding keys, limits, dates, flags, a ClientId and a client type. All members
    ''' are independent: nothing here ties ExpirationDate to CreationDate, or Status to the dates,
    ''' so any such rule must be applied by whoever fills the object.
    ''' </summary>
    <System.Serializable(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.3761.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://tempuri.org/")>  _
    Public Class CLS_LicenseInfo

        Private idField As Integer

        Private serialKeyField As String

        Private clientIdField As Integer

        Private creationDateField As Date

        Private expirationDateField As Date

        ''' <summary>
        ''' MaximumProjects and MaximumUsers default to 0 when not set, and negative values are
        ''' accepted unchanged.
        ''' </summary>
        Private maximumProjectsField As Integer

        Private maximumUsersField As Integer

        Private statusField As eStatus

        Private verificationDateField As Date

        Private licenseTypeField As eType

        Private licenseKeyField As String

        Private hasNeverBeenUsedField As Boolean

        Private securityCodeField As String

        Private emailField As String

        Private secretQuestionField As String

        Private secretAnswerField As String

        Private isLibraryField As Boolean

        Private libraryNameField As String

        Private commentField As String

        Private isMasterField As Boolean

        Private clientTypeField As eClientType

        Public Property Id() As Integer
            Get
                Return Me.idField
            End Get
            Set
                Me.idField = value
            End Set
        End Property

        Public Property SerialKey() As String
            Get
                Return Me.serialKeyField
            End Get
            Set
                Me.serialKeyField = value
            End Set
        End Property

        Public Property ClientId() As Integer
            Get
                Return Me.clientIdField
            End Get
            Set
                Me.clientIdField = value
            End Set
        End Property

        Public Property CreationDate() As Date
            Get
                Return Me.creationDateField
            End Get
            Set
                Me.creationDateField = value
            End Set
        End Property

        ''' <summary>
        ''' Like the other Date members, ExpirationDate is written by XmlSerializer as an
        ''' xs:dateTime, and an unset value goes out as Date.MinValue rather than being left out.
        ''' </summary>
        Public Property ExpirationDate() As Date
            Get
                Return Me.expirationDateField
            End Get
            Set
                Me.expirationDateField = value
            End Set
        End Property

        Public Property MaximumProjects() As Integer
            Get
                Return Me.maximumProjectsField
            End Get
            Set
                Me.maximumProjectsField = value
            End Set
        End Property

        Public Property MaximumUsers() As Integer
            Get
                Return Me.maximumUsersField
            End Get
            Set
                Me.maximumUsersField = value
            End Set
        End Property

        ''' <summary>
        ''' Status and LicenseType, like ClientType, hold their enum's underlying value 0 until set.
        ''' </summary>
        Public Property Status() As eStatus
            Get
                Return Me.statusField
            End Get
            Set
                Me.statusField = value
            End Set
        End Property

        Public Property VerificationDate() As Date
            Get
                Return Me.verificationDateField
            End Get
            Set
                Me.verificationDateField = value
            End Set
        End Property

        Public Property LicenseType() As eType
            Get
                Return Me.licenseTypeField
            End Get
            Set
                Me.licenseTypeField = value
            End Set
        End Property

        Public Property LicenseKey() As String
            Get
                Return Me.licenseKeyField
            End Get
            Set
                Me.licenseKeyField = value
            End Set
        End Property

        ''' <summary>
        ''' Boolean flags such as this one start False, so an object built without setting it
        ''' reports False here.
        ''' </summary>
        Public Property HasNeverBeenUsed() As Boolean
            Get
                Return Me.hasNeverBeenUsedField
            End Get
            Set
                Me.hasNeverBeenUsedField = value
            End Set
        End Property

        Public Property SecurityCode() As String
            Get
                Return Me.securityCodeField
            End Get
            Set
                Me.securityCodeField = value
            End Set
        End Property

        Public Property Email() As String
            Get
                Return Me.emailField
            End Get
            Set
                Me.emailField = value
            End Set
        End Property

        Public Property SecretQuestion() As String
            Get
                Return Me.secretQuestionField
            End Get
            Set
                Me.secretQuestionField = value
            End Set
        End Property

        Public Property SecretAnswer() As String
            Get
                Return Me.secretAnswerField
            End Get
            Set
                Me.secretAnswerField = value
            End Set
        End Property

        ''' <summary>
        ''' IsLibrary and LibraryName are stored separately; setting one does not change the other.
        ''' </summary>
        Public Property IsLibrary() As Boolean
            Get
                Return Me.isLibraryField
            End Get
            Set
                Me.isLibraryField = value
            End Set
        End Property

        Public Property LibraryName() As String
            Get
                Return Me.libraryNameField
            End Get
            Set
                Me.libraryNameField = value
            End Set
        End Property

        Public Property Comment() As String
            Get
                Return Me.commentField
            End Get
            Set
                Me.commentField = value
            End Set
        End Property

        Public Property IsMaster() As Boolean
            Get
                Return Me.isMasterField
            End Get
            Set
                Me.isMasterField = value
            End Set
        End Property

        ''' <summary>
        ''' Uses the same eClientType as CLS_ClientInfo.ClientType, so both records carry the client
        ''' type in one enum.
        ''' </summary>
        Public Property ClientType() As eClientType
            Get
                Return Me.clientTypeField
            End Get
            Set
                Me.clientTypeField = value
            End Set
        End Property
    End Class

    ''' <summary>
    ''' Project record: identifiers, three parallel groups of server, database, user and password
    ''' strings, and library, version and license references. Every member is a plain field copy
    ''' with no checks.
    ''' </summary>
    <System.Serializable(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.3761.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://tempuri.org/")>  _
    Public Class CLS_ProjectInfo

        Private idField As Integer

        Private clientIdField As Integer

        Private passwordServerField As String

        Private estuderServerField As String

        Private ebookServerField As String

        Private passwordDatabaseField As String

        Private estuderDatabsaseField As String

        Private ebookDatabaseField As String

        Private passwordUserField As String

        Private estuderUserField As String

        Private ebookUserField As String

        Private passwordPasswordField As String

        Private estuderPasswordField As String

        Private ebookPasswordField As String

        Private configurationNameField As String

        Private creationDateField As Date

        Private licenseIdField As Integer

        Private commentField As String

        Private projectCodeField As String

        Private libraryCategoryField As Integer

        Private libraryPriceField As Decimal

        Private libraryNameField As String

        Private productVersionField As String

        Private licenseObjectIdField As String

        Private serialKeyField As String

        Public Property Id() As Integer
            Get
                Return Me.idField
            End Get
            Set
                Me.idField = value
            End Set
        End Property

        Public Property ClientId() As Integer
            Get
                Return Me.clientIdField
            End Get
            Set
                Me.clientIdField = value
            End Set
        End Property

        ''' <summary>
        ''' PasswordServer, EstuderServer and EbookServer begin three parallel sets. Each prefix has
        ''' matching Server, Database, User and Password properties, twelve in all, and they are
        ''' read and written independently.
        ''' </summary>
        Public Property PasswordServer() As String
            Get
                Return Me.passwordServerField
            End Get
            Set
                Me.passwordServerField = value
            End Set
        End Property

        Public Property EstuderServer() As String
            Get
                Return Me.estuderServerField
            End Get
            Set
                Me.estuderServerField = value
            End Set
        End Property

        Public Property EbookServer() As String
            Get
                Return Me.ebookServerField
            End Get
            Set
                Me.ebookServerField = value
            End Set
        End Property

        Public Property PasswordDatabase() As String
            Get
                Return Me.passwordDatabaseField
            End Get
            Set
                Me.passwordDatabaseField = value
            End Set
        End Property

        ''' <summary>
        ''' The property keeps the spelling EstuderDatabsase and the element name follows it
        ''' exactly. Changing the spelling here changes the XML element, and values sent under the
        ''' old name would no longer bind.
        ''' </summary>
        Public Property EstuderDatabsase() As String
            Get
                Return Me.estuderDatabsaseField
            End Get
            Set
                Me.estuderDatabsaseField = value
            End Set
        End Property

        Public Property EbookDatabase() As String
            Get
                Return Me.ebookDatabaseField
            End Get
            Set
                Me.ebookDatabaseField = value
            End Set
        End Property

        Public Property PasswordUser() As String
            Get
                Return Me.passwordUserField
            End Get
            Set
                Me.passwordUserField = value
            End Set
        End Property

        Public Property EstuderUser() As String
            Get
                Return Me.estuderUserField
            End Get
            Set
                Me.estuderUserField = value
            End Set
        End Property

        Public Property EbookUser() As String
            Get
                Return Me.ebookUserField
            End Get
            Set
                Me.ebookUserField = value
            End Set
        End Property

        Public Property PasswordPassword() As String
            Get
                Return Me.passwordPasswordField
            End Get
            Set
                Me.passwordPasswordField = value
            End Set
        End Property

        Public Property EstuderPassword() As String
            Get
                Return Me.estuderPasswordField
            End Get
            Set
                Me.estuderPasswordField = value
            End Set
        End Property

        Public Property EbookPassword() As String
            Get
                Return Me.ebookPasswordField
            End Get
            Set
                Me.ebookPasswordField = value
            End Set
        End Property

        Public Property ConfigurationName() As String
            Get
                Return Me.configurationNameField
            End Get
            Set
                Me.configurationNameField = value
            End Set
        End Property

        Public Property CreationDate() As Date
            Get
                Return Me.creationDateField
            End Get
            Set
                Me.creationDateField = value
            End Set
        End Property

        ''' <summary>
        ''' LicenseId is an Integer while LicenseObjectId is a String. The two are separate members,
        ''' and nothing keeps them in step.
        ''' </summary>
        Public Property LicenseId() As Integer
            Get
                Return Me.licenseIdField
            End Get
            Set
                Me.licenseIdField = value
            End Set
        End Property

        Public Property Comment() As String
            Get
                Return Me.commentField
            End Get
            Set
                Me.commentField = value
            End Set
        End Property

        Public Property ProjectCode() As String
            Get
                Return Me.projectCodeField
            End Get
            Set
                Me.projectCodeField = value
            End Set
        End Property

        Public Property LibraryCategory() As Integer
            Get
                Return Me.libraryCategoryField
            End Get
            Set
                Me.libraryCategoryField = value
            End Set
        End Property

        ''' <summary>
        ''' Decimal stores base-ten values exactly, so a price set as 19.99 reads back as 19.99,
        ''' unlike the Single amounts in CLS_FoliosControlInfo.
        ''' </summary>
        Public Property LibraryPrice() As Decimal
            Get
                Return Me.libraryPriceField
            End Get
            Set
                Me.libraryPriceField = value
            End Set
        End Property

        Public Property LibraryName() As String
            Get
                Return Me.libraryNameField
            End Get
            Set
                Me.libraryNameField = value
            End Set
        End Property

        ''' <summary>
        ''' ProductVersion is free text rather than a Version object, so no parsing, normalising or
        ''' ordering is applied to it.
        ''' </summary>
        Public Property ProductVersion() As String
            Get
                Return Me.productVersionField
            End Get
            Set
                Me.productVersionField = value
            End Set
        End Property

        Public Property LicenseObjectId() As String
            Get
                Return Me.licenseObjectIdField
            End Get
            Set
                Me.licenseObjectIdField = value
            End Set
        End Property

        ''' <summary>
        ''' SerialKey has the same name and String type as CLS_LicenseInfo.SerialKey, but this class
        ''' holds no link to a CLS_LicenseInfo instance, so copying between them is up to the
        ''' caller.
        ''' </summary>
        Public Property SerialKey() As String
            Get
                Return Me.serialKeyField
            End Get
            Set
                Me.serialKeyField = value
            End Set
        End Property
    End Class

End Namespace
