Option Strict Off
Option Explicit On

''' <summary>
''' Completion delegates and arguments of ReportXmlClient's Async operations, as its
''' On*OperationCompleted methods raise them; the Boolean results are read like
''' BoolResultCompletedEventArgs's.
''' </summary>
Public Delegate Sub JuntaTrozosXMLCompletedEventHandler(ByVal sender As Object, ByVal e As BoolResultCompletedEventArgs)

Public Delegate Sub EscribeXMLCompletedEventHandler(ByVal sender As Object, ByVal e As EscribeXMLCompletedEventArgs)

Public Delegate Sub EscribeXMLTempCompletedEventHandler(ByVal sender As Object, ByVal e As EscribeXMLTempCompletedEventArgs)

Public Delegate Sub ExisteRPTCompletedEventHandler(ByVal sender As Object, ByVal e As ExisteRPTCompletedEventArgs)

Public Delegate Sub BorraXMLTempCompletedEventHandler(ByVal sender As Object, ByVal e As BorraXMLTempCompletedEventArgs)

Public Delegate Sub GetTempCompletedEventHandler(ByVal sender As Object, ByVal e As StringResultCompletedEventArgs)

Public NotInheritable Class EscribeXMLCompletedEventArgs
    Inherits System.ComponentModel.AsyncCompletedEventArgs

    Private results() As Object

    Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
        MyBase.New(exception, cancelled, userState)
        Me.results = results
    End Sub

    Public Function GetBoolResult() As Boolean
        Me.RaiseExceptionIfNecessary
        Return CType(Me.results(0), Boolean)
    End Function
End Class

Public NotInheritable Class EscribeXMLTempCompletedEventArgs
    Inherits System.ComponentModel.AsyncCompletedEventArgs

    Private results() As Object

    Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
        MyBase.New(exception, cancelled, userState)
        Me.results = results
    End Sub

    Public Function GetBoolResult() As Boolean
        Me.RaiseExceptionIfNecessary
        Return CType(Me.results(0), Boolean)
    End Function
End Class

Public NotInheritable Class ExisteRPTCompletedEventArgs
    Inherits System.ComponentModel.AsyncCompletedEventArgs

    Private results() As Object

    Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
        MyBase.New(exception, cancelled, userState)
        Me.results = results
    End Sub

    Public Function GetBoolResult() As Boolean
        Me.RaiseExceptionIfNecessary
        Return CType(Me.results(0), Boolean)
    End Function
End Class

Public NotInheritable Class BorraXMLTempCompletedEventArgs
    Inherits System.ComponentModel.AsyncCompletedEventArgs

    Private results() As Object

    Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
        MyBase.New(exception, cancelled, userState)
        Me.results = results
    End Sub

    Public Function GetBoolResult() As Boolean
        Me.RaiseExceptionIfNecessary
        Return CType(Me.results(0), Boolean)
    End Function
End Class
