' Defines the record types exchanged with an XML web service: licence, satellite product, project,
' group membership, SQL connection and super-user records, plus event arguments carrying an
' integer result for a product deletion. All six record classes are plain private backing fields
' behind public read/write properties, with no validation or computed values. XmlSerializer uses
' those public properties to map message elements to and from objects. CLS_SuperUserInfo nests
' CLS_RelGroupUserInfo records in its MemberOf array, so a user's group memberships travel inside
' the same user element. DeleteProductCompletedEventArgs holds a raw result array with any error
' or cancellation, and its Result property checks those before unboxing the first element.
Option Strict Off
Option Explicit On

Imports System
Imports System.ComponentModel
Imports System.Diagnostics
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.Xml.Serialization

Namespace DbMinetraWS
    
    ''' <summary>
    ''' Serializable allows runtime serialization of instances, and XmlType fixes the XML namespace
    ''' that XmlSerializer writes and expects for this type. If that namespace no longer matches the
    ''' service's messages, elements fail to match and the properties are left at their defaults
    ''' after deserialization. DebuggerStepThrough makes the debugger step over these accessors.
    ''' </summary>
    <System.SerializableAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.3761.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://tempuri.org/")>  _
    Public Class CLS_LicenseInfo
        Inherits Object
        
        ''' <summary>
        ''' Integer defaults to 0, so a new instance reports Id 0 until it is set or filled by
        ''' deserialization, and nothing here tells "unset" from a real 0.
        ''' </summary>
        Private idField As Integer
        
        ''' <summary>
        ''' String fields start as Nothing, and XmlSerializer leaves out the element for a Nothing
        ''' string instead of writing an empty one, so a receiver sees the member as absent.
        ''' </summary>
        Private serialKeyField As String
        
        Private clientIdField As Integer
        
        ''' <summary>
        ''' Date is a value type, so this field is always written even if never assigned, in which
        ''' case it holds Date.MinValue rather than an empty element.
        ''' </summary>
        Private creationDateField As Date
        
        ''' <summary>
        ''' Nothing in the class orders ExpirationDate against CreationDate or VerificationDate; the
        ''' three are set and serialized independently.
        ''' </summary>
        Private expirationDateField As Date
        
        Private maximumProjectsField As Integer
        
        Private maximumUsersField As Integer
        
        ''' <summary>
        ''' XmlSerializer writes enum members by name. A Status value that is not a named member of
        ''' eStatus causes an InvalidOperationException when the object is serialized, and an
        ''' unknown name in incoming XML fails deserialization the same way.
        ''' </summary>
        Private statusField As eStatus
        
        Private verificationDateField As Date
        
        ''' <summary>
        ''' Follows the same enum-by-name rule as statusField, using eType.
        ''' </summary>
        Private licenseTypeField As eType
        
        ''' <summary>
        ''' LicenseKey is kept separate from SerialKey; the class never derives one from the other.
        ''' </summary>
        Private licenseKeyField As String
        
        ''' <summary>
        ''' Booleans default to False and are written as the text true or false.
        ''' </summary>
        Private initialField As Boolean
        
        Private securityCodeField As String
        
        Private emailField As String
        
        Private secretQuestionField As String
        
        Private secretAnswerField As String
        
        Private isLibraryField As Boolean
        
        Private libraryNameField As String
        
        ''' <summary>
        ''' Comment is free text with no length or format limit in this class.
        ''' </summary>
        Private commentField As String
        
        Private isMasterField As Boolean
        
        ''' <summary>
        ''' Consecutivo is independent of Id; nothing here keeps the two consistent or unique.
        ''' </summary>
        Private consecutivoField As Integer
        
        '''<remarks/>
        Public Property Id() As Integer
            Get
                ' Accessors return and store the field directly, so reads and writes have no side
                ' effects and can be done in any order.
                Return Me.idField
            End Get
            Set
                Me.idField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property SerialKey() As String
            Get
                Return Me.serialKeyField
            End Get
            Set
                Me.serialKeyField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property ClientId() As Integer
            Get
                Return Me.clientIdField
            End Get
            Set
                Me.clientIdField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property CreationDate() As Date
            Get
                Return Me.creationDateField
            End Get
            Set
                Me.creationDateField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property ExpirationDate() As Date
            Get
                Return Me.expirationDateField
            End Get
            Set
                Me.expirationDateField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property MaximumProjects() As Integer
            Get
                Return Me.maximumProjectsField
            End Get
            Set
                Me.maximumProjectsField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property MaximumUsers() As Integer
            Get
                Return Me.maximumUsersField
            End Get
            Set
                Me.maximumUsersField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property Status() As eStatus
            Get
                ' The getter passes the enum value through unchanged, so any range check on Status
                ' is up to the caller.
                Return Me.statusField
            End Get
            Set
                Me.statusField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property VerificationDate() As Date
            Get
                Return Me.verificationDateField
            End Get
            Set
                Me.verificationDateField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property LicenseType() As eType
            Get
                Return Me.licenseTypeField
            End Get
            Set
                Me.licenseTypeField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property LicenseKey() As String
            Get
                ' For string properties the getter hands back the stored reference. Strings are
                ' immutable, so callers cannot change this object through it.
                Return Me.licenseKeyField
            End Get
            Set
                Me.licenseKeyField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property Initial() As Boolean
            Get
                Return Me.initialField
            End Get
            Set
                Me.initialField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property SecurityCode() As String
            Get
                Return Me.securityCodeField
            End Get
            Set
                Me.securityCodeField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property Email() As String
            Get
                Return Me.emailField
            End Get
            Set
                Me.emailField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property SecretQuestion() As String
            Get
                Return Me.secretQuestionField
            End Get
            Set
                Me.secretQuestionField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property SecretAnswer() As String
            Get
                Return Me.secretAnswerField
            End Get
            Set
                Me.secretAnswerField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property IsLibrary() As Boolean
            Get
                ' IsLibrary and LibraryName are not linked. LibraryName can be set while IsLibrary
                ' is False, and the reverse also holds.
                Return Me.isLibraryField
            End Get
            Set
                Me.isLibraryField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property LibraryName() As String
            Get
                Return Me.libraryNameField
            End Get
            Set
                Me.libraryNameField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property Comment() As String
            Get
                Return Me.commentField
            End Get
            Set
                Me.commentField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property IsMaster() As Boolean
            Get
                ' IsMaster defaults to False and has no tie to the other Boolean flags in the
                ' class.
                Return Me.isMasterField
            End Get
            Set
                Me.isMasterField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property Consecutivo() As Integer
            Get
                Return Me.consecutivoField
            End Get
            Set
                ' The setter accepts any Integer, including 0 and negative values.
                Me.consecutivoField = value
            End Set
        End Property
    End Class
    
    '''<remarks/>
    <System.SerializableAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.3761.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://tempuri.org/")>  _
    Public Class CLS_ProductoSatelliteInfo
        Inherits Object
        
        ''' <summary>
        ''' Id here is an Integer product key, scoped to this class's records only.
        ''' </summary>
        Private idField As Integer
        
        Private nameField As String
        
        ''' <summary>
        ''' Version is stored as a string, so "10.0" and "9.0" compare as text and not as numbers
        ''' unless the caller converts them.
        ''' </summary>
        Private versionField As String
        
        Private descriptionField As String
        
        ''' <summary>
        ''' The backing field name comes from the URL property with its first letter lowered. The
        ''' XML element name follows the property name URL, not the field.
        ''' </summary>
        Private uRLField As String
        
        Private exeFileField As String
        
        Private iconField As String
        
        ''' <summary>
        ''' ExpirationDate and InstallationDate default to Date.MinValue when the message leaves
        ''' them out. That value is the same as an explicitly sent minimum date.
        ''' </summary>
        Private expirationDateField As Date
        
        ''' <summary>
        ''' License is a plain string with no structural link to CLS_LicenseInfo.
        ''' </summary>
        Private licenseField As String
        
        Private installationDateField As Date
        
        '''<remarks/>
        Public Property Id() As Integer
            Get
                Return Me.idField
            End Get
            Set
                Me.idField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property Name() As String
            Get
                Return Me.nameField
            End Get
            Set
                Me.nameField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property Version() As String
            Get
                Return Me.versionField
            End Get
            Set
                Me.versionField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property Description() As String
            Get
                Return Me.descriptionField
            End Get
            Set
                Me.descriptionField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property URL() As String
            Get
                ' The setter stores any text; nothing checks that it is a well-formed address.
                Return Me.uRLField
            End Get
            Set
                Me.uRLField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property ExeFile() As String
            Get
                ' ExeFile and Icon are stored as given, and nothing here resolves them against a
                ' folder.
                Return Me.exeFileField
            End Get
            Set
                Me.exeFileField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property Icon() As String
            Get
                Return Me.iconField
            End Get
            Set
                Me.iconField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property ExpirationDate() As Date
            Get
                Return Me.expirationDateField
            End Get
            Set
                Me.expirationDateField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property License() As String
            Get
                Return Me.licenseField
            End Get
            Set
                Me.licenseField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property InstallationDate() As Date
            Get
                Return Me.installationDateField
            End Get
            Set
                Me.installationDateField = value
            End Set
        End Property
    End Class
    
    '''<remarks/>
    <System.SerializableAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.3761.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://tempuri.org/")>  _
    Public Class CLS_ProjectInfo
        Inherits Object
        
        ''' <summary>
        ''' Holds three parallel groups of server, user, password and database strings for Ebook,
        ''' Estuder and Password connections. Each group has the same four-part shape as
        ''' CLS_SQLConnectionInfo, but the fields are flattened, and nothing in this file converts
        ''' between the two forms.
        ''' </summary>
        Private idField As Integer
        
        Private creationDateField As Date
        
        Private projectNameField As String
        
        ''' <summary>
        ''' ProjectKey is a separate string from Id, and the class does not enforce uniqueness for
        ''' either.
        ''' </summary>
        Private projectKeyField As String
        
        Private ebookServerField As String
        
        Private ebookUserField As String
        
        Private ebookPasswordField As String
        
        Private ebookDataBaseField As String
        
        Private estuderServerField As String
        
        Private estuderUserField As String
        
        Private estuderPasswordField As String
        
        Private estuderDataBaseField As String
        
        Private passwordServerField As String
        
        Private passwordUserField As String
        
        Private passwordPasswordField As String
        
        Private passwordDataBaseField As String
        
        ''' <summary>
        ''' LicenseObjectId is a String while CLS_LicenseInfo.Id is an Integer, so matching a
        ''' project to a licence needs an explicit conversion, which fails on non-numeric text.
        ''' </summary>
        Private licenseObjectIdField As String
        
        Private licenseSerialField As String
        
        ''' <summary>
        ''' The underscore stays in the property name Exe_Version, and therefore in the XML element
        ''' name as well.
        ''' </summary>
        Private exe_VersionField As String
        
        ''' <summary>
        ''' Consecutivo here is also an Integer with no constraint beyond its type.
        ''' </summary>
        Private consecutivoField As Integer
        
        '''<remarks/>
        Public Property Id() As Integer
            Get
                Return Me.idField
            End Get
            Set
                Me.idField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property CreationDate() As Date
            Get
                Return Me.creationDateField
            End Get
            Set
                Me.creationDateField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property ProjectName() As String
            Get
                Return Me.projectNameField
            End Get
            Set
                Me.projectNameField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property ProjectKey() As String
            Get
                Return Me.projectKeyField
            End Get
            Set
                Me.projectKeyField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property EbookServer() As String
            Get
                Return Me.ebookServerField
            End Get
            Set
                Me.ebookServerField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property EbookUser() As String
            Get
                Return Me.ebookUserField
            End Get
            Set
                Me.ebookUserField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property EbookPassword() As String
            Get
                Return Me.ebookPasswordField
            End Get
            Set
                Me.ebookPasswordField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property EbookDataBase() As String
            Get
                Return Me.ebookDataBaseField
            End Get
            Set
                Me.ebookDataBaseField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property EstuderServer() As String
            Get
                Return Me.estuderServerField
            End Get
            Set
                Me.estuderServerField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property EstuderUser() As String
            Get
                Return Me.estuderUserField
            End Get
            Set
                Me.estuderUserField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property EstuderPassword() As String
            Get
                Return Me.estuderPasswordField
            End Get
            Set
                Me.estuderPasswordField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property EstuderDataBase() As String
            Get
                Return Me.estuderDataBaseField
            End Get
            Set
                Me.estuderDataBaseField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property PasswordServer() As String
            Get
                Return Me.passwordServerField
            End Get
            Set
                ' Each connection group's four members are set one by one; a group can be partly
                ' filled, with the missing strings left as Nothing and omitted from the XML.
                Me.passwordServerField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property PasswordUser() As String
            Get
                Return Me.passwordUserField
            End Get
            Set
                Me.passwordUserField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property PasswordPassword() As String
            Get
                Return Me.passwordPasswordField
            End Get
            Set
                Me.passwordPasswordField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property PasswordDataBase() As String
            Get
                Return Me.passwordDataBaseField
            End Get
            Set
                Me.passwordDataBaseField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property LicenseObjectId() As String
            Get
                Return Me.licenseObjectIdField
            End Get
            Set
                Me.licenseObjectIdField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property LicenseSerial() As String
            Get
                Return Me.licenseSerialField
            End Get
            Set
                Me.licenseSerialField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property Exe_Version() As String
            Get
                Return Me.exe_VersionField
            End Get
            Set
                Me.exe_VersionField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property Consecutivo() As Integer
            Get
                Return Me.consecutivoField
            End Get
            Set
                Me.consecutivoField = value
            End Set
        End Property
    End Class
    
    '''<remarks/>
    <System.SerializableAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.3761.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://tempuri.org/")>  _
    Public Class CLS_RelGroupUserInfo
        Inherits Object
        
        ''' <summary>
        ''' Id is a Long, which is wider than the Integer ids elsewhere. Copying it into an Integer
        ''' compiles under Option Strict Off, but at run time a value such as 2147483648 throws
        ''' OverflowException.
        ''' </summary>
        Private idField As Long
        
        ''' <summary>
        ''' GroupId and UserId are Integers. Nothing in this class checks them against existing
        ''' groups or users.
        ''' </summary>
        Private groupIdField As Integer
        
        Private userIdField As Integer
        
        ''' <summary>
        ''' Estados is serialized by member name, under the same rules as the other enums, so an
        ''' undefined value fails serialization.
        ''' </summary>
        Private estadoField As Estados
        
        Private createDateField As Date
        
        ''' <summary>
        ''' CreateUser is an Integer user key and is not checked against UserId.
        ''' </summary>
        Private createUserField As Integer
        
        '''<remarks/>
        Public Property Id() As Long
            Get
                Return Me.idField
            End Get
            Set
                Me.idField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property GroupId() As Integer
            Get
                Return Me.groupIdField
            End Get
            Set
                Me.groupIdField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property UserId() As Integer
            Get
                Return Me.userIdField
            End Get
            Set
                Me.userIdField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property Estado() As Estados
            Get
                Return Me.estadoField
            End Get
            Set
                Me.estadoField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property CreateDate() As Date
            Get
                Return Me.createDateField
            End Get
            Set
                Me.createDateField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property CreateUser() As Integer
            Get
                Return Me.createUserField
            End Get
            Set
                Me.createUserField = value
            End Set
        End Property
    End Class
    
    '''<remarks/>
    <System.SerializableAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.3761.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://tempuri.org/")>  _
    Public Class CLS_SQLConnectionInfo
        Inherits Object
        
        ''' <summary>
        ''' A Nothing member is omitted from the XML, so a receiver can get a connection record with
        ''' any of the four parts missing.
        ''' </summary>
        Private serverField As String
        
        Private userNameField As String
        
        ''' <summary>
        ''' Password travels as ordinary element text in the serialized message.
        ''' </summary>
        Private passwordField As String
        
        Private databaseField As String
        
        '''<remarks/>
        Public Property Server() As String
            Get
                Return Me.serverField
            End Get
            Set
                Me.serverField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property UserName() As String
            Get
                Return Me.userNameField
            End Get
            Set
                Me.userNameField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property Password() As String
            Get
                Return Me.passwordField
            End Get
            Set
                Me.passwordField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property Database() As String
            Get
                Return Me.databaseField
            End Get
            Set
                Me.databaseField = value
            End Set
        End Property
    End Class
    
    '''<remarks/>
    <System.SerializableAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.3761.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://tempuri.org/")>  _
    Public Class CLS_SuperUserInfo
        Inherits Object
        
        ''' <summary>
        ''' Id is the user key. Entries in MemberOf carry their own UserId, and nothing here keeps
        ''' those equal to this Id.
        ''' </summary>
        Private idField As Integer
        
        Private initialsField As String
        
        Private nameField As String
        
        Private loginField As String
        
        Private passwordField As String
        
        Private positionIdField As Integer
        
        ''' <summary>
        ''' Level is an unbounded Integer, with no range enforced by the class.
        ''' </summary>
        Private levelField As Integer
        
        ''' <summary>
        ''' Short limits InitialDay to -32768 through 32767. Assigning a larger Integer compiles
        ''' under Option Strict Off but throws OverflowException at run time, for example 40000.
        ''' Nothing narrows the range further.
        ''' </summary>
        Private initialDayField As Short
        
        ''' <summary>
        ''' FinalDay has the same Short range as InitialDay, and nothing requires it to be at least
        ''' InitialDay.
        ''' </summary>
        Private finalDayField As Short
        
        ''' <summary>
        ''' InitialHour and FinalHour are full Date values. The type itself keeps the date part, and
        ''' the order between the two is not checked.
        ''' </summary>
        Private initialHourField As Date
        
        Private finalHourField As Date
        
        ''' <summary>
        ''' Days is an unparsed string; its format is not defined or checked in this class.
        ''' </summary>
        Private daysField As String
        
        Private emailField As String
        
        Private codeField As String
        
        ''' <summary>
        ''' ChiefId is a plain Integer reference to another user and may equal this user's Id; no
        ''' cycle check exists here.
        ''' </summary>
        Private chiefIdField As Integer
        
        Private useMailField As Boolean
        
        ''' <summary>
        ''' The array defaults to Nothing, and XmlSerializer then omits the element. An empty array
        ''' is written as an empty wrapper element, so the two cases arrive differently.
        ''' </summary>
        Private memberOfField() As CLS_RelGroupUserInfo
        
        Private telefonoField As String
        
        '''<remarks/>
        Public Property Id() As Integer
            Get
                Return Me.idField
            End Get
            Set
                Me.idField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property Initials() As String
            Get
                Return Me.initialsField
            End Get
            Set
                Me.initialsField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property Name() As String
            Get
                Return Me.nameField
            End Get
            Set
                Me.nameField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property Login() As String
            Get
                Return Me.loginField
            End Get
            Set
                Me.loginField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property Password() As String
            Get
                Return Me.passwordField
            End Get
            Set
                Me.passwordField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property PositionId() As Integer
            Get
                Return Me.positionIdField
            End Get
            Set
                Me.positionIdField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property Level() As Integer
            Get
                Return Me.levelField
            End Get
            Set
                Me.levelField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property InitialDay() As Short
            Get
                Return Me.initialDayField
            End Get
            Set
                Me.initialDayField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property FinalDay() As Short
            Get
                Return Me.finalDayField
            End Get
            Set
                Me.finalDayField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property InitialHour() As Date
            Get
                Return Me.initialHourField
            End Get
            Set
                Me.initialHourField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property FinalHour() As Date
            Get
                Return Me.finalHourField
            End Get
            Set
                Me.finalHourField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property Days() As String
            Get
                Return Me.daysField
            End Get
            Set
                Me.daysField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property Email() As String
            Get
                Return Me.emailField
            End Get
            Set
                Me.emailField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property Code() As String
            Get
                Return Me.codeField
            End Get
            Set
                Me.codeField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property ChiefId() As Integer
            Get
                Return Me.chiefIdField
            End Get
            Set
                Me.chiefIdField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property UseMail() As Boolean
            Get
                Return Me.useMailField
            End Get
            Set
                Me.useMailField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property MemberOf() As CLS_RelGroupUserInfo()
            Get
                ' Returns the stored array itself, so a caller that changes its elements changes
                ' this object's membership list too.
                Return Me.memberOfField
            End Get
            Set
                ' Stores the caller's array reference without copying, so later changes by the
                ' caller are seen here.
                Me.memberOfField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property Telefono() As String
            Get
                Return Me.telefonoField
            End Get
            Set
                Me.telefonoField = value
            End Set
        End Property
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.3761.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute()>  _
    Public Class DeleteProductCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        ''' <summary>
        ''' Hidden from debugger variable windows, so the value has to be read through Result.
        ''' </summary>
        <System.Diagnostics.DebuggerBrowsableAttribute(System.Diagnostics.DebuggerBrowsableState.Never)>  _
        Private results() As Object
        
        ''' <summary>
        ''' Friend limits construction to code in this assembly. The results array is kept as
        ''' passed, without copying or a length check.
        ''' </summary>
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            ' The base class records exception, cancelled and userState, which then appear as
            ' Error, Cancelled and UserState.
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        '''<remarks/>
        Public ReadOnly Property Result() As Integer
            Get
                ' If Error is set, this throws a TargetInvocationException whose inner exception
                ' is Error. If the operation was cancelled, it throws InvalidOperationException. A
                ' failed call therefore throws here instead of returning a number.
                Me.RaiseExceptionIfNecessary
                ' Needs at least one element in results, or the index throws. With Option Strict
                ' Off, CType converts the boxed value at run time: results {5} gives 5, a Nothing
                ' element gives 0, and non-numeric text raises InvalidCastException.
                Return CType(Me.results(0),Integer)
            End Get
        End Property
    End Class
End Namespace
