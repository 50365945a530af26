''' <summary>
''' Two event-argument classes carry the outcome of an asynchronous call that returns one Boolean:
''' the constructor keeps the results array, and GetResult checks for errors before unboxing its
''' first element.
''' </summary>
<System.Diagnostics.DebuggerStepThroughAttribute()>
<System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.3761.0")>
Public NotInheritable Class BooleanResultCompletedEventArgs
    Inherits System.ComponentModel.AsyncCompletedEventArgs

    ''' <summary>
    ''' Element 0 is read as the boxed Boolean result.
    ''' </summary>
    Private results() As Object

    Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
        MyBase.New(exception, cancelled, userState)
        Me.results = results
    End Sub

    Public Function GetResult() As Boolean
        ' Throws if the call failed or was cancelled, so results(0) is read only after a
        ' successful call.
        Me.RaiseExceptionIfNecessary()
        Return CType(Me.results(0), Boolean)
    End Function
End Class

<System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.3761.0")>
<System.Diagnostics.DebuggerStepThroughAttribute()>
Public NotInheritable Class BooleanResultAsyncCompletedEventArgs
    Inherits System.ComponentModel.AsyncCompletedEventArgs

    Private results() As Object

    ''' <summary>
    ''' Builds the same way as the class above and reads its result the same way.
    ''' </summary>
    Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
        MyBase.New(exception, cancelled, userState)
        Me.results = results
    End Sub

    Public Function GetResult() As Boolean
        Me.RaiseExceptionIfNecessary()
        Return CType(Me.results(0), Boolean)
    End Function
End Class
