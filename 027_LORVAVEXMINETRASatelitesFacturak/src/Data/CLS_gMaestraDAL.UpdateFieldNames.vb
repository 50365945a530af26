' Writes invoice records to a book's header table and clears their accounting-entry mark. Both
' Update overloads copy the CLS_gMaestraInfo properties into a list of CLS_FieldValues (column
' name, value and, for dates, amounts and keys, a field type). They then resolve the header table
' through CLS_MAESTRA.GetHeaderTableName, store it in the shared _bookTable field, and hand the
' list to UpdateinBook keyed by the record's ID. The first overload works on Me.BookName over
' _lookupConnectionString and takes column names from its FieldName argument; the second always
' targets "AdminXML" inside the caller's transaction. DesmarcarPoliza skips that list and runs one
' UPDATE statement directly.
Imports LORVAVEX.MINETRA.CoreFoundation.Common
Imports LORVAVEX.EVRERA.Entity
Imports LORVAVEX.EVRERA.DataAccess
Imports LORVAVEX.MINETRA.Satelites.Facturak.Entity
Imports LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eFACTURAS.Entity
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.BusinessLayer

Namespace Data
    Partial Public Class CLS_gMaestraDAL

        ''' <summary>
        ''' Builds the full field list from the invoice and writes it to the header table of
        ''' Me.BookName using the connection string in _lookupConnectionString. A Nothing invoice or a book with no
        ''' header table writes nothing and returns 0, since Nothing converts to 0 for an Integer.
        ''' </summary>
        Public Overridable Function Update(gMaestraInfo As CLS_gMaestraInfo,
                                           FieldName As CLS_gMaestraInfo.FieldNames) As Integer
            Dim fi = gMaestraInfo
            Dim objMaestra As CLS_MAESTRA = Nothing
            Try
                If IsNothing(fi) Then
                    Return Nothing
                End If

                Dim lstFieldValues As New List(Of CLS_FieldValues)()

                ' Dates are added only when later than 1 Jan 1901, so an unset Date (year 1) never
                ' enters the list and that column is left out of the update.
                If fi.FechaTimbrado > New Date(1901, 1, 1) Then
                    lstFieldValues.Add(New CLS_FieldValues(FieldName.FechaTimbrado, fi.FechaTimbrado, ModEnums.FieldType.Fecha))
                End If
                lstFieldValues.Add(New CLS_FieldValues(FieldName.Folio, fi.Folio))
                lstFieldValues.Add(New CLS_FieldValues(FieldName.Iva, fi.Iva, ModEnums.FieldType.ImporteML))
                lstFieldValues.Add(New CLS_FieldValues(FieldName.Origen, fi.Origen))
                lstFieldValues.Add(New CLS_FieldValues(FieldName.IdPDF, fi.IdPDF, ModEnums.FieldType.ImporteML))
                lstFieldValues.Add(New CLS_FieldValues(FieldName.RazonSocialEmisor, fi.RazonSocialEmisor))
                lstFieldValues.Add(New CLS_FieldValues(FieldName.RazonSocialReceptor, fi.RazonSocialReceptor))
                lstFieldValues.Add(New CLS_FieldValues(FieldName.RFCEmisor, fi.RFCEmisor))
                lstFieldValues.Add(New CLS_FieldValues(FieldName.RFCReceptor, fi.RFCReceptor))
                lstFieldValues.Add(New CLS_FieldValues(FieldName.Serie, fi.Serie))
                lstFieldValues.Add(New CLS_FieldValues(FieldName.Subtotal, fi.Subtotal, ModEnums.FieldType.ImporteML))
                lstFieldValues.Add(New CLS_FieldValues(FieldName.Total, fi.Total, ModEnums.FieldType.ImporteML))
                lstFieldValues.Add(New CLS_FieldValues(FieldName.uuid, fi.uuid))
                lstFieldValues.Add(New CLS_FieldValues(FieldName.XML, fi.XML))
                ' ID is the only entry typed Clave, and the same fi.ID value is passed to
                ' UpdateinBook as the record key.
                lstFieldValues.Add(New CLS_FieldValues(FieldName.ID, fi.ID, ModEnums.FieldType.Clave))
                lstFieldValues.Add(New CLS_FieldValues(FieldName.TipoComprobante, fi.TipoComprobante))
                lstFieldValues.Add(New CLS_FieldValues(FieldName.AgrupacionId, fi.AgrupacionId, ModEnums.FieldType.ImporteML))
                lstFieldValues.Add(New CLS_FieldValues(FieldName.Año, fi.Año, ModEnums.FieldType.ImporteML))
                lstFieldValues.Add(New CLS_FieldValues(FieldName.Mes, fi.Mes))
                ' IIf turns the Boolean into 1 or 0, which is sent as a numeric ImporteML value;
                ' IsValid and CanceladoContabilizado are stored the same way.
                lstFieldValues.Add(New CLS_FieldValues(FieldName.Cancelado, IIf(fi.Cancelado, 1, 0), ModEnums.FieldType.ImporteML))
                lstFieldValues.Add(New CLS_FieldValues(FieldName.Moneda, fi.Moneda))
                lstFieldValues.Add(New CLS_FieldValues(FieldName.TipoDeCambio, fi.TipoDeCambio, ModEnums.FieldType.ImporteML))
                lstFieldValues.Add(New CLS_FieldValues(FieldName.Informacion, fi.Informacion))
                lstFieldValues.Add(New CLS_FieldValues(FieldName.IsValid, IIf(fi.IsValid, 1, 0), ModEnums.FieldType.ImporteML))
                lstFieldValues.Add(New CLS_FieldValues(FieldName.ClaveNomina, fi.ClaveNomina))
                lstFieldValues.Add(New CLS_FieldValues(FieldName.TipoNomina, fi.TipoNomina))
                lstFieldValues.Add(New CLS_FieldValues(FieldName.PeriodicidadPago, fi.PeriodicidadPago))

                ' This guard tests the year rather than a full date, so the cut-off differs from
                ' the FechaTimbrado check: a value of 1 Jan 1901 is written here (1901 > 1900) but
                ' skipped for FechaTimbrado (not later than 1 Jan 1901).
                If fi.FechaPago.Year > 1900 Then lstFieldValues.Add(New CLS_FieldValues(FieldName.FechaPago, fi.FechaPago, ModEnums.FieldType.Fecha))
                If fi.FechaFacturacion.Year > 1900 Then lstFieldValues.Add(New CLS_FieldValues(FieldName.FechaFacturacion, fi.FechaFacturacion, ModEnums.FieldType.Fecha))

                lstFieldValues.Add(New CLS_FieldValues(FieldName.CanceladoContabilizado, IIf(fi.CanceladoContabilizado, 1, 0), ModEnums.FieldType.ImporteML))
                lstFieldValues.Add(New CLS_FieldValues(FieldName.AcuseCancelado, fi.AcuseCancelado))
                lstFieldValues.Add(New CLS_FieldValues(FieldName.ISHPorcentaje, fi.ISHPorcentaje, ModEnums.FieldType.ImporteML))
                lstFieldValues.Add(New CLS_FieldValues(FieldName.ISHImporte, fi.ISHImporte, ModEnums.FieldType.ImporteML))
                lstFieldValues.Add(New CLS_FieldValues(FieldName.Descuento, fi.Descuento, ModEnums.FieldType.ImporteML))
                ' Sucursal, VersionCFDI and LugarExpedicion use literal column names instead of
                ' names from the FieldName argument, so those three columns keep these names
                ' whatever FieldName holds.
                lstFieldValues.Add(New CLS_FieldValues("Sucursal", fi.Sucursal, ModEnums.FieldType.ImporteML))

                lstFieldValues.Add(New CLS_FieldValues("VersionCFDI", fi.VersionCFDI))
                lstFieldValues.Add(New CLS_FieldValues(FieldName.FormaDePago, fi.FormaDePago))
                lstFieldValues.Add(New CLS_FieldValues(FieldName.MetodoDePago, fi.MetodoDePago))
                lstFieldValues.Add(New CLS_FieldValues("LugarExpedicion", fi.LugarExpedicion))

                ' The lookup object gets the same connection string that UpdateinBook receives
                ' below, so the table check and the write go to one database.
                objMaestra = New CLS_MAESTRA() With {.ConnectionString = Me._lookupConnectionString}
                ' The table name is looked up again on every call and kept in _bookTable, overwriting the
                ' value left by any earlier Update.
                _bookTable = objMaestra.GetHeaderTableName(Me.BookName)
                If String.IsNullOrWhiteSpace(Me._bookTable) Then
                    fi = Nothing
                Else
                    ' The row count or result from UpdateinBook is returned as is; a missing table
                    ' instead falls through to the final Return Nothing, which yields 0.
                    Return UpdateinBook(Me.BookName, lstFieldValues, Nothing, fi.ID, Me._lookupConnectionString)
                End If
            Catch exc As Exception
                ' Callers receive a plain Exception with only the original message; the original
                ' exception type and stack trace are not carried along.
                Throw New Exception(exc.Message)
            End Try
            Return Nothing
        End Function

        ''' <summary>
        ''' Writes the same record inside the caller's transaction, always to the "AdminXML" book
        ''' rather than Me.BookName. Column names are literal strings, and the list adds MontoPago,
        ''' FechaGeneracionPoliza and PolizaGenerada to what the first overload sends. There is no
        ''' Try block, so errors reach the caller unchanged. A Nothing record or a missing header
        ''' table returns 0.
        ''' </summary>
        Public Function Update(gMaestraInfo As CLS_gMaestraInfo, ByRef Transaction As CLS_SqlCommandWithTransaction) As Integer
            If Not IsNothing(gMaestraInfo) Then
                Dim fi = gMaestraInfo
                Dim lstFieldValues As New List(Of CLS_FieldValues)()
                If fi.FechaTimbrado > New Date(1901, 1, 1) Then
                    lstFieldValues.Add(New CLS_FieldValues("FechaTimbrado", fi.FechaTimbrado, ModEnums.FieldType.Fecha))
                End If
                lstFieldValues.Add(New CLS_FieldValues("Folio", fi.Folio))
                lstFieldValues.Add(New CLS_FieldValues("Iva", fi.Iva, ModEnums.FieldType.ImporteML))
                lstFieldValues.Add(New CLS_FieldValues("Origen", fi.Origen))
                lstFieldValues.Add(New CLS_FieldValues("IdPDF", fi.IdPDF, ModEnums.FieldType.ImporteML))
                lstFieldValues.Add(New CLS_FieldValues("RazonSocialEmisor", fi.RazonSocialEmisor))
                lstFieldValues.Add(New CLS_FieldValues("RazonSocialReceptor", fi.RazonSocialReceptor))
                lstFieldValues.Add(New CLS_FieldValues("RFCEmisor", fi.RFCEmisor))
                lstFieldValues.Add(New CLS_FieldValues("RFCReceptor", fi.RFCReceptor))
                lstFieldValues.Add(New CLS_FieldValues("Serie", fi.Serie))
                lstFieldValues.Add(New CLS_FieldValues("Subtotal", fi.Subtotal, ModEnums.FieldType.ImporteML))
                lstFieldValues.Add(New CLS_FieldValues("Total", fi.Total, ModEnums.FieldType.ImporteML))
                lstFieldValues.Add(New CLS_FieldValues("uuid", fi.uuid))
                lstFieldValues.Add(New CLS_FieldValues("XML", fi.XML))
                lstFieldValues.Add(New CLS_FieldValues("ID", fi.ID, ModEnums.FieldType.Clave))
                lstFieldValues.Add(New CLS_FieldValues("TipoComprobante", fi.TipoComprobante))
                lstFieldValues.Add(New CLS_FieldValues("AgrupacionId", fi.AgrupacionId, ModEnums.FieldType.ImporteML))
                lstFieldValues.Add(New CLS_FieldValues("Año", fi.Año, ModEnums.FieldType.ImporteML))
                lstFieldValues.Add(New CLS_FieldValues("Mes", fi.Mes))
                lstFieldValues.Add(New CLS_FieldValues("Cancelado", IIf(fi.Cancelado, 1, 0), ModEnums.FieldType.ImporteML))
                lstFieldValues.Add(New CLS_FieldValues("Moneda", fi.Moneda))
                lstFieldValues.Add(New CLS_FieldValues("TipoDeCambio", fi.TipoDeCambio, ModEnums.FieldType.ImporteML))
                lstFieldValues.Add(New CLS_FieldValues("Informacion", fi.Informacion))
                lstFieldValues.Add(New CLS_FieldValues("IsValid", IIf(fi.IsValid, 1, 0), ModEnums.FieldType.ImporteML))
                lstFieldValues.Add(New CLS_FieldValues("ClaveNomina", fi.ClaveNomina))
                lstFieldValues.Add(New CLS_FieldValues("TipoNomina", fi.TipoNomina))
                lstFieldValues.Add(New CLS_FieldValues("PeriodicidadPago", fi.PeriodicidadPago))
                If fi.FechaPago.Year > 1900 Then lstFieldValues.Add(New CLS_FieldValues("FechaPago", fi.FechaPago, ModEnums.FieldType.Fecha))
                If fi.FechaFacturacion.Year > 1900 Then lstFieldValues.Add(New CLS_FieldValues("FechaFacturacion", fi.FechaFacturacion, ModEnums.FieldType.Fecha))
                lstFieldValues.Add(New CLS_FieldValues("CanceladoContabilizado", IIf(fi.CanceladoContabilizado, 1, 0), ModEnums.FieldType.ImporteML))
                lstFieldValues.Add(New CLS_FieldValues("AcuseCancelado", fi.AcuseCancelado))
                lstFieldValues.Add(New CLS_FieldValues("ISHPorcentaje", fi.ISHPorcentaje, ModEnums.FieldType.ImporteML))
                lstFieldValues.Add(New CLS_FieldValues("ISHImporte", fi.ISHImporte, ModEnums.FieldType.ImporteML))
                lstFieldValues.Add(New CLS_FieldValues("Descuento", fi.Descuento, ModEnums.FieldType.ImporteML))
                lstFieldValues.Add(New CLS_FieldValues("Sucursal", fi.Sucursal, ModEnums.FieldType.ImporteML))
                lstFieldValues.Add(New CLS_FieldValues("VersionCFDI", fi.VersionCFDI))
                lstFieldValues.Add(New CLS_FieldValues("FormaDePago", fi.FormaDePago))
                lstFieldValues.Add(New CLS_FieldValues("MetodoDePago", fi.MetodoDePago))
                ' MontoPago is written only by this overload; the first Update never sends it.
                lstFieldValues.Add(New CLS_FieldValues("MontoPago", fi.MontoPago, ModEnums.FieldType.ImporteML))
                lstFieldValues.Add(New CLS_FieldValues("LugarExpedicion", fi.LugarExpedicion))
                ' The same year guard applies as for FechaPago: a default or pre-1901
                ' FechaGeneracionPoliza is left out of the list.
                If fi.FechaGeneracionPoliza.Year > 1900 Then lstFieldValues.Add(New CLS_FieldValues("FechaGeneracionPoliza", fi.FechaGeneracionPoliza, ModEnums.FieldType.Fecha))
                ' PolizaGenerada is sent as Texto; DesmarcarPoliza later resets this column to an
                ' empty string.
                lstFieldValues.Add(New CLS_FieldValues("PolizaGenerada", fi.PolizaGenerada, ModEnums.FieldType.Texto))
                Dim objMaestra = New CLS_MAESTRA() With {.ConnectionString = Me._lookupConnectionString}
                ' The table lookup runs through the transaction, so it sees the same uncommitted
                ' state as the update. It also overwrites _bookTable like the first overload.
                _bookTable = objMaestra.GetHeaderTableName("AdminXML", Transaction)
                If Not String.IsNullOrWhiteSpace(Me._bookTable) Then
                    ' Passing the transaction instead of a connection string makes the write
                    ' commit or roll back together with the caller's other work.
                    Return UpdateinBook("AdminXML", lstFieldValues, Nothing, fi.ID, Transaction)
                Else
                    fi = Nothing
                End If
            End If
            ' Nothing returned from a function declared As Integer arrives as 0, the same result
            ' the first overload gives for skipped input.
            Return Nothing
        End Function

        ''' <summary>
        ''' Clears the accounting-entry mark by setting PolizaGenerada to an empty string on each
        ''' listed record. It returns True when the header table exists, running no statement if
        ''' no id parses; the number of rows changed is not checked.
        ''' </summary>
        Public Overridable Function DesmarcarPoliza(Ids As List(Of String)) As Boolean
            Dim lngId As Long
            ' Only entries that parse as Long survive, and each is re-emitted from the parsed
            ' value. For example, {"12", "abc", " 007"} becomes "12,7", because the default
            ' integer parse accepts surrounding white space. Only digit strings, with a minus sign
            ' for negatives, reach the SQL text. An empty list, or one with no numeric entry,
            ' gives an empty sRes.
            Dim sRes As String = String.Join(",", Ids.Where(Function(strId) Long.TryParse(strId, lngId)).Select(Function(strId) Long.Parse(strId).ToString()))
            ' The table is resolved for "AdminXML", the same book the transactional Update writes
            ' to, so marks set there are the ones cleared here.
            Dim BookName As String = New CLS_MAESTRA().GetHeaderTableName("AdminXML")
            If Not String.IsNullOrEmpty(BookName) Then
                ' This uses Me.ConnectionString, not the _lookupConnectionString field that the Update methods use.
                If Not String.IsNullOrEmpty(sRes) Then
                    ' The table name and the id list are inserted into the statement text, so the
                    ' UPDATE touches exactly the rows whose ID appears in the joined list.
                    SqlHelper.ExecuteNonQuery(String.Format("UPDATE {0} Set PolizaGenerada = '' WHERE ID IN ({1})", BookName, sRes), Me.ConnectionString)
                End If
                Return True
            Else
                ' An empty table name from the lookup raises this exception; the True result is
                ' returned only after a header table was found.
                Throw New Exception($"No esta habilitado el archivo {"AdminXML"}")
            End If
        End Function

    End Class
End Namespace
