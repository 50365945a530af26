'''<remarks/>
<System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.3761.0"), _
 System.Diagnostics.DebuggerStepThroughAttribute()> _
Public NotInheritable Class IntCompletedArgs
    Inherits System.ComponentModel.AsyncCompletedEventArgs

    ''' <summary>
    ''' Holds the raw return values of the finished call. Only element 0 is ever read, so the array
    ''' needs at least one element when a result is requested.
    ''' </summary>
    Private results() As Object

    Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
        ' The base class keeps the error, the cancel flag and the caller's state object, which
        ' RaiseExceptionIfNecessary checks later.
        MyBase.New(exception, cancelled, userState)
        Me.results = results
    End Sub

    '''<remarks/>
    Public Function GetIntResult() As Integer
        ' Throws if the call failed or was cancelled, so element 0 is read only after a successful
        ' call.
        Me.RaiseExceptionIfNecessary()
        ' A Nothing element converts to 0 here instead of throwing. An empty array raises
        ' IndexOutOfRangeException, and a Nothing array raises NullReferenceException.
        Return CType(Me.results(0), Integer)
    End Function
End Class

'''<remarks/>
<System.Diagnostics.DebuggerStepThroughAttribute(), _
 System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.3761.0")> _
Public NotInheritable Class IntegerCompletedArgs
    Inherits System.ComponentModel.AsyncCompletedEventArgs

    ''' <summary>
    ''' Laid out like IntCompletedArgs: results(0) carries the integer reply.
    ''' </summary>
    Private results() As Object

    Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
        MyBase.New(exception, cancelled, userState)
        Me.results = results
    End Sub

    '''<remarks/>
    Public Function GetIntegerResult() As Integer
        ' This must run before the index read, so a cancelled or failed call raises its error
        ' instead of returning a value.
        Me.RaiseExceptionIfNecessary()
        Return CType(Me.results(0), Integer)
    End Function
End Class

'''<remarks/>
<System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.3761.0"), _
 System.Diagnostics.DebuggerStepThroughAttribute()> _
Public NotInheritable Class ServerInfoCompletedArgs
    Inherits System.ComponentModel.AsyncCompletedEventArgs

    Private results() As Object

    Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
        MyBase.New(exception, cancelled, userState)
        ' The array reference itself is stored, not a copy, so later changes to that array by the
        ' caller show through.
        Me.results = results
    End Sub

    '''<remarks/>
    Public Function GetServerInfo() As LORVAVEX.MINETRA.Satelites.Facturak.mx.com.minetra.www.CLS_ServerInfo
        Me.RaiseExceptionIfNecessary()
        ' Because this is a reference type, a Nothing element comes back as Nothing, and callers
        ' must check it before use.
        Return CType(Me.results(0), LORVAVEX.MINETRA.Satelites.Facturak.mx.com.minetra.www.CLS_ServerInfo)
    End Function
End Class

'''<remarks/>
<System.Diagnostics.DebuggerStepThroughAttribute(), _
 System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.3761.0")> _
Public NotInheritable Class BoolCompletedArgs
    Inherits System.ComponentModel.AsyncCompletedEventArgs

    Private results() As Object

    Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
        MyBase.New(exception, cancelled, userState)
        Me.results = results
    End Sub

    '''<remarks/>
    Public Function GetBoolResult() As Boolean
        Me.RaiseExceptionIfNecessary()
        ' A Nothing element converts to False, which cannot be told apart from a genuine False
        ' reply.
        Return CType(Me.results(0), Boolean)
    End Function
End Class

'''<remarks/>
<System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.3761.0"), _
 System.Diagnostics.DebuggerStepThroughAttribute()> _
Public NotInheritable Class NumberCompletedArgs
    Inherits System.ComponentModel.AsyncCompletedEventArgs

    Private results() As Object

    Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
        MyBase.New(exception, cancelled, userState)
        Me.results = results
    End Sub

    '''<remarks/>
    Public Function GetNumberResult() As Integer
        Me.RaiseExceptionIfNecessary()
        ' As with the other integer wrappers, a Nothing element reads as 0.
        Return CType(Me.results(0), Integer)
    End Function
End Class
