' Loads one invoice operation from the header table of its book and returns it as a new
' CLS_OperacionInfo with its detail lines attached. The table name is resolved from the serie's
' BookId through CLS_MAESTRA, the row is fetched by Id with a formatted query, and its columns are
' mapped onto the header, issuer, receptor and tax fields. Serie, FolioSerie, BookId and
' TipoComprobante are copied from the caller's object, not read from the row. Detail lines come
' from GetOperacionDetalle, which receives the freshly built object. When no row matches, Nothing
' is returned.
Imports LORVAVEX.MINETRA.Satelites.Facturak.DatabaseNomenclature
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer
Imports LORVAVEX.MINETRA.TIPS.Menus
Imports LORVAVEX.EVRERA.DataAccess
Imports LORVAVEX.CFDLib
Imports System.Data.SqlClient

Partial Public Class CLS_OperacionDAO
    Inherits CLS_BaseDataObject

    ''' <summary>
    ''' OperacionInfo and its Serie must be set, since Serie.BookId is read before any query runs.
    ''' TipoInfo is not used here and is only handed on to GetOperacionDetalle.
    ''' </summary>
    Public Function GetOperacion(ByVal TipoInfo As CLS_TipoComprobanteInfo, ByVal OperacionInfo As CLS_OperacionInfo) As CLS_OperacionInfo
        Try
            Dim _OperacionInfo As CLS_OperacionInfo = Nothing
            Dim _HeaderTableName As String
            Dim _Dt As DataTable
            Dim _Row As DataRow
            ' The header table differs per book, so its name is looked up on every call with this
            ' DAO's connection string and then placed straight into the query text.
            _HeaderTableName = (New CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA With {.ConnectionString = Me.ConnectionString}).GetHeaderTableName(OperacionInfo.Serie.BookId)
            ' Id is formatted into the SQL as text, so for Id 42 in table T the query is "SELECT
            ' *, TC_Departamento from T WHERE ID = 42"; only the first returned row is used.
            _Dt = SqlHelper.ExecuteDatatable(String.Format("SELECT *, TC_Departamento from {0} WHERE ID = {1}", _HeaderTableName, OperacionInfo.Id), Me.ConnectionString)
            If _Dt IsNot Nothing Then
                ' With no matching row _OperacionInfo stays Nothing and is returned as is, so
                ' callers must check for Nothing.
                If _Dt.Rows.Count > 0 Then
                    _Row = _Dt.Rows(0)
                    _OperacionInfo = New CLS_OperacionInfo
                    With _OperacionInfo
                        ' id and FECHA_FACTURA are assigned without a DBNull check, so both
                        ' columns must hold values or the conversion raises and the exception
                        ' reaches the caller.
                        .Id = _Row("id")
                        .FechaFactura = _Row("FECHA_FACTURA")
                        ' Text columns go through ToString, which turns a DBNull into an empty
                        ' string, so these properties get "" rather than Nothing for null columns.
                        .FormaPago = _Row("FORMA_DE_PAGO").ToString
                        .CondicionesPago = _Row("TC_CONDI_PAGO").ToString
                        .MotivoDescuento = _Row("MOTIVO_DESC").ToString
                        .MetodoPago = _Row("METODO_PAGO").ToString
                        ' Moneda is trimmed while the payment text fields above keep any padding
                        ' from the column.
                        .Moneda = _Row("TC_CLASIF").ToString.Trim
                        ' IIf evaluates both branches, but the null test guards the result: a null
                        ' PARIDAD yields 0, otherwise the stored value is used.
                        .Paridad = IIf(Not IsDBNull(_Row("PARIDAD")), _Row("PARIDAD"), 0)
                        'DATOS EXPEDIDO POR
                        .ExpedidoEn.Nombre = _Row("EX_NOMBRE").ToString
                        ' Issuer address fields are copied untrimmed, unlike the receptor fields
                        ' below.
                        .ExpedidoEn.Calle = _Row("EX_CALLE").ToString
                        .ExpedidoEn.NoExterior = _Row("EX_NOEXT").ToString
                        .ExpedidoEn.NoInterior = _Row("EX_NOINT").ToString
                        .ExpedidoEn.Referencia = _Row("EX_REFERENCIA").ToString
                        .ExpedidoEn.Colonia = _Row("EX_COLONIA").ToString 'COLONIA
                        .ExpedidoEn.Localidad = _Row("EX_LOCALIDAD").ToString 'LOCALIDAD
                        .ExpedidoEn.Municipio = _Row("EX_MUNI").ToString
                        .ExpedidoEn.Estado = _Row("EX_ESTADO").ToString
                        .ExpedidoEn.Pais = _Row("EX_PAIS").ToString
                        .ExpedidoEn.CodigoPostal = _Row("EX_CP").ToString
                        .ExpedidoEn.LugarExpedicion = _Row("LUGAR_EXPEDICION").ToString
                        'DATOS CLIENTE
                        .Receptor.ClaveCliente = _Row("CVE_CLIE").ToString.Trim
                        ' Receptor fields are all trimmed; the locality, municipality, state and
                        ' country come from the CI_NOMB, MU_NOMB, ES_NOMB and PA_NOMB columns.
                        .Receptor.Rfc = _Row("TC_RFC").ToString.Trim
                        .Receptor.NombreComercial = _Row("TC_CTNU").ToString.Trim
                        .Receptor.RazonSocial = _Row("TC_NOMBRE").ToString.Trim
                        .Receptor.DomicilioFical.Calle = _Row("TC_DOM").ToString.Trim 'DOMICILIO
                        .Receptor.DomicilioFical.noExterior = _Row("TC_NOEXT").ToString.Trim
                        .Receptor.DomicilioFical.noInterior = _Row("TC_NOINT").ToString.Trim
                        .Receptor.DomicilioFical.Referencia = _Row("TC_REFERENCIA").ToString.Trim
                        .Receptor.DomicilioFical.Colonia = _Row("TC_COL").ToString.Trim
                        .Receptor.DomicilioFical.Localidad = _Row("CI_NOMB").ToString.Trim
                        .Receptor.DomicilioFical.Municipio = _Row("MU_NOMB").ToString.Trim
                        .Receptor.DomicilioFical.Estado = _Row("ES_NOMB").ToString.Trim
                        .Receptor.DomicilioFical.Pais = _Row("PA_NOMB").ToString.Trim
                        .Receptor.DomicilioFical.CodigoPostal = _Row("TC_CP").ToString.Trim
                        .Receptor.Email = _Row("CObsDef").ToString.Trim
                        'totales
                        .Subtotal = IIf(Not IsDBNull(_Row("SUBTOTAL")), _Row("SUBTOTAL"), 0)
                        ' Each total falls back to 0 when null, so a missing amount reads the same
                        ' as a zero amount.
                        .DescuentoImporte = IIf(Not IsDBNull(_Row("MONTO_DESC")), _Row("MONTO_DESC"), 0)
                        .TasaIva = IIf(Not IsDBNull(_Row("TASA_IVA")), _Row("TASA_IVA"), 0)
                        .TotalIva = IIf(Not IsDBNull(_Row("IMPUES")), _Row("IMPUES"), 0)
                        .TotalImporte = IIf(Not IsDBNull(_Row("TOTAL")), _Row("TOTAL"), 0)
                        .IvaRetenido = IIf(Not IsDBNull(_Row("IvaRetenido")), _Row("IvaRetenido"), 0)
                        .IsrRetenido = IIf(Not IsDBNull(_Row("IsrRetenido")), _Row("IsrRetenido"), 0)
                        ' These optional columns are assigned only when not null; otherwise the
                        ' property keeps whatever value the new object starts with.
                        If Not IsDBNull(_Row("ISHPorciento")) Then
                            .ISHPorciento = _Row("ISHPorciento")
                        End If
                        If Not IsDBNull(_Row("ImpLocRetenido")) Then
                            .ImpLocRetenidoDescripcion = _Row("ImpLocRetenido")
                        End If
                        If Not IsDBNull(_Row("ImpLocRetenidoTasa")) Then
                            .ImpLocRetenidoTasa = _Row("ImpLocRetenidoTasa")
                        End If
                        If Not IsDBNull(_Row("ImpLocRetenidoImporte")) Then
                            .ImpLocRetenidoImporte = _Row("ImpLocRetenidoImporte")
                        End If
                        If Not IsDBNull(_Row("ImpLocTrasladado")) Then
                            .ImpLocTrasladoDescripcion = _Row("ImpLocTrasladado")
                        End If
                        If Not IsDBNull(_Row("ImpLocTrasladadoTasa")) Then
                            .ImpLocTrasladoTasa = _Row("ImpLocTrasladadoTasa")
                        End If
                        If Not IsDBNull(_Row("ImpLocTrasladadoImporte")) Then
                            .ImpLocTrasladoImporte = _Row("ImpLocTrasladadoImporte")
                        End If
                        ' A null IsGenerated is read as False.
                        .IsGenerated = IIf(Not IsDBNull(_Row("IsGenerated")), _Row("IsGenerated"), False)
                        ' Identity fields come from the caller's object, and BookId is taken from
                        ' its Serie, the same value used to find the header table.
                        .Serie = OperacionInfo.Serie
                        .FolioSerie = OperacionInfo.FolioSerie
                        .BookId = OperacionInfo.Serie.BookId
                        .TipoComprobante = OperacionInfo.TipoComprobante
                        .NumCtaPago = _Row("TC_CTAPTU").ToString.Trim
                        .FolioFiscalOriginal = _Row("TC_FOLFIS").ToString.Trim
                        .SerieFolioFiscalOriginal = _Row("cxcSerieFolioFiscalOriginal").ToString.Trim
                        If Not IsDBNull(_Row("FECHA_FOLIO_FISCAL_ORIGINAL")) Then
                            .FechaFolioFiscalOriginal = _Row("FECHA_FOLIO_FISCAL_ORIGINAL")
                        End If
                        If Not IsDBNull(_Row("MONTO_FOLIO_FISCAL_ORIGINAL")) Then
                            .MontoFolioFiscalOriginal = _Row("MONTO_FOLIO_FISCAL_ORIGINAL")
                        End If
                        If Not IsDBNull(_Row("TC_Departamento")) Then
                            .Departamento = _Row("TC_Departamento")
                        End If
                        If Not IsDBNull(_Row("TC_CveCtaContable")) Then
                            .CveCtaContable = _Row("TC_CveCtaContable")
                        End If
                        If Not IsDBNull(_Row("TipoRelacionCFDIRelacionado")) Then
                            .TipoRelacionCFDIRelacionado = _Row("TipoRelacionCFDIRelacionado")
                        End If
                        If Not IsDBNull(_Row("UUIDCFDIRelacionado")) Then
                            .UUIDCFDIRelacionado = _Row("UUIDCFDIRelacionado")
                        End If
                        If Not IsDBNull(_Row("ResidenciaFiscal")) Then 'Residencia Fiscal
                            .ResidenciaFiscal = _Row("ResidenciaFiscal")
                        End If
                        If Not IsDBNull(_Row("NumRegIdTrib")) Then 'NumRegIdTrib
                            .NumRegIdTrib = _Row("NumRegIdTrib")
                        End If
                        If Not IsDBNull(_Row("UsoCFDI")) Then 'Uso del CFDI
                            .UsoCFDI = _Row("UsoCFDI")
                        End If
                        ' The UUID is read from the TC_TFXML column.
                        .UUID = _Row("TC_TFXML").ToString.Trim
                        .cxcFolioPoliza = _Row("cxcFolioPoliza").ToString.Trim
                        .cxcFolioPolizaCanc = _Row("cxcFolioPolizaCanc").ToString.Trim
                        .CveCtaContablePago = _Row("CveCtaContablePago").ToString.Trim
                        If Not IsDBNull(_Row("Propina")) Then
                            .Propina = _Row("Propina")
                        End If
                        ' CANCELADO is tested by its trimmed text, not by DBNull, so both null and
                        ' blank leave IsCancelled unset; any other text is assigned as is.
                        If Not String.IsNullOrEmpty(_Row("CANCELADO").ToString.Trim) Then
                            .IsCancelled = _Row("CANCELADO").ToString.Trim
                        End If
                        If Not IsDBNull(_Row("CLIENTE")) Then
                            .IDCliente = _Row("CLIENTE")
                        End If
                        If Not IsDBNull(_Row("ImpSanAmbientalPorciento")) Then
                            .ImpSanAmbientalPorciento = _Row("ImpSanAmbientalPorciento")
                        End If
                        If Not IsDBNull(_Row("ImpSanAmbientalImporte")) Then
                            .ImpSanAmbientalImporte = _Row("ImpSanAmbientalImporte")
                        End If
                        If Not IsDBNull(_Row("ImpuestosLocales")) Then
                            .ImpuestosLocales = _Row("ImpuestosLocales")
                        End If
                        ' Details are loaded last, after every header field is filled, because
                        ' GetOperacionDetalle is given the new object rather than the caller's.
                        .Detalle = GetOperacionDetalle(TipoInfo, _OperacionInfo)
                    End With
                End If
            End If
            Return _OperacionInfo
        Catch ex As Exception
            ' Any failure from the table lookup, the query or a column conversion is rethrown to
            ' the caller; nothing is returned in that case.
            Throw ex
        End Try
    End Function

End Class
