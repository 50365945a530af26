' Carries the results of asynchronous calls to a web service. Each EventArgs class keeps the
' object array the call returned, and passes the error, the cancellation flag and the caller's
' state to AsyncCompletedEventArgs. Each delegate is the handler signature for the matching
' completed event. Result calls RaiseExceptionIfNecessary before it casts element zero, so a
' handler that reads Result after a failed or cancelled call gets an exception, not a value. The
' constructors are Friend, so only code in the same assembly can build these arguments.
Option Strict Off
Option Explicit On

Imports System
Imports System.ComponentModel
Imports System.Data
Imports System.Diagnostics
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.Xml.Serialization

Namespace FacturakService
    
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.3761.0")>  _
    Partial Public Class UploadRPTFileCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        ''' <summary>
        ''' Raw return values of the call. Only element zero is ever read, as the service's return
        ''' value.
        ''' </summary>
        Private results() As Object
        
        ''' <summary>
        ''' The base class stores the exception, the flag and the state and exposes them as Error,
        ''' Cancelled and UserState. The array itself is kept as passed.
        ''' </summary>
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        Public ReadOnly Property Result() As Integer
            Get
                ' If Cancelled is set this throws InvalidOperationException. If Error is set it
                ' throws TargetInvocationException wrapping that error.
                Me.RaiseExceptionIfNecessary
                ' If element zero is Nothing, the conversion gives 0, not an error. A missing or
                ' empty array throws when it is indexed.
                Return CType(Me.results(0),Integer)
            End Get
        End Property
    End Class
    
    ''' <summary>
    ''' Handler signature for the upload's completed event. Read e.Error or e.Cancelled before
    ''' e.Result.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.3761.0")>  _
    Public Delegate Sub UploadRPTFileCompletedEventHandler(ByVal sender As Object, ByVal e As UploadRPTFileCompletedEventArgs)
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.3761.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute()>  _
    Partial Public Class ValidateSATRequirementsDetalladoCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        Public ReadOnly Property Result() As System.Data.DataTable
            Get
                Me.RaiseExceptionIfNecessary
                ' A Nothing element comes back as a Nothing table. An element of any other type
                ' throws InvalidCastException.
                Return CType(Me.results(0),System.Data.DataTable)
            End Get
        End Property
    End Class
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.3761.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute()>  _
    Partial Public Class ValidateSATRequirementsWebServiceCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        Public ReadOnly Property Result() As System.Data.DataTable
            Get
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(0),System.Data.DataTable)
            End Get
        End Property
    End Class
    
    ''' <summary>
    ''' Handler signature for the detailed validation's completed event. Its Result is a DataTable.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.3761.0")>  _
    Public Delegate Sub ValidateSATRequirementsDetalladoCompletedEventHandler(ByVal sender As Object, ByVal e As ValidateSATRequirementsDetalladoCompletedEventArgs)
    
    ''' <summary>
    ''' Handler signature for the web-service validation's completed event. Its Result is a
    ''' DataTable.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.3761.0")>  _
    Public Delegate Sub ValidateSATRequirementsWebServiceCompletedEventHandler(ByVal sender As Object, ByVal e As ValidateSATRequirementsWebServiceCompletedEventArgs)
    
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.3761.0")>  _
    Partial Public Class ValidateStringXMLSATRequirementsWebServiceB64CompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        Public ReadOnly Property Result() As String
            Get
                Me.RaiseExceptionIfNecessary
                ' With Option Strict Off, CType converts rather than only casting. A boxed number
                ' such as 5 would come back as the text "5".
                Return CType(Me.results(0),String)
            End Get
        End Property
    End Class
    
    ''' <summary>
    ''' Handler signature for the Base64 XML validation. It is the only one here whose Result is a
    ''' String.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.3761.0")>  _
    Public Delegate Sub ValidateStringXMLSATRequirementsWebServiceB64CompletedEventHandler(ByVal sender As Object, ByVal e As ValidateStringXMLSATRequirementsWebServiceB64CompletedEventArgs)
    
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.3761.0")>  _
    Partial Public Class ValidateStringXMLSATRequirementsWebServiceCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        Public ReadOnly Property Result() As System.Data.DataTable
            Get
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(0),System.Data.DataTable)
            End Get
        End Property
    End Class
    
    ''' <summary>
    ''' Handler signature for the XML string validation's completed event.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.3761.0")>  _
    Public Delegate Sub ValidateStringXMLSATRequirementsWebServiceCompletedEventHandler(ByVal sender As Object, ByVal e As ValidateStringXMLSATRequirementsWebServiceCompletedEventArgs)
End Namespace
