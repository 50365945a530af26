' Builds the column list for one record from a CLS_gMaestraInfo entity and writes it through the
' CoreFoundation data layer. Insert pairs each entity property with a column name taken from the
' FieldName argument, turns every value into a string and tags it as text, numeric or date-time.
' Before writing, it asks a CLS_MAESTRA object for the header table of BookName over
' _lookupConnectionString and stores the answer in the shared _bookTable field. Only a non-blank
' answer lets the insert run over ConnectionString. Failures are rethrown as a plain Exception
' carrying the original message.
Namespace Data
Partial Public Class CLS_gMaestraDAL


    ''' <summary>
    ''' Returns whatever InsertinBook returns when the write runs, and 0 when the entity is Nothing
    ''' or no header table name comes back; FieldName supplies the column name used for each
    ''' property.
    ''' </summary>
    Public Function Insert(gMaestraInfo As Entity.CLS_gMaestraInfo, FieldName As Entity.CLS_gMaestraInfo.FieldNames) As Integer
        Try
            ' A Nothing entity exits before any lookup; False converts to 0 for the Integer
            ' return, matching the final Return 0.
            If gMaestraInfo Is Nothing Then
                Return False
            End If
            With gMaestraInfo
                ' Each entry holds a column name, the value already turned into a string, and a
                ' type tag that tells the data layer how to treat that string.
                Dim varFieldValues As New List(Of CoreFoundation.Common.DataLayer.CLS_FieldValues)

                ' CStr on a Date or a number formats with the current culture, so the text handed
                ' to the data layer depends on the thread's regional settings.
                varFieldValues.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues(FieldName.FechaTimbrado, CStr(.FechaTimbrado), CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.DateTime))
                varFieldValues.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues(FieldName.Folio, .Folio, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Text))
                varFieldValues.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues(FieldName.Iva, CStr(.Iva), CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Numeric))
                varFieldValues.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues(FieldName.Origen, .Origen, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Text))
                ' Numeric ids go through CStr, so a value of 0 is written as the string "0" rather
                ' than being left out.
                varFieldValues.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues(FieldName.IdPDF, CStr(.IdPDF), CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Numeric))
                varFieldValues.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues(FieldName.RazonSocialEmisor, .RazonSocialEmisor, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Text))
                varFieldValues.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues(FieldName.RazonSocialReceptor, .RazonSocialReceptor, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Text))
                varFieldValues.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues(FieldName.RFCEmisor, .RFCEmisor, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Text))
                varFieldValues.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues(FieldName.RFCReceptor, .RFCReceptor, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Text))
                varFieldValues.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues(FieldName.Serie, .Serie, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Text))
                varFieldValues.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues(FieldName.Subtotal, CStr(.Subtotal), CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Numeric))
                varFieldValues.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues(FieldName.Total, CStr(.Total), CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Numeric))
                varFieldValues.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues(FieldName.uuid, .uuid, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Text))
                varFieldValues.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues(FieldName.XML, .XML, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Text))
                varFieldValues.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues(FieldName.TipoComprobante, .TipoComprobante, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Text))
                varFieldValues.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues(FieldName.AgrupacionId, CStr(.AgrupacionId), CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Numeric))
                varFieldValues.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues(FieldName.Año, CStr(.Año), CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Numeric))
                ' Mes is passed unconverted and tagged as text, unlike Año just above, which goes
                ' through CStr and is tagged numeric.
                varFieldValues.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues(FieldName.Mes, .Mes, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Text))
                ' Booleans become the strings "1" or "0" tagged numeric; for example Cancelado =
                ' True gives "1". IsValid and CanceladoContabilizado follow the same pattern.
                varFieldValues.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues(FieldName.Cancelado, CStr(IIf(.Cancelado, 1, 0)), CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Numeric))
                varFieldValues.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues(FieldName.Moneda, .Moneda, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Text))
                varFieldValues.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues(FieldName.TipoDeCambio, CStr(.TipoDeCambio), CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Numeric))
                varFieldValues.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues(FieldName.Informacion, .Informacion, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Text))
                varFieldValues.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues(FieldName.IsValid, CStr(IIf(.IsValid, 1, 0)), CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Numeric))


                ' These are added unconditionally, like every field here except the two dates
                ' below, which are the only entries that depend on a check.
                varFieldValues.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues(FieldName.ClaveNomina, .ClaveNomina, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Text))
                varFieldValues.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues(FieldName.TipoNomina, .TipoNomina, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Text))
                varFieldValues.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues(FieldName.PeriodicidadPago, .PeriodicidadPago, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Text))
                ' An unset Date has year 1 and fails this test, so FechaPago is left out of the
                ' list entirely instead of being sent as a date; any year up to 1900 is skipped,
                ' while 1901 and later is written.
                If .FechaPago.Year > 1900 Then
                    varFieldValues.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues(FieldName.FechaPago, CStr(.FechaPago), CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.DateTime))
                End If
                ' Same year test as FechaPago but applied on its own, so a record can carry one of
                ' the two dates without the other.
                If .FechaFacturacion.Year > 1900 Then
                    varFieldValues.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues(FieldName.FechaFacturacion, CStr(.FechaFacturacion), CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.DateTime))
                End If
                varFieldValues.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues(FieldName.CanceladoContabilizado, CStr(IIf(.CanceladoContabilizado, 1, 0)), CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Numeric))
                varFieldValues.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues(FieldName.AcuseCancelado, .AcuseCancelado, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Text))
                varFieldValues.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues(FieldName.ISHPorcentaje, CStr(.ISHPorcentaje), CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Numeric))
                varFieldValues.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues(FieldName.ISHImporte, CStr(.ISHImporte), CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Numeric))
                varFieldValues.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues(FieldName.Sucursal, CStr(.Sucursal), CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Numeric))
                varFieldValues.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues(FieldName.Descuento, CStr(.Descuento), CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Numeric))
                varFieldValues.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues(FieldName.VersionCFDI, .VersionCFDI, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Text))
                varFieldValues.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues(FieldName.FormaDePago, .FormaDePago, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Text))
                varFieldValues.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues(FieldName.MetodoDePago, .MetodoDePago, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Text))
                varFieldValues.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues(FieldName.LugarExpedicion, .LugarExpedicion, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Text))

                '' factura global
                varFieldValues.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues(FieldName.Observaciones1, .Observaciones1, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Text))
                ' Observaciones1 through Observaciones5 are all plain text and are added
                ' unconditionally, whatever their values.
                varFieldValues.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues(FieldName.Observaciones2, .Observaciones2, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Text))
                varFieldValues.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues(FieldName.Observaciones3, .Observaciones3, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Text))
                varFieldValues.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues(FieldName.Observaciones4, .Observaciones4, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Text))
                varFieldValues.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues(FieldName.Observaciones5, .Observaciones5, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Text))
                ' Used only for the header-table lookup below; the write itself goes through the
                ' shared Functions.InsertinBook call.
                Dim varBook As New CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA

                ' The lookup object reads the header table name through _lookupConnectionString, but the insert itself
                ' uses ConnectionString. Both should point at the same database.
                varBook.ConnectionString = _lookupConnectionString


                ' The header table name is stored in _bookTable, so it keeps the last looked-up value
                ' after the call. A blank or whitespace name means nothing is written.
                _bookTable = varBook.GetHeaderTableName(BookName)
                If Not String.IsNullOrWhiteSpace(_bookTable) Then
                    ' The table is named by BookName. The name read into _bookTable only acts as a gate
                    ' that decides whether the insert runs.
                    Return CoreFoundation.eBOOK.DataLayer.Functions.InsertinBook(BookName, varFieldValues, Nothing, ConnectionString)
                End If
            End With
        Catch ex As Exception
            ' Any failure, including one raised inside the data layer, is wrapped in a new
            ' Exception that keeps only the message, so callers cannot catch by the original
            ' exception type.
            Throw New Exception(ex.Message)
        End Try
        ' Reached when the looked-up header table name is blank or whitespace, so nothing was
        ' written; 0 is also what the Nothing check at the top yields.
        Return 0
    End Function
End Class
End Namespace
