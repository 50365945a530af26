' Wraps the outcome of an asynchronous project-information request so completion handlers can read
' it as an array of CLS_ProjectInfo.
Option Strict Off
Option Explicit On

Imports System
Imports System.ComponentModel
Imports System.Diagnostics
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.Xml.Serialization

'''<remarks/>
<System.Diagnostics.DebuggerStepThroughAttribute(), _
 System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.3761.0")> _
Public NotInheritable Class ProjectInfoCompletedEventArgs3
    Inherits System.ComponentModel.AsyncCompletedEventArgs
    
    ''' <summary>
    ''' Raw reply values; only the first element is ever read.
    ''' </summary>
    Private results() As Object
    
    Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
        MyBase.New(exception, cancelled, userState)
        Me.results = results
    End Sub
    
    '''<remarks/>
    Public Function GetResult() As LORVAVEX.MINETRA.Satelites.Facturak.mx.com.minetra.www.CLS_ProjectInfo()
        ' Throws for a failed or cancelled call before results is touched, so no value comes back
        ' from such a call.
        Me.RaiseExceptionIfNecessary
        ' Casts the first reply value to the typed array.
        Return CType(Me.results(0),LORVAVEX.MINETRA.Satelites.Facturak.mx.com.minetra.www.CLS_ProjectInfo())
    End Function
End Class
