Imports LORVAVEX.MINETRA.Satelites.Facturak

''' <summary>
''' The Soldenia import's detail file of an invoice (CLS_SoldeniaInterfaseBAL.GetInfoDetailsFromFile):
''' fixed-width item lines, and label lines that mark the items after them.
''' </summary>
Public Class SoldeniaImportTests

    ''' <summary>An invoice item line: group, code, quantity, description, list price and amount with two implied decimals.</summary>
    Private Shared Function Item(ByVal Code As String, ByVal Quantity As Integer, ByVal Description As String, ByVal Amount As Integer) As String
        Return "GRP0001" & Code.PadRight(13) & Code.PadRight(6) & New String("0"c, 7) & New String("0"c, 5) & New String(" "c, 6) &
            Quantity.ToString("00000") & New String(" "c, 5) & Description.PadRight(30) & "16" & New String(" "c, 8) &
            Amount.ToString("0000000") & Amount.ToString("0000000000")
    End Function

    ''' <summary>The items after a BONIFICACION line are bonus items: kept, marked as such and left out of the CFD; the label is no item.</summary>
    <Fact>
    Public Sub TheItemsAfterABonusLabelAreLeftOutOfTheCfd()
        Dim Detail As String = Path.Combine(Path.GetTempPath(), "efcsol_" & Guid.NewGuid().ToString("N") & ".log")
        File.WriteAllLines(Detail, {Item("TOR-10", 2, "Tornillo", 2500), "BONIFICACION".PadRight(111), Item("TUE-8", 1, "Tuerca", 300)})
        Dim Info As New CLS_FileInfo With {.FileDetalle = Detail, .TypeOperacion = TypeCFD.Ingreso}
        Try
            Call New BusinessLayer.Soldenia.CLS_SoldeniaInterfaseBAL().GetInfoDetailsFromFile(Info)
        Finally
            File.Delete(Detail)
        End Try

        Assert.Equal({"TOR-10", "TUE-8"}, Info.Detalle.Select(Function(Line) Line.Identificacion))
        Assert.False(Info.Detalle(0).ExcluirDelCFD)
        Assert.Equal("BONIFICACION", Info.Detalle(1).ClaveGrupo)
        Assert.True(Info.Detalle(1).ExcluirDelCFD)
    End Sub
End Class
