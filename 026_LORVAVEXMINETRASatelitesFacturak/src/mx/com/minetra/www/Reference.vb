' Defines XML-serializable data holders for project, satellite, serial-key and server records
' exchanged with a web service, plus completion argument types that carry the result of
' asynchronous calls. Each data class is a flat set of private fields exposed through public
' read/write properties. XmlSerializer reads and writes those properties, placing the elements in
' the XML namespace named on each XmlType attribute. The completion types all share one shape: a
' Friend constructor stores the raw results array alongside the error, cancellation flag and user
' state it hands to AsyncCompletedEventArgs. GetResult checks for error or cancellation before
' converting the first array element to its declared type, so a handler must check Error or
' Cancelled first, or be ready for GetResult to throw.
Option Strict Off
Option Explicit On

Imports System.ComponentModel
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.Xml.Serialization

Namespace mx.com.minetra.www
    
    '''<remarks/>
    <System.SerializableAttribute(),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://tempuri.org/"),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.3761.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute()>  _
    Public Class CLS_ProjectInfo
        
        ''' <summary>
        ''' No property here has an XmlElement or XmlIgnore attribute, so XmlSerializer writes every
        ''' public property as a child element named exactly after the property. Renaming a
        ''' property, including the spelling EstuderDatabsase, changes its element name and stops it
        ''' matching what the service sends or expects.
        ''' </summary>
        Private idField As Integer
        
        Private clientIdField As Integer
        
        ''' <summary>
        ''' The server, database, user and password strings come in three parallel groups, one for
        ''' each of the Password, Estuder and Ebook prefixes. They are serialized as element text
        ''' unchanged, and a string left as Nothing is omitted from the XML rather than written as
        ''' an empty element.
        ''' </summary>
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
        
        ''' <summary>
        ''' CreationDate is a value type, so it is always written. If it is never set it holds
        ''' DateTime.MinValue rather than Nothing, so an unset date cannot be detected by a null
        ''' check.
        ''' </summary>
        Private creationDateField As Date
        
        Private licenseIdField As Integer
        
        Private commentField As String
        
        Private projectCodeField As String
        
        Private libraryCategoryField As Integer
        
        ''' <summary>
        ''' LibraryPrice is Decimal, so prices keep exact decimal digits through serialization. Like
        ''' the Integer fields, it stays 0 when the element is absent during deserialization,
        ''' because the field keeps its default value.
        ''' </summary>
        Private libraryPriceField As Decimal
        
        Private libraryNameField As String
        
        Private productVersionField As String
        
        Private licenseObjectIdField As String
        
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
    <System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.3761.0"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://tempuri.org/")>  _
    Public Class CLS_ProjectTellMeInfo
        
        ''' <summary>
        ''' Holds an id, a configuration name and a URL as three independent values. Nothing here
        ''' checks that Url is well formed, and it travels as an ordinary string element.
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
    
    '''<remarks/>
    <System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.3761.0"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://tempuri.org/")>  _
    Public Class CLS_SatelliteInfo
        
        ''' <summary>
        ''' Describes one satellite program. It shares the ProgramCode, CreationDate and IsActive
        ''' element names with CLS_SatelliteSerialKeyInfo, but nothing in either class links the two
        ''' records; matching them by ProgramCode is left to the code that uses them.
        ''' </summary>
        Private programCodeField As String
        
        Private descriptionField As String
        
        Private creationDateField As Date
        
        ''' <summary>
        ''' IsActive defaults to False, so an object built without setting it, or deserialized from
        ''' XML that lacks the element, reads as inactive.
        ''' </summary>
        Private isActiveField As Boolean
        
        Private urlTrainingVideoField As String
        
        ''' <summary>
        ''' TrainingProject is an Integer while TrainingProjectVersion is a String, so a version
        ''' such as 2.1.0 travels as text and is never compared numerically here.
        ''' </summary>
        Private trainingProjectField As Integer
        
        Private trainingProjectVersionField As String
        
        '''<remarks/>
        Public Property ProgramCode() As String
            Get
                Return Me.programCodeField
            End Get
            Set
                Me.programCodeField = value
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
        Public Property CreationDate() As Date
            Get
                Return Me.creationDateField
            End Get
            Set
                Me.creationDateField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property IsActive() As Boolean
            Get
                Return Me.isActiveField
            End Get
            Set
                Me.isActiveField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property UrlTrainingVideo() As String
            Get
                Return Me.urlTrainingVideoField
            End Get
            Set
                Me.urlTrainingVideoField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property TrainingProject() As Integer
            Get
                Return Me.trainingProjectField
            End Get
            Set
                Me.trainingProjectField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property TrainingProjectVersion() As String
            Get
                Return Me.trainingProjectVersionField
            End Get
            Set
                Me.trainingProjectVersionField = value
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
        ''' Holds one serial key record. ExpirationDate and CreationDate are independent Date
        ''' values, and nothing in this class enforces that expiration comes after creation; both
        ''' default to DateTime.MinValue when unset.
        ''' </summary>
        Private programCodeField As String
        
        Private serialKeyField As String
        
        Private creationDateField As Date
        
        Private isActiveField As Boolean
        
        Private expirationDateField As Date
        
        Private saleCodeField As String
        
        ''' <summary>
        ''' SaleQuantity is a Double, so fractional quantities such as 2.5 round-trip exactly.
        ''' Values like 0.1 are held in binary floating point, however, and may not compare equal
        ''' after arithmetic.
        ''' </summary>
        Private saleQuantityField As Double
        
        ''' <summary>
        ''' IsDelivered and IsActive are separate flags, and both default to False, so a fresh
        ''' record is neither active nor delivered until each flag is set.
        ''' </summary>
        Private isDeliveredField As Boolean
        
        '''<remarks/>
        Public Property ProgramCode() As String
            Get
                Return Me.programCodeField
            End Get
            Set
                Me.programCodeField = value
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
        Public Property CreationDate() As Date
            Get
                Return Me.creationDateField
            End Get
            Set
                Me.creationDateField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property IsActive() As Boolean
            Get
                Return Me.isActiveField
            End Get
            Set
                Me.isActiveField = value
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
        Public Property SaleCode() As String
            Get
                Return Me.saleCodeField
            End Get
            Set
                Me.saleCodeField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property SaleQuantity() As Double
            Get
                Return Me.saleQuantityField
            End Get
            Set
                Me.saleQuantityField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property IsDelivered() As Boolean
            Get
                Return Me.isDeliveredField
            End Get
            Set
                Me.isDeliveredField = value
            End Set
        End Property
    End Class
    
    '''<remarks/>
    <System.SerializableAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.3761.0"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://tempuri.org/"),  _
     System.Diagnostics.DebuggerStepThroughAttribute()>  _
    Public Class CLS_ServerInfo
        
        ''' <summary>
        ''' Groups a server name with a user name and password. The three values are stored and
        ''' serialized independently, with no validation and no combining into a connection string
        ''' here.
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
    End Class
End Namespace

'''<remarks/>
<System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.3761.0"),  _
 System.Diagnostics.DebuggerStepThroughAttribute()>  _
Public NotInheritable Class StringResultCompletedEventArgs
    Inherits System.ComponentModel.AsyncCompletedEventArgs
    
    ''' <summary>
    ''' Holds the array the caller passes in. Only element 0 is ever read, so any further elements
    ''' are carried along but ignored.
    ''' </summary>
    Private results() As Object
    
    ''' <summary>
    ''' The constructor is Friend, so only code in the same assembly can build these arguments. The
    ''' base constructor keeps exception, cancelled and userState, which back the Error, Cancelled
    ''' and UserState properties that GetResult relies on.
    ''' </summary>
    Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
        MyBase.New(exception, cancelled, userState)
        Me.results = results
    End Sub
    
    '''<remarks/>
    Public Function GetResult() As String
        ' RaiseExceptionIfNecessary runs first. If Error is set it throws a
        ' TargetInvocationException wrapping that error, and if Cancelled is True it throws
        ' InvalidOperationException, so the conversion below is reached only for a successful
        ' call.
        Me.RaiseExceptionIfNecessary
        ' CType from Object to String applies Visual Basic conversion rules, so a boxed Integer 42
        ' comes back as "42" and Nothing comes back as Nothing. An empty results array throws
        ' IndexOutOfRangeException, and a Nothing array throws NullReferenceException.
        Return CType(Me.results(0),String)
    End Function
End Class

'''<remarks/>
<System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.3761.0"),  _
 System.Diagnostics.DebuggerStepThroughAttribute()>  _
Public NotInheritable Class DataTableResultCompletedEventArgs
    Inherits System.ComponentModel.AsyncCompletedEventArgs
    
    Private results() As Object
    
    Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
        MyBase.New(exception, cancelled, userState)
        Me.results = results
    End Sub
    
    '''<remarks/>
    Public Function GetResult() As System.Data.DataTable
        Me.RaiseExceptionIfNecessary
        ' Unlike the String case, converting to DataTable is a reference cast. An element of
        ' another type throws InvalidCastException, while Nothing passes through as Nothing, so a
        ' handler should check the table before reading rows.
        Return CType(Me.results(0),System.Data.DataTable)
    End Function
End Class

'''<remarks/>
<System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.3761.0")>  _
Public NotInheritable Class BoolResultCompletedEventArgs
    Inherits System.ComponentModel.AsyncCompletedEventArgs
    
    Private results() As Object
    
    Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
        MyBase.New(exception, cancelled, userState)
        Me.results = results
    End Sub
    
    '''<remarks/>
    Public Function GetResult() As Boolean
        Me.RaiseExceptionIfNecessary
        ' Boolean conversion follows Visual Basic rules: a boxed 0 gives False, any other number
        ' gives True, and Nothing gives False. A missing value therefore looks the same as a real
        ' False.
        Return CType(Me.results(0),Boolean)
    End Function
End Class

'''<remarks/>
<System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.3761.0")>  _
Public NotInheritable Class IntegerResultCompletedEventArgs
    Inherits System.ComponentModel.AsyncCompletedEventArgs
    
    Private results() As Object
    
    Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
        MyBase.New(exception, cancelled, userState)
        Me.results = results
    End Sub
    
    '''<remarks/>
    Public Function GetResult() As Integer
        Me.RaiseExceptionIfNecessary
        ' Integer conversion follows Visual Basic rules. Nothing gives 0, a boxed Double 2.5
        ' rounds to 2 and 3.5 rounds to 4 under banker's rounding, and a value beyond the Integer
        ' range throws OverflowException.
        Return CType(Me.results(0),Integer)
    End Function
End Class

'''<remarks/>
<System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.3761.0"),  _
 System.Diagnostics.DebuggerStepThroughAttribute()>  _
Public NotInheritable Class FlagResultCompletedEventArgs
    Inherits System.ComponentModel.AsyncCompletedEventArgs
    
    Private results() As Object
    
    Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
        MyBase.New(exception, cancelled, userState)
        Me.results = results
    End Sub
    
    '''<remarks/>
    Public Function GetResult() As Boolean
        Me.RaiseExceptionIfNecessary
        ' Uses the same conversion as BoolResultCompletedEventArgs; the two classes differ only by
        ' name. Each handler must therefore use the argument type that matches the operation it
        ' subscribed to.
        Return CType(Me.results(0),Boolean)
    End Function
End Class

'''<remarks/>
<System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.3761.0")>  _
Public NotInheritable Class LicenseInfoResultCompletedEventArgs
    Inherits System.ComponentModel.AsyncCompletedEventArgs
    
    Private results() As Object
    
    Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
        MyBase.New(exception, cancelled, userState)
        Me.results = results
    End Sub
    
    '''<remarks/>
    Public Function GetResult() As LORVAVEX.MINETRA.Satelites.Facturak.mx.com.minetra.www.CLS_LicenseInfo
        Me.RaiseExceptionIfNecessary
        ' Performs a reference cast to CLS_LicenseInfo. Once the error and cancellation checks
        ' pass, any other type in element 0 throws InvalidCastException, and Nothing is returned
        ' as Nothing.
        Return CType(Me.results(0),LORVAVEX.MINETRA.Satelites.Facturak.mx.com.minetra.www.CLS_LicenseInfo)
    End Function
End Class

'''<remarks/>
<System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.3761.0")>  _
Public NotInheritable Class TextResultCompletedEventArgs
    Inherits System.ComponentModel.AsyncCompletedEventArgs
    
    Private results() As Object
    
    Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
        MyBase.New(exception, cancelled, userState)
        Me.results = results
    End Sub
    
    '''<remarks/>
    Public Function GetResult() As String
        Me.RaiseExceptionIfNecessary
        ' Converts element 0 to String in the same way as StringResultCompletedEventArgs. For
        ' example, a boxed Boolean True in element 0 comes back as the text "True" rather than
        ' failing.
        Return CType(Me.results(0),String)
    End Function
End Class

'''<remarks/>
<System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.3761.0"),  _
 System.Diagnostics.DebuggerStepThroughAttribute()>  _
Public NotInheritable Class ClientInfoResultCompletedEventArgs
    Inherits System.ComponentModel.AsyncCompletedEventArgs
    
    Private results() As Object
    
    Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
        MyBase.New(exception, cancelled, userState)
        Me.results = results
    End Sub
    
    '''<remarks/>
    Public Function GetResult() As LORVAVEX.MINETRA.Satelites.Facturak.mx.com.minetra.www.CLS_ClientInfo
        Me.RaiseExceptionIfNecessary
        ' Each call to GetResult re-runs the error and cancellation checks and casts element 0
        ' again, with nothing cached. After a failed call, every call throws again.
        Return CType(Me.results(0),LORVAVEX.MINETRA.Satelites.Facturak.mx.com.minetra.www.CLS_ClientInfo)
    End Function
End Class

'''<remarks/>
<System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.3761.0"),  _
 System.Diagnostics.DebuggerStepThroughAttribute()>  _
Public NotInheritable Class ValueTextResultCompletedEventArgs
    Inherits System.ComponentModel.AsyncCompletedEventArgs
    
    Private results() As Object
    
    Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
        MyBase.New(exception, cancelled, userState)
        Me.results = results
    End Sub
    
    '''<remarks/>
    Public Function GetResult() As String
        Me.RaiseExceptionIfNecessary
        ' The result type is String, as in TextResultCompletedEventArgs and
        ' StringResultCompletedEventArgs. When several calls are in flight, a handler can tell
        ' them apart through UserState, which the base class returns as the same object that was
        ' passed to the constructor.
        Return CType(Me.results(0),String)
    End Function
End Class

'''<remarks/>
<System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.3761.0"),  _
 System.Diagnostics.DebuggerStepThroughAttribute()>  _
Public NotInheritable Class TableResultCompletedEventArgs
    Inherits System.ComponentModel.AsyncCompletedEventArgs
    
    Private results() As Object
    
    Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
        MyBase.New(exception, cancelled, userState)
        Me.results = results
    End Sub
    
    '''<remarks/>
    Public Function GetResult() As System.Data.DataTable
        Me.RaiseExceptionIfNecessary
        ' Uses the same DataTable reference cast as DataTableResultCompletedEventArgs. The
        ' returned table is the same object held in element 0 of the array, so changes a handler
        ' makes to it are visible through any other reference to that object.
        Return CType(Me.results(0),System.Data.DataTable)
    End Function
End Class
