Imports LORVAVEX.MINETRA.Satelites.Facturak

''' <summary>
''' SetNullToDefaultValues gives blank cells of an imported data set a default value.
''' </summary>
Public Class BlankCellDefaultsTests

    <Fact>
    Public Sub ABlankLongCellGetsZeroAndTheRestAreStillFilled()
        Dim Data As New DataSet()
        Dim Table As DataTable = Data.Tables.Add("Comprobante")
        Table.Columns.Add("Folio", GetType(Long))
        Table.Columns.Add("Serie", GetType(String))
        Table.Rows.Add(DBNull.Value, DBNull.Value)

        Assert.Equal(1, MOD_Funciones.SetNullToDefaultValues(Data))
        Assert.Equal(0L, Table.Rows(0)("Folio"))
        Assert.Equal(" ", Table.Rows(0)("Serie"))
    End Sub
End Class
