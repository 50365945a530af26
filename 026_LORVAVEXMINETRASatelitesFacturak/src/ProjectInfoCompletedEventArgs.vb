''' <summary>
''' Holds the outcome of an asynchronous project-info web service call: the constructor keeps the
''' raw result array with the error, cancellation flag and user state, and GetProjectInfo casts the
''' first element.
''' </summary>
<System.Diagnostics.DebuggerStepThrough(), _
 System.CodeDom.Compiler.GeneratedCode("System.Web.Services", "4.8.3761.0")> _
Public Class ProjectInfoCompletedEventArgs
    Inherits System.ComponentModel.AsyncCompletedEventArgs

    Private _results() As Object

    Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
        MyBase.New(exception, cancelled, userState)
        Me._results = results
    End Sub

    Public Function GetProjectInfo() As LORVAVEX.MINETRA.Satelites.Facturak.mx.com.minetra.www.CLS_ProjectInfo
        ' Throws the stored error, or signals cancellation, before the result array is read.
        Me.RaiseExceptionIfNecessary()
        Return CType(Me._results(0), LORVAVEX.MINETRA.Satelites.Facturak.mx.com.minetra.www.CLS_ProjectInfo)
    End Function
End Class
