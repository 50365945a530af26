' Defines the client-side data shapes for a SOAP service in the tempuri namespace. There are two
' XML-mapped result classes (an import outcome and a report file), one completed-event argument
' class per asynchronous operation, the matching handler delegates, and two enums. Each argument
' class keeps the raw results array with the exception, cancel flag and user state passed to its
' constructor. Its Result property checks for failure or cancellation first, then casts element 0
' to the operation's return type. XmlSerializer maps the classes and enums by their public names,
' so those names are part of the wire format.
Imports System.ComponentModel
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.Xml.Serialization

Namespace FacturakMxService

    ''' <summary>
    ''' Import outcome read from the XML response in the tempuri namespace. Property names are the
    ''' element names, so renaming a property breaks the mapping. Elements the response omits keep
    ''' their defaults: False, Nothing or 0.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.3761.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://tempuri.org/")>  _
    Public Class CLS_ImportResultInfo

        ''' <summary>
        ''' Backing store for Result. XmlSerializer reads and writes the public property, not this
        ''' private field, so the field name itself is free to change.
        ''' </summary>
        Private resultField As Boolean

        ''' <summary>
        ''' Holds Nothing when the response has no ErrorMessage element, and an empty string when
        ''' the element is present but empty, so callers should test for both.
        ''' </summary>
        Private errorMessageField As String

        Private hasErrorField As Boolean

        Private comprobanteIdField As Integer

        ''' <summary>
        ''' Read from an xs:boolean element, which accepts "true", "false", "1" or "0". Any other
        ''' text makes deserialization fail rather than yielding False.
        ''' </summary>
        Public Property Result() As Boolean
            Get
                Return Me.resultField
            End Get
            Set
                Me.resultField = value
            End Set
        End Property

        ''' <summary>
        ''' The text is passed through unchanged. Nothing here checks that it is empty when HasError
        ''' is False.
        ''' </summary>
        Public Property ErrorMessage() As String
            Get
                Return Me.errorMessageField
            End Get
            Set
                Me.errorMessageField = value
            End Set
        End Property

        ''' <summary>
        ''' HasError and Result arrive as separate elements, and nothing here keeps them consistent,
        ''' so callers should look at both.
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
        ''' ComprobanteId is 0 when the element is absent, so 0 here does not identify any record.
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
    ''' Report file returned by the service, holding a name and the raw contents.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.3761.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://tempuri.org/")>  _
    Public Class CLS_ReportInfo

        ''' <summary>
        ''' Backing store for fileName. Nothing when the response omits the element.
        ''' </summary>
        Private fileNameField As String

        ''' <summary>
        ''' Holds the decoded bytes. The getter returns this same array reference, so a caller that
        ''' changes the array's contents changes this object too.
        ''' </summary>
        Private fileDataField As Byte()

        ''' <summary>
        ''' The lower-case property names are the XML element names and must stay exactly as
        ''' written.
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
        ''' Travels as Base64 text, where every 3 bytes become 4 characters. A 300-byte file is sent
        ''' as 400 characters and arrives here already decoded to bytes.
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
    ''' Holds the result array of a finished async call. Result first calls
    ''' RaiseExceptionIfNecessary, which throws TargetInvocationException wrapping Error if the call
    ''' failed, or InvalidOperationException if it was cancelled. Check Error and Cancelled before
    ''' reading Result.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.3761.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute()>  _
    Public Class CertificateIsValidCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs

        ''' <summary>
        ''' Holds the deserialized return values for the call. This operation returns a single
        ''' value, which Result reads from index 0. The array is kept as passed in.
        ''' </summary>
        Private results() As Object

        ''' <summary>
        ''' Friend, so only this assembly creates these arguments.
        ''' </summary>
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            ' The base constructor records exception, cancelled and userState. These back the
            ' Error, Cancelled and UserState properties that RaiseExceptionIfNecessary checks.
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub

        Public ReadOnly Property Result() As String
            Get
                ' Runs before the array is read, so a failed or cancelled call surfaces as an
                ' exception instead of returning whatever the results array holds.
                Me.RaiseExceptionIfNecessary
                ' A Nothing element comes back as Nothing, so an empty answer and a missing one
                ' look the same to the caller.
                Return CType(Me.results(0),String)
            End Get
        End Property
    End Class

    ''' <summary>
    ''' Follows the CertificateIsValid pattern: a single string result at index 0, guarded by
    ''' RaiseExceptionIfNecessary. Check Error and Cancelled before reading Result.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.3761.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute()>  _
    Public Class ConsultaCFDICompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs

        ''' <summary>
        ''' Return values supplied by the caller that builds these arguments. Only index 0 is used.
        ''' </summary>
        Private results() As Object

        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub

        Public ReadOnly Property Result() As String
            Get
                ' Throws when Error is set or Cancelled is True. Otherwise it lets the cast below
                ' run.
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(0),String)
            End Get
        End Property
    End Class

    ''' <summary>
    ''' Wraps a Boolean result. Unlike the string variants, a missing value cannot come back as
    ''' Nothing.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.3761.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute()>  _
    Public Class ExistRequestCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs

        Private results() As Object

        ''' <summary>
        ''' Stores the results array together with the completion state. Nothing is read until
        ''' Result is accessed.
        ''' </summary>
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub

        Public ReadOnly Property Result() As Boolean
            Get
                Me.RaiseExceptionIfNecessary
                ' If the first element is Nothing, CType yields False rather than throwing.
                Return CType(Me.results(0),Boolean)
            End Get
        End Property
    End Class

    ''' <summary>
    ''' Reports a string result. The Result getter throws under the same rules as
    ''' CertificateIsValidCompletedEventArgs.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.3761.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute()>  _
    Public Class FoliosIsValidCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs

        Private results() As Object

        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub

        Public ReadOnly Property Result() As String
            Get
                Me.RaiseExceptionIfNecessary
                ' Returns Nothing if the first element is Nothing. Callers must separate that case
                ' from an empty string.
                Return CType(Me.results(0),String)
            End Get
        End Property
    End Class

    ''' <summary>
    ''' Wraps a DataTable result. The table object is handed out as stored, so several handlers that
    ''' read Result share the same instance.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.3761.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute()>  _
    Public Class GetCFDIsXFechasCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs

        Private results() As Object

        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub

        ''' <summary>
        ''' The DataTable is returned as received from the service, and callers should allow for
        ''' Nothing.
        ''' </summary>
        Public ReadOnly Property Result() As System.Data.DataTable
            Get
                Me.RaiseExceptionIfNecessary
                ' Throws InvalidCastException if the first element is not a DataTable. That
                ' exception comes from this getter, not from RaiseExceptionIfNecessary.
                Return CType(Me.results(0),System.Data.DataTable)
            End Get
        End Property
    End Class

    ''' <summary>
    ''' Wraps a byte array result. Read Result only after confirming Error is Nothing and Cancelled
    ''' is False.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.3761.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute()>  _
    Public Class GetComprobantePDFCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs

        Private results() As Object

        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub

        ''' <summary>
        ''' Bytes of the PDF exactly as the service sent them, or Nothing if the response carried
        ''' none.
        ''' </summary>
        Public ReadOnly Property Result() As Byte()
            Get
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(0),Byte())
            End Get
        End Property
    End Class

    ''' <summary>
    ''' Wraps a CLS_ReportInfo result, whose fileName and fileData can each be Nothing on their own.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.3761.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute()>  _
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
                ' Yields Nothing when the response had no report. Check the returned object before
                ' reading its fileName or fileData.
                Return CType(Me.results(0),CLS_ReportInfo)
            End Get
        End Property
    End Class

    ''' <summary>
    ''' Wraps an Integer status. Its Result can only distinguish a missing value from a real one
    ''' when Error and Cancelled are checked as well.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.3761.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute()>  _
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
                ' If the first element is Nothing, CType yields 0, which cannot be told apart from
                ' a real status of 0.
                Return CType(Me.results(0),Integer)
            End Get
        End Property
    End Class

    ''' <summary>
    ''' Wraps a string result with the same RaiseExceptionIfNecessary guard as the other
    ''' string-returning operations.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.3761.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute()>  _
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
                ' Returns Nothing when the first element is Nothing.
                Return CType(Me.results(0),String)
            End Get
        End Property
    End Class

    ''' <summary>
    ''' Wraps a CLS_ImportResultInfo result. Deserialization fills that object from the response
    ''' elements.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.3761.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute()>  _
    Public Class ImportXMLCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs

        Private results() As Object

        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub

        ''' <summary>
        ''' Reading this throws under the same rules as the other Result properties. A successful
        ''' call can still carry HasError, so inspect the returned object as well.
        ''' </summary>
        Public ReadOnly Property Result() As CLS_ImportResultInfo
            Get
                Me.RaiseExceptionIfNecessary
                ' Returns the stored object itself. Changing its properties affects every handler
                ' that reads this Result.
                Return CType(Me.results(0),CLS_ImportResultInfo)
            End Get
        End Property
    End Class

    ''' <summary>
    ''' Handler signature for the CertificateIsValid completion event. The sender is the object that
    ''' raised the event, and e carries the results and completion state.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.3761.0")>  _
    Public Delegate Sub CertificateIsValidCompletedEventHandler(ByVal sender As Object, ByVal e As CertificateIsValidCompletedEventArgs)
    
    ''' <summary>
    ''' Receives ConsultaCFDICompletedEventArgs. Handlers should check e.Error and e.Cancelled
    ''' before reading e.Result.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.3761.0")>  _
    Public Delegate Sub ConsultaCFDICompletedEventHandler(ByVal sender As Object, ByVal e As ConsultaCFDICompletedEventArgs)
    
    ''' <summary>
    ''' Receives ExistRequestCompletedEventArgs, whose Result turns a Nothing element into False.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.3761.0")>  _
    Public Delegate Sub ExistRequestCompletedEventHandler(ByVal sender As Object, ByVal e As ExistRequestCompletedEventArgs)
    
    ''' <summary>
    ''' Handler signature for the FoliosIsValid completion event. It follows the same sender and
    ''' argument pattern as the other delegates.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.3761.0")>  _
    Public Delegate Sub FoliosIsValidCompletedEventHandler(ByVal sender As Object, ByVal e As FoliosIsValidCompletedEventArgs)
    
    ''' <summary>
    ''' Receives GetCFDIsXFechasCompletedEventArgs, whose Result can be a DataTable or Nothing.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.3761.0")>  _
    Public Delegate Sub GetCFDIsXFechasCompletedEventHandler(ByVal sender As Object, ByVal e As GetCFDIsXFechasCompletedEventArgs)
    
    ''' <summary>
    ''' Receives GetComprobantePDFCompletedEventArgs, carrying the PDF bytes as received.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.3761.0")>  _
    Public Delegate Sub GetComprobantePDFCompletedEventHandler(ByVal sender As Object, ByVal e As GetComprobantePDFCompletedEventArgs)
    
    ''' <summary>
    ''' Receives GetReportInfoCompletedEventArgs, whose Result is a CLS_ReportInfo or Nothing.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.3761.0")>  _
    Public Delegate Sub GetReportInfoCompletedEventHandler(ByVal sender As Object, ByVal e As GetReportInfoCompletedEventArgs)
    
    ''' <summary>
    ''' Receives GetStatusForRequestCompletedEventArgs, whose Result turns a Nothing element into 0.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.3761.0")>  _
    Public Delegate Sub GetStatusForRequestCompletedEventHandler(ByVal sender As Object, ByVal e As GetStatusForRequestCompletedEventArgs)
    
    ''' <summary>
    ''' Handler signature for the HelloWorld completion event.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.3761.0")>  _
    Public Delegate Sub HelloWorldCompletedEventHandler(ByVal sender As Object, ByVal e As HelloWorldCompletedEventArgs)
    
    ''' <summary>
    ''' Receives ImportXMLCompletedEventArgs. A successful completion still needs a check of the
    ''' returned HasError.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.3761.0")>  _
    Public Delegate Sub ImportXMLCompletedEventHandler(ByVal sender As Object, ByVal e As ImportXMLCompletedEventArgs)
    
    ''' <summary>
    ''' Handler signature for the UploadRPTFile completion event, with the same sender and argument
    ''' pattern as the other delegates.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.3761.0")>  _
    Public Delegate Sub UploadRPTFileCompletedEventHandler(ByVal sender As Object, ByVal e As UploadRPTFileCompletedEventArgs)
    
    ''' <summary>
    ''' Handler signature for the ValidateSATRequirementsDetallado completion event.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.3761.0")>  _
    Public Delegate Sub ValidateSATRequirementsDetalladoCompletedEventHandler(ByVal sender As Object, ByVal e As ValidateSATRequirementsDetalladoCompletedEventArgs)
    
    ''' <summary>
    ''' Handler signature for the ValidateSATRequirementsWebService completion event.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.3761.0")>  _
    Public Delegate Sub ValidateSATRequirementsWebServiceCompletedEventHandler(ByVal sender As Object, ByVal e As ValidateSATRequirementsWebServiceCompletedEventArgs)
    
    ''' <summary>
    ''' Handler signature for the ValidateStringXMLSATRequirementsWebService completion event.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.3761.0")>  _
    Public Delegate Sub ValidateStringXMLSATRequirementsWebServiceCompletedEventHandler(ByVal sender As Object, ByVal e As ValidateStringXMLSATRequirementsWebServiceCompletedEventArgs)
    
    ''' <summary>
    ''' Handler signature for the ValidateStringXMLSATRequirementsWebServiceB64 completion event.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.3761.0")>  _
    Public Delegate Sub ValidateStringXMLSATRequirementsWebServiceB64CompletedEventHandler(ByVal sender As Object, ByVal e As ValidateStringXMLSATRequirementsWebServiceB64CompletedEventArgs)
    
    ''' <summary>
    ''' XmlSerializer sends and reads these members by name, not by number. Renaming a member
    ''' changes the XML, and a response containing a name not listed here makes deserialization
    ''' throw InvalidOperationException.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.3761.0"),  _
     System.SerializableAttribute(),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://tempuri.org/")>  _
    Public Enum eCFDDirection
        ''' <summary>
        ''' Has the underlying value 0, so an unassigned eCFDDirection variable holds
        ''' FacturasEmitidas.
        ''' </summary>
        FacturasEmitidas
        ''' <summary>
        ''' Has the underlying value 1. Only the name travels in the XML.
        ''' </summary>
        FacturasRecibidas
        ''' <summary>
        ''' Has the underlying value 2, which is never sent. Reordering the members would change
        ''' these numbers for code that stores or compares them as integers.
        ''' </summary>
        RecibosEmitidos
    End Enum
    
    ''' <summary>
    ''' Serialized by member name, like eCFDDirection. An unrecognized name in a response fails
    ''' deserialization instead of falling back to a default.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.3761.0"),  _
     System.SerializableAttribute(),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://tempuri.org/")>  _
    Public Enum eImportStatusCFD
        ''' <summary>
        ''' Has the value 0, so a freshly declared eImportStatusCFD variable is Pendientes until it
        ''' is assigned.
        ''' </summary>
        Pendientes
        ''' <summary>
        ''' Has the value 1. With only two members, CType(5, eImportStatusCFD) still compiles and
        ''' yields an unnamed value that the serializer cannot write.
        ''' </summary>
        ConError
    End Enum
    
End Namespace
