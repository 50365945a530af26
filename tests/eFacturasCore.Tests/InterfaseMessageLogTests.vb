Imports LORVAVEX.MINETRA.Satelites.Facturak

''' <summary>
''' The interface's message log (MOD_Interfase): later steps find an operation's row by its
''' series and control number.
''' </summary>
Public Class InterfaseMessageLogTests

    <Fact>
    Public Sub AStepFindsTheRowOfAPaddedControlNumber()
        MOD_Interfase.InitMessageLogTable()
        Dim Operacion As New EntityObjects.CLS_InterfaseGenericOperationInfo With {.NumeroControl = "  1001"}
        Operacion.Serie.Serie = "A"

        MOD_Interfase.SetNewMensaje(Operacion, 0, False)
        MOD_Interfase.SetNewMensaje(Operacion, 1, True, "Timbrado")

        Dim Row As DataRow = MOD_Interfase.dtMENSAJES.Rows.Cast(Of DataRow)().Single()
        Assert.Equal("Timbrado", Row("Mensaje"))
        Assert.True(CBool(Row("Status1")))
    End Sub
End Class
