' Carries the outcome of asynchronous web service calls to their completion handlers. Each class
' joins the base completion data (error, cancellation flag and caller state) with a results array
' that holds the call's return value. A handler should check Error or Cancelled first, or read
' Result inside a Try. Result rethrows any stored failure before it casts element zero of the
' array. The classes share no state, and each instance keeps only the array passed to its
' constructor.
Option Strict Off
Option Explicit On

Imports System
Imports System.ComponentModel
Imports System.Diagnostics
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.Xml.Serialization

Namespace LicenseService
    
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.7.3062.0")>  _
    Public Class ObtenCategoriasDeBibliotecasCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        ''' <summary>
        ''' Only element zero of this array is ever read. An array that is Nothing or empty
        ''' therefore fails when Result is read on a successful call, not when the object is built.
        ''' </summary>
        Private results() As Object
        
        ''' <summary>
        ''' This constructor is Friend, so only this assembly can create these objects. The base
        ''' constructor keeps exception, cancelled and userState for the Error, Cancelled and
        ''' UserState properties.
        ''' </summary>
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        Public ReadOnly Property Result() As CLS_LibraryInfo()
            Get
                ' Throws before the cast if the call failed or was cancelled. A stored error comes
                ' back wrapped in a TargetInvocationException, and a cancellation raises
                ' InvalidOperationException, so the results array is never touched in either case.
                Me.RaiseExceptionIfNecessary
                ' If element zero holds Nothing, Result is Nothing rather than an empty array, so
                ' check for Nothing before looping.
                Return CType(Me.results(0),CLS_LibraryInfo())
            End Get
        End Property
    End Class
    
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.7.3062.0")>  _
    Public Class ObtenLicenciasBibliotecasCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        Public ReadOnly Property Result() As CLS_LibraryInfo()
            Get
                Me.RaiseExceptionIfNecessary
                ' Follows the same guard-then-cast order as the class above and returns the same
                ' element type.
                Return CType(Me.results(0),CLS_LibraryInfo())
            End Get
        End Property
    End Class
    
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.7.3062.0")>  _
    Public Class ObtenProyectosBibliotecasCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        Public ReadOnly Property Result() As CLS_ProjectInfo()
            Get
                Me.RaiseExceptionIfNecessary
                ' If element zero holds something other than a CLS_ProjectInfo array, this cast
                ' throws InvalidCastException.
                Return CType(Me.results(0),CLS_ProjectInfo())
            End Get
        End Property
    End Class
    
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.7.3062.0")>  _
    Public Class PuedeTibrarCFDICompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        Public ReadOnly Property Result() As String
            Get
                Me.RaiseExceptionIfNecessary
                ' Converting Nothing to String gives Nothing, so a successful call can still yield
                ' a null Result.
                Return CType(Me.results(0),String)
            End Get
        End Property
    End Class
    
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.7.3062.0")>  _
    Public Class RecuperaCFDICompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        Public ReadOnly Property Result() As String
            Get
                Me.RaiseExceptionIfNecessary
                ' Same as the string result above: the guard runs first, and a Nothing element
                ' comes back as Nothing.
                Return CType(Me.results(0),String)
            End Get
        End Property
    End Class
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.7.3062.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute()>  _
    Public Class RegisterCFDICompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        Public ReadOnly Property Result() As Boolean
            Get
                Me.RaiseExceptionIfNecessary
                ' Converting a Nothing element to Boolean gives False, so a missing value and a
                ' False reply look the same here.
                Return CType(Me.results(0),Boolean)
            End Get
        End Property
    End Class
    
End Namespace
