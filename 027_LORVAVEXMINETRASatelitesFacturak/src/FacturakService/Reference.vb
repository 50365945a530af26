Option Strict On
Option Explicit On

Imports System
Imports System.ComponentModel
Imports System.Data
Imports System.Diagnostics
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.Xml.Serialization

Namespace FacturakService
    
    ''' <summary>
    ''' Import response. None of its properties has an XmlElement attribute, so each XML element
    ''' name is the property name as written. No code here keeps Result, HasError and ErrorMessage
    ''' consistent with one another; they hold whatever the response carried, so callers should read
    ''' all three rather than trust one alone.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.3761.0"),  _
     System.SerializableAttribute(),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://tempuri.org/")>  _
    Public Class CLS_ImportResultInfo
        
        ''' <summary>
        ''' Stays False when the response has no Result element, which looks the same as an explicit
        ''' False.
        ''' </summary>
        Private resultField As Boolean
        
        ''' <summary>
        ''' Stays Nothing when no ErrorMessage element arrives, so callers should test for Nothing
        ''' as well as for an empty string.
        ''' </summary>
        Private errorMessageField As String
        
        Private hasErrorField As Boolean
        
        ''' <summary>
        ''' Stays 0 when the response has no ComprobanteId element, so 0 cannot be told apart from a
        ''' missing id.
        ''' </summary>
        Private comprobanteIdField As Integer
        
        ''' <summary>
        ''' XmlSerializer fills objects only through public members it can both read and write, so
        ''' this property and its siblings need both Get and Set.
        ''' </summary>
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
        
        ''' <summary>
        ''' Independent of Result. The serializer sets it from its own element, so True here with
        ''' Result also True is not ruled out by this class.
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
        ''' Integer-typed, so an id in the response that is outside the Int32 range cannot be read
        ''' into this property and deserialization fails.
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
    ''' Report file returned by the service: a name plus its raw bytes.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.3761.0"),  _
     System.SerializableAttribute(),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://tempuri.org/")>  _
    Public Class CLS_ReportInfo
        
        ''' <summary>
        ''' Nothing when the response omits the file name.
        ''' </summary>
        Private fileNameField As String
        
        ''' <summary>
        ''' The getter and setter hand out and store this same array reference. Editing the bytes a
        ''' caller got from fileData changes this object's data too.
        ''' </summary>
        Private fileDataField() As Byte
        
        ''' <summary>
        ''' The lowercase name is the XML element name the serializer matches, so changing its case
        ''' changes the wire format.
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
        ''' Sent as base64 text inside the XML. Every 3 bytes become 4 characters, so a 300 KB
        ''' report travels as about 400 KB of text.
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
    ''' Outcome of an asynchronous CertificateIsValid call. The constructor is Friend, so only code
    ''' in this assembly, such as the service proxy, creates it.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.3761.0")>  _
    Public Class CertificateIsValidCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        ''' <summary>
        ''' The constructor stores the caller's array as is. Result reads index 0, so for a
        ''' completed call the array must have at least one element.
        ''' </summary>
        Private results() As Object
        
        ''' <summary>
        ''' results(0) holds the service's return value; Result reads only that slot.
        ''' </summary>
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            ' The base class keeps exception, cancelled and userState. RaiseExceptionIfNecessary
            ' and the public Error, Cancelled and UserState properties read these values.
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        Public ReadOnly Property Result() As String
            Get
                ' Throws InvalidOperationException if the call was cancelled, or a
                ' TargetInvocationException wrapping Error if it failed. Callers must check
                ' Cancelled and Error before reading Result.
                Me.RaiseExceptionIfNecessary
                ' Under Option Strict the Object slot needs an explicit cast. A Nothing slot
                ' yields Nothing, and a non-string value throws InvalidCastException.
                Return CType(Me.results(0),String)
            End Get
        End Property
    End Class
    
    ''' <summary>
    ''' Same pattern as CertificateIsValidCompletedEventArgs. Reading Result after a cancelled or
    ''' failed ConsultaCFDI call throws.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.3761.0")>  _
    Public Class ConsultaCFDICompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        ''' <summary>
        ''' Same single-slot layout as the other event args classes: slot 0 is the service's string
        ''' reply.
        ''' </summary>
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        ''' <summary>
        ''' If the call failed, the exception surfaces here when Result is read, not when the event
        ''' fires.
        ''' </summary>
        Public ReadOnly Property Result() As String
            Get
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(0),String)
            End Get
        End Property
    End Class
    
    ''' <summary>
    ''' ExistRequest outcome; Result throws on cancel or failure instead of returning False.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.3761.0")>  _
    Public Class ExistRequestCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        Public ReadOnly Property Result() As Boolean
            Get
                Me.RaiseExceptionIfNecessary
                ' CType of a Nothing object to Boolean gives False, so an empty slot reads as
                ' False instead of throwing.
                Return CType(Me.results(0),Boolean)
            End Get
        End Property
    End Class
    
    ''' <summary>
    ''' FoliosIsValid outcome; Result throws on cancel or failure.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.3761.0")>  _
    Public Class FoliosIsValidCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        ''' <summary>
        ''' Holds the string returned for the folio check in slot 0.
        ''' </summary>
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        Public ReadOnly Property Result() As String
            Get
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(0),String)
            End Get
        End Property
    End Class
    
    ''' <summary>
    ''' GetCFDIsXFechas outcome. The DataTable comes from the response as is, and Result throws on
    ''' cancel or failure.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.3761.0")>  _
    Public Class GetCFDIsXFechasCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        Public ReadOnly Property Result() As System.Data.DataTable
            Get
                Me.RaiseExceptionIfNecessary
                ' Returns the same DataTable instance on every read. Rows added or removed by one
                ' handler are seen by any other handler reading this Result.
                Return CType(Me.results(0),System.Data.DataTable)
            End Get
        End Property
    End Class
    
    ''' <summary>
    ''' GetComprobantePDF outcome. Result is the PDF bytes and throws on cancel or failure.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.3761.0")>  _
    Public Class GetComprobantePDFCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        Public ReadOnly Property Result() As Byte()
            Get
                Me.RaiseExceptionIfNecessary
                ' The array is returned by reference, not copied. It can be Nothing if the service
                ' sent no PDF content, so check before writing it to a file.
                Return CType(Me.results(0),Byte())
            End Get
        End Property
    End Class
    
    ''' <summary>
    ''' GetReportInfo outcome. Result throws on cancel or failure.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.3761.0")>  _
    Public Class GetReportInfoCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        Public ReadOnly Property Result() As CLS_ReportInfo
            Get
                Me.RaiseExceptionIfNecessary
                ' The returned object's fileData can still be Nothing even when the call
                ' succeeded.
                Return CType(Me.results(0),CLS_ReportInfo)
            End Get
        End Property
    End Class
    
    ''' <summary>
    ''' GetStatusForRequest outcome. Result throws on cancel or failure instead of returning a
    ''' default status.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.3761.0")>  _
    Public Class GetStatusForRequestCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        Public ReadOnly Property Result() As Integer
            Get
                Me.RaiseExceptionIfNecessary
                ' CType of a Nothing object to Integer gives 0. For example, if slot 0 is empty,
                ' Result returns 0 and cannot be told apart from a real status of 0.
                Return CType(Me.results(0),Integer)
            End Get
        End Property
    End Class
    
    ''' <summary>
    ''' HelloWorld outcome. Result throws on cancel or failure.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.3761.0")>  _
    Public Class HelloWorldCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        Public ReadOnly Property Result() As String
            Get
                Me.RaiseExceptionIfNecessary
                ' Raises the stored error even for this simple call, so the check-Error-first rule
                ' applies here as well.
                Return CType(Me.results(0),String)
            End Get
        End Property
    End Class
    
    ''' <summary>
    ''' ImportXML outcome. Problems the service reports through HasError and ErrorMessage do not
    ''' raise here. Check both the event's Error and the returned HasError.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.3761.0")>  _
    Public Class ImportXMLCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        Public ReadOnly Property Result() As CLS_ImportResultInfo
            Get
                Me.RaiseExceptionIfNecessary
                ' Only transport or call failures raise here. A returned object whose HasError is
                ' True passes through without throwing.
                Return CType(Me.results(0),CLS_ImportResultInfo)
            End Get
        End Property
    End Class
    ''' <summary>
    ''' Each delegate takes one specific event args type. A handler written for one operation's
    ''' completion therefore cannot be attached to another operation's event.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.3761.0")>  _
    Public Delegate Sub CertificateIsValidCompletedEventHandler(ByVal sender As Object, ByVal e As CertificateIsValidCompletedEventArgs)
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.3761.0")>  _
    Public Delegate Sub ConsultaCFDICompletedEventHandler(ByVal sender As Object, ByVal e As ConsultaCFDICompletedEventArgs)
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.3761.0")>  _
    Public Delegate Sub ExistRequestCompletedEventHandler(ByVal sender As Object, ByVal e As ExistRequestCompletedEventArgs)
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.3761.0")>  _
    Public Delegate Sub FoliosIsValidCompletedEventHandler(ByVal sender As Object, ByVal e As FoliosIsValidCompletedEventArgs)
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.3761.0")>  _
    Public Delegate Sub GetCFDIsXFechasCompletedEventHandler(ByVal sender As Object, ByVal e As GetCFDIsXFechasCompletedEventArgs)
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.3761.0")>  _
    Public Delegate Sub GetComprobantePDFCompletedEventHandler(ByVal sender As Object, ByVal e As GetComprobantePDFCompletedEventArgs)
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.3761.0")>  _
    Public Delegate Sub GetReportInfoCompletedEventHandler(ByVal sender As Object, ByVal e As GetReportInfoCompletedEventArgs)
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.3761.0")>  _
    Public Delegate Sub GetStatusForRequestCompletedEventHandler(ByVal sender As Object, ByVal e As GetStatusForRequestCompletedEventArgs)
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.3761.0")>  _
    Public Delegate Sub HelloWorldCompletedEventHandler(ByVal sender As Object, ByVal e As HelloWorldCompletedEventArgs)
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.3761.0")>  _
    Public Delegate Sub ImportXMLCompletedEventHandler(ByVal sender As Object, ByVal e As ImportXMLCompletedEventArgs)
    
    ''' <summary>
    ''' XmlSerializer writes enum values by member name, not by number. Renaming a member changes
    ''' the text sent and breaks matching with the service.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.3761.0"),  _
     System.SerializableAttribute(),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://tempuri.org/")>  _
    Public Enum eCFDDirection
        ''' <summary>
        ''' First member, so its underlying value is 0 and an unset field of this type reads as
        ''' FacturasEmitidas.
        ''' </summary>
        FacturasEmitidas
        FacturasRecibidas
        ''' <summary>
        ''' Underlying value 2, since the members count up from 0 in declaration order.
        ''' </summary>
        RecibosEmitidos
    End Enum
    
    ''' <summary>
    ''' Also serialized by name, so the member names must match the strings the service uses.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.3761.0"),  _
     System.SerializableAttribute(),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://tempuri.org/")>  _
    Public Enum eImportStatusCFD
        ''' <summary>
        ''' Underlying value 0, so a variable of this type that was never assigned reads as
        ''' Pendientes rather than as no status.
        ''' </summary>
        Pendientes
        ConError
    End Enum
    
End Namespace
