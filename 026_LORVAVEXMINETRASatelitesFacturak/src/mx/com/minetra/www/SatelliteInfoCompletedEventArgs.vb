' Carries the outcome of an asynchronous satellite-info web service call to its completion
' handler. The base class holds the error, cancellation flag and user state, while this class
' keeps the returned payload, which callers read through GetSatelliteInfos.
Option Strict Off
Option Explicit On

Imports System
Imports System.ComponentModel
Imports System.Diagnostics
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.Xml.Serialization

Namespace mx.com.minetra.www

    <System.Diagnostics.DebuggerStepThrough(),
     System.CodeDom.Compiler.GeneratedCode("System.Web.Services", "4.8.3761.0")>
    Public NotInheritable Class SatelliteInfoCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs

        ''' <summary>
        ''' Only element zero is read, as the satellite info array.
        ''' </summary>
        Private results As Object()

        Friend Sub New(ByVal results As Object(), ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub

        '''<remarks/>
        Public Function GetSatelliteInfos() As LORVAVEX.MINETRA.Satelites.Facturak.mx.com.minetra.www.CLS_SatelliteInfo()
            ' Throws when the call failed or was cancelled, so the results are never read in those
            ' cases.
            Me.RaiseExceptionIfNecessary()
            Return CType(Me.results(0), LORVAVEX.MINETRA.Satelites.Facturak.mx.com.minetra.www.CLS_SatelliteInfo())
        End Function
    End Class

End Namespace
