' Loads one operation header row, together with its detail, into a CLS_OperacionInfo. CLS_MAESTRA
' turns the series' BookId into the name of the header table. That table is queried either by
' numeric id or by control number, skipping cancelled rows and rows with num_doc not above zero.
' Each column is then copied into the entity, with a fixed fallback for nulls, and
' GetOperacionDetail is called on the filled result. A private helper reads PagoDetalle rows for a
' header id into detail entities. Both methods rethrow any exception they catch.
Imports LORVAVEX.MINETRA.Satelites.Guardata.Core.EntityObjects
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.BusinessEntities
Imports DevExpress.XtraEditors
Imports LORVAVEX.EVRERA
Imports LORVAVEX.EVRERA.DataAccess

Namespace DataLayer
Partial Public Class CLS_OperacionDAO
    Inherits CLS_BaseDataObject


	''' <summary>
	''' Returns Nothing when no matching row exists and throws when the series' BookId resolves to
	''' no header table. SerieInfo supplies both the BookId for the table lookup and the Serie used
	''' as the fallback folio series. OperacionInfo only provides the search key, either Id or
	''' NumeroControl, and is not modified.
	''' </summary>
	Public Function GetOperacionByNumeroControl(ByVal SerieInfo As CLS_SerieInfo, ByVal OperacionInfo As CLS_OperacionInfo) As CLS_OperacionInfo
		Dim OperacionResultado As CLS_OperacionInfo = Nothing
		Dim sCommandText As String = ""
		Dim TableResult As DataTable
		Dim RowResult As DataRow
		Dim TableName As String
		Dim maestraDAO As CLS_MAESTRA

		Try
			' The master-data object gets this DAO's connection string, so the table name is
			' resolved in the same database that the header query then reads.
			maestraDAO = New CLS_MAESTRA() With {.ConnectionString = ConnectionString}
			TableName = maestraDAO.GetHeaderTableName(SerieInfo.BookId)

			' An empty name falls through to the Else branch. There the exception names the BookId
			' and passes through the Catch unchanged.
			If Not String.IsNullOrEmpty(TableName) Then
				'
				' Carga Entidad de Encabezado
				'
                If String.IsNullOrEmpty(OperacionInfo.NumeroControl.Trim) Then
                    ' isnull(iscancelled,0) = 0 treats a NULL cancel flag as not cancelled. Id is
                    ' formatted unquoted because num_doc is numeric.
                    sCommandText = String.Format("select * from {0} where (num_doc>0)and(num_doc={1} and isnull(iscancelled,0) = 0)", TableName, OperacionInfo.Id)
                Else
                    ' Doubling each single quote keeps the control number inside the SQL string
                    ' literal. For example, AB'12 becomes 'AB''12'.
                    sCommandText = String.Format("select * from {0} where (num_doc>0)and(NoControl='{1}' and isnull(iscancelled,0) = 0)", TableName, OperacionInfo.NumeroControl.Replace("'", "''"))
                End If

                TableResult = SqlHelper.ExecuteDatatable(sCommandText, ConnectionString)
                ' Only the first returned row is used when several match. With no rows,
                ' OperacionResultado stays Nothing and is returned as such.
                If Not TableResult Is Nothing AndAlso TableResult.Rows.Count > 0 Then
                    RowResult = TableResult.Rows(0)

                    OperacionResultado = New CLS_OperacionInfo
                    ' num_doc is above zero here because the WHERE clause requires num_doc>0.
                    OperacionResultado.Id = CInt(RowResult("num_doc"))
                    OperacionResultado.FechaFactura = CDate(RowResult("fha_alta"))
                    ' IIf evaluates both branches, so ToString runs even on DBNull, which is
                    ' harmless because it yields an empty string. Text payment fields fall back to
                    ' ".".
                    OperacionResultado.FormaPago = IIf(Not IsDBNull(RowResult("FormaDePago")), RowResult("FormaDePago").ToString, ".")
                    OperacionResultado.CondicionesPago = IIf(Not IsDBNull(RowResult("CondicionesPago")), RowResult("CondicionesPago").ToString, ".")
                    OperacionResultado.MotivoDescuento = IIf(Not IsDBNull(RowResult("MotivoDescuento")), RowResult("MotivoDescuento").ToString, ".")
                    OperacionResultado.MetodoPago = IIf(Not IsDBNull(RowResult("MetodoDePago")), RowResult("MetodoDePago").ToString, ".")
                    ' The order number falls back to the text "0" rather than to ".".
                    OperacionResultado.NumeroOrden = IIf(Not IsDBNull(RowResult("NoDeOrden")), RowResult("NoDeOrden").ToString, "0")
                    ' Moneda has no null check. A DBNull becomes an empty string through ToString
                    ' and Trim, not a placeholder.
                    OperacionResultado.Moneda = RowResult("Moneda").ToString.Trim
                    OperacionResultado.Paridad = IIf(Not IsDBNull(RowResult("Paridad")), RowResult("Paridad"), 0)
                    ' Every issue-place address field falls back to a single space rather than to
                    ' an empty string.
                    OperacionResultado.ExpedidoEn.Nombre = IIf(Not IsDBNull(RowResult("ExpedidoEn")), RowResult("ExpedidoEn").ToString, " ")
                    OperacionResultado.ExpedidoEn.Calle = IIf(Not IsDBNull(RowResult("ExpCalle")), RowResult("ExpCalle").ToString, " ")
                    OperacionResultado.ExpedidoEn.NoExterior = IIf(Not IsDBNull(RowResult("ExpNoExterior")), RowResult("ExpNoExterior").ToString, " ")
                    OperacionResultado.ExpedidoEn.NoInterior = IIf(Not IsDBNull(RowResult("ExpNoInterior")), RowResult("ExpNoInterior").ToString, " ")
                    OperacionResultado.ExpedidoEn.Referencia = IIf(Not IsDBNull(RowResult("ExpReferencia")), RowResult("ExpReferencia").ToString, " ")
                    OperacionResultado.ExpedidoEn.Colonia = IIf(Not IsDBNull(RowResult("ExpColonia")), RowResult("ExpColonia").ToString, " ")
                    OperacionResultado.ExpedidoEn.Localidad = IIf(Not IsDBNull(RowResult("ExpLocalidad")), RowResult("ExpLocalidad").ToString, " ")
                    OperacionResultado.ExpedidoEn.Municipio = IIf(Not IsDBNull(RowResult("ExpMunicipio")), RowResult("ExpMunicipio").ToString, " ")
                    OperacionResultado.ExpedidoEn.Estado = IIf(Not IsDBNull(RowResult("ExpEstado")), RowResult("ExpEstado").ToString, " ")
                    OperacionResultado.ExpedidoEn.Pais = IIf(Not IsDBNull(RowResult("ExpPais")), RowResult("ExpPais").ToString, " ")
                    OperacionResultado.ExpedidoEn.CodigoPostal = IIf(Not IsDBNull(RowResult("ExpCodigoPostal")), RowResult("ExpCodigoPostal").ToString, " ")
                    OperacionResultado.ExpedidoEn.LugarExpedicion = IIf(Not IsDBNull(RowResult("ExpLugarExpedicion")), RowResult("ExpLugarExpedicion").ToString, " ")
                    ' ClaveCliente is trimmed, and DBNull becomes "", unlike the neighbouring
                    ' receptor fields, which fall back to a space.
                    OperacionResultado.Receptor.ClaveCliente = RowResult("ClaveCliente").ToString.Trim
                    OperacionResultado.Receptor.RFC = IIf(Not IsDBNull(RowResult("RFC")), RowResult("RFC").ToString, " ")
                    OperacionResultado.Receptor.NombreComercial = IIf(Not IsDBNull(RowResult("NombreComercial")), RowResult("NombreComercial").ToString, " ")
                    OperacionResultado.Receptor.RazonSocial = IIf(Not IsDBNull(RowResult("RazonSocial")), RowResult("RazonSocial").ToString, " ")
                    OperacionResultado.Receptor.DomicilioFical.Calle = IIf(Not IsDBNull(RowResult("Calle")), RowResult("Calle").ToString, " ")
                    OperacionResultado.Receptor.DomicilioFical.NoExterior = IIf(Not IsDBNull(RowResult("noExterior")), RowResult("noExterior").ToString, " ")
                    OperacionResultado.Receptor.DomicilioFical.NoInterior = IIf(Not IsDBNull(RowResult("noInterior")), RowResult("noInterior").ToString, " ")
                    OperacionResultado.Receptor.DomicilioFical.Referencia = IIf(Not IsDBNull(RowResult("Referencia")), RowResult("Referencia").ToString, " ")
                    OperacionResultado.Receptor.DomicilioFical.Colonia = IIf(Not IsDBNull(RowResult("Colonia")), RowResult("Colonia").ToString, " ")
                    OperacionResultado.Receptor.DomicilioFical.Localidad = IIf(Not IsDBNull(RowResult("Localidad")), RowResult("Localidad").ToString, " ")
                    OperacionResultado.Receptor.DomicilioFical.Municipio = IIf(Not IsDBNull(RowResult("Municipio")), RowResult("Municipio").ToString, " ")
                    OperacionResultado.Receptor.DomicilioFical.Estado = IIf(Not IsDBNull(RowResult("Estado")), RowResult("Estado").ToString, " ")
                    ' Pais is set on Receptor itself, while the other address parts go to
                    ' Receptor.DomicilioFical.
                    OperacionResultado.Receptor.Pais = IIf(Not IsDBNull(RowResult("Pais")), RowResult("Pais").ToString, " ")
                    OperacionResultado.Receptor.DomicilioFical.CodigoPostal = IIf(Not IsDBNull(RowResult("CodigoPostal")), RowResult("CodigoPostal").ToString, " ")
                    ' Email alone among the receptor fields falls back to an empty string.
                    OperacionResultado.Receptor.Email = IIf(Not IsDBNull(RowResult("Email")), RowResult("Email").ToString, "")
                    ' Amounts and rates fall back to 0 when the column is null. A row with a NULL
                    ' Descuento therefore yields DescuentoImporte = 0.
                    OperacionResultado.Subtotal = IIf(Not IsDBNull(RowResult("TOT_importe")), RowResult("TOT_importe"), 0)
                    OperacionResultado.DescuentoImporte = IIf(Not IsDBNull(RowResult("Descuento")), RowResult("Descuento"), 0)
                    OperacionResultado.TasaIva = IIf(Not IsDBNull(RowResult("numIVA")), RowResult("numIVA"), 0)
                    OperacionResultado.TotalIva = IIf(Not IsDBNull(RowResult("IvaCalculado")), RowResult("IvaCalculado"), 0)
                    OperacionResultado.TotalImporte = IIf(Not IsDBNull(RowResult("TotalAPagar")), RowResult("TotalAPagar"), 0)
                    OperacionResultado.IsrRetenido = IIf(Not IsDBNull(RowResult("RetencionISR")), RowResult("RetencionISR"), 0)
                    OperacionResultado.IvaRetenido = IIf(Not IsDBNull(RowResult("RetencionIVA")), RowResult("RetencionIVA"), 0)
                    ' Local-tax, ISH, original-folio and other optional columns are assigned only
                    ' when non-null. Otherwise the property keeps the value it has on a new
                    ' CLS_OperacionInfo.
                    If Not IsDBNull(RowResult("ISHPorciento")) Then OperacionResultado.ISHPorciento = RowResult("ISHPorciento")
                    If Not IsDBNull(RowResult("ISHImporte")) Then OperacionResultado.ISHImporte = RowResult("ISHImporte")
                    If Not IsDBNull(RowResult("ImpLocRetenidoDesc")) Then OperacionResultado.ImpLocRetenidoDescripcion = RowResult("ImpLocRetenidoDesc")
                    If Not IsDBNull(RowResult("ImpLocRetenidoTasa")) Then OperacionResultado.ImpLocRetenidoTasa = RowResult("ImpLocRetenidoTasa")
                    If Not IsDBNull(RowResult("ImpLocRetenidoImporte")) Then OperacionResultado.ImpLocRetenidoImporte = RowResult("ImpLocRetenidoImporte")
                    If Not IsDBNull(RowResult("ImpLocTrasladoDesc")) Then OperacionResultado.ImpLocTrasladoDescripcion = RowResult("ImpLocTrasladoDesc")
                    If Not IsDBNull(RowResult("ImpLocTrasladoTasa")) Then OperacionResultado.ImpLocTrasladoTasa = RowResult("ImpLocTrasladoTasa")
                    If Not IsDBNull(RowResult("ImpLocTrasladoImporte")) Then OperacionResultado.ImpLocTrasladoImporte = RowResult("ImpLocTrasladoImporte")
                    ' A null NoControl yields an empty control number on the result.
                    OperacionResultado.NumeroControl = IIf(Not IsDBNull(RowResult("NoControl")), RowResult("NoControl"), "")
                    ' These account and original-folio text columns use ToString.Trim, so nulls
                    ' become "" and surrounding spaces are dropped.
                    OperacionResultado.NumCtaPago = RowResult("NumCtaPago").ToString.Trim
                    OperacionResultado.FolioFiscalOriginal = RowResult("FolioFiscalOrig").ToString.Trim
                    OperacionResultado.SerieFolioFiscalOriginal = RowResult("SerieFolioFiscalOrig").ToString.Trim
                    If Not IsDBNull(RowResult("FechaFolioFiscalOrig")) Then OperacionResultado.FechaFolioFiscalOriginal = RowResult("FechaFolioFiscalOrig")
                    If Not IsDBNull(RowResult("MontoFolioFiscalOrig")) Then OperacionResultado.MontoFolioFiscalOriginal = RowResult("MontoFolioFiscalOrig")
                    ' Both flags default to False when null. IsGenerated then decides how the
                    ' folio fields below are filled.
                    OperacionResultado.IsGenerated = IIf(Not IsDBNull(RowResult("IsGenerated")), RowResult("IsGenerated"), False)
                    OperacionResultado.IsCancelled = IIf(Not IsDBNull(RowResult("IsCancelled")), RowResult("IsCancelled"), False)
                    ' Folio columns are read only for generated operations. For example,
                    ' IsGenerated = True with a NULL FolioSerie takes SerieInfo.Serie, and a NULL
                    ' FolioNumber gives 0. When not generated, FolioNumber is left at its default
                    ' and the serie always comes from SerieInfo.
                    If OperacionResultado.IsGenerated Then
                        OperacionResultado.FolioSerie = IIf(Not IsDBNull(RowResult("FolioSerie")), RowResult("FolioSerie"), SerieInfo.Serie)
                        OperacionResultado.FolioNumber = IIf(Not IsDBNull(RowResult("FolioNumber")), RowResult("FolioNumber"), 0)
                    Else
                        OperacionResultado.FolioSerie = SerieInfo.Serie
                    End If

					' BookId comes from the caller's series, and BookName is the header table name
					' resolved above, not a column of the row.
					OperacionResultado.BookId = SerieInfo.BookId
                    OperacionResultado.BookName = TableName

                    If Not IsDBNull(RowResult("Departamento")) Then OperacionResultado.Departamento = RowResult("Departamento")
                    If Not IsDBNull(RowResult("CveCtaContable")) Then OperacionResultado.CveCtaContable = RowResult("CveCtaContable")
                    If Not IsDBNull(RowResult("ComprobanteBookId")) Then OperacionResultado.CfdBookId = RowResult("ComprobanteBookId")
                    If Not IsDBNull(RowResult("ComprobanteId")) Then OperacionResultado.CfdId = RowResult("ComprobanteId")
                    If Not IsDBNull(RowResult("UUID")) Then OperacionResultado.UUID = RowResult("UUID")

                    OperacionResultado.cxcFolioPoliza = RowResult("cxcFolioPoliza").ToString.Trim
                    OperacionResultado.CveCtaContablePago = RowResult("CveCtaContablePago").ToString.Trim
                    If Not IsDBNull(RowResult("IDCliente")) Then OperacionResultado.IDCliente = RowResult("IDCliente")

                    If Not IsDBNull(RowResult("ImpSanAmbientalPorciento")) Then OperacionResultado.ImpSanAmbientalPorciento = RowResult("ImpSanAmbientalPorciento")
                    If Not IsDBNull(RowResult("ImpSanAmbientalImporte")) Then OperacionResultado.ImpSanAmbientalImporte = RowResult("ImpSanAmbientalImporte")

                    If Not IsDBNull(RowResult("ImpuestosLocales")) Then OperacionResultado.ImpuestosLocales = RowResult("ImpuestosLocales")

                    ' The detail is loaded last, after every header field is set, and receives the
                    ' filled result together with the series.
                    OperacionResultado.Detalle = GetOperacionDetail(SerieInfo, OperacionResultado)
                End If

                ' A non-Nothing return always carries its Detail, because the detail load is
                ' inside the row-found branch.
                Return OperacionResultado
            Else
				'
				' No fue posible encontrar el book de encabezado de la serie.
				'
				Throw New Exception(String.Format("No fue posible encontrar el book de encabezado de la serie {0}", SerieInfo.BookId))
			End If
		Catch ex As Exception
			Throw ex
		End Try
	End Function

	''' <summary>
	''' Builds one detail entity per PagoDetalle row whose IDEncabezado equals Num_Doc and whose
	''' num_doc is above zero. The connection string is passed in rather than taken from the
	''' instance. An empty list, not Nothing, is returned when no rows match.
	''' </summary>
	Private Function GetOperacionDetailPago(ByVal Num_Doc As String, Optional ConnString As String = "") As List(Of CLS_OperacionDetalleInfo)
		Dim TableName As String = "PagoDetalle"
		Dim RowResult As DataRow
		Dim sCommandText As String = ""
		Dim ResultList As List(Of CLS_OperacionDetalleInfo)
		Dim TableResult As DataTable
		Dim OperacionDetalle As CLS_OperacionDetalleInfo

		Try
			' CLng converts the header id text into an unquoted number. For example, "125" gives
			' IDEncabezado=125, while non-numeric text throws before any query runs.
			sCommandText = String.Format("select * from {0} where (num_doc>0)and(IDEncabezado={1})", TableName, CLng(Num_Doc))
			TableResult = SqlHelper.ExecuteDatatable(sCommandText, ConnString)
			' The list is created before checking the result, so both a Nothing table and zero
			' rows yield an empty list.
			ResultList = New List(Of CLS_OperacionDetalleInfo)
			If Not TableResult Is Nothing AndAlso TableResult.Rows.Count > 0 Then
				For Each RowResult In TableResult.Rows
					OperacionDetalle = New CLS_OperacionDetalleInfo
					' Only Id is filled on each detail entity, taken from the row's Num_Doc
					' column.
					OperacionDetalle.Id = CInt(RowResult("Num_Doc"))

					ResultList.Add(OperacionDetalle)
				Next
			End If

			Return ResultList
		Catch ex As Exception
			' Conversion and query errors reach the caller unchanged.
			Throw ex
		End Try
	End Function

End Class
End Namespace
