' Inserts one document record, with its folio, taxes, totals, XML, payment data and observations,
' into the gMaestra table. Insert copies the properties of a CLS_gMaestraInfo into a list of
' column name, value and field type entries. It then uses a CLS_MAESTRA set up from
' _samDatabasePath to resolve the header table name for arempol_gMaestra. Only when that name is
' not blank does it pass the list to Functions.InsertinBook and return that result. Otherwise, or
' when no info object is given, it returns 0.
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer
Imports LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer
Imports LORVAVEX.MINETRA.Satelites.Facturak.Entity

Namespace Data
Partial Public Class CLS_gMaestraDAL
#Region "Variables"
    ''' <summary>
    ''' Assigned to CLS_MAESTRA.ConnectionString inside Insert, so it has to hold a usable
    ''' connection value before Insert runs.
    ''' </summary>
    Private _samDatabasePath As String
    Private _Registro As Integer
#End Region
    ''' <summary>
    ''' Returns whatever Functions.InsertinBook produces, or 0 when gMaestraInfo is Nothing or the
    ''' header table name comes back blank; the return value alone does not tell those two zero
    ''' cases apart.
    ''' </summary>
    Public Function Insert(gMaestraInfo As CLS_gMaestraInfo) As Integer
        Try
            If gMaestraInfo IsNot Nothing Then
                With gMaestraInfo
                    ' Each entry pairs a column name with a value and a FieldType; column names do
                    ' not always match property names, for example TipoComprobante goes to
                    ' TipoDocumento, Año to anio and TipoDeCambio to TipoCambio.
                    Dim fields As New List(Of CLS_FieldValues)
                    fields.Add(New CLS_FieldValues("FechaTimbrado", .FechaTimbrado, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Date))
                    fields.Add(New CLS_FieldValues("Folio", .Folio, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Text))
                    fields.Add(New CLS_FieldValues("IVA", .Iva, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Numeric))
                    fields.Add(New CLS_FieldValues("Origen", .Origen, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Text))
                    fields.Add(New CLS_FieldValues("IDPDF", .IdPDF, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Numeric))
                    fields.Add(New CLS_FieldValues("RazonSocialEmisor", .RazonSocialEmisor, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Text)) 'RazonSocialOrigen
                    fields.Add(New CLS_FieldValues("RazonSocialReceptor", .RazonSocialReceptor, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Text)) 'RazonSocialDestino
                    fields.Add(New CLS_FieldValues("RFCEmisor", .RFCEmisor, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Text)) 'RFCOrigen
                    fields.Add(New CLS_FieldValues("RFCReceptor", .RFCReceptor, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Text)) 'RFCDestino
                    fields.Add(New CLS_FieldValues("Serie", .Serie, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Text))
                    fields.Add(New CLS_FieldValues("Subtotal", .Subtotal, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Numeric))
                    fields.Add(New CLS_FieldValues("Total", .Total, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Numeric))
                    fields.Add(New CLS_FieldValues("UUID", .uuid, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Text))
                    fields.Add(New CLS_FieldValues("XML", .XML, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Text))
                    fields.Add(New CLS_FieldValues("TipoDocumento", .TipoComprobante, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Text))
                    fields.Add(New CLS_FieldValues("AgrupacionId", .AgrupacionId, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Numeric))
                    fields.Add(New CLS_FieldValues("anio", .Año, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Numeric))
                    ' mes is sent as Text while anio goes as Numeric, so the month keeps whatever
                    ' string form the Mes property holds.
                    fields.Add(New CLS_FieldValues("mes", .Mes, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Text))
                    ' Booleans are stored as numeric flags: Cancelado True gives 1 and False gives
                    ' 0, and the same pattern is used for IsValid and isCanceladoContabilizado.
                    fields.Add(New CLS_FieldValues("isCancelado", IIf(.Cancelado, 1, 0), CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Numeric))
                    fields.Add(New CLS_FieldValues("Moneda", .Moneda, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Text))
                    fields.Add(New CLS_FieldValues("TipoCambio", .TipoDeCambio, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Numeric))
                    fields.Add(New CLS_FieldValues("Informacion", .Informacion, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Text))
                    fields.Add(New CLS_FieldValues("IsValid", IIf(.IsValid, 1, 0), CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Numeric))
                    fields.Add(New CLS_FieldValues("ClaveNomina", .ClaveNomina, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Text))
                    fields.Add(New CLS_FieldValues("TipoNomina", .TipoNomina, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Text))
                    fields.Add(New CLS_FieldValues("PeriodicidadPago", .PeriodicidadPago, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Text))
                    ' FechaPago is left out of the column list entirely when its year is 1900 or
                    ' earlier, such as an unset Date whose year is 1; any later year passes the
                    ' check and the value is written.
                    If .FechaPago.Year > 1900 Then fields.Add(New CLS_FieldValues("FechaPago", .FechaPago, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Date))
                    ' Same rule as FechaPago: FechaFacturacion is only sent when its year is above
                    ' 1900.
                    If .FechaFacturacion.Year > 1900 Then fields.Add(New CLS_FieldValues("FechaFacturacion", .FechaFacturacion, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Date))
                    fields.Add(New CLS_FieldValues("isCanceladoContabilizado", IIf(.CanceladoContabilizado, 1, 0), CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Numeric))
                    fields.Add(New CLS_FieldValues("AcuseCancelado", .AcuseCancelado, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Text))

                    ' ISHPorcentaje and ISHImporte are sent as Numeric whatever their value, so
                    ' zero is written rather than omitted.
                    fields.Add(New CLS_FieldValues("ISHPorcentaje", .ISHPorcentaje, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Numeric))
                    fields.Add(New CLS_FieldValues("ISHImporte", .ISHImporte, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Numeric))

                    fields.Add(New CLS_FieldValues("Sucursal", .Sucursal, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Numeric))

                    fields.Add(New CLS_FieldValues("VersionCFDI", .VersionCFDI, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Text))

                    fields.Add(New CLS_FieldValues("FormaDePago", .FormaDePago, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Text))
                    fields.Add(New CLS_FieldValues("MetodoDePago", .MetodoDePago, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Text))
                    fields.Add(New CLS_FieldValues("MontoPago", .MontoPago, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Numeric))
                    fields.Add(New CLS_FieldValues("LugarExpedicion", .LugarExpedicion, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Text))
                    ' The five Observaciones fields are sent as Text whether blank or not.
                    fields.Add(New CLS_FieldValues("Observaciones1", .Observaciones1, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Text))
                    fields.Add(New CLS_FieldValues("Observaciones2", .Observaciones2, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Text))
                    fields.Add(New CLS_FieldValues("Observaciones3", .Observaciones3, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Text))
                    fields.Add(New CLS_FieldValues("Observaciones4", .Observaciones4, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Text))
                    fields.Add(New CLS_FieldValues("Observaciones5", .Observaciones5, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Text))

                    ' A new CLS_MAESTRA is created on every call and given _samDatabasePath before
                    ' GetHeaderTableName is called on it.
                    Dim clsmsbd As New CLS_MAESTRA
                    clsmsbd.ConnectionString = Me._samDatabasePath
                    With clsmsbd
                        ' The resolved name is stored in _tableName but only acts as a gate: the
                        ' insert below still receives the literal arempol_gMaestra.
                        Me._tableName = .GetHeaderTableName("arempol_gMaestra")
                        If Not String.IsNullOrWhiteSpace(Me._tableName) Then
                            ' InsertinBook gets the fields list, Nothing as its third argument and
                            ' the ConnectionString member, which is a separate value from
                            ' _samDatabasePath; its result goes straight back to the caller.
                            Return Functions.InsertinBook("arempol_gMaestra", fields, Nothing, ConnectionString)
                        End If
                    End With
                End With
            End If
        Catch ex As Exception
            ' Any failure, whether from building the list, the lookup or the insert, is rethrown
            ' as a plain Exception that carries only the original message text.
            Throw New Exception(ex.Message)
        End Try
        ' Reached when gMaestraInfo is Nothing or the header table name is blank.
        Return 0
    End Function
End Class
End Namespace
