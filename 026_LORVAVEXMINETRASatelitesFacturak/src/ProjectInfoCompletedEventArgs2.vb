' Carries the outcome of an asynchronous ProjectInfo service call to its handler, keeping the raw
' results array and exposing its first element as a CLS_ProjectInfo.
Option Strict Off
Option Explicit On

Imports System.ComponentModel

<System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.3761.0")>  _
<System.Diagnostics.DebuggerStepThroughAttribute()>  _
Public NotInheritable Class ProjectInfoCompletedEventArgs2
    Inherits System.ComponentModel.AsyncCompletedEventArgs
    
    Private results() As Object
    
    Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
        MyBase.New(exception, cancelled, userState)
        Me.results = results
    End Sub
    
    '''<remarks/>
    Public Function Result() As LORVAVEX.MINETRA.Satelites.Facturak.mx.com.minetra.www.CLS_ProjectInfo
        ' Throws the stored exception, or signals cancellation, before results is read, so a
        ' failed or cancelled call never returns a value.
        Me.RaiseExceptionIfNecessary
        Return CType(Me.results(0),LORVAVEX.MINETRA.Satelites.Facturak.mx.com.minetra.www.CLS_ProjectInfo)
    End Function
End Class
