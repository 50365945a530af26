' Holds the message types for a SOAP license web service: two completion-argument classes that
' hand a Boolean result from an asynchronous call to its event handler, a SOAP header carrying a
' user name and password, and property classes that XmlSerializer maps to and from XML elements.
' When a call finishes, code in the same assembly builds an event-args object from the call's
' results array, exception and cancel flag. The handler then reads Result, which rethrows any
' failure before converting the first array slot. The data classes share no state and need no call
' order: each private field backs exactly one public read/write property. The serializer reads and
' writes those properties by name, in declaration order, within the XML namespace set by each
' class's XmlType attribute.
Option Strict On
Option Explicit On

Imports System
Imports System.ComponentModel
Imports System.Diagnostics
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.Xml.Serialization

Namespace LicenseService
    
    ''' <summary>
    ''' Event data for the TieneFoliosActivos asynchronous call. Its one Boolean answer sits in the
    ''' results array and is exposed only through Result. If a handler confirms Error is Nothing and
    ''' Cancelled is False before reading Result, the rethrow in the getter has nothing to raise.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.7.3062.0")>  _
    Public Class TieneFoliosActivosCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        ''' <summary>
        ''' Raw return values of the finished call, kept exactly as passed in. Result reads index 0
        ''' only, so once the error check has passed, a Nothing array makes Result throw
        ''' NullReferenceException and an empty array makes it throw IndexOutOfRangeException.
        ''' </summary>
        Private results() As Object
        
        ''' <summary>
        ''' Friend, so only code in this assembly can build the event data. The exception, cancelled
        ''' and userState arguments go to AsyncCompletedEventArgs, which exposes them to the handler
        ''' as Error, Cancelled and UserState.
        ''' </summary>
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            ' A VB constructor must call the base constructor before anything else. The base
            ' stores the failure and cancel state that RaiseExceptionIfNecessary checks later.
            MyBase.New(exception, cancelled, userState)
            ' Arrays are reference types, so this keeps the caller's array rather than a copy. If
            ' that array is changed after construction, Result returns the changed element.
            Me.results = results
        End Sub
        
        '''<remarks/>
        Public ReadOnly Property Result() As Boolean
            Get
                ' Throws TargetInvocationException wrapping Error when the call failed, or
                ' InvalidOperationException when it was cancelled. So a failed or cancelled call
                ' never yields a quiet False here.
                Me.RaiseExceptionIfNecessary
                ' CType from Object uses VB's runtime conversion rather than a plain unbox. A
                ' boxed True gives True, Nothing gives False, and a string such as "true" is
                ' parsed; a value that cannot convert throws InvalidCastException.
                Return CType(Me.results(0),Boolean)
            End Get
        End Property
    End Class
    
    '''<remarks/>
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.7.3062.0")>  _
    Public Class UpdateVerificationDataCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        ''' <summary>
        ''' Same layout as the other event-args class. This holds the results array of the
        ''' UpdateVerificationData call, whose element 0 must hold something convertible to Boolean.
        ''' </summary>
        Private results() As Object
        
        ''' <summary>
        ''' Callable only from within this assembly. The last three arguments feed the base class in
        ''' the order its constructor takes them.
        ''' </summary>
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            ' Stored by reference, as in the sibling class. Result reads it lazily, so nothing is
            ' converted until a handler asks for the value.
            Me.results = results
        End Sub
        
        '''<remarks/>
        Public ReadOnly Property Result() As Boolean
            Get
                ' A handler that reads Result after a cancelled call gets
                ' InvalidOperationException rather than a value. Checking Cancelled first avoids
                ' that.
                Me.RaiseExceptionIfNecessary
                ' Example: a results array holding one boxed False returns False. If the call had
                ' failed, the line above would already have thrown, and this line would not run.
                Return CType(Me.results(0),Boolean)
            End Get
        End Property
    End Class
End Namespace

Namespace LicenseService2012
    
    ''' <summary>
    ''' SOAP header type. Deriving from SoapHeader lets a web service method or client proxy attach
    ''' it to a message. XmlRoot with IsNullable set to false means the serializer writes no nil
    ''' marker for this element.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.3761.0"), _
     System.SerializableAttribute(), _
     System.Diagnostics.DebuggerStepThroughAttribute(), _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://tempuri.org/"), _
     System.Xml.Serialization.XmlRootAttribute([Namespace]:="http://tempuri.org/", IsNullable:=false)> _
    Public Class AuthSoapHd
        Inherits System.Web.Services.Protocols.SoapHeader
        
        ''' <summary>
        ''' Written as the UserName child element of the header. If it is left Nothing, the
        ''' serializer omits the element entirely.
        ''' </summary>
        Private userNameField As String
        
        ''' <summary>
        ''' Serialized as the Password child element, in the same form as UserName. This class
        ''' applies no transformation to the value.
        ''' </summary>
        Private passwordField As String
        
        ''' <summary>
        ''' Catches any attributes on the header element that match no property, so they survive a
        ''' read and are written back out. It stays Nothing when there were none.
        ''' </summary>
        Private anyAttrField() As System.Xml.XmlAttribute
        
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
        <System.Xml.Serialization.XmlAnyAttributeAttribute()> _
        Public Property AnyAttr() As System.Xml.XmlAttribute()
            Get
                ' Returns the stored array itself, so a caller that edits its elements changes
                ' what the header serializes next.
                Return Me.anyAttrField
            End Get
            Set
                ' Setting this to Nothing drops every extra attribute from the next serialized
                ' header.
                Me.anyAttrField = value
            End Set
        End Property
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.3761.0"), _
     System.SerializableAttribute(), _
     System.Diagnostics.DebuggerStepThroughAttribute(), _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://tempuri.org/")> _
    Public Class CLS_ClientInfo
        
        ''' <summary>
        ''' Client record. The class declares no constructor, so it gets the implicit public
        ''' parameterless one that XmlSerializer needs. Each property is written as a child element
        ''' in declaration order, so reordering the properties changes the element sequence.
        ''' </summary>
        Private idField As Integer
        
        Private codeField As String
        
        Private nameField As String
        
        Private addressField As String
        
        Private emailField As String
        
        Private passwordField As String
        
        Private commentsField As String
        
        ''' <summary>
        ''' Date is a value type, so when the element is missing from incoming XML this stays
        ''' Date.MinValue rather than Nothing. The serializer writes it in xs:dateTime form.
        ''' </summary>
        Private creationDateField As Date
        
        ''' <summary>
        ''' Defaults to 0 when the element is absent, so callers cannot tell a missing ParentId from
        ''' an explicit 0.
        ''' </summary>
        Private parentIdField As Integer
        
        ''' <summary>
        ''' Enum values are written by member name. If incoming XML carries a name that eClientType
        ''' does not define, deserialization throws InvalidOperationException.
        ''' </summary>
        Private clientTypeField As eClientType
        
        Private phoneNumberField As String
        
        '''<remarks/>
        Public Property Id() As Integer
            Get
                ' Like every accessor in these data classes, the getter and setter copy the value
                ' with no validation. Negative ids, for example, are accepted and written as they
                ' are.
                Return Me.idField
            End Get
            Set
                Me.idField = value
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
        Public Property Name() As String
            Get
                Return Me.nameField
            End Get
            Set
                Me.nameField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property Address() As String
            Get
                Return Me.addressField
            End Get
            Set
                Me.addressField = value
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
        Public Property Password() As String
            Get
                Return Me.passwordField
            End Get
            Set
                Me.passwordField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property Comments() As String
            Get
                Return Me.commentsField
            End Get
            Set
                Me.commentsField = value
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
        Public Property ParentId() As Integer
            Get
                Return Me.parentIdField
            End Get
            Set
                Me.parentIdField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property ClientType() As eClientType
            Get
                Return Me.clientTypeField
            End Get
            Set
                Me.clientTypeField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property PhoneNumber() As String
            Get
                Return Me.phoneNumberField
            End Get
            Set
                Me.phoneNumberField = value
            End Set
        End Property
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.3761.0"), _
     System.SerializableAttribute(), _
     System.Diagnostics.DebuggerStepThroughAttribute(), _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://tempuri.org/")> _
    Public Class CLS_FoliosControlInfo
        
        ''' <summary>
        ''' Folio control record in which id is an Integer while the other numeric identifiers and
        ''' amounts are Single. Single keeps whole numbers exact only up to 16,777,216, so
        ''' 16,777,217 read from XML becomes 16,777,216. Fractional amounts keep only about seven
        ''' significant decimal digits.
        ''' </summary>
        Private idField As Integer
        
        ''' <summary>
        ''' IdLicencia is a Single, so the precision limit above applies. Comparing it with an
        ''' Integer id needs an explicit conversion such as CInt, because Option Strict forbids
        ''' implicit narrowing from Single to Integer.
        ''' </summary>
        Private idLicenciaField As Single
        
        Private idProductoField As Single
        
        ''' <summary>
        ''' Cargo and Credito share the Single precision limits. Adding many such values accumulates
        ''' rounding error, unlike the Decimal used for LibraryPrice in the project record.
        ''' </summary>
        Private cargoField As Single
        
        Private creditoField As Single
        
        Private referenciaField As String
        
        Private origenField As String
        
        Private usrMovimientoField As String
        
        ''' <summary>
        ''' OrderId is also a Single, so order numbers above 16,777,216 may not round-trip exactly.
        ''' </summary>
        Private orderIdField As Single
        
        Private descLicenciaField As String
        
        Private descProductoField As String
        
        '''<remarks/>
        Public Property id() As Integer
            Get
                Return Me.idField
            End Get
            Set
                Me.idField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property IdLicencia() As Single
            Get
                Return Me.idLicenciaField
            End Get
            Set
                Me.idLicenciaField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property IdProducto() As Single
            Get
                Return Me.idProductoField
            End Get
            Set
                Me.idProductoField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property Cargo() As Single
            Get
                Return Me.cargoField
            End Get
            Set
                Me.cargoField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property Credito() As Single
            Get
                Return Me.creditoField
            End Get
            Set
                Me.creditoField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property Referencia() As String
            Get
                Return Me.referenciaField
            End Get
            Set
                Me.referenciaField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property Origen() As String
            Get
                Return Me.origenField
            End Get
            Set
                Me.origenField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property UsrMovimiento() As String
            Get
                Return Me.usrMovimientoField
            End Get
            Set
                Me.usrMovimientoField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property OrderId() As Single
            Get
                Return Me.orderIdField
            End Get
            Set
                Me.orderIdField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property DescLicencia() As String
            Get
                Return Me.descLicenciaField
            End Get
            Set
                Me.descLicenciaField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property DescProducto() As String
            Get
                Return Me.descProductoField
            End Get
            Set
                Me.descProductoField = value
            End Set
        End Property
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.3761.0"), _
     System.SerializableAttribute(), _
     System.Diagnostics.DebuggerStepThroughAttribute(), _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://tempuri.org/")> _
    Public Class CLS_LicenseInfo
        
        ''' <summary>
        ''' License record with three Date properties: CreationDate, ExpirationDate and
        ''' VerificationDate. Each defaults to Date.MinValue when its element is absent and is
        ''' serialized as xs:dateTime.
        ''' </summary>
        Private idField As Integer
        
        Private serialKeyField As String
        
        Private clientIdField As Integer
        
        Private creationDateField As Date
        
        Private expirationDateField As Date
        
        ''' <summary>
        ''' MaximumProjects and MaximumUsers default to 0 when their elements are missing. Callers
        ''' cannot tell that from an explicit limit of 0.
        ''' </summary>
        Private maximumProjectsField As Integer
        
        Private maximumUsersField As Integer
        
        ''' <summary>
        ''' eStatus, and eType below, are serialized by member name just like eClientType. An
        ''' undefined name in incoming XML fails deserialization.
        ''' </summary>
        Private statusField As eStatus
        
        Private verificationDateField As Date
        
        Private licenseTypeField As eType
        
        Private licenseKeyField As String
        
        ''' <summary>
        ''' Boolean fields default to False when absent, so HasNeverBeenUsed reads False for a
        ''' record that omitted the element.
        ''' </summary>
        Private hasNeverBeenUsedField As Boolean
        
        Private securityCodeField As String
        
        Private emailField As String
        
        Private secretQuestionField As String
        
        Private secretAnswerField As String
        
        Private isLibraryField As Boolean
        
        Private libraryNameField As String
        
        Private commentField As String
        
        Private isMasterField As Boolean
        
        ''' <summary>
        ''' Same eClientType as in the client record, so both classes serialize the value the same
        ''' way.
        ''' </summary>
        Private clientTypeField As eClientType
        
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
                Return Me.licenseKeyField
            End Get
            Set
                Me.licenseKeyField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property HasNeverBeenUsed() As Boolean
            Get
                Return Me.hasNeverBeenUsedField
            End Get
            Set
                Me.hasNeverBeenUsedField = value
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
                Return Me.isMasterField
            End Get
            Set
                Me.isMasterField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property ClientType() As eClientType
            Get
                Return Me.clientTypeField
            End Get
            Set
                Me.clientTypeField = value
            End Set
        End Property
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.3761.0"), _
     System.SerializableAttribute(), _
     System.Diagnostics.DebuggerStepThroughAttribute(), _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://tempuri.org/")> _
    Public Class CLS_ProjectInfo
        
        ''' <summary>
        ''' Project record with three parallel groups of server, database, user and password
        ''' strings, prefixed Password, Estuder and Ebook. Each group is four independent
        ''' properties, and nothing here checks that a group is filled together.
        ''' </summary>
        Private idField As Integer
        
        Private clientIdField As Integer
        
        Private passwordServerField As String
        
        Private estuderServerField As String
        
        Private ebookServerField As String
        
        Private passwordDatabaseField As String
        
        ''' <summary>
        ''' The element name is taken from the property EstuderDatabsase exactly as spelled.
        ''' Renaming the property changes which element it reads and writes.
        ''' </summary>
        Private estuderDatabsaseField As String
        
        Private ebookDatabaseField As String
        
        Private passwordUserField As String
        
        Private estuderUserField As String
        
        Private ebookUserField As String
        
        Private passwordPasswordField As String
        
        Private estuderPasswordField As String
        
        Private ebookPasswordField As String
        
        Private configurationNameField As String
        
        ''' <summary>
        ''' Stays Date.MinValue when the element is missing, as with the other Date fields.
        ''' </summary>
        Private creationDateField As Date
        
        Private licenseIdField As Integer
        
        Private commentField As String
        
        Private projectCodeField As String
        
        ''' <summary>
        ''' Integer category that reads 0 when the element is absent.
        ''' </summary>
        Private libraryCategoryField As Integer
        
        ''' <summary>
        ''' Decimal is serialized as xs:decimal and keeps base-ten amounts exact, so 0.1 stays 0.1.
        ''' The Single fields of the folio record do not keep that exactness.
        ''' </summary>
        Private libraryPriceField As Decimal
        
        Private libraryNameField As String
        
        Private productVersionField As String
        
        ''' <summary>
        ''' LicenseObjectId is a string, while LicenseId above is an Integer. They are separate
        ''' elements, and nothing in this class keeps them consistent.
        ''' </summary>
        Private licenseObjectIdField As String
        
        ''' <summary>
        ''' SerialKey also appears in the license record. Each class holds its own copy, and nothing
        ''' links the two.
        ''' </summary>
        Private serialKeyField As String
        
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
        Public Property ClientId() As Integer
            Get
                Return Me.clientIdField
            End Get
            Set
                Me.clientIdField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property PasswordServer() As String
            Get
                Return Me.passwordServerField
            End Get
            Set
                Me.passwordServerField = value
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
        Public Property EbookServer() As String
            Get
                Return Me.ebookServerField
            End Get
            Set
                Me.ebookServerField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property PasswordDatabase() As String
            Get
                Return Me.passwordDatabaseField
            End Get
            Set
                Me.passwordDatabaseField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property EstuderDatabsase() As String
            Get
                Return Me.estuderDatabsaseField
            End Get
            Set
                Me.estuderDatabsaseField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property EbookDatabase() As String
            Get
                Return Me.ebookDatabaseField
            End Get
            Set
                Me.ebookDatabaseField = value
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
        Public Property EstuderUser() As String
            Get
                Return Me.estuderUserField
            End Get
            Set
                Me.estuderUserField = value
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
        Public Property PasswordPassword() As String
            Get
                Return Me.passwordPasswordField
            End Get
            Set
                Me.passwordPasswordField = value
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
        Public Property EbookPassword() As String
            Get
                Return Me.ebookPasswordField
            End Get
            Set
                Me.ebookPasswordField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property ConfigurationName() As String
            Get
                Return Me.configurationNameField
            End Get
            Set
                Me.configurationNameField = value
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
        Public Property LicenseId() As Integer
            Get
                Return Me.licenseIdField
            End Get
            Set
                Me.licenseIdField = value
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
        Public Property ProjectCode() As String
            Get
                Return Me.projectCodeField
            End Get
            Set
                Me.projectCodeField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property LibraryCategory() As Integer
            Get
                Return Me.libraryCategoryField
            End Get
            Set
                Me.libraryCategoryField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property LibraryPrice() As Decimal
            Get
                Return Me.libraryPriceField
            End Get
            Set
                Me.libraryPriceField = value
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
        Public Property ProductVersion() As String
            Get
                Return Me.productVersionField
            End Get
            Set
                Me.productVersionField = value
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
        Public Property SerialKey() As String
            Get
                Return Me.serialKeyField
            End Get
            Set
                Me.serialKeyField = value
            End Set
        End Property
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.3761.0"), _
     System.SerializableAttribute(), _
     System.Diagnostics.DebuggerStepThroughAttribute(), _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://tempuri.org/")> _
    Public Class CLS_ProjectTellMeInfo
        
        ''' <summary>
        ''' The smallest record here: an Integer Id, a configuration name and a URL string. The URL
        ''' is kept as text, with no parsing or validation.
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
                Me.idField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property ConfigurationName() As String
            Get
                Return Me.configurationNameField
            End Get
            Set
                Me.configurationNameField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property Url() As String
            Get
                Return Me.urlField
            End Get
            Set
                Me.urlField = value
            End Set
        End Property
    End Class

End Namespace
