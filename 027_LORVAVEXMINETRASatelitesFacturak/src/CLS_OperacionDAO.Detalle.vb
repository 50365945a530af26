' Reads the line items of one stored operation from a per-book detail table and turns each row
' into a CLS_OperacionDetalleInfo. Both GetOperacionDetalle overloads follow the same path: a
' CLS_MAESTRA built on this object's ConnectionString supplies the detail table name for a book, a
' Select filtered on ID_COMPROBANTE equal to the operation's Id fetches the rows, and every row is
' copied field by field into a new detail object that is appended to the returned list.
' ConnectionString must already be set on this object, because both the table lookup and the query
' depend on it. The first overload takes the book from its own parameter and queries through the
' inherited ExecuteDatatable; the second takes the book from item.Serie, queries through
' SqlHelper, and fills fewer fields.
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer
Imports LORVAVEX.MINETRA.CoreFoundation.CFDi
Imports LORVAVEX.EVRERA.DataAccess
Imports LORVAVEX.MINETRA.Satelites.Facturak.Cancelacion
Imports LORVAVEX.MINETRA.Satelites.Facturak.Expedientes
Imports LORVAVEX.MINETRA.Satelites.Facturak.Transportistas
Imports LORVAVEX.MINETRA.Satelites.Facturak.Clientes
Imports LORVAVEX.MINETRA.CoreFoundation.DataFramework

Partial Public Class CLS_OperacionDAO
    Inherits CLS_BaseDataObject

    ''' <summary>
    ''' Builds the detail list for item using the book passed in BookId rather than item.Serie. It
    ''' returns an empty list when the query yields no table or no rows, so callers can iterate the
    ''' result without checking for Nothing. Every column read below must exist in the detail table,
    ''' since indexing a DataRow by a missing name throws.
    ''' </summary>
    Private Function GetOperacionDetalle(ByVal BookId As CLS_SerieInfo, ByVal item As CLS_OperacionInfo) As List(Of CLS_OperacionDetalleInfo)
        Try

            Dim Detalle As CLS_OperacionDetalleInfo
            Dim fila As DataRow


            Dim _detailTable As String
            Dim _lista As List(Of CLS_OperacionDetalleInfo)

            ' A fresh CLS_MAESTRA is made on each call and given this object's ConnectionString,
            ' so the table-name lookup runs against the same database as the detail query.
            Dim _masterDAO As New CLS_MAESTRA With {
        .ConnectionString = ConnectionString
    }

            ' The detail table is chosen per book at run time, so the same item Id can live in
            ' different tables for different books.
            _detailTable = _masterDAO.GetDetailTableName(BookId.BookId)

            ' With item.Id = 42 the WHERE clause reads "Where ID_COMPROBANTE=42"; the Id is
            ' written into the text as a number with no quotes.
            Dim strSQL As String = String.Format("Select * From {0} Where ID_COMPROBANTE={1}", _detailTable, item.Id)

            ' Runs through the inherited ExecuteDatatable with no extra arguments, unlike the
            ' second overload, which calls SqlHelper directly.
            Dim _source As DataTable = Me.ExecuteDatatable(strSQL, Nothing, Nothing)

            _lista = New List(Of CLS_OperacionDetalleInfo)

            ' Both the Nothing check and the row count check fall through to the same return,
            ' giving an empty list in either case.
            If _source IsNot Nothing Then
                If _source.Rows.Count > 0 Then
                    For Each fila In _source.Rows
                        Detalle = New CLS_OperacionDetalleInfo()

                        ' idCompDet is converted with CInt and no DBNull check, so a row with a
                        ' null key makes this conversion throw and ends the whole call.
                        Detalle.Id = CInt(fila("idCompDet"))
                        ' DBNull.ToString already yields an empty string, so this IIf gives the
                        ' same result as the plain ToString used by the second overload.
                        Detalle.Identificacion = CStr(IIf(Not IsDBNull(fila("Identificacion")), fila("Identificacion").ToString(), String.Empty))
                        ' A null Cantidad becomes 0D; IIf evaluates both branches, which is
                        ' harmless here because both are plain values.
                        Detalle.Cantidad = CDec(IIf(Not IsDBNull(fila("Cantidad")), fila("Cantidad"), 0))
                        ' Unidades and Descripcion keep any surrounding spaces, while the
                        ' Observaciones and Pedimento fields below are trimmed.
                        Detalle.Unidades = fila("Unidades").ToString()
                        Detalle.Descripcion = fila("Descripcion").ToString()
                        Detalle.ValorUnitario = CDec(IIf(Not IsDBNull(fila("ValorUnitario")), fila("ValorUnitario"), 0))
                        Detalle.Importe = CDec(IIf(Not IsDBNull(fila("Importe")), fila("Importe"), 0))
                        ' Trim removes outer whitespace, so "  abc " is stored as "abc" and a null
                        ' column becomes an empty string.
                        Detalle.Observaciones = fila("Observaciones").ToString().Trim()

                        ' Only a stored value equal to 1 sets the flag; null, 0 or any other
                        ' number leaves ExcluirDelCFD as the new object had it. The nesting keeps
                        ' the comparison from running on DBNull.
                        If Not IsDBNull(fila("ExcluirDelCFD")) Then
                            If fila("ExcluirDelCFD") = 1 Then
                                Detalle.ExcluirDelCFD = True
                            End If
                        End If

                        ' Same rule as ExcluirDelCFD: only 1 turns ExcluirDeImpresion on.
                        If Not IsDBNull(fila("ExcluirDeImpresion")) Then
                            If fila("ExcluirDeImpresion") = 1 Then
                                Detalle.ExcluirDeImpresion = True
                            End If
                        End If

                        ' FhaPedimento is copied as trimmed text, not parsed as a date, so
                        ' whatever format the column holds passes through unchanged.
                        Detalle.Pedimento = fila("Pedimento").ToString().Trim()
                        Detalle.FhaPedimento = fila("FhaPedimento").ToString().Trim()
                        Detalle.AduanaPedimento = fila("AduanaPedimento").ToString().Trim()
                        Detalle.CuentaPredial = fila("CuentaPredial").ToString().Trim()

                        ' The tax amounts and rates are assigned only when the column is not null,
                        ' so a null leaves the property at its constructed value instead of
                        ' forcing 0 the way Cantidad, ValorUnitario and Importe do.
                        If Not IsDBNull(fila("IepsImporte")) Then
                            Detalle.IepsImporte = CDec(fila("IepsImporte"))
                        End If

                        If Not IsDBNull(fila("IepsPorciento")) Then
                            Detalle.IepsPorcentaje = CDec(fila("IepsPorciento"))
                        End If

                        If Not IsDBNull(fila("IvaImporte")) Then
                            Detalle.IvaImporte = CDec(fila("IvaImporte"))
                        End If

                        If Not IsDBNull(fila("IvaPorciento")) Then
                            Detalle.IvaPorciento = CDec(fila("IvaPorciento"))
                        End If

                        ' Retention columns use underscore names in the table (IEPSRet_Importe and
                        ' similar) but map to the property names shown, so a renamed column has to
                        ' be changed on both sides of each pair.
                        If Not IsDBNull(fila("IEPSRet_Importe")) Then
                            Detalle.IepsRetImporte = CDec(fila("IEPSRet_Importe"))
                        End If

                        If Not IsDBNull(fila("IEPSRet_Porciento")) Then
                            Detalle.IepsRetPorcentaje = CDec(fila("IEPSRet_Porciento"))
                        End If

                        If Not IsDBNull(fila("IVARet_Importe")) Then
                            Detalle.IVARetImporte = CDec(fila("IVARet_Importe"))
                        End If

                        If Not IsDBNull(fila("IVARet_Porciento")) Then
                            Detalle.IVARetPorcentaje = CDec(fila("IVARet_Porciento"))
                        End If

                        If Not IsDBNull(fila("ISRRet_Importe")) Then
                            Detalle.ISRRetImporte = CDec(fila("ISRRet_Importe"))
                        End If

                        If Not IsDBNull(fila("ISRRet_Porciento")) Then
                            Detalle.ISRRetPorcentaje = CDec(fila("ISRRet_Porciento"))
                        End If

                        ' CStr on the key columns requires a value convertible to String; the null
                        ' check ahead of it keeps DBNull from reaching CStr.
                        If Not IsDBNull(fila("ClaveProdServ")) Then
                            Detalle.ClaveProdServ = CStr(fila("ClaveProdServ"))
                        End If

                        If Not IsDBNull(fila("ClaveUnidad")) Then
                            Detalle.ClaveUnidad = CStr(fila("ClaveUnidad"))
                        End If

                        If Not IsDBNull(fila("DescuentoImporte")) Then
                            Detalle.DescuentoImporte = CDec(fila("DescuentoImporte"))
                        End If

                        ' Observaciones2 to Observaciones10 follow the same rule as Observaciones:
                        ' null gives an empty string, and other values are trimmed.
                        Detalle.Observaciones2 = fila("Observaciones2").ToString().Trim()
                        Detalle.Observaciones3 = fila("Observaciones3").ToString().Trim()
                        Detalle.Observaciones4 = fila("Observaciones4").ToString().Trim()
                        Detalle.Observaciones5 = fila("Observaciones5").ToString().Trim()
                        Detalle.Observaciones6 = fila("Observaciones6").ToString().Trim()
                        Detalle.Observaciones7 = fila("Observaciones7").ToString().Trim()
                        Detalle.Observaciones8 = fila("Observaciones8").ToString().Trim()
                        Detalle.Observaciones9 = fila("Observaciones9").ToString().Trim()
                        Detalle.Observaciones10 = fila("Observaciones10").ToString().Trim()

                        ' ExtraNumerico1 to ExtraNumerico10 stay untouched on null and otherwise
                        ' go through CDec, so a non-numeric text value in one of these columns
                        ' would throw.
                        If Not IsDBNull(fila("ExtraNumerico1")) Then
                            Detalle.ExtraNumerico1 = CDec(fila("ExtraNumerico1"))
                        End If

                        If Not IsDBNull(fila("ExtraNumerico2")) Then
                            Detalle.ExtraNumerico2 = CDec(fila("ExtraNumerico2"))
                        End If

                        If Not IsDBNull(fila("ExtraNumerico3")) Then
                            Detalle.ExtraNumerico3 = CDec(fila("ExtraNumerico3"))
                        End If

                        If Not IsDBNull(fila("ExtraNumerico4")) Then
                            Detalle.ExtraNumerico4 = CDec(fila("ExtraNumerico4"))
                        End If

                        If Not IsDBNull(fila("ExtraNumerico5")) Then
                            Detalle.ExtraNumerico5 = CDec(fila("ExtraNumerico5"))
                        End If

                        If Not IsDBNull(fila("ExtraNumerico6")) Then
                            Detalle.ExtraNumerico6 = CDec(fila("ExtraNumerico6"))
                        End If

                        If Not IsDBNull(fila("ExtraNumerico7")) Then
                            Detalle.ExtraNumerico7 = CDec(fila("ExtraNumerico7"))
                        End If

                        If Not IsDBNull(fila("ExtraNumerico8")) Then
                            Detalle.ExtraNumerico8 = CDec(fila("ExtraNumerico8"))
                        End If

                        If Not IsDBNull(fila("ExtraNumerico9")) Then
                            Detalle.ExtraNumerico9 = CDec(fila("ExtraNumerico9"))
                        End If

                        If Not IsDBNull(fila("ExtraNumerico10")) Then
                            Detalle.ExtraNumerico10 = CDec(fila("ExtraNumerico10"))
                        End If

                        ' From here to GeneraISH are fields that only this overload reads; the
                        ' second overload leaves them unset.
                        If Not IsDBNull(fila("ConceptoTipoIVATrasladado")) Then
                            Detalle.TipoIVATrasladado = CStr(fila("ConceptoTipoIVATrasladado"))
                        End If

                        If Not IsDBNull(fila("ConceptoTipoIEPSTrasladado")) Then
                            Detalle.TipoIEPSTrasladado = CStr(fila("ConceptoTipoIEPSTrasladado"))
                        End If

                        If Not IsDBNull(fila("BaseGravada")) Then
                            Detalle.BaseGravada = CDec(fila("BaseGravada"))
                        End If

                        If Not IsDBNull(fila("GeneraISH")) Then
                            ' CBool accepts a Boolean or a number, where any nonzero number gives
                            ' True and 0 gives False.
                            Detalle.GeneraISH = CBool(fila("GeneraISH"))
                        End If

                        ' Rows are appended in the order the DataTable returns them; the query has
                        ' no ORDER BY, so that order is whatever the database supplies.
                        _lista.Add(Detalle)

                    Next
                End If
            End If

            Return _lista

        Catch ex As Exception
            ' Any failure, such as a missing column or a failed conversion, reaches the caller and
            ' no partial list is returned.
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' Builds the detail list for item using the book from item.Serie, so item.Serie must be set.
    ''' It reads the same columns as the first overload except ConceptoTipoIVATrasladado,
    ''' ConceptoTipoIEPSTrasladado, BaseGravada and GeneraISH, which stay as the new object had
    ''' them.
    ''' </summary>
    Private Function GetOperacionDetalle(ByVal operationType As CLS_TipoComprobanteInfo, ByVal item As CLS_OperacionInfo) As List(Of CLS_OperacionDetalleInfo)
        Dim _source As DataTable
        Dim _lista As List(Of CLS_OperacionDetalleInfo)

        Dim sqlCurrentYear As String
        Dim sqlCurrentMonth As String
        Dim sqlArgs() As String = Nothing

        Dim currentDate As Date
        Dim currentDatePart As Integer

        Try
            currentDate = item.FechaFactura
            currentDatePart = currentDate.Year

            sqlCurrentYear = currentDatePart.ToString()

            currentDate = item.FechaFactura
            currentDatePart = currentDate.Month

            sqlCurrentMonth = currentDatePart.ToString().PadLeft(2, "0"c)

            sqlArgs = New String() {"202687345", CInt(operationType.TipoCfd), sqlCurrentYear, sqlCurrentMonth}

            String.Format("Select * From LIBROS_FA_2_{0}_{1} Where ID_COMPROBANTE={3}", sqlArgs)

            Dim _masterDAO As New CLS_MAESTRA With {
                .ConnectionString = ConnectionString
                }

            ' The book comes from the item itself here, so this overload depends on item.Serie
            ' being loaded rather than on a separate argument.
            Dim detailTable As String = _masterDAO.GetDetailTableName(item.Serie.BookId)

            ' SqlHelper.ExecuteDatatable is handed the connection string explicitly instead of
            ' going through the inherited helper.
            _source = SqlHelper.ExecuteDatatable(String.Format("Select * From {0} Where ID_COMPROBANTE={1}", detailTable, item.Id), ConnectionString)

            ' The list is created before the checks below, so an empty or missing table still
            ' returns an empty list rather than Nothing.
            _lista = New List(Of CLS_OperacionDetalleInfo)

            If _source IsNot Nothing Then
                If _source.Rows.Count > 0 Then
                    For Each fila As DataRow In _source.Rows
                        Dim Detalle As New CLS_OperacionDetalleInfo()

                        Detalle.Id = CInt(fila("idCompDet"))
                        ' Unlike the first overload, there is no IsDBNull check here, but
                        ' DBNull.ToString already returns an empty string, so both give the same
                        ' value.
                        Detalle.Identificacion = fila("Identificacion").ToString()
                        Detalle.Cantidad = CDec(IIf(Not IsDBNull(fila("Cantidad")), fila("Cantidad"), 0))
                        Detalle.Unidades = fila("Unidades").ToString()
                        Detalle.Descripcion = fila("Descripcion").ToString()
                        Detalle.ValorUnitario = CDec(IIf(Not IsDBNull(fila("ValorUnitario")), fila("ValorUnitario"), 0))
                        Detalle.Importe = CDec(IIf(Not IsDBNull(fila("Importe")), fila("Importe"), 0))
                        Detalle.Observaciones = fila("Observaciones").ToString().Trim()

                        ' AndAlso short-circuits, so the comparison with 1 runs only on a non-null
                        ' value, which matches the nested Ifs of the first overload.
                        If Not IsDBNull(fila("ExcluirDelCFD")) AndAlso fila("ExcluirDelCFD") = 1 Then
                            Detalle.ExcluirDelCFD = True
                        End If

                        If Not IsDBNull(fila("ExcluirDeImpresion")) AndAlso fila("ExcluirDeImpresion") = 1 Then
                            Detalle.ExcluirDeImpresion = True
                        End If

                        ' The customs and property fields are stored as trimmed text, so null
                        ' becomes an empty string.
                        Detalle.Pedimento = fila("Pedimento").ToString().Trim()
                        Detalle.FhaPedimento = fila("FhaPedimento").ToString().Trim()
                        Detalle.AduanaPedimento = fila("AduanaPedimento").ToString().Trim()
                        Detalle.CuentaPredial = fila("CuentaPredial").ToString().Trim()

                        ' As in the first overload, the tax amounts and rates keep their
                        ' constructed value when the column is null.
                        If Not IsDBNull(fila("IepsImporte")) Then
                            Detalle.IepsImporte = CDec(fila("IepsImporte"))
                        End If

                        If Not IsDBNull(fila("IepsPorciento")) Then
                            Detalle.IepsPorcentaje = CDec(fila("IepsPorciento"))
                        End If

                        If Not IsDBNull(fila("IvaImporte")) Then
                            Detalle.IvaImporte = CDec(fila("IvaImporte"))
                        End If

                        If Not IsDBNull(fila("IvaPorciento")) Then
                            Detalle.IvaPorciento = CDec(fila("IvaPorciento"))
                        End If

                        If Not IsDBNull(fila("IEPSRet_Importe")) Then
                            Detalle.IepsRetImporte = CDec(fila("IEPSRet_Importe"))
                        End If

                        If Not IsDBNull(fila("IEPSRet_Porciento")) Then
                            Detalle.IepsRetPorcentaje = CDec(fila("IEPSRet_Porciento"))
                        End If

                        If Not IsDBNull(fila("IVARet_Importe")) Then
                            Detalle.IVARetImporte = CDec(fila("IVARet_Importe"))
                        End If

                        If Not IsDBNull(fila("IVARet_Porciento")) Then
                            Detalle.IVARetPorcentaje = CDec(fila("IVARet_Porciento"))
                        End If

                        If Not IsDBNull(fila("ISRRet_Importe")) Then
                            Detalle.ISRRetImporte = CDec(fila("ISRRet_Importe"))
                        End If

                        If Not IsDBNull(fila("ISRRet_Porciento")) Then
                            Detalle.ISRRetPorcentaje = CDec(fila("ISRRet_Porciento"))
                        End If

                        ' The product and unit keys are set only when present, so a missing key
                        ' leaves the property as constructed rather than empty.
                        If Not IsDBNull(fila("ClaveProdServ")) Then
                            Detalle.ClaveProdServ = CStr(fila("ClaveProdServ"))
                        End If

                        If Not IsDBNull(fila("ClaveUnidad")) Then
                            Detalle.ClaveUnidad = CStr(fila("ClaveUnidad"))
                        End If

                        If Not IsDBNull(fila("DescuentoImporte")) Then
                            Detalle.DescuentoImporte = CDec(fila("DescuentoImporte"))
                        End If

                        ' The trimming rule for Observaciones2 to Observaciones10 matches the
                        ' first overload.
                        Detalle.Observaciones2 = fila("Observaciones2").ToString().Trim()
                        Detalle.Observaciones3 = fila("Observaciones3").ToString().Trim()
                        Detalle.Observaciones4 = fila("Observaciones4").ToString().Trim()
                        Detalle.Observaciones5 = fila("Observaciones5").ToString().Trim()
                        Detalle.Observaciones6 = fila("Observaciones6").ToString().Trim()
                        Detalle.Observaciones7 = fila("Observaciones7").ToString().Trim()
                        Detalle.Observaciones8 = fila("Observaciones8").ToString().Trim()
                        Detalle.Observaciones9 = fila("Observaciones9").ToString().Trim()
                        Detalle.Observaciones10 = fila("Observaciones10").ToString().Trim()

                        ' A null extra numeric column leaves the property unchanged; any other
                        ' value must convert with CDec or the call throws.
                        If Not IsDBNull(fila("ExtraNumerico1")) Then
                            Detalle.ExtraNumerico1 = CDec(fila("ExtraNumerico1"))
                        End If

                        If Not IsDBNull(fila("ExtraNumerico2")) Then
                            Detalle.ExtraNumerico2 = CDec(fila("ExtraNumerico2"))
                        End If

                        If Not IsDBNull(fila("ExtraNumerico3")) Then
                            Detalle.ExtraNumerico3 = CDec(fila("ExtraNumerico3"))
                        End If

                        If Not IsDBNull(fila("ExtraNumerico4")) Then
                            Detalle.ExtraNumerico4 = CDec(fila("ExtraNumerico4"))
                        End If

                        If Not IsDBNull(fila("ExtraNumerico5")) Then
                            Detalle.ExtraNumerico5 = CDec(fila("ExtraNumerico5"))
                        End If

                        If Not IsDBNull(fila("ExtraNumerico6")) Then
                            Detalle.ExtraNumerico6 = CDec(fila("ExtraNumerico6"))
                        End If

                        If Not IsDBNull(fila("ExtraNumerico7")) Then
                            Detalle.ExtraNumerico7 = CDec(fila("ExtraNumerico7"))
                        End If

                        If Not IsDBNull(fila("ExtraNumerico8")) Then
                            Detalle.ExtraNumerico8 = CDec(fila("ExtraNumerico8"))
                        End If

                        If Not IsDBNull(fila("ExtraNumerico9")) Then
                            Detalle.ExtraNumerico9 = CDec(fila("ExtraNumerico9"))
                        End If

                        If Not IsDBNull(fila("ExtraNumerico10")) Then
                            Detalle.ExtraNumerico10 = CDec(fila("ExtraNumerico10"))
                        End If

                        ' Each row adds exactly one detail object, so the list length equals the
                        ' number of rows the query returned.
                        _lista.Add(Detalle)

                    Next
                End If
            End If

            Return _lista

        Catch ex As Exception
            ' Exceptions reach the caller unchanged in type, as in the first overload, and no
            ' partial list is returned.
            Throw ex
        End Try
    End Function

End Class
