' Loads one operation header row and maps it into a CLS_OperacionInfo. The header table name is
' first resolved from the operation book through CLS_MAESTRA, and that name and the operation id
' are formatted into a query that runs on this object's own connection. Only the first returned
' row is read. Nullable columns fall back to defaults or leave properties untouched. When a
' SerieInfo is supplied, the method also fills the series, folio and comprobante type, then
' attaches the detail lines through GetOperacionDetalle, which must run after the header fields
' are set.
Imports LORVAVEX.MINETRA.Minetra.Logic
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK
Imports ClosedXML
Imports ClosedXML.Excel
Imports LORVAVEX.MINETRA.eFacturas.CFDLib
Imports LORVAVEX.MINETRA.Core.Miscelaneos
Imports MsgBox = LORVAVEX.MINETRA.MessageBox

Partial Public Class CLS_OperacionDAO
    Inherits CLS_BaseDataObject

    ''' <summary>
    ''' Returns Nothing when the query yields no table or no rows, so callers must check for
    ''' Nothing. SerieInfo may be Nothing: the header is still mapped, but book, folio, comprobante
    ''' type and detail stay unset.
    ''' </summary>
    Public Function GetOperacionByComprobante(SerieInfo As CLS_SerieInfo, OperationBookId As Integer, OperationId As Int32) As CLS_OperacionInfo
        Try
            Dim oOperacionInfo As CLS_OperacionInfo = Nothing
            ' CLS_MAESTRA shares this DAO's connection string, so the table name is resolved
            ' against the same database that the header query runs on.
            Dim oCLS_MAESTRA As New LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA
            oCLS_MAESTRA.ConnectionString = Me.ConnectionString
            Dim TableName As String = oCLS_MAESTRA.GetHeaderTableName(OperationBookId)

            ' The table name varies by OperationBookId, so it goes into the command text by
            ' String.Format instead of a parameter. ExecuteDatatable below therefore gets Nothing
            ' for its extra arguments.
            Dim CommandText As String = String.Format(p.a(917357334), TableName, OperationId)
            Dim DataTable As DataTable = Me.ExecuteDatatable(CommandText, Nothing, Nothing)
            If DataTable IsNot Nothing Then
                If DataTable.Rows.Count > 0 Then
                    ' Only the first row is mapped, so any further rows matching the same
                    ' OperationId are ignored.
                    Dim row As DataRow = DataTable.Rows.Item(0)
                    oOperacionInfo = New CLS_OperacionInfo
                    oOperacionInfo.Id = row.Item(p.a(917053805))
                    oOperacionInfo.FechaFactura = row(p.a(917116948))
                    ' IIf evaluates both branches before choosing, so the column is read even when
                    ' it holds DBNull. Only the null test decides which string is kept.
                    oOperacionInfo.FormaPago = IIf(Not IsDBNull(row(p.a(917071562))), row(p.a(917071562)).ToString(), p.a(917048773))
                    oOperacionInfo.CondicionesPago = IIf(Not IsDBNull(row(p.a(917066497))), row(p.a(917066497)).ToString(), p.a(917048773))
                    oOperacionInfo.MotivoDescuento = IIf(Not IsDBNull(row(p.a(917066416))), row(p.a(917066416)).ToString(), p.a(917048773))
                    oOperacionInfo.MetodoPago = IIf(Not IsDBNull(row(p.a(917076435))), row(p.a(917076435)).ToString(), p.a(917048773))
                    oOperacionInfo.NumeroOrden = IIf(Not IsDBNull(row(p.a(917213041))), row(p.a(917213041)).ToString(), p.a(917067077))
                    ' Moneda falls back to a fixed default when the column text is empty or equals
                    ' one specific sentinel value. A DBNull column also lands here, because
                    ' DBNull.ToString() gives an empty string. Any other value is kept after
                    ' trimming.
                    oOperacionInfo.Moneda = IIf(String.IsNullOrEmpty(row(p.a(917066874)).ToString()) = True OrElse row(p.a(917066874)).ToString() = p.a(916992451), p.a(917098142), row(p.a(917066874)).ToString().Trim())
                    ' Paridad gets 0 for a null column. Otherwise the raw column object is
                    ' assigned and converted to the property's type on assignment.
                    oOperacionInfo.Paridad = IIf(Not IsDBNull(row(p.a(916994746))), row(p.a(916994746)), 0)
                    oOperacionInfo.UUID = IIf(Not IsDBNull(row(p.a(917077756))), row(p.a(917077756)), String.Empty)
                    ' Each ExpedidoEn address field uses the same null-to-fallback pattern, with
                    ' one shared fallback string for the whole address block.
                    oOperacionInfo.ExpedidoEn.Nombre = IIf(Not IsDBNull(row(p.a(917034725))), row(p.a(917034725)).ToString(), p.a(917047076))
                    oOperacionInfo.ExpedidoEn.Calle = IIf(Not IsDBNull(row(p.a(917034740))), row(p.a(917034740)).ToString(), p.a(917047076))
                    oOperacionInfo.ExpedidoEn.NoExterior = IIf(Not IsDBNull(row(p.a(917034693))), row(p.a(917034693)).ToString(), p.a(917047076))
                    oOperacionInfo.ExpedidoEn.NoInterior = IIf(Not IsDBNull(row(p.a(917034665))), row(p.a(917034665)).ToString(), p.a(917047076))
                    oOperacionInfo.ExpedidoEn.Referencia = IIf(Not IsDBNull(row(p.a(917034641))), row(p.a(917034641)).ToString(), p.a(917047076))
                    oOperacionInfo.ExpedidoEn.Colonia = IIf(Not IsDBNull(row(p.a(917034685))), row(p.a(917034685)).ToString(), p.a(917047076))
                    oOperacionInfo.ExpedidoEn.Localidad = IIf(Not IsDBNull(row(p.a(917034636))), row(p.a(917034636)).ToString(), p.a(917047076))
                    oOperacionInfo.ExpedidoEn.Municipio = IIf(Not IsDBNull(row(p.a(917034597))), row(p.a(917034597)).ToString(), p.a(917047076))
                    oOperacionInfo.ExpedidoEn.Estado = IIf(Not IsDBNull(row(p.a(917034614))), row(p.a(917034614)).ToString(), p.a(917047076))
                    oOperacionInfo.ExpedidoEn.Pais = IIf(Not IsDBNull(row(p.a(917034566))), row(p.a(917034566)).ToString(), p.a(917047076))
                    oOperacionInfo.ExpedidoEn.CodigoPostal = IIf(Not IsDBNull(row(p.a(917034580))), row(p.a(917034580)).ToString(), p.a(917047076))
                    oOperacionInfo.ExpedidoEn.LugarExpedicion = IIf(Not IsDBNull(row(p.a(917364673))), row(p.a(917364673)).ToString(), p.a(917047076))


                    ' ClaveCliente has no null test. A DBNull value becomes an empty string
                    ' through ToString before Trim runs.
                    oOperacionInfo.Receptor.ClaveCliente = row(p.a(917039661)).ToString().Trim()
                    oOperacionInfo.Receptor.Rfc = IIf(Not IsDBNull(row(p.a(917074375))), row(p.a(917074375)).ToString(), p.a(917047076))
                    oOperacionInfo.Receptor.NombreComercial = IIf(Not IsDBNull(row(p.a(917074150))), row(p.a(917074150)).ToString(), p.a(917047076))
                    oOperacionInfo.Receptor.RazonSocial = IIf(Not IsDBNull(row(p.a(917074385))), row(p.a(917074385)).ToString(), p.a(917047076))
                    oOperacionInfo.Receptor.DomicilioFical.Calle = IIf(Not IsDBNull(row(p.a(917074124))), row(p.a(917074124)).ToString(), p.a(917047076))
                    oOperacionInfo.Receptor.DomicilioFical.noExterior = IIf(Not IsDBNull(row(p.a(917034857))), row(p.a(917034857)).ToString(), p.a(917047076))
                    oOperacionInfo.Receptor.DomicilioFical.noInterior = IIf(Not IsDBNull(row(p.a(917034872))), row(p.a(917034872)).ToString(), p.a(917047076))
                    oOperacionInfo.Receptor.DomicilioFical.Referencia = IIf(Not IsDBNull(row(p.a(917074199))), row(p.a(917074199)).ToString(), p.a(917047076))
                    oOperacionInfo.Receptor.DomicilioFical.Colonia = IIf(Not IsDBNull(row(p.a(917074106))), row(p.a(917074106)).ToString(), p.a(917047076))
                    oOperacionInfo.Receptor.DomicilioFical.Localidad = IIf(Not IsDBNull(row(p.a(917074056))), row(p.a(917074056)).ToString(), p.a(917047076))
                    oOperacionInfo.Receptor.DomicilioFical.Municipio = IIf(Not IsDBNull(row(p.a(917074072))), row(p.a(917074072)).ToString(), p.a(917047076))
                    oOperacionInfo.Receptor.DomicilioFical.Estado = IIf(Not IsDBNull(row(p.a(917074024))), row(p.a(917074024)).ToString(), p.a(917047076))
                    oOperacionInfo.Receptor.DomicilioFical.Pais = IIf(Not IsDBNull(row(p.a(917074023))), row(p.a(917074023)).ToString(), p.a(917047076))
                    oOperacionInfo.Receptor.DomicilioFical.CodigoPostal = IIf(Not IsDBNull(row(p.a(917074032))), row(p.a(917074032)).ToString(), p.a(917047076))
                    ' Email falls back to String.Empty instead of the address fallback string used
                    ' by the Receptor fields above.
                    oOperacionInfo.Receptor.Email = IIf(Not IsDBNull(row(p.a(917052974))), row(p.a(917052974)).ToString(), String.Empty)

                    ' The amount fields default to 0 when null, so a missing subtotal, discount,
                    ' tax or total reads as zero instead of raising an error.
                    oOperacionInfo.Subtotal = IIf(Not IsDBNull(row(p.a(917357316))), row(p.a(917357316)), 0)
                    oOperacionInfo.DescuentoImporte = IIf(Not IsDBNull(row(p.a(917067194))), row(p.a(917067194)), 0)
                    oOperacionInfo.TasaIva = IIf(Not IsDBNull(row(p.a(917066442))), row(p.a(917066442)), 0)
                    oOperacionInfo.TotalIva = IIf(Not IsDBNull(row(p.a(917067259))), row(p.a(917067259)), 0)
                    oOperacionInfo.TotalImporte = IIf(Not IsDBNull(row(p.a(917066796))), row(p.a(917066796)), 0)
                    oOperacionInfo.IsrRetenido = IIf(Not IsDBNull(row(p.a(917134240))), row(p.a(917134240)), 0)
                    oOperacionInfo.IvaRetenido = IIf(Not IsDBNull(row(p.a(917134261))), row(p.a(917134261)), 0)

                    ' These guarded assignments run only for non-null columns. On DBNull the
                    ' properties keep whatever default CLS_OperacionInfo gives them.
                    If (Not IsDBNull(row(p.a(917212859)))) Then oOperacionInfo.ISHPorciento = row(p.a(917212859))
                    If (Not IsDBNull(row(p.a(917102437)))) Then oOperacionInfo.ISHImporte = row(p.a(917102437))
                    If (Not IsDBNull(row(p.a(917364462)))) Then oOperacionInfo.ImpLocRetenidoDescripcion = row(p.a(917364462))
                    If (Not IsDBNull(row(p.a(917364425)))) Then oOperacionInfo.ImpLocRetenidoTasa = row(p.a(917364425))
                    If (Not IsDBNull(row(p.a(917364432)))) Then oOperacionInfo.ImpLocRetenidoImporte = row(p.a(917364432))
                    If (Not IsDBNull(row(p.a(917364412)))) Then oOperacionInfo.ImpLocTrasladoDescripcion = row(p.a(917364412))
                    If (Not IsDBNull(row(p.a(917364359)))) Then oOperacionInfo.ImpLocTrasladoTasa = row(p.a(917364359))
                    If (Not IsDBNull(row(p.a(917134276)))) Then oOperacionInfo.ImpLocTrasladoImporte = row(p.a(917134276))
                    ' IsGenerated is false whenever the column is null.
                    oOperacionInfo.IsGenerated = IIf(Not IsDBNull(row(p.a(917064165))), row(p.a(917064165)), False)
                    ' NumeroControl stays Nothing for a null column, unlike the fields that fall
                    ' back to an empty string.
                    oOperacionInfo.NumeroControl = IIf(Not IsDBNull(row(p.a(917053022))), row(p.a(917053022)).ToString(), Nothing)
                    ' NumCtaPago and the original fiscal folio fields are read without a null
                    ' test. DBNull turns into an empty string after ToString and Trim.
                    oOperacionInfo.NumCtaPago = row(p.a(917034948)).ToString().Trim()
                    oOperacionInfo.FolioFiscalOriginal = row(p.a(917035154)).ToString().Trim()
                    oOperacionInfo.SerieFolioFiscalOriginal = row(p.a(917035128)).ToString().Trim()
                    If (Not IsDBNull(row(p.a(917035077)))) Then oOperacionInfo.FechaFolioFiscalOriginal = row(p.a(917035077))
                    If (Not IsDBNull(row(p.a(917035054)))) Then oOperacionInfo.MontoFolioFiscalOriginal = row(p.a(917035054))
                    ' The null test here is applied to the ToString() result, not to the raw
                    ' column, so the value assigned is always that string. A DBNull column yields
                    ' an empty string.
                    oOperacionInfo.Observaciones1 = IIf(Not IsDBNull(row(p.a(917004775)).ToString()), row(p.a(917004775)).ToString(), String.Empty)
                    oOperacionInfo.Observaciones2 = IIf(Not IsDBNull(row(p.a(917056170)).ToString()), row(p.a(917056170)).ToString(), String.Empty)
                    oOperacionInfo.Observaciones3 = IIf(Not IsDBNull(row(p.a(917056177)).ToString()), row(p.a(917056177)).ToString(), String.Empty)
                    oOperacionInfo.Observaciones4 = IIf(Not IsDBNull(row(p.a(917056132)).ToString()), row(p.a(917056132)).ToString(), String.Empty)
                    oOperacionInfo.Observaciones5 = IIf(Not IsDBNull(row(p.a(917056107)).ToString()), row(p.a(917056107)).ToString(), String.Empty)
                    oOperacionInfo.Observaciones10 = IIf(Not IsDBNull(row(p.a(917364604)).ToString()), row(p.a(917364604)).ToString(), String.Empty)
                    If (Not IsDBNull(row(p.a(917332751)))) Then oOperacionInfo.ExtraNumerico1 = row(p.a(917332751))
                    If (Not IsDBNull(row(p.a(917332730)))) Then oOperacionInfo.ExtraNumerico2 = row(p.a(917332730))
                    If (Not IsDBNull(row(p.a(917332649)))) Then oOperacionInfo.ExtraNumerico3 = row(p.a(917332649))
                    If (Not IsDBNull(row(p.a(917332612)))) Then oOperacionInfo.ExtraNumerico4 = row(p.a(917332612))
                    If (Not IsDBNull(row(p.a(917332595)))) Then oOperacionInfo.ExtraNumerico5 = row(p.a(917332595))
                    If (Not IsDBNull(row(p.a(917333133)))) Then oOperacionInfo.ExtraNumerico10 = row(p.a(917333133))
                    ' The series-dependent fields need SerieInfo, so the whole block is skipped
                    ' when it is Nothing.
                    If Not IsNothing(SerieInfo) Then
                        ' BookName holds the resolved header table name, not the book id.
                        oOperacionInfo.BookName = TableName
                        oOperacionInfo.FolioSerie = SerieInfo.Serie
                        ' FolioNumber takes the column text through the same ToString pattern. IIf
                        ' returns Object, so the value is converted to the property's type on
                        ' assignment.
                        oOperacionInfo.FolioNumber = IIf(Not IsDBNull(row(p.a(917002193)).ToString()), row(p.a(917002193)).ToString(), 0)
                        oOperacionInfo.BookId = SerieInfo.BookId
                        ' The comprobante type is looked up by SerieInfo.OperationType through a
                        ' separate business object. That object gets the same connection string,
                        ' so it reads from the same database.
                        Dim oCLS_TipoComprobanteBAL As New CLS_TipoComprobanteBAL
                        oCLS_TipoComprobanteBAL.ConnectionString = Me.ConnectionString
                        oOperacionInfo.TipoComprobante = oCLS_TipoComprobanteBAL.GetTipoComprobante(SerieInfo.OperationType)
                    End If
                    If (Not IsDBNull(row(p.a(917074332)))) Then oOperacionInfo.Departamento = row(p.a(917074332))
                    If (Not IsDBNull(row(p.a(917074339)))) Then oOperacionInfo.CveCtaContable = row(p.a(917074339))

                    If (Not IsDBNull(row(p.a(917038803)))) Then oOperacionInfo.PDFFile = row(p.a(917038803))
                    If (Not IsDBNull(row(p.a(917035965)))) Then oOperacionInfo.TipoRelacionCFDIRelacionado = row(p.a(917035965))
                    If (Not IsDBNull(row(p.a(917035935)))) Then oOperacionInfo.UUIDCFDIRelacionado = row(p.a(917035935))
                    If (Not IsDBNull(row(p.a(917068473)))) Then oOperacionInfo.ResidenciaFiscal = row(p.a(917068473))
                    If (Not IsDBNull(row(p.a(917051509)))) Then oOperacionInfo.NumRegIdTrib = row(p.a(917051509))
                    If (Not IsDBNull(row(p.a(917069031)))) Then oOperacionInfo.UsoCFDI = row(p.a(917069031))

                    ' UUID is assigned again from the same column as earlier, this time trimmed. A
                    ' DBNull column now gives an empty string, and this value replaces the earlier
                    ' one.
                    oOperacionInfo.UUID = row(p.a(917077756)).ToString().Trim()
                    oOperacionInfo.cxcFolioPoliza = row(p.a(917035019)).ToString().Trim()
                    oOperacionInfo.CveCtaContablePago = row(p.a(917364299)).ToString().Trim()
                    If (Not IsDBNull(row(p.a(917200963)))) Then oOperacionInfo.Propina = row(p.a(917200963))

                    ' GranTotal is the only field whose column is checked for existence first. If
                    ' a header table lacks it, the property keeps its default. Every other column
                    ' must exist, or the DataRow indexer throws and the exception reaches the
                    ' caller.
                    If row.Table.Columns.Contains(p.a(917234594)) AndAlso (Not IsDBNull(row(p.a(917234594)))) Then
                        oOperacionInfo.GranTotal = row(p.a(917234594))
                    End If

                    oOperacionInfo.Observaciones11 = IIf(Not IsDBNull(row(p.a(917364306)).ToString()), row(p.a(917364306)).ToString(), String.Empty)
                    oOperacionInfo.Observaciones12 = IIf(Not IsDBNull(row(p.a(917364280)).ToString()), row(p.a(917364280)).ToString(), String.Empty)
                    oOperacionInfo.Observaciones13 = IIf(Not IsDBNull(row(p.a(917364238)).ToString()), row(p.a(917364238)).ToString(), String.Empty)
                    oOperacionInfo.Observaciones14 = IIf(Not IsDBNull(row(p.a(917364244)).ToString()), row(p.a(917364244)).ToString(), String.Empty)
                    oOperacionInfo.Observaciones15 = IIf(Not IsDBNull(row(p.a(917357050)).ToString()), row(p.a(917357050)).ToString(), String.Empty)

                    ' GenNotaAnticipo becomes True only when the column equals 1, so any other
                    ' non-null value gives False. A null column leaves the property at its
                    ' default.
                    If (Not IsDBNull(row(p.a(917356806)))) Then oOperacionInfo.GenNotaAnticipo = IIf(row(p.a(917356806)) = 1, True, False)
                    If (Not IsDBNull(row(p.a(917117185)))) Then oOperacionInfo.EstadoPagado = row(p.a(917117185))
                    If (Not IsDBNull(row(p.a(917128156)))) Then oOperacionInfo.IDCliente = row(p.a(917128156))
                    If (Not IsDBNull(row(p.a(917356780)))) Then oOperacionInfo.ImpSanAmbientalPorciento = row(p.a(917356780))
                    If (Not IsDBNull(row(p.a(917356749)))) Then oOperacionInfo.ImpSanAmbientalImporte = row(p.a(917356749))
                    If (Not IsDBNull(row(p.a(917356712)))) Then oOperacionInfo.ImpuestosLocales = row(p.a(917356712))

                    ' The detail runs last and is passed the finished header object, so anything
                    ' it reads from oOperacionInfo is already populated. Without SerieInfo no
                    ' detail is loaded.
                    If Not IsNothing(SerieInfo) Then
                        oOperacionInfo.Detalle = GetOperacionDetalle(SerieInfo, oOperacionInfo)
                    End If

                End If
            End If
            ' Either a fully mapped object or Nothing is returned. A failure during mapping never
            ' returns a partly filled object, because any exception is rethrown.
            Return oOperacionInfo

        Catch ex As Exception
            ' Every exception, including a missing column or a failed conversion of a column
            ' value, is passed to the caller without being handled here.
            Throw ex
        End Try
    End Function

End Class
