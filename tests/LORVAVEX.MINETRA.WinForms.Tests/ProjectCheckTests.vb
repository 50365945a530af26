Imports LORVAVEX.EVRERA.BusinessLayer

''' <summary>
''' The project check (Chk_Net.BusinessLayer.CLS_Project) that brings a project's databases up
''' to date in numbered steps, and can be resumed from the step that failed.
''' </summary>
Public Class ProjectCheckTests

    Private Shared Function UnreachableProject() As CLS_Config99
        ' Port 1 of this machine: nothing listens there, so every connection is refused at once.
        Return New CLS_Config99() With {.Server = "127.0.0.1,1", .Username = "sa", .Password = "x", .DbSystem = "ebookdoc", .ServerPassword = "127.0.0.1,1", .UsernamePassword = "sa", .PasswordPassword = "x", .DbPass = "pass", .ServerEstuder = "127.0.0.1,1", .UsernameEstuder = "sa", .PasswordEstuder = "x", .DbEstuder = "estuder"}
    End Function

    <Fact>
    Public Sub ProjectCheckNeedsALoadedProject()
        Dim check As New LORVAVEX.MINETRA.Chk_Net.BusinessLayer.CLS_Project()
        Dim noProject As LORVAVEX.MINETRA.CoreFoundation.CHK_NET.EntityObjects.CLS_ProjectInfo = Nothing
        Dim ex = Assert.Throws(Of Exception)(Sub() check.VerifyProjectDatabases(noProject))
        Assert.Equal("El proyecto no ha sido cargado", ex.Message)
    End Sub

    <Fact>
    Public Sub FailedCheckResumesAtTheStepThatFailed()
        Dim check As New LORVAVEX.MINETRA.Chk_Net.BusinessLayer.CLS_Project()
        Dim config As CLS_Config99 = UnreachableProject()

        ' Steps 1 and 2 complete; step 3 (the connection) fails.
        Assert.ThrowsAny(Of Exception)(Sub() check.VerifyProjectDatabases(config))
        Assert.Equal(3, check.Step)
        Assert.Equal(20, check.ProgressRow.Value)
        Assert.StartsWith("Paso 3 de 14", check.ProgressRow.Message)

        ' The retry repeats no step done and stops again at the connection.
        Assert.ThrowsAny(Of Exception)(Sub() check.VerifyProjectDatabases(config))
        Assert.Equal(3, check.Step)
        Assert.Equal(20, check.ProgressRow.Value)
        Assert.StartsWith("Paso 3 de 14", check.ProgressRow.Message)
    End Sub

End Class
