' Maps one DataRow onto a CLS_gMaestraInfo entity as part of the CLS_gMaestraDAL data-access
' class. GetEntityObjects reads each column through an identifier held in a FieldNames object. It
' converts each non-null value to the property's type and leaves a property at its default when
' the cell is DBNull. Columns read without a guard must exist in the row's table. The later
' columns are guarded by Columns.Contains, so one method serves result sets that carry only some
' of them. Any failure reaches the caller as a plain Exception carrying the original message.
Imports LORVAVEX.MINETRA.Satelites.Facturak.Entity

Namespace Data
Partial Public Class CLS_gMaestraDAL

    Private p As Integer

#Region "Public"


#Region "Others Methods"

    ''' <summary>
    ''' Expects fieldName to hold the column identifiers of the row's table. Every property without
    ''' a Columns.Contains guard is read directly, so if the table lacks one of those columns,
    ''' Row.Item throws and the whole call fails instead of returning a partial entity.
    ''' </summary>
    Public Function GetEntityObjects(ByVal Row As DataRow, ByVal fieldName As CLS_gMaestraInfo.FieldNames) As CLS_gMaestraInfo
        Try
            ' A new entity is built on each call, so a property whose cell is DBNull or whose
            ' column is absent keeps the default that CLS_gMaestraInfo gives it.
            Dim entity As New CLS_gMaestraInfo
            With entity
                ' Each line follows the same pattern: it tests the cell for DBNull first, because
                ' the conversion functions throw on DBNull. Only non-null values are converted and
                ' assigned.
                If Not IsDBNull(Row.Item(fieldName.FechaTimbrado)) Then .FechaTimbrado = CDate(Row.Item(fieldName.FechaTimbrado))
                If Not IsDBNull(Row.Item(fieldName.Folio)) Then .Folio = CStr(Row.Item(fieldName.Folio))
                ' CInt rounds fractional values to the nearest even integer, so a cell holding 2.5
                ' gives 2 and one holding 3.5 gives 4. A text cell that is not numeric throws.
                If Not IsDBNull(Row.Item(fieldName.ID)) Then .ID = CInt(Row.Item(fieldName.ID))
                If Not IsDBNull(Row.Item(fieldName.Iva)) Then .Iva = CDbl(Row.Item(fieldName.Iva))
                If Not IsDBNull(Row.Item(fieldName.Origen)) Then .Origen = CStr(Row.Item(fieldName.Origen))
                If Not IsDBNull(Row.Item(fieldName.RazonSocialEmisor)) Then .RazonSocialEmisor = CStr(Row.Item(fieldName.RazonSocialEmisor))
                If Not IsDBNull(Row.Item(fieldName.RazonSocialReceptor)) Then .RazonSocialReceptor = CStr(Row.Item(fieldName.RazonSocialReceptor))
                If Not IsDBNull(Row.Item(fieldName.RFCEmisor)) Then .RFCEmisor = CStr(Row.Item(fieldName.RFCEmisor))
                If Not IsDBNull(Row.Item(fieldName.RFCReceptor)) Then .RFCReceptor = CStr(Row.Item(fieldName.RFCReceptor))
                If Not IsDBNull(Row.Item(fieldName.Serie)) Then .Serie = CStr(Row.Item(fieldName.Serie))
                If Not IsDBNull(Row.Item(fieldName.Subtotal)) Then .Subtotal = CDbl(Row.Item(fieldName.Subtotal))
                If Not IsDBNull(Row.Item(fieldName.Total)) Then .Total = CDbl(Row.Item(fieldName.Total))
                If Not IsDBNull(Row.Item(fieldName.uuid)) Then .uuid = CStr(Row.Item(fieldName.uuid))
                ' From here on, some columns are optional. Columns.Contains is checked before
                ' Row.Item, so a query that omits the column still maps and the property simply
                ' stays unset. XML is the first such column.
                If Row.Table.Columns.Contains(fieldName.XML) Then
                    If Not IsDBNull(Row.Item(fieldName.XML)) Then .XML = CStr(Row.Item(fieldName.XML))
                End If
                If Not IsDBNull(Row.Item(fieldName.IdPDF)) Then .IdPDF = CInt(Row.Item(fieldName.IdPDF))
                If Not IsDBNull(Row.Item(fieldName.TipoComprobante)) Then .TipoComprobante = CStr(Row.Item(fieldName.TipoComprobante))
                If Not IsDBNull(Row.Item(fieldName.AgrupacionId)) Then .AgrupacionId = CInt(Row.Item(fieldName.AgrupacionId))
                If Not IsDBNull(Row.Item(fieldName.Año)) Then .Año = CInt(Row.Item(fieldName.Año))
                If Not IsDBNull(Row.Item(fieldName.Mes)) Then .Mes = CStr(Row.Item(fieldName.Mes))
                ' CBool accepts a Boolean, a number (0 gives False and any other value gives True)
                ' or the text True or False. Any other text throws.
                If Not IsDBNull(Row.Item(fieldName.Cancelado)) Then .Cancelado = CBool(Row.Item(fieldName.Cancelado))
                If Not IsDBNull(Row.Item(fieldName.Moneda)) Then .Moneda = CStr(Row.Item(fieldName.Moneda))
                If Not IsDBNull(Row.Item(fieldName.TipoDeCambio)) Then .TipoDeCambio = CDbl(Row.Item(fieldName.TipoDeCambio))
                If Not IsDBNull(Row.Item(fieldName.Informacion)) Then .Informacion = CStr(Row.Item(fieldName.Informacion))
                If Not IsDBNull(Row.Item(fieldName.IsValid)) Then .IsValid = CBool(Row.Item(fieldName.IsValid))
                If Not IsDBNull(Row.Item(fieldName.ClaveNomina)) Then .ClaveNomina = CStr(Row.Item(fieldName.ClaveNomina))
                If Not IsDBNull(Row.Item(fieldName.TipoNomina)) Then .TipoNomina = CStr(Row.Item(fieldName.TipoNomina))
                If Not IsDBNull(Row.Item(fieldName.PeriodicidadPago)) Then .PeriodicidadPago = CStr(Row.Item(fieldName.PeriodicidadPago))
                ' CDate keeps a DateTime cell's value as it is. A text cell is parsed with the
                ' current culture's settings, so the same string can yield different dates on
                ' machines configured differently.
                If Not IsDBNull(Row.Item(fieldName.FechaPago)) Then .FechaPago = CDate(Row.Item(fieldName.FechaPago))
                If Not IsDBNull(Row.Item(fieldName.PolizaGenerada)) Then .PolizaGenerada = CBool(Row.Item(fieldName.PolizaGenerada))
                If Not IsDBNull(Row.Item(fieldName.FechaGeneracionPoliza)) Then .FechaGeneracionPoliza = CDate(Row.Item(fieldName.FechaGeneracionPoliza))
                If Not IsDBNull(Row.Item(fieldName.FechaFacturacion)) Then .FechaFacturacion = CDate(Row.Item(fieldName.FechaFacturacion))
                If Not IsDBNull(Row.Item(fieldName.CanceladoContabilizado)) Then .CanceladoContabilizado = CBool(Row.Item(fieldName.CanceladoContabilizado))
                If Not IsDBNull(Row.Item(fieldName.ISHPorcentaje)) Then .ISHPorcentaje = CDbl(Row.Item(fieldName.ISHPorcentaje))
                If Not IsDBNull(Row.Item(fieldName.ISHImporte)) Then .ISHImporte = CDbl(Row.Item(fieldName.ISHImporte))
                If Not IsDBNull(Row.Item(fieldName.VersionCFDI)) Then .VersionCFDI = CStr(Row.Item(fieldName.VersionCFDI))
                If Not IsDBNull(Row.Item(fieldName.FormaDePago)) Then .FormaDePago = CStr(Row.Item(fieldName.FormaDePago))
                If Not IsDBNull(Row.Item(fieldName.MetodoDePago)) Then .MetodoDePago = CStr(Row.Item(fieldName.MetodoDePago))
                If Row.Table.Columns.Contains(fieldName.MontoPago) Then
                    ' MontoPago is converted with CDec while the other amounts use CDbl, so it
                    ' keeps Decimal precision.
                    If Not IsDBNull(Row.Item(fieldName.MontoPago)) Then .MontoPago = CDec(Row.Item(fieldName.MontoPago))
                End If
                If Row.Table.Columns.Contains(fieldName.EstatusSAT) Then
                    If Not IsDBNull(Row.Item(fieldName.EstatusSAT)) Then .EstatusSAT = CStr(Row.Item(fieldName.EstatusSAT))
                End If
                If Row.Table.Columns.Contains(fieldName.FechaIniSAT) Then
                    ' FechaIniSAT and FechaUltSAT are stored as text through CStr, unlike the
                    ' dates converted with CDate. If the column holds a date, CStr formats it with
                    ' the current culture's settings.
                    If Not IsDBNull(Row.Item(fieldName.FechaIniSAT)) Then .FechaIniSAT = CStr(Row.Item(fieldName.FechaIniSAT))
                End If
                If Row.Table.Columns.Contains(fieldName.FechaUltSAT) Then
                    If Not IsDBNull(Row.Item(fieldName.FechaUltSAT)) Then .FechaUltSAT = CStr(Row.Item(fieldName.FechaUltSAT))
                End If

                If Row.Table.Columns.Contains(fieldName.Addenda) Then
                    If Not IsDBNull(Row.Item(fieldName.Addenda)) Then .Addenda = CBool(Row.Item(fieldName.Addenda))
                End If
                If Row.Table.Columns.Contains(fieldName.FechaCancelacion) Then
                    If Not IsDBNull(Row.Item(fieldName.FechaCancelacion)) Then .FechaCancelacion = CDate(Row.Item(fieldName.FechaCancelacion))
                End If
                If Row.Table.Columns.Contains(fieldName.FechaCambioEstatus) Then
                    If Not IsDBNull(Row.Item(fieldName.FechaCambioEstatus)) Then .FechaCambioEstatus = CDate(Row.Item(fieldName.FechaCambioEstatus))
                End If
                If Row.Table.Columns.Contains(fieldName.LugarExpedicion) Then
                    If Not IsDBNull(Row.Item(fieldName.LugarExpedicion)) Then .LugarExpedicion = CStr(Row.Item(fieldName.LugarExpedicion))
                End If

                '-------------------------------- FACTURAK NOMINA --------------------------------------

                If Row.Table.Columns.Contains(fieldName.Descuento) Then
                    ' Descuento and DeduccionImporteSAT below are optional in the same way, so a
                    ' row from a query without them still maps.
                    If Not IsDBNull(Row.Item(fieldName.Descuento)) Then .Descuento = CDbl(Row.Item(fieldName.Descuento))
                End If

                '-------------------------------- OTROS PAGOS -------------------------------
                If Row.Table.Columns.Contains(fieldName.DeduccionImporteSAT) Then
                    If Not IsDBNull(Row.Item(fieldName.DeduccionImporteSAT)) Then .DeduccionImporteSAT = CDbl(Row.Item(fieldName.DeduccionImporteSAT))
                End If


                ' Each of the five Observaciones columns is checked on its own, so a result set
                ' may carry any subset of them.
                If Row.Table.Columns.Contains(fieldName.Observaciones1) Then
                    If Not IsDBNull(Row.Item(fieldName.Observaciones1)) Then .Observaciones1 = CStr(Row.Item(fieldName.Observaciones1))
                End If
                If Row.Table.Columns.Contains(fieldName.Observaciones2) Then
                    If Not IsDBNull(Row.Item(fieldName.Observaciones2)) Then .Observaciones2 = CStr(Row.Item(fieldName.Observaciones2))
                End If
                If Row.Table.Columns.Contains(fieldName.Observaciones3) Then
                    If Not IsDBNull(Row.Item(fieldName.Observaciones3)) Then .Observaciones3 = CStr(Row.Item(fieldName.Observaciones3))
                End If
                If Row.Table.Columns.Contains(fieldName.Observaciones4) Then
                    If Not IsDBNull(Row.Item(fieldName.Observaciones4)) Then .Observaciones4 = CStr(Row.Item(fieldName.Observaciones4))
                End If
                If Row.Table.Columns.Contains(fieldName.Observaciones5) Then
                    If Not IsDBNull(Row.Item(fieldName.Observaciones5)) Then .Observaciones5 = CStr(Row.Item(fieldName.Observaciones5))
                End If
            End With
            ' Reached only when every unguarded column exists and every conversion has succeeded.
            Return entity
        Catch ex As Exception
            ' Callers receive a plain Exception carrying only the message text. The original
            ' exception type, stack trace and inner exception are not kept, so a missing column
            ' and a failed conversion can be told apart only by the message.
            Throw New Exception(ex.Message)
        End Try
    End Function


#End Region

#End Region

End Class
End Namespace
