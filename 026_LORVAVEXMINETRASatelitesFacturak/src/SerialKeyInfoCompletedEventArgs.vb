''' <summary>
''' Holds the outcome of an asynchronous serial-key-info web service call. The constructor stores
''' the raw results array along with the error and cancellation state, and GetKeyInfo returns the
''' first element as the typed key info.
''' </summary>
<System.Diagnostics.DebuggerStepThrough(), _
 System.CodeDom.Compiler.GeneratedCode("System.Web.Services", "4.8.3761.0")> _
Public NotInheritable Class SerialKeyInfoCompletedEventArgs
    Inherits System.ComponentModel.AsyncCompletedEventArgs

    Private results As Object()

    Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
        MyBase.New(exception, cancelled, userState)
        Me.results = results
    End Sub

    '''<remarks/>
    Public Function GetKeyInfo() As LORVAVEX.MINETRA.Satelites.Facturak.mx.com.minetra.www.CLS_SatelliteSerialKeyInfo
        ' Throws when the call failed or was cancelled, so results(0) is read only after a
        ' successful call.
        Me.RaiseExceptionIfNecessary()
        Return CType(Me.results(0), LORVAVEX.MINETRA.Satelites.Facturak.mx.com.minetra.www.CLS_SatelliteSerialKeyInfo)
    End Function
End Class
