Imports System.Collections.ObjectModel
Imports LORVAVEX.EVRERA.BusinessLayer

''' <summary>
''' ArgumentRequest reads a value from a command line that also holds other arguments.
''' </summary>
Public Class CommandLineArgumentTests

    <Fact>
    Public Sub AnEmptyArgumentIsPassedOver()
        Dim Args As New ReadOnlyCollection(Of String)({"LORVAVEX", "", "/USR=u1"})
        Assert.Equal("u1", CLS_ExecutableArguments.ArgumentRequest(Args, CLS_ExecutableArguments.ArgumentNames.USR))
    End Sub
End Class
