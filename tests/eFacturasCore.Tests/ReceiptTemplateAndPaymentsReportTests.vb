Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer
Imports LORVAVEX.MINETRA.Satelites.Facturak.Business
Imports LORVAVEX.MINETRA.Satelites.Facturak.Entity

''' <summary>
''' The payroll receipt book's template and the payments report of Guardata's reports, as the installer makes them.
''' </summary>
Public Class ReceiptTemplateAndPaymentsReportTests
    Implements IClassFixture(Of FacturakProject)

    Public Sub New(ByVal Project As FacturakProject)
    End Sub

    <Fact>
    Public Sub TheReceiptTemplateLaysTheFourthQuantityOnce()
        Dim Fields = New CLS_ReciboBAL().GetTemplateFieldCollection().GetArray()

        Assert.Single(Fields.Where(Function(f) f.FieldName = "cantidad_4"))
    End Sub

    <Fact>
    Public Sub ThePaymentsReportHelpsTheYearAndMonthWithTheirLists()
        Dim Id As Integer = CInt(New CLS_gMaestraBAL().GetOrCreateGenericPagosProveedoresClientes(0, "G", New CLS_gMaestraInfo.FieldNames, New CLS_Pago.FieldNames, New CLS_DoctoRelacionado.FieldNames))
        Dim Questions = New CLS_ReportBAL().GetReportVariables(Id)

        Assert.Equal(InternalBooks.CLS_AniosBAL.GetHelp_Anios(), Questions.Single(Function(q) q.FilterName = "Anio").HelpId)
        Assert.Equal(InternalBooks.CLS_MesesBAL.GetHelp_Meses(), Questions.Single(Function(q) q.FilterName = "Mes").HelpId)
        Assert.NotEqual(0, Questions.Single(Function(q) q.FilterName = "Anio").HelpId)
    End Sub
End Class
