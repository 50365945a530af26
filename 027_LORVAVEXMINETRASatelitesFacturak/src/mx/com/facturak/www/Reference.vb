' Holds the data types a SOAP web-service client exchanges with the invoice service: plain classes
' that XmlSerializer fills from response elements, two enums that travel as text, and the pieces
' used by asynchronous calls. For each response class, the serializer builds the object with its
' implicit parameterless constructor and calls the setter of each public property whose element
' appears. Properties whose elements are absent stay at their type defaults. For asynchronous
' calls, a results array is wrapped with the error, the cancellation flag and the user state in a
' CompletedEventArgs object, and a delegate of the matching name passes that object to handlers.
' No type here shares state with another; each instance only stores what it is given.
Option Strict Off
Option Explicit On

Imports System
Imports System.ComponentModel
Imports System.Diagnostics
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.Xml.Serialization

Namespace mx.com.facturak.www
    
    ''' <summary>
    ''' Result of the newer flagged-taxpayer lookup, mapped from XML elements named after each
    ''' property. The XmlType namespace must match the one the service writes, or the response will
    ''' not bind to this type.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.3761.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://tempuri.org/")>  _
    Public Class Articulo69Bresponse
        
        ''' <summary>
        ''' Private field names are what binary serialization stores under SerializableAttribute.
        ''' Renaming one breaks data already serialized this way.
        ''' </summary>
        Private rFCField As String
        
        Private razonSocialField As String
        
        Private tipoField As String
        
        ''' <summary>
        ''' The Info* strings are stored exactly as sent, and this class neither checks nor parses
        ''' them. A missing element leaves Nothing, while an empty element such as
        ''' &lt;InfoSATpresunto/&gt; gives an empty string, so callers that must tell the two apart
        ''' cannot use String.IsNullOrEmpty.
        ''' </summary>
        Private infoSATpresuntoField As String
        
        Private infoDOFpresuntoField As String
        
        Private infoDesvirtuaronField As String
        
        Private infoDefinitivoField As String
        
        ''' <summary>
        ''' The Fecha* Date fields are value types. When the response leaves one out, it keeps
        ''' Date.MinValue, and that cannot be told apart from a real value.
        ''' </summary>
        Private fechaSATpresuntoField As Date
        
        Private fechaDOFpresuntoField As Date
        
        Private fechaSATdesvirtuaronField As Date
        
        Private fechaDOFdesvirtuaronField As Date
        
        Private fechaSATdefinitivoField As Date
        
        Private fechaDOFdefinitivoField As Date
        
        Private isArticulo69Field As Boolean
        
        Private hasErrorField As Boolean
        
        Private messageField As String
        
        Private infosentenciafavorableField As String
        
        ''' <summary>
        ''' Unlike the other Fecha* fields, the favorable-ruling dates are typed String. They stay
        ''' Nothing when absent and are not parsed as dates here.
        ''' </summary>
        Private fechaSATsentenciafavorableField As String
        
        Private infosentenciafavorable2Field As String
        
        Private fechaDOFsentenciafavorableField As String
        
        ''' <summary>
        ''' The Fha_Cambio_* values are typed String, so any text the service sends is accepted. A
        ''' Date-typed element whose text is not a valid XML date makes deserialization of the whole
        ''' response fail.
        ''' </summary>
        Private fha_Cambio_SATField As String
        
        Private fha_Cambio_DocField As String
        
        ''' <summary>
        ''' XmlSerializer takes the element name from the property name, including its all-capitals
        ''' spelling. Renaming this property or changing its case would stop it binding to the RFC
        ''' element.
        ''' </summary>
        Public Property RFC() As String
            Get
                Return Me.rFCField
            End Get
            Set
                Me.rFCField = value
            End Set
        End Property
        
        Public Property RazonSocial() As String
            Get
                Return Me.razonSocialField
            End Get
            Set
                Me.razonSocialField = value
            End Set
        End Property
        
        Public Property Tipo() As String
            Get
                Return Me.tipoField
            End Get
            Set
                Me.tipoField = value
            End Set
        End Property
        
        Public Property InfoSATpresunto() As String
            Get
                Return Me.infoSATpresuntoField
            End Get
            Set
                Me.infoSATpresuntoField = value
            End Set
        End Property
        
        Public Property InfoDOFpresunto() As String
            Get
                Return Me.infoDOFpresuntoField
            End Get
            Set
                Me.infoDOFpresuntoField = value
            End Set
        End Property
        
        Public Property InfoDesvirtuaron() As String
            Get
                Return Me.infoDesvirtuaronField
            End Get
            Set
                Me.infoDesvirtuaronField = value
            End Set
        End Property
        
        Public Property InfoDefinitivo() As String
            Get
                Return Me.infoDefinitivoField
            End Get
            Set
                Me.infoDefinitivoField = value
            End Set
        End Property
        
        ''' <summary>
        ''' Because an omitted date reads as Date.MinValue, a test like FechaSATpresunto &lt;&gt;
        ''' Date.MinValue is the only way these members can signal that a date was sent, and it also
        ''' treats an explicitly sent minimum date as absent.
        ''' </summary>
        Public Property FechaSATpresunto() As Date
            Get
                Return Me.fechaSATpresuntoField
            End Get
            Set
                Me.fechaSATpresuntoField = value
            End Set
        End Property
        
        Public Property FechaDOFpresunto() As Date
            Get
                Return Me.fechaDOFpresuntoField
            End Get
            Set
                Me.fechaDOFpresuntoField = value
            End Set
        End Property
        
        Public Property FechaSATdesvirtuaron() As Date
            Get
                Return Me.fechaSATdesvirtuaronField
            End Get
            Set
                Me.fechaSATdesvirtuaronField = value
            End Set
        End Property
        
        Public Property FechaDOFdesvirtuaron() As Date
            Get
                Return Me.fechaDOFdesvirtuaronField
            End Get
            Set
                Me.fechaDOFdesvirtuaronField = value
            End Set
        End Property
        
        Public Property FechaSATdefinitivo() As Date
            Get
                Return Me.fechaSATdefinitivoField
            End Get
            Set
                Me.fechaSATdefinitivoField = value
            End Set
        End Property
        
        Public Property FechaDOFdefinitivo() As Date
            Get
                Return Me.fechaDOFdefinitivoField
            End Get
            Set
                Me.fechaDOFdefinitivoField = value
            End Set
        End Property
        
        ''' <summary>
        ''' Boolean defaults to False, so a missing element reads the same as a false one.
        ''' </summary>
        Public Property IsArticulo69() As Boolean
            Get
                Return Me.isArticulo69Field
            End Get
            Set
                Me.isArticulo69Field = value
            End Set
        End Property
        
        ''' <summary>
        ''' When this is True, Message is where the text travels. The other fields may hold only
        ''' their defaults.
        ''' </summary>
        Public Property HasError() As Boolean
            Get
                Return Me.hasErrorField
            End Get
            Set
                Me.hasErrorField = value
            End Set
        End Property
        
        ''' <summary>
        ''' Message is Nothing whenever its element is missing, even when HasError is True, so test
        ''' it for Nothing before using its text.
        ''' </summary>
        Public Property Message() As String
            Get
                Return Me.messageField
            End Get
            Set
                Me.messageField = value
            End Set
        End Property
        
        ''' <summary>
        ''' XML element names are case-sensitive. The lowercase "sentenciafavorable" in these
        ''' property names must stay as written, or the elements will silently stay unbound and read
        ''' as Nothing.
        ''' </summary>
        Public Property Infosentenciafavorable() As String
            Get
                Return Me.infosentenciafavorableField
            End Get
            Set
                Me.infosentenciafavorableField = value
            End Set
        End Property
        
        Public Property FechaSATsentenciafavorable() As String
            Get
                Return Me.fechaSATsentenciafavorableField
            End Get
            Set
                Me.fechaSATsentenciafavorableField = value
            End Set
        End Property
        
        Public Property Infosentenciafavorable2() As String
            Get
                Return Me.infosentenciafavorable2Field
            End Get
            Set
                Me.infosentenciafavorable2Field = value
            End Set
        End Property
        
        Public Property FechaDOFsentenciafavorable() As String
            Get
                Return Me.fechaDOFsentenciafavorableField
            End Get
            Set
                Me.fechaDOFsentenciafavorableField = value
            End Set
        End Property
        
        ''' <summary>
        ''' The underscores are part of the element name that the property binds to.
        ''' </summary>
        Public Property Fha_Cambio_SAT() As String
            Get
                Return Me.fha_Cambio_SATField
            End Get
            Set
                Me.fha_Cambio_SATField = value
            End Set
        End Property
        
        Public Property Fha_Cambio_Doc() As String
            Get
                Return Me.fha_Cambio_DocField
            End Get
            Set
                Me.fha_Cambio_DocField = value
            End Set
        End Property
    End Class
    
    ''' <summary>
    ''' Result of the older flagged-taxpayer lookup. It shares RFC, Tipo, HasError, Message and the
    ''' Fha_Cambio_* members with Articulo69Bresponse but has a smaller set of dates.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.3761.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://tempuri.org/")>  _
    Public Class Articulo69response
        
        Private rFCField As String
        
        Private razonSocialField As String
        
        Private tipoField As String
        
        ''' <summary>
        ''' Persona exists only on this older result type; Articulo69Bresponse has no matching
        ''' member.
        ''' </summary>
        Private personaField As String
        
        ''' <summary>
        ''' An absent date leaves Date.MinValue here as well.
        ''' </summary>
        Private fechaInicialField As Date
        
        Private fechaPublicacionField As Date
        
        Private isArticulo69Field As Boolean
        
        Private hasErrorField As Boolean
        
        Private messageField As String
        
        Private fha_Cambio_SATField As String
        
        Private fha_Cambio_DocField As String
        
        ''' <summary>
        ''' As in the newer type, the property names here fix the element names, so RFC, Tipo and
        ''' the others must keep their exact spelling and case.
        ''' </summary>
        Public Property RFC() As String
            Get
                Return Me.rFCField
            End Get
            Set
                Me.rFCField = value
            End Set
        End Property
        
        Public Property RazonSocial() As String
            Get
                Return Me.razonSocialField
            End Get
            Set
                Me.razonSocialField = value
            End Set
        End Property
        
        Public Property Tipo() As String
            Get
                Return Me.tipoField
            End Get
            Set
                Me.tipoField = value
            End Set
        End Property
        
        Public Property Persona() As String
            Get
                Return Me.personaField
            End Get
            Set
                Me.personaField = value
            End Set
        End Property
        
        ''' <summary>
        ''' FechaInicial and FechaPublicacion share the Date.MinValue default. For example, a
        ''' response carrying only FechaInicial reports FechaPublicacion as Date.MinValue, not as a
        ''' missing value.
        ''' </summary>
        Public Property FechaInicial() As Date
            Get
                Return Me.fechaInicialField
            End Get
            Set
                Me.fechaInicialField = value
            End Set
        End Property
        
        Public Property FechaPublicacion() As Date
            Get
                Return Me.fechaPublicacionField
            End Get
            Set
                Me.fechaPublicacionField = value
            End Set
        End Property
        
        ''' <summary>
        ''' Both Boolean members default to False. A response that has neither an IsArticulo69 nor a
        ''' HasError element therefore reads as a result that is not flagged and has no error.
        ''' </summary>
        Public Property IsArticulo69() As Boolean
            Get
                Return Me.isArticulo69Field
            End Get
            Set
                Me.isArticulo69Field = value
            End Set
        End Property
        
        ''' <summary>
        ''' When HasError is True, Message carries the error text, and RFC, the dates and
        ''' IsArticulo69 may hold only their defaults.
        ''' </summary>
        Public Property HasError() As Boolean
            Get
                Return Me.hasErrorField
            End Get
            Set
                Me.hasErrorField = value
            End Set
        End Property
        
        Public Property Message() As String
            Get
                Return Me.messageField
            End Get
            Set
                Me.messageField = value
            End Set
        End Property
        
        Public Property Fha_Cambio_SAT() As String
            Get
                Return Me.fha_Cambio_SATField
            End Get
            Set
                Me.fha_Cambio_SATField = value
            End Set
        End Property
        
        Public Property Fha_Cambio_Doc() As String
            Get
                Return Me.fha_Cambio_DocField
            End Get
            Set
                Me.fha_Cambio_DocField = value
            End Set
        End Property
    End Class
    
    ''' <summary>
    ''' Outcome of importing one invoice.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.3761.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://tempuri.org/")>  _
    Public Class CLS_ImportResultInfo
        
        ''' <summary>
        ''' Result and HasError are separate elements, and nothing in this class keeps them
        ''' consistent. Both can be True, or both False, depending only on what the response
        ''' contained.
        ''' </summary>
        Private resultField As Boolean
        
        ''' <summary>
        ''' ErrorMessage is Nothing when its element is absent, so it can be Nothing even when
        ''' HasError is True.
        ''' </summary>
        Private errorMessageField As String
        
        Private hasErrorField As Boolean
        
        ''' <summary>
        ''' Integer defaults to 0, so an import whose response has no id reports ComprobanteId = 0.
        ''' </summary>
        Private comprobanteIdField As Integer
        
        Public Property Result() As Boolean
            Get
                Return Me.resultField
            End Get
            Set
                Me.resultField = value
            End Set
        End Property
        
        Public Property ErrorMessage() As String
            Get
                Return Me.errorMessageField
            End Get
            Set
                Me.errorMessageField = value
            End Set
        End Property
        
        Public Property HasError() As Boolean
            Get
                Return Me.hasErrorField
            End Get
            Set
                Me.hasErrorField = value
            End Set
        End Property
        
        ''' <summary>
        ''' The value is read as a 32-bit XML int, in the range -2,147,483,648 to 2,147,483,647. A
        ''' number outside that range in the response makes deserialization fail.
        ''' </summary>
        Public Property ComprobanteId() As Integer
            Get
                Return Me.comprobanteIdField
            End Get
            Set
                Me.comprobanteIdField = value
            End Set
        End Property
    End Class
    
    ''' <summary>
    ''' Report file returned by the service.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.3761.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://tempuri.org/")>  _
    Public Class CLS_ReportInfo
        
        ''' <summary>
        ''' Only the name is held here; the content is in fileData. fileName is Nothing when its
        ''' element is missing.
        ''' </summary>
        Private fileNameField As String
        
        ''' <summary>
        ''' The getter returns this array and the setter stores the given one, both by reference, so
        ''' changes made through either holder show up in the other.
        ''' </summary>
        Private fileDataField() As Byte
        
        ''' <summary>
        ''' Property names set the XML element names. The lowercase fileName and fileData must keep
        ''' this exact casing to match the service.
        ''' </summary>
        Public Property fileName() As String
            Get
                Return Me.fileNameField
            End Get
            Set
                Me.fileNameField = value
            End Set
        End Property
        
        ''' <summary>
        ''' The bytes travel as base64 text and arrive decoded. The value is Nothing when the
        ''' element is absent.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(DataType:="base64Binary")>  _
        Public Property fileData() As Byte()
            Get
                Return Me.fileDataField
            End Get
            Set
                Me.fileDataField = value
            End Set
        End Property
    End Class
    
    ''' <summary>
    ''' Carries the outcome of an asynchronous certificate check. Only code in this assembly can
    ''' create it, because the constructor is Friend.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.3761.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute()>  _
    Public Class CertificateIsValidCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        ''' <summary>
        ''' Only element 0 of this array is ever read.
        ''' </summary>
        Private results() As Object
        
        ''' <summary>
        ''' The exception, cancelled and userState arguments go to AsyncCompletedEventArgs, which
        ''' exposes them as Error, Cancelled and UserState.
        ''' </summary>
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            ' results(0) holds the call's return value. The array is kept as given, without a
            ' copy.
            Me.results = results
        End Sub
        
        ''' <summary>
        ''' On success, results must have at least one element. If it is Nothing or empty, reading
        ''' results(0) throws instead of returning a value.
        ''' </summary>
        Public ReadOnly Property Result() As String
            Get
                ' Throws if the call failed or was cancelled, so read Error or Cancelled first to
                ' avoid an exception.
                Me.RaiseExceptionIfNecessary
                ' A Nothing in results(0) comes back as Nothing.
                Return CType(Me.results(0),String)
            End Get
        End Property
    End Class
    
    ''' <summary>
    ''' Carries the outcome of an asynchronous request-existence check. It follows the same pattern
    ''' as CertificateIsValidCompletedEventArgs.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.3761.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute()>  _
    Public Class ExistRequestCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        ''' <summary>
        ''' As in CertificateIsValidCompletedEventArgs, the array is kept by reference and only
        ''' element 0 is read.
        ''' </summary>
        Private results() As Object
        
        ''' <summary>
        ''' The arguments come in the same order as in CertificateIsValidCompletedEventArgs:
        ''' results, exception, cancelled, userState.
        ''' </summary>
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        ''' <summary>
        ''' For example, results(0) = True gives True, and results(0) = Nothing gives False. Only
        ''' Error, Cancelled or an exception from this getter show that the check did not complete.
        ''' </summary>
        Public ReadOnly Property Result() As Boolean
            Get
                ' Throws if the call failed or was cancelled, instead of returning False.
                Me.RaiseExceptionIfNecessary
                ' Converting Nothing to Boolean gives False, so a missing value looks like "does
                ' not exist".
                Return CType(Me.results(0),Boolean)
            End Get
        End Property
    End Class
    
    ''' <summary>
    ''' A handler for this delegate receives CertificateIsValidCompletedEventArgs. Because its
    ''' Result property throws after a failed or cancelled call, the handler should test e.Error and
    ''' e.Cancelled before reading e.Result.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.3761.0")>  _
    Public Delegate Sub CertificateIsValidCompletedEventHandler(ByVal sender As Object, ByVal e As CertificateIsValidCompletedEventArgs)
    
    ''' <summary>
    ''' Handlers receive ExistRequestCompletedEventArgs and need the same order of checks: test
    ''' e.Error and e.Cancelled first, because a False Result alone cannot tell "does not exist"
    ''' from "no value returned".
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.3761.0")>  _
    Public Delegate Sub ExistRequestCompletedEventHandler(ByVal sender As Object, ByVal e As ExistRequestCompletedEventArgs)
    
    ''' <summary>
    ''' Each completion delegate takes the sender and an args object whose type carries the same
    ''' operation name. A handler's parameter types must match that pair for it to be attached to an
    ''' event of this delegate type.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.3761.0")>  _
    Public Delegate Sub FoliosIsValidCompletedEventHandler(ByVal sender As Object, ByVal e As FoliosIsValidCompletedEventArgs)
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.3761.0")>  _
    Public Delegate Sub GetCFDIsXFechasCompletedEventHandler(ByVal sender As Object, ByVal e As GetCFDIsXFechasCompletedEventArgs)
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.3761.0")>  _
    Public Delegate Sub GetComprobantePDFCompletedEventHandler(ByVal sender As Object, ByVal e As GetComprobantePDFCompletedEventArgs)
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.3761.0")>  _
    Public Delegate Sub GetFull69CompletedEventHandler(ByVal sender As Object, ByVal e As GetFull69CompletedEventArgs)
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.3761.0")>  _
    Public Delegate Sub GetFull69BCompletedEventHandler(ByVal sender As Object, ByVal e As GetFull69BCompletedEventArgs)
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.3761.0")>  _
    Public Delegate Sub GetHistorialArticulo69BExCompletedEventHandler(ByVal sender As Object, ByVal e As GetHistorialArticulo69BExCompletedEventArgs)
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.3761.0")>  _
    Public Delegate Sub GetHistorialArticulo69ExCompletedEventHandler(ByVal sender As Object, ByVal e As GetHistorialArticulo69ExCompletedEventArgs)
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.3761.0")>  _
    Public Delegate Sub GetReportInfoCompletedEventHandler(ByVal sender As Object, ByVal e As GetReportInfoCompletedEventArgs)
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.3761.0")>  _
    Public Delegate Sub GetStatusForRequestCompletedEventHandler(ByVal sender As Object, ByVal e As GetStatusForRequestCompletedEventArgs)
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.3761.0")>  _
    Public Delegate Sub HelloWorldCompletedEventHandler(ByVal sender As Object, ByVal e As HelloWorldCompletedEventArgs)
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.3761.0")>  _
    Public Delegate Sub ImportXMLCompletedEventHandler(ByVal sender As Object, ByVal e As ImportXMLCompletedEventArgs)
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.3761.0")>  _
    Public Delegate Sub UploadRPTFileCompletedEventHandler(ByVal sender As Object, ByVal e As UploadRPTFileCompletedEventArgs)
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.3761.0")>  _
    Public Delegate Sub ValidateArticulo69CompletedEventHandler(ByVal sender As Object, ByVal e As ValidateArticulo69CompletedEventArgs)
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.3761.0")>  _
    Public Delegate Sub ValidateArticulo69BCompletedEventHandler(ByVal sender As Object, ByVal e As ValidateArticulo69BCompletedEventArgs)
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.3761.0")>  _
    Public Delegate Sub ValidateArticulo69BByListExCompletedEventHandler(ByVal sender As Object, ByVal e As ValidateArticulo69BByListExCompletedEventArgs)
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.3761.0")>  _
    Public Delegate Sub ValidateArticulo69BExCompletedEventHandler(ByVal sender As Object, ByVal e As ValidateArticulo69BExCompletedEventArgs)
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.3761.0")>  _
    Public Delegate Sub ValidateArticulo69ByDTCompletedEventHandler(ByVal sender As Object, ByVal e As ValidateArticulo69ByDTCompletedEventArgs)
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.3761.0")>  _
    Public Delegate Sub ValidateArticulo69ByListExCompletedEventHandler(ByVal sender As Object, ByVal e As ValidateArticulo69ByListExCompletedEventArgs)
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.3761.0")>  _
    Public Delegate Sub ValidateArticulo69ExCompletedEventHandler(ByVal sender As Object, ByVal e As ValidateArticulo69ExCompletedEventArgs)
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.3761.0")>  _
    Public Delegate Sub ValidateSATRequirementsDetalladoCompletedEventHandler(ByVal sender As Object, ByVal e As ValidateSATRequirementsDetalladoCompletedEventArgs)
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.3761.0")>  _
    Public Delegate Sub ValidateSATRequirementsWebServiceCompletedEventHandler(ByVal sender As Object, ByVal e As ValidateSATRequirementsWebServiceCompletedEventArgs)
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.3761.0")>  _
    Public Delegate Sub ValidateStringXMLSATRequirementsWebServiceCompletedEventHandler(ByVal sender As Object, ByVal e As ValidateStringXMLSATRequirementsWebServiceCompletedEventArgs)
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.3761.0")>  _
    Public Delegate Sub ValidateStringXMLSATRequirementsWebServiceB64CompletedEventHandler(ByVal sender As Object, ByVal e As ValidateStringXMLSATRequirementsWebServiceB64CompletedEventArgs)
    
    ''' <summary>
    ''' XmlSerializer writes and reads enum members by name. Renaming a member changes the text sent
    ''' to the service, and a name received from the service that is not listed here makes
    ''' deserialization fail.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.3761.0"),  _
     System.SerializableAttribute(),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://tempuri.org/")>  _
    Public Enum eCFDDirection
        ''' <summary>
        ''' FacturasEmitidas has value 0, so it is also the value of any eCFDDirection field or
        ''' variable that is never set.
        ''' </summary>
        FacturasEmitidas
        FacturasRecibidas
        ''' <summary>
        ''' The values run 0, 1, 2 in declaration order. Reordering the members changes their
        ''' Integer values but not the XML text.
        ''' </summary>
        RecibosEmitidos
    End Enum
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.3761.0"),  _
     System.SerializableAttribute(),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://tempuri.org/")>  _
    Public Enum eImportStatusCFD
        ''' <summary>
        ''' Pendientes has value 0 and ConError has value 1, so an unset eImportStatusCFD reads as
        ''' Pendientes.
        ''' </summary>
        Pendientes
        ConError
    End Enum
    
End Namespace
