' Carries the outcome of an asynchronous SatelliteSerialKeyInfo web service call to its completion
' handler. It stores the raw result array alongside the error, cancellation flag and caller state
' kept by the base class. The typed accessor checks for failure before it reads the first result.
Option Strict Off
Option Explicit On

Imports System
Imports System.ComponentModel
Imports System.Diagnostics
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.Xml.Serialization

'''<remarks/>
<System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.3761.0"),  _
 System.Diagnostics.DebuggerStepThroughAttribute()>  _
Public NotInheritable Class SatelliteSerialKeyInfoCompletedEventArgs
    Inherits System.ComponentModel.AsyncCompletedEventArgs
    
    ''' <summary>
    ''' Element 0 holds the service reply.
    ''' </summary>
    Private results() As Object
    
    Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
        MyBase.New(exception, cancelled, userState)
        Me.results = results
    End Sub
    
    '''<remarks/>
    Public Function SerialKeyInfos() As LORVAVEX.MINETRA.Satelites.Facturak.mx.com.minetra.www.CLS_SatelliteSerialKeyInfo()
        ' Throws if the call failed or was cancelled, so results is never read after an error.
        Me.RaiseExceptionIfNecessary
        ' Returns element 0 cast to the serial key info array type.
        Return CType(Me.results(0),LORVAVEX.MINETRA.Satelites.Facturak.mx.com.minetra.www.CLS_SatelliteSerialKeyInfo())
    End Function
End Class
