Imports LORVAVEX.MINETRA.Satelites.Facturak
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.Facturak

''' <summary>
''' The CFDI 3.3 voucher that an operation becomes (CLS_OperacionBAL.Convert2Comprobante33): the
''' header's summary of transferred taxes.
''' </summary>
Public Class OperacionTests
    Implements IClassFixture(Of FacturakProject)

    Private ReadOnly Project As FacturakProject

    Public Sub New(ByVal Project As FacturakProject)
        Me.Project = Project
    End Sub

    ''' <summary>An invoice line of 100.00 at the given IVA rate.</summary>
    Private Shared Function Line(ByVal IvaPorciento As Decimal) As CLS_OperacionDetalleInfo
        Return New CLS_OperacionDetalleInfo With {.ClaveProdServ = "01010101", .ClaveUnidad = "H87", .Descripcion = "Articulo", .Cantidad = 1, .ValorUnitario = 100,
            .Importe = 100, .IvaPorciento = IvaPorciento, .IvaImporte = IvaPorciento}
    End Function

    <Fact>
    Public Sub LinesAtSixteenAndZeroPercentIvaGetOneSummaryEntryPerRate()
        Dim Sucursales As String = New LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA With {.ConnectionString = Project.ConnectionString}.GetHeaderTableName("eFact_Sucursales")
        LORVAVEX.EVRERA.DataAccess.SqlHelper.ExecuteNonQuery(String.Format("INSERT INTO [{0}] (Num_Doc, CVE_ENC, Nombre, CodigoPostal, ZonaHoraria) VALUES (1, 1, 'MATRIZ', '64000', '')", Sucursales), Project.ConnectionString)
        Dim Operacion As New CLS_OperacionInfo With {.Moneda = "MXN", .InvoiceDate = Today, .Subtotal = 200, .TotalImporte = 216}
        Operacion.Sucursal.Id = CInt(Project.Scalar(String.Format("SELECT ID FROM [{0}] WHERE Nombre = 'MATRIZ'", Sucursales)))
        Operacion.TipoComprobante.TipoCfd = TypeCFD.Ingreso
        Operacion.Receptor.Rfc = "XAXX010101000"
        Operacion.Detalle.AddRange({Line(16), Line(0)})
        Dim Config As CLS_GeneralConfigInfo = MOD_General.gGeneralConfig
        MOD_General.gGeneralConfig = New CLS_GeneralConfigInfo With {.CFDVersion = CLS_GeneralConfigInfo.eCFDVersion.CFD_33, .RegimenFiscal = "601"}
        Try
            Dim Cfdi = New CLS_OperacionBAL().Convert2Comprobante33(Operacion, New LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.DefaultBooks.CLS_CompaniaInfo With {.Rfc = "AAA010101AAA"}, Nothing)

            Dim Iva = Cfdi.Impuestos.Traslados.Traslado.Where(Function(Traslado) Traslado.Impuesto = "002")
            Assert.Equal({0.16D, 0D}, Iva.Select(Function(Traslado) CDec(Traslado.TasaOCuota)))
            Assert.Equal({16D, 0D}, Iva.Select(Function(Traslado) CDec(Traslado.Importe)))
        Finally
            MOD_General.gGeneralConfig = Config
        End Try
    End Sub
End Class
