' Completion data for an asynchronous ExisteCFDI call, pairing the base error, cancel and
' user-state values with the reply array whose first element is the Boolean answer.
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.ComponentModel

Namespace LicenseService

    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.7.3062.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute()>  _
    Public Class ExisteCFDICompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs

        Private results() As Object

        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub

        Public ReadOnly Property Result() As Boolean
            Get
                Me.RaiseExceptionIfNecessary
                ' CType turns a Nothing slot into False, so an empty reply reads the same as a
                ' negative answer.
                Return CType(Me.results(0),Boolean)
            End Get
        End Property
    End Class

End Namespace
