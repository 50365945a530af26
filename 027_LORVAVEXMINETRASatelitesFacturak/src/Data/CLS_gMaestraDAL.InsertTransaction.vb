' Maps one CLS_gMaestraInfo record onto a list of column, value and type triples and hands that
' list to the eBOOK data layer, either to insert a new row or to update an existing one in the
' table named by gMaestraTableResources.TableName. Both methods first ask CLS_MAESTRA for the
' header table name, store it in the class field _bookTable, and write only when that name is not
' blank. Otherwise they return 0 without writing. Every value travels as text: flags become "1" or
' "0", and dates that look unset are left out of the list. Insert runs both the lookup and the
' write through the caller's CLS_SqlCommandWithTransaction, while Update gives both a connection
' string and finds the row by ID.
Imports LORVAVEX.MINETRA.Satelites.Facturak.Entity
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer
Imports LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer
Imports LORVAVEX.EVRERA.DataAccess

Namespace Data
Partial Public Class CLS_gMaestraDAL

    ''' <summary>
    ''' Returns the Result of InsertinBook, or 0 when gMaestraInfo is Nothing or the header table
    ''' lookup gives a blank name. The same Transaction object, passed ByRef, is used for the table
    ''' lookup and for the insert, so both run on whatever command and transaction the caller set
    ''' up. Unlike Update, no ID column is added here.
    ''' </summary>
    Public Function Insert(ByVal gMaestraInfo As CLS_gMaestraInfo, ByRef Transaction As CLS_SqlCommandWithTransaction) As Integer
        'Variables 

        Dim Result As Integer
        ' Each CLS_FieldValues holds a column name from gMaestraTableResources, the value already
        ' turned into text, and a ModEnums.FieldType telling the data layer how to treat that
        ' text.
        Dim ListadeInserts As List(Of CLS_FieldValues)


        ' With a Nothing record no list is built and nothing is written, so Result keeps its
        ' default of 0.
        If Not gMaestraInfo Is Nothing Then
            With gMaestraInfo
                ListadeInserts = New List(Of CLS_FieldValues)
                ' As on update, FechaTimbrado is sent on insert only when it is later than
                ' 1901-01-01, so Date's default value (year 1) is left out.
                If .FechaTimbrado > New Date(1901, 1, 1) Then ListadeInserts.Add(New CLS_FieldValues(CoreFoundation.My.Resources.gMaestraTableResources.FechaTimbrado, CStr(.FechaTimbrado), ModEnums.FieldType.Date))
                ListadeInserts.Add(New CLS_FieldValues(CoreFoundation.My.Resources.gMaestraTableResources.Folio, .Folio, ModEnums.FieldType.String))
                ' Numeric properties go through CStr, which formats with the current culture. For
                ' example, 1234.5 becomes "1234,5" under a culture that uses a decimal comma, so
                ' the text handed to the data layer depends on the thread culture.
                ListadeInserts.Add(New CLS_FieldValues(CoreFoundation.My.Resources.gMaestraTableResources.Iva, CStr(.Iva), ModEnums.FieldType.Double))
                ListadeInserts.Add(New CLS_FieldValues(CoreFoundation.My.Resources.gMaestraTableResources.Origen, .Origen, ModEnums.FieldType.String))
                ListadeInserts.Add(New CLS_FieldValues(CoreFoundation.My.Resources.gMaestraTableResources.IdPDF, CStr(.IdPDF), ModEnums.FieldType.Double))
                ListadeInserts.Add(New CLS_FieldValues(CoreFoundation.My.Resources.gMaestraTableResources.RazonSocialEmisor, .RazonSocialEmisor, ModEnums.FieldType.String))
                ListadeInserts.Add(New CLS_FieldValues(CoreFoundation.My.Resources.gMaestraTableResources.RazonSocialReceptor, .RazonSocialReceptor, ModEnums.FieldType.String))
                ListadeInserts.Add(New CLS_FieldValues(CoreFoundation.My.Resources.gMaestraTableResources.RFCEmisor, .RFCEmisor, ModEnums.FieldType.String))
                ListadeInserts.Add(New CLS_FieldValues(CoreFoundation.My.Resources.gMaestraTableResources.RFCReceptor, .RFCReceptor, ModEnums.FieldType.String))
                ListadeInserts.Add(New CLS_FieldValues(CoreFoundation.My.Resources.gMaestraTableResources.Serie, .Serie, ModEnums.FieldType.String))
                ListadeInserts.Add(New CLS_FieldValues(CoreFoundation.My.Resources.gMaestraTableResources.Subtotal, CStr(.Subtotal), ModEnums.FieldType.Double))
                ListadeInserts.Add(New CLS_FieldValues(CoreFoundation.My.Resources.gMaestraTableResources.Total, CStr(.Total), ModEnums.FieldType.Double))
                ListadeInserts.Add(New CLS_FieldValues(CoreFoundation.My.Resources.gMaestraTableResources.uuid, .uuid, ModEnums.FieldType.String))
                ListadeInserts.Add(New CLS_FieldValues(CoreFoundation.My.Resources.gMaestraTableResources.XML, .XML, ModEnums.FieldType.String))
                ListadeInserts.Add(New CLS_FieldValues(CoreFoundation.My.Resources.gMaestraTableResources.TipoComprobante, .TipoComprobante, ModEnums.FieldType.String))
                ListadeInserts.Add(New CLS_FieldValues(CoreFoundation.My.Resources.gMaestraTableResources.AgrupacionId, CStr(.AgrupacionId), ModEnums.FieldType.Double))
                ListadeInserts.Add(New CLS_FieldValues(CoreFoundation.My.Resources.gMaestraTableResources.Año, CStr(.Año), ModEnums.FieldType.Double))
                ListadeInserts.Add(New CLS_FieldValues(CoreFoundation.My.Resources.gMaestraTableResources.Mes, .Mes, ModEnums.FieldType.String))
                ' Boolean flags are sent as numeric text typed Double. A True Cancelado makes IIf
                ' return 1, which CStr turns into "1", and False gives "0". IsValid and
                ' CanceladoContabilizado follow the same pattern.
                ListadeInserts.Add(New CLS_FieldValues(CoreFoundation.My.Resources.gMaestraTableResources.Cancelado, CStr(IIf(.Cancelado = True, 1, 0)), ModEnums.FieldType.Double))
                ListadeInserts.Add(New CLS_FieldValues(CoreFoundation.My.Resources.gMaestraTableResources.Moneda, .Moneda, ModEnums.FieldType.String))
                ListadeInserts.Add(New CLS_FieldValues(CoreFoundation.My.Resources.gMaestraTableResources.TipoDeCambio, CStr(.TipoDeCambio), ModEnums.FieldType.Double))
                ListadeInserts.Add(New CLS_FieldValues(CoreFoundation.My.Resources.gMaestraTableResources.Informacion, .Informacion, ModEnums.FieldType.String))
                ListadeInserts.Add(New CLS_FieldValues(CoreFoundation.My.Resources.gMaestraTableResources.IsValid, CStr(IIf(.IsValid = True, 1, 0)), ModEnums.FieldType.Double))
                ListadeInserts.Add(New CLS_FieldValues(CoreFoundation.My.Resources.gMaestraTableResources.ClaveNomina, .ClaveNomina, ModEnums.FieldType.String))
                ListadeInserts.Add(New CLS_FieldValues(CoreFoundation.My.Resources.gMaestraTableResources.TipoNomina, .TipoNomina, ModEnums.FieldType.String))
                ListadeInserts.Add(New CLS_FieldValues(CoreFoundation.My.Resources.gMaestraTableResources.PeriodicidadPago, .PeriodicidadPago, ModEnums.FieldType.String))
                ' These dates use a Year > 1900 test, which differs from the FechaTimbrado test. A
                ' FechaPago of exactly 1901-01-01 is sent because its year 1901 is greater than
                ' 1900, while a FechaTimbrado of exactly 1901-01-01 00:00 is dropped because it is
                ' not later than that date. A default Date in year 1 fails both tests, and the
                ' column is then simply absent from the list.
                If .FechaPago.Year > 1900 Then ListadeInserts.Add(New CLS_FieldValues(CoreFoundation.My.Resources.gMaestraTableResources.FechaPago, CStr(.FechaPago), ModEnums.FieldType.Date))
                If .FechaFacturacion.Year > 1900 Then ListadeInserts.Add(New CLS_FieldValues(CoreFoundation.My.Resources.gMaestraTableResources.FechaFacturacion, CStr(.FechaFacturacion), ModEnums.FieldType.Date))
                ListadeInserts.Add(New CLS_FieldValues(CoreFoundation.My.Resources.gMaestraTableResources.CanceladoContabilizado, CStr(IIf(.CanceladoContabilizado = True, 1, 0)), ModEnums.FieldType.Double))
                ListadeInserts.Add(New CLS_FieldValues(CoreFoundation.My.Resources.gMaestraTableResources.AcuseCancelado, .AcuseCancelado, ModEnums.FieldType.String))
                ListadeInserts.Add(New CLS_FieldValues(CoreFoundation.My.Resources.gMaestraTableResources.ISHPorcentaje, CStr(.ISHPorcentaje), ModEnums.FieldType.Double))
                ListadeInserts.Add(New CLS_FieldValues(CoreFoundation.My.Resources.gMaestraTableResources.ISHImporte, CStr(.ISHImporte), ModEnums.FieldType.Double))
                ListadeInserts.Add(New CLS_FieldValues(CoreFoundation.My.Resources.gMaestraTableResources.Descuento, CStr(.Descuento), ModEnums.FieldType.Double))
                ListadeInserts.Add(New CLS_FieldValues(CoreFoundation.My.Resources.gMaestraTableResources.Sucursal, CStr(.Sucursal), ModEnums.FieldType.Double))
                ListadeInserts.Add(New CLS_FieldValues(CoreFoundation.My.Resources.gMaestraTableResources.VersionCFDI, .VersionCFDI, ModEnums.FieldType.String))
                ListadeInserts.Add(New CLS_FieldValues(CoreFoundation.My.Resources.gMaestraTableResources.FormaDePago, .FormaDePago, ModEnums.FieldType.String))
                ListadeInserts.Add(New CLS_FieldValues(CoreFoundation.My.Resources.gMaestraTableResources.MetodoDePago, .MetodoDePago, ModEnums.FieldType.String))
                ' MontoPago, FechaGeneracionPoliza, PolizaGenerada and Observaciones1 to
                ' Observaciones5 appear only in the Insert list. Update's list contains none of
                ' them.
                ListadeInserts.Add(New CLS_FieldValues(CoreFoundation.My.Resources.gMaestraTableResources.MontoPago, CStr(.MontoPago), ModEnums.FieldType.Double))
                ListadeInserts.Add(New CLS_FieldValues(CoreFoundation.My.Resources.gMaestraTableResources.LugarExpedicion, .LugarExpedicion, ModEnums.FieldType.String))
                If .FechaGeneracionPoliza.Year > 1900 Then ListadeInserts.Add(New CLS_FieldValues(CoreFoundation.My.Resources.gMaestraTableResources.FechaGeneracionPoliza, CStr(.FechaGeneracionPoliza), ModEnums.FieldType.Date))
                ' PolizaGenerada is sent as its own CStr text with FieldType.Boolean. It is not
                ' turned into "1" or "0" typed Double like the three flags above.
                ListadeInserts.Add(New CLS_FieldValues(CoreFoundation.My.Resources.gMaestraTableResources.PolizaGenerada, CStr(.PolizaGenerada), ModEnums.FieldType.Boolean))
                ListadeInserts.Add(New CLS_FieldValues(CoreFoundation.My.Resources.gMaestraTableResources.Observaciones1, .Observaciones1, ModEnums.FieldType.String))
                ListadeInserts.Add(New CLS_FieldValues(CoreFoundation.My.Resources.gMaestraTableResources.Observaciones2, .Observaciones2, ModEnums.FieldType.String))
                ListadeInserts.Add(New CLS_FieldValues(CoreFoundation.My.Resources.gMaestraTableResources.Observaciones3, .Observaciones3, ModEnums.FieldType.String))
                ListadeInserts.Add(New CLS_FieldValues(CoreFoundation.My.Resources.gMaestraTableResources.Observaciones4, .Observaciones4, ModEnums.FieldType.String))
                ListadeInserts.Add(New CLS_FieldValues(CoreFoundation.My.Resources.gMaestraTableResources.Observaciones5, .Observaciones5, ModEnums.FieldType.String))
                'Al agregar columns se deben de agregar en CoreFoundation.My.Resources.gMaestraTableResources.resx


                Dim CLS_MAESTRA As New CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA

                ' The lookup runs on the caller's Transaction, and its result overwrites the
                ' shared _bookTable field, which Update also writes, so the field holds whatever
                ' the latest call found. The name only decides whether to write; the insert itself
                ' is given gMaestraTableResources.TableName.
                _bookTable = CLS_MAESTRA.GetHeaderTableName(CoreFoundation.My.Resources.gMaestraTableResources.TableName, Transaction)

                ' A Nothing, empty or whitespace-only table name skips the insert, so Result stays
                ' 0.
                If Not String.IsNullOrWhiteSpace(_bookTable) Then
                    Result = CoreFoundation.eBOOK.DataLayer.Functions.InsertinBook(CoreFoundation.My.Resources.gMaestraTableResources.TableName, ListadeInserts, Nothing, Transaction)
                Else
                    gMaestraInfo = Nothing
                End If
            End With
        End If

        ' The value returned is whatever InsertinBook returned, or 0 on either of the skip paths
        ' above.
        Return Result

    End Function

    ''' <summary>
    ''' Returns the Result of UpdateinBook, or 0 when gMaestraInfo is Nothing or no header table
    ''' name is found. It works from a connection string instead of a transaction. The row to change
    ''' is given to UpdateinBook as .ID, and ID is also put into the field list.
    ''' </summary>
    Public Function Update(ByVal gMaestraInfo As CLS_gMaestraInfo, ByVal conn As String) As Integer
        ' Every exception raised while building the list, looking up the table or updating is
        ' caught and rethrown by the Catch below.
        Try
            Dim Result As Integer
            Dim ListadeInserts As List(Of CLS_FieldValues)
            Dim CLS_MAESTRA As CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA


            ' A Nothing record skips all work and falls through to return 0.
            If Not gMaestraInfo Is Nothing Then
                With gMaestraInfo
                    ListadeInserts = New List(Of CLS_FieldValues)

                    If .FechaTimbrado > New Date(1901, 1, 1) Then ListadeInserts.Add(New CLS_FieldValues(CoreFoundation.My.Resources.gMaestraTableResources.FechaTimbrado, CStr(.FechaTimbrado), ModEnums.FieldType.Date))
                    ListadeInserts.Add(New CLS_FieldValues(CoreFoundation.My.Resources.gMaestraTableResources.Folio, .Folio, ModEnums.FieldType.String))
                    ListadeInserts.Add(New CLS_FieldValues(CoreFoundation.My.Resources.gMaestraTableResources.Iva, CStr(.Iva), ModEnums.FieldType.Double))
                    ListadeInserts.Add(New CLS_FieldValues(CoreFoundation.My.Resources.gMaestraTableResources.Origen, .Origen, ModEnums.FieldType.String))
                    ListadeInserts.Add(New CLS_FieldValues(CoreFoundation.My.Resources.gMaestraTableResources.IdPDF, CStr(.IdPDF), ModEnums.FieldType.Double))
                    ListadeInserts.Add(New CLS_FieldValues(CoreFoundation.My.Resources.gMaestraTableResources.RazonSocialEmisor, .RazonSocialEmisor, ModEnums.FieldType.String))
                    ListadeInserts.Add(New CLS_FieldValues(CoreFoundation.My.Resources.gMaestraTableResources.RazonSocialReceptor, .RazonSocialReceptor, ModEnums.FieldType.String))
                    ListadeInserts.Add(New CLS_FieldValues(CoreFoundation.My.Resources.gMaestraTableResources.RFCEmisor, .RFCEmisor, ModEnums.FieldType.String))
                    ListadeInserts.Add(New CLS_FieldValues(CoreFoundation.My.Resources.gMaestraTableResources.RFCReceptor, .RFCReceptor, ModEnums.FieldType.String))
                    ListadeInserts.Add(New CLS_FieldValues(CoreFoundation.My.Resources.gMaestraTableResources.Serie, .Serie, ModEnums.FieldType.String))
                    ListadeInserts.Add(New CLS_FieldValues(CoreFoundation.My.Resources.gMaestraTableResources.Subtotal, CStr(.Subtotal), ModEnums.FieldType.Double))
                    ListadeInserts.Add(New CLS_FieldValues(CoreFoundation.My.Resources.gMaestraTableResources.Total, CStr(.Total), ModEnums.FieldType.Double))
                    ListadeInserts.Add(New CLS_FieldValues(CoreFoundation.My.Resources.gMaestraTableResources.uuid, .uuid, ModEnums.FieldType.String))
                    ListadeInserts.Add(New CLS_FieldValues(CoreFoundation.My.Resources.gMaestraTableResources.XML, .XML, ModEnums.FieldType.String))
                    ' ID is included among the values, typed Integer, in addition to being passed
                    ' as the separate key argument to UpdateinBook.
                    ListadeInserts.Add(New CLS_FieldValues(CoreFoundation.My.Resources.gMaestraTableResources.ID, CStr(.ID), ModEnums.FieldType.Integer))
                    ListadeInserts.Add(New CLS_FieldValues(CoreFoundation.My.Resources.gMaestraTableResources.TipoComprobante, .TipoComprobante, ModEnums.FieldType.String))
                    ListadeInserts.Add(New CLS_FieldValues(CoreFoundation.My.Resources.gMaestraTableResources.AgrupacionId, CStr(.AgrupacionId), ModEnums.FieldType.Double))
                    ListadeInserts.Add(New CLS_FieldValues(CoreFoundation.My.Resources.gMaestraTableResources.Año, CStr(.Año), ModEnums.FieldType.Double))
                    ListadeInserts.Add(New CLS_FieldValues(CoreFoundation.My.Resources.gMaestraTableResources.Mes, .Mes, ModEnums.FieldType.String))
                    ' The flags use the same 1/0 conversion as in Insert, so an inserted and an
                    ' updated row store them the same way.
                    ListadeInserts.Add(New CLS_FieldValues(CoreFoundation.My.Resources.gMaestraTableResources.Cancelado, CStr(IIf(.Cancelado = True, 1, 0)), ModEnums.FieldType.Double))
                    ListadeInserts.Add(New CLS_FieldValues(CoreFoundation.My.Resources.gMaestraTableResources.Moneda, .Moneda, ModEnums.FieldType.String))
                    ListadeInserts.Add(New CLS_FieldValues(CoreFoundation.My.Resources.gMaestraTableResources.TipoDeCambio, CStr(.TipoDeCambio), ModEnums.FieldType.Double))
                    ListadeInserts.Add(New CLS_FieldValues(CoreFoundation.My.Resources.gMaestraTableResources.Informacion, .Informacion, ModEnums.FieldType.String))
                    ListadeInserts.Add(New CLS_FieldValues(CoreFoundation.My.Resources.gMaestraTableResources.IsValid, CStr(IIf(.IsValid = True, 1, 0)), ModEnums.FieldType.Double))
                    ListadeInserts.Add(New CLS_FieldValues(CoreFoundation.My.Resources.gMaestraTableResources.ClaveNomina, .ClaveNomina, ModEnums.FieldType.String))
                    ListadeInserts.Add(New CLS_FieldValues(CoreFoundation.My.Resources.gMaestraTableResources.TipoNomina, .TipoNomina, ModEnums.FieldType.String))
                    ListadeInserts.Add(New CLS_FieldValues(CoreFoundation.My.Resources.gMaestraTableResources.PeriodicidadPago, .PeriodicidadPago, ModEnums.FieldType.String))
                    ' The same Year > 1900 test as in Insert applies, so a FechaPago or
                    ' FechaFacturacion in year 1 is not included in the update list.
                    If .FechaPago.Year > 1900 Then ListadeInserts.Add(New CLS_FieldValues(CoreFoundation.My.Resources.gMaestraTableResources.FechaPago, CStr(.FechaPago), ModEnums.FieldType.Date))
                    If .FechaFacturacion.Year > 1900 Then ListadeInserts.Add(New CLS_FieldValues(CoreFoundation.My.Resources.gMaestraTableResources.FechaFacturacion, CStr(.FechaFacturacion), ModEnums.FieldType.Date))
                    ListadeInserts.Add(New CLS_FieldValues(CoreFoundation.My.Resources.gMaestraTableResources.CanceladoContabilizado, CStr(IIf(.CanceladoContabilizado = True, 1, 0)), ModEnums.FieldType.Double))
                    ListadeInserts.Add(New CLS_FieldValues(CoreFoundation.My.Resources.gMaestraTableResources.AcuseCancelado, .AcuseCancelado, ModEnums.FieldType.String))
                    ListadeInserts.Add(New CLS_FieldValues(CoreFoundation.My.Resources.gMaestraTableResources.ISHPorcentaje, CStr(.ISHPorcentaje), ModEnums.FieldType.Double))
                    ListadeInserts.Add(New CLS_FieldValues(CoreFoundation.My.Resources.gMaestraTableResources.ISHImporte, CStr(.ISHImporte), ModEnums.FieldType.Double))
                    ListadeInserts.Add(New CLS_FieldValues(CoreFoundation.My.Resources.gMaestraTableResources.Descuento, CStr(.Descuento), ModEnums.FieldType.Double))
                    ListadeInserts.Add(New CLS_FieldValues(CoreFoundation.My.Resources.gMaestraTableResources.Sucursal, CStr(.Sucursal), ModEnums.FieldType.Double))
                    ListadeInserts.Add(New CLS_FieldValues(CoreFoundation.My.Resources.gMaestraTableResources.VersionCFDI, .VersionCFDI, ModEnums.FieldType.String))
                    ListadeInserts.Add(New CLS_FieldValues(CoreFoundation.My.Resources.gMaestraTableResources.FormaDePago, .FormaDePago, ModEnums.FieldType.String))
                    ListadeInserts.Add(New CLS_FieldValues(CoreFoundation.My.Resources.gMaestraTableResources.MetodoDePago, .MetodoDePago, ModEnums.FieldType.String))
                    ' The update list ends here. MontoPago, FechaGeneracionPoliza, PolizaGenerada
                    ' and the Observaciones columns are not part of it.
                    ListadeInserts.Add(New CLS_FieldValues(CoreFoundation.My.Resources.gMaestraTableResources.LugarExpedicion, .LugarExpedicion, ModEnums.FieldType.String))

                    CLS_MAESTRA = New CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA
                    ' The connection string is assigned before GetHeaderTableName, which is called
                    ' here without a transaction argument, unlike the call in Insert.
                    CLS_MAESTRA.ConnectionString = conn
                    ' This overwrites the shared _bookTable field, the same field Insert sets.
                    _bookTable = CLS_MAESTRA.GetHeaderTableName(CoreFoundation.My.Resources.gMaestraTableResources.TableName)

                    ' A blank header table name skips the update, so Result stays 0.
                    If Not String.IsNullOrWhiteSpace(_bookTable) Then
                        ' The update is aimed at gMaestraTableResources.TableName with .ID as the
                        ' key and the same connection string that was used for the lookup.
                        Result = CoreFoundation.eBOOK.DataLayer.Functions.UpdateinBook(CoreFoundation.My.Resources.gMaestraTableResources.TableName, ListadeInserts, Nothing, .ID, conn)
                    Else
                        gMaestraInfo = Nothing
                    End If
                End With
            End If

            ' The value returned is whatever UpdateinBook returned, or 0 when the record is
            ' Nothing or no header table name was found.
            Return Result
        Catch ex As Exception
            ' The caller always receives a plain Exception carrying only the original message. The
            ' original exception type, its stack trace and any InnerException are not passed on,
            ' so callers cannot catch more specific exception types from this method.
            Throw New Exception(ex.Message)
        End Try
    End Function
End Class
End Namespace
