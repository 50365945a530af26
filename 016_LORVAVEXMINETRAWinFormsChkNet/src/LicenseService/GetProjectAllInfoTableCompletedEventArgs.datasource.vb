' Completion data for an asynchronous GetProjectAllInfoTable call, holding the reply array from
' the caller and exposing its first element as a DataTable.
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.ComponentModel

Namespace LicenseService

    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.7.3062.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute()>  _
    Public Class GetProjectAllInfoTableCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs

        Private results() As Object

        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub

        Public ReadOnly Property Result() As System.Data.DataTable
            Get
                ' Rethrows a stored error wrapped in TargetInvocationException, or throws if
                ' Cancelled is True, before the table is touched.
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(0),System.Data.DataTable)
            End Get
        End Property
    End Class

End Namespace
