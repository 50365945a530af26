' Completion data for an asynchronous GetSerialTable call: the error, cancel flag and user state
' go to AsyncCompletedEventArgs, the reply array stays here, and Result returns its first element
' as a DataTable.
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.ComponentModel

Namespace LicenseService

    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.7.3062.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute()>  _
    Public Class GetSerialTableCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs

        Private results() As Object

        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub

        Public ReadOnly Property Result() As System.Data.DataTable
            Get
                ' Any error or cancellation surfaces as an exception here rather than as a Nothing
                ' table.
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(0),System.Data.DataTable)
            End Get
        End Property
    End Class

End Namespace
