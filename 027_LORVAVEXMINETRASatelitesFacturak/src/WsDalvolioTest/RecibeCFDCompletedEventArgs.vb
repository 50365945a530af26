' Carries the outcome of an asynchronous RecibeCFD call to handlers of the delegate declared
' below. The base class keeps the error, cancellation flag and caller state, while the reply array
' stays here until Result reads it.
Option Strict On
Option Explicit On


Namespace WsDalvolioTest
    
    ''' <summary>
    ''' The service's string reply is element 0 of results.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.7.3062.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute()>  _
    Public Class RecibeCFDCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        ''' <summary>
        ''' Holds the caller's array reference, not a copy.
        ''' </summary>
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        '''<remarks/>
        Public ReadOnly Property Result() As String
            Get
                ' Throws the stored error, or reports cancellation, before results is read.
                Me.RaiseExceptionIfNecessary
                ' A Nothing element yields Nothing, a non-String element throws
                ' InvalidCastException, and an empty array throws IndexOutOfRangeException.
                Return CType(Me.results(0),String)
            End Get
        End Property
    End Class
    
    ''' <summary>
    ''' Handlers receive the sender and these arguments, and should read Result only after checking
    ''' Error or Cancelled.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.3761.0")>  _
    Public Delegate Sub RecibeCFDCompletedEventHandler(ByVal sender As Object, ByVal e As RecibeCFDCompletedEventArgs)
    
End Namespace
