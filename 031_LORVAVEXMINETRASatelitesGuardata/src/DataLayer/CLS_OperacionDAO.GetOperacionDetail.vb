' Reads the detail lines of one operation from a detail table chosen per book, and widens int
' columns of a book's header table to float. Both GetOperacionDetail overloads ask CLS_MAESTRA for
' the detail table name, select the rows whose num_doc equals the operation Id, and map each row
' column by column into a CLS_OperacionDetalleInfo. They differ in where the book id comes from,
' in how the query is run, and in the columns they map. The SerieInfo overload also reads
' TipoIVATrasladado, TipoIEPSTrasladado, BaseGravada and GeneraISH. The two Alter functions look a
' book up by name through CLS_Book and run a conditional ALTER against
' CONFIG.SystemConnectionString rather than the instance's ConnectionString.
Imports System.Data.Sql
Imports System.Data.SqlClient
Imports LORVAVEX.EVRERA.GLOBAL
Imports LORVAVEX.EVRERA.DataAccess
Imports LORVAVEX.EVRERA.DataAccess.SqlHelper
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.EntityObjects
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.BusinessLayer
Imports CLS_Book = LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.CLS_Book
Imports LORVAVEX.MINETRA.CoreFoundation.eFacturas.DataLayer
Imports LORVAVEX.MINETRA.Satelites.Guardata.Core.EntityObjects
Imports NE = LORVAVEX.MINETRA.Satelites.Guardata.Core.Extensions


Namespace DataLayer
    Partial Public Class CLS_OperacionDAO
        Inherits CLS_BaseDataObject

#Region " non partial "

        ''' <summary>
        ''' Returns the lines for OperacionInfo.Id from the detail table of SerieInfo.BookId. The
        ''' result is an empty list, never Nothing, when the query yields no table or no rows. Every
        ''' column named below must exist in that table, because DataRow indexing by name throws for
        ''' an unknown column even when the value would be null.
        ''' </summary>
        Private Function GetOperacionDetail(SerieInfo As CLS_SerieInfo, OperacionInfo As CLS_OperacionInfo) As List(Of CLS_OperacionDetalleInfo)
            Dim sqlcmd As String
            Dim oTable As DataTable
            Dim oItemRow As DataRow
            Dim tableName As String
            Dim DetailList As List(Of CLS_OperacionDetalleInfo)
            Dim DetailInfo As CLS_OperacionDetalleInfo
            Dim maestra As CLS_MAESTRA

            Try

                ' The lookup gets this object's ConnectionString, so the table name is resolved
                ' against the same database the detail rows are read from.
                maestra = New CLS_MAESTRA With {.ConnectionString = Me.ConnectionString}

                tableName = maestra.GetDetailTableName(SerieInfo.BookId)
                ' The num_doc>0 guard means an Id of zero or below matches nothing and yields an
                ' empty list. Example: for detail table T and Id 125 the text is "select * from T
                ' where (num_doc>0)and(num_doc=125)".
                sqlcmd = String.Format("select * from {0} where (num_doc>0)and(num_doc={1})", tableName, OperacionInfo.Id)

                ' Runs through the ExecuteDatatable available to this class with both optional
                ' arguments as Nothing, whereas the other overload passes ConnectionString to
                ' SqlHelper explicitly.
                oTable = ExecuteDatatable(sqlcmd, Nothing, Nothing)

                ' Created before the null and row-count checks, so both empty cases fall through
                ' to return this empty list.
                DetailList = New List(Of CLS_OperacionDetalleInfo)

                If Not oTable Is Nothing Then
                    If oTable.Rows.Count > 0 Then
                        For Each oItemRow In oTable.Rows
                            DetailInfo = New CLS_OperacionDetalleInfo
                            With DetailInfo
                                ' idDet is the only value taken without a DBNull check or a
                                ' ToString, so its type must suit the Id property.
                                .Id = oItemRow("idDet")
                                ' IIf evaluates both branches, so ToString runs even on a null
                                ' value. DBNull.ToString gives an empty string, which is also why
                                ' the text columns below, read with plain ToString, become "" when
                                ' null.
                                .Identificacion = IIf(Not IsDBNull(oItemRow("ClaveProducto")), oItemRow("ClaveProducto").ToString, "")
                                ' IIf returns Object, so the value is converted late to the
                                ' property type. A null quantity becomes 0D.
                                .Cantidad = IIf(Not IsDBNull(oItemRow("Cantidad")), oItemRow("Cantidad"), 0D)
                                ' Medida and Descripcion are not trimmed, unlike the observation
                                ' and customs fields, so stored padding is kept.
                                .Unidades = oItemRow("Medida").ToString
                                .Descripcion = oItemRow("Descripcion").ToString
                                ' ValorUnitario and Importe default to 0D on null, the same as
                                ' Cantidad.
                                .ValorUnitario = IIf(Not IsDBNull(oItemRow("ValorUnitario")), oItemRow("ValorUnitario"), 0D)
                                .Importe = IIf(Not IsDBNull(oItemRow("Importe")), oItemRow("Importe"), 0D)
                                ' Trimmed, so a value of only spaces ends up as an empty string.
                                .Observaciones = oItemRow("ObservacionesDET").ToString.Trim

                                ' The flag is set only when the column is non-null and equals 1.
                                ' Null, 0 or any other number leaves ExcluirDelCFD at the default
                                ' of the new object.
                                If Not IsDBNull(oItemRow("ExcluirDelCFD")) Then
                                    If oItemRow("ExcluirDelCFD") = 1 Then
                                        .ExcluirDelCFD = True
                                    End If
                                End If

                                ' Same rule as ExcluirDelCFD: only a stored 1 turns
                                ' ExcluirDeImpresion on.
                                If Not IsDBNull(oItemRow("ExcluirDeImpresion")) Then
                                    If oItemRow("ExcluirDeImpresion") = 1 Then
                                        .ExcluirDeImpresion = True
                                    End If
                                End If

                                ' The customs and property-account fields are kept as trimmed
                                ' text, FhaPedimento included, so no date parsing happens here.
                                .Pedimento = oItemRow("Pedimento").ToString.Trim
                                .FhaPedimento = oItemRow("FhaPedimento").ToString.Trim
                                .AduanaPedimento = oItemRow("Aduana").ToString.Trim
                                .CuentaPredial = oItemRow("CuentaPredial").ToString.Trim

                                'Impuestos
                                If Not IsDBNull(oItemRow("IepsImporteDET")) Then .IepsImporte = oItemRow("IepsImporteDET")
                                ' Each tax amount and rate is assigned only when non-null. A null
                                ' column leaves the property at its default instead of raising a
                                ' conversion error.
                                If Not IsDBNull(oItemRow("IepsPorcentajeDET")) Then .IepsPorcentaje = oItemRow("IepsPorcentajeDET")
                                If Not IsDBNull(oItemRow("IvaImporteDET")) Then .IvaImporte = oItemRow("IvaImporteDET")
                                If Not IsDBNull(oItemRow("IvaPorcientoDET")) Then .IvaPorciento = oItemRow("IvaPorcientoDET")
                                If Not IsDBNull(oItemRow("IepsRetImporteDET")) Then .IepsRetImporte = oItemRow("IepsRetImporteDET")
                                If Not IsDBNull(oItemRow("IepsRetPorcentajeDET")) Then .IepsRetPorcentaje = oItemRow("IepsRetPorcentajeDET")
                                If Not IsDBNull(oItemRow("IVARetImporteDET")) Then .IVARetImporte = oItemRow("IVARetImporteDET")
                                If Not IsDBNull(oItemRow("IVARetPorcentajeDET")) Then .IVARetPorcentaje = oItemRow("IVARetPorcentajeDET")
                                If Not IsDBNull(oItemRow("IsrRetImporteDET")) Then .ISRRetImporte = oItemRow("IsrRetImporteDET")
                                If Not IsDBNull(oItemRow("IsrRetPorcentajeDET")) Then .ISRRetPorcentaje = oItemRow("IsrRetPorcentajeDET")
                                ' The catalog keys and the discount follow the same rule: when the
                                ' column is null, nothing is assigned.
                                If Not IsDBNull(oItemRow("ClaveProdServ")) Then .ClaveProdServ = oItemRow("ClaveProdServ")
                                If Not IsDBNull(oItemRow("ClaveUnidad")) Then .ClaveUnidad = oItemRow("ClaveUnidad")
                                If Not IsDBNull(oItemRow("DescuentoDET")) Then .DescuentoImporte = oItemRow("DescuentoDET")


                                ''R01023 parte 3
                                .Observaciones2 = oItemRow("ObservacionesDET2").ToString.Trim
                                ' Observation fields 2 to 10 map one to one onto ObservacionesDET2
                                ' to ObservacionesDET10, trimmed, with null giving "".
                                .Observaciones3 = oItemRow("ObservacionesDET3").ToString.Trim
                                .Observaciones4 = oItemRow("ObservacionesDET4").ToString.Trim
                                .Observaciones5 = oItemRow("ObservacionesDET5").ToString.Trim
                                .Observaciones6 = oItemRow("ObservacionesDET6").ToString.Trim
                                .Observaciones7 = oItemRow("ObservacionesDET7").ToString.Trim
                                .Observaciones8 = oItemRow("ObservacionesDET8").ToString.Trim
                                .Observaciones9 = oItemRow("ObservacionesDET9").ToString.Trim
                                .Observaciones10 = oItemRow("ObservacionesDET10").ToString.Trim

                                ' Extra numeric fields 1 to 10 are copied only when non-null and
                                ' otherwise keep their defaults.
                                If Not IsDBNull(oItemRow("ExtraNumericoDET1")) Then .ExtraNumerico1 = oItemRow("ExtraNumericoDET1")
                                If Not IsDBNull(oItemRow("ExtraNumericoDET2")) Then .ExtraNumerico2 = oItemRow("ExtraNumericoDET2")
                                If Not IsDBNull(oItemRow("ExtraNumericoDET3")) Then .ExtraNumerico3 = oItemRow("ExtraNumericoDET3")
                                If Not IsDBNull(oItemRow("ExtraNumericoDET4")) Then .ExtraNumerico4 = oItemRow("ExtraNumericoDET4")
                                If Not IsDBNull(oItemRow("ExtraNumericoDET5")) Then .ExtraNumerico5 = oItemRow("ExtraNumericoDET5")
                                If Not IsDBNull(oItemRow("ExtraNumericoDET6")) Then .ExtraNumerico6 = oItemRow("ExtraNumericoDET6")
                                If Not IsDBNull(oItemRow("ExtraNumericoDET7")) Then .ExtraNumerico7 = oItemRow("ExtraNumericoDET7")
                                If Not IsDBNull(oItemRow("ExtraNumericoDET8")) Then .ExtraNumerico8 = oItemRow("ExtraNumericoDET8")
                                If Not IsDBNull(oItemRow("ExtraNumericoDET9")) Then .ExtraNumerico9 = oItemRow("ExtraNumericoDET9")
                                If Not IsDBNull(oItemRow("ExtraNumericoDET10")) Then .ExtraNumerico10 = oItemRow("ExtraNumericoDET10")

                                '''#R01027 Clave IVA Impuesto IEPS
                                If Not IsDBNull(oItemRow("TipoIVATrasladado")) Then .TipoIVATrasladado = oItemRow("TipoIVATrasladado")
                                ' These reads and the GeneraISH read below happen only in this
                                ' overload. The TipoInfo overload leaves the same properties at
                                ' their defaults.
                                If Not IsDBNull(oItemRow("TipoIEPSTrasladado")) Then .TipoIEPSTrasladado = oItemRow("TipoIEPSTrasladado")
                                If Not IsDBNull(oItemRow("BaseGravada")) Then .BaseGravada = oItemRow("BaseGravada")

                                'CFDI v33. El campo GeneraISH existe en la nueva tabla de detalle.
                                'Si la tabla de detalle no tiene el campo GeneraISH, ocurre el error: columna no identificada.
                                If Not IsDBNull(oItemRow("GeneraISH")) Then .GeneraISH = oItemRow("GeneraISH")

                            End With

                            ' Rows are added in the order the DataTable returns them, and the
                            ' query has no ORDER BY.
                            DetailList.Add(DetailInfo)
                        Next
                    End If
                End If

                ' The returned list holds one item per matching row, with no grouping or
                ' de-duplication.
                Return DetailList

            Catch ex As Exception
                ' Failures in the table-name lookup, the query or any column mapping reach the
                ' caller as exceptions, and no partial list is returned.
                Throw ex
            End Try

        End Function

        ''' <summary>
        ''' The detail table comes from OperacionInfo.Serie.BookId, so OperacionInfo.Serie must be
        ''' set. The row mapping matches the other overload, minus the tax-type, BaseGravada and
        ''' GeneraISH columns.
        ''' </summary>
        Private Function GetOperacionDetail(TipoInfo As CLS_TipoComprobanteInfo, OperacionInfo As CLS_OperacionInfo) As List(Of CLS_OperacionDetalleInfo)
            Dim sqlcmd As String
            Dim oTable As DataTable
            Dim oItemRow As DataRow
            Dim apYear As String
            Dim apMonth As String
            Dim aTokens As String()
            Dim bookName As String
            Dim tableName As String
            Dim oList As List(Of CLS_OperacionDetalleInfo)
            Dim oInfo As CLS_OperacionDetalleInfo
            Dim maestra As CLS_MAESTRA

            Try

                ' The year token is the plain number of FechaFactura's year.
                apYear = OperacionInfo.FechaFactura.Year.ToString
                ' PadLeft makes the month two digits wide, so month 3 becomes "03" while 11 stays
                ' "11".
                apMonth = OperacionInfo.FechaFactura.Month.ToString.PadLeft(2, "0")
                aTokens = {m_BookNamePrefix, TipoInfo.TipoCfd, apYear, apMonth}
                ' The tokens are joined with no separator in the order prefix, TipoCfd, year,
                ' month.
                bookName = String.Format("{0}{1}{2}{3}", aTokens)

                maestra = New CLS_MAESTRA With {.ConnectionString = Me.ConnectionString}
                ' A fresh CLS_MAESTRA gets this object's ConnectionString, as in the other
                ' overload.
                tableName = maestra.GetDetailTableName(OperacionInfo.Serie.BookId)
                ' The same num_doc filter as the other overload, so an Id of zero or below again
                ' returns an empty list.
                sqlcmd = String.Format("select * from {0} where (num_doc>0)and(num_doc={1})", tableName, OperacionInfo.Id)

                ' Runs through SqlHelper with this object's ConnectionString.
                oTable = SqlHelper.ExecuteDatatable(sqlcmd, ConnectionString)

                oList = New List(Of CLS_OperacionDetalleInfo)

                If Not oTable Is Nothing Then
                    If oTable.Rows.Count > 0 Then
                        For Each oItemRow In oTable.Rows
                            oInfo = New CLS_OperacionDetalleInfo
                            With oInfo
                                .Id = oItemRow("idDet")
                                ' ClaveProducto is read with a plain ToString here. A null still
                                ' gives "", the same result as the IIf form in the other overload.
                                .Identificacion = oItemRow("ClaveProducto").ToString
                                .Cantidad = IIf(Not IsDBNull(oItemRow("Cantidad")), oItemRow("Cantidad"), 0D)

                                .Unidades = oItemRow("Medida").ToString
                                .Descripcion = oItemRow("Descripcion").ToString
                                .ValorUnitario = IIf(Not IsDBNull(oItemRow("ValorUnitario")), oItemRow("ValorUnitario"), 0D)
                                .Importe = IIf(Not IsDBNull(oItemRow("Importe")), oItemRow("Importe"), 0D)
                                .Observaciones = oItemRow("ObservacionesDET").ToString.Trim

                                ' Only a stored 1 sets ExcluirDelCFD. A null or any other value
                                ' leaves the default.
                                If Not IsDBNull(oItemRow("ExcluirDelCFD")) Then
                                    If oItemRow("ExcluirDelCFD") = 1 Then
                                        .ExcluirDelCFD = True
                                    End If
                                End If

                                If Not IsDBNull(oItemRow("ExcluirDeImpresion")) Then
                                    If oItemRow("ExcluirDeImpresion") = 1 Then
                                        .ExcluirDeImpresion = True
                                    End If
                                End If

                                .Pedimento = oItemRow("Pedimento").ToString.Trim
                                .FhaPedimento = oItemRow("FhaPedimento").ToString.Trim
                                .AduanaPedimento = oItemRow("Aduana").ToString.Trim
                                .CuentaPredial = oItemRow("CuentaPredial").ToString.Trim

                                'Impuestos
                                If Not IsDBNull(oItemRow("IepsImporteDET")) Then .IepsImporte = oItemRow("IepsImporteDET")
                                If Not IsDBNull(oItemRow("IepsPorcentajeDET")) Then .IepsPorcentaje = oItemRow("IepsPorcentajeDET")
                                If Not IsDBNull(oItemRow("IvaImporteDET")) Then .IvaImporte = oItemRow("IvaImporteDET")
                                If Not IsDBNull(oItemRow("IvaPorcientoDET")) Then .IvaPorciento = oItemRow("IvaPorcientoDET")
                                If Not IsDBNull(oItemRow("IepsRetImporteDET")) Then .IepsRetImporte = oItemRow("IepsRetImporteDET")
                                If Not IsDBNull(oItemRow("IepsRetPorcentajeDET")) Then .IepsRetPorcentaje = oItemRow("IepsRetPorcentajeDET")
                                If Not IsDBNull(oItemRow("IVARetImporteDET")) Then .IVARetImporte = oItemRow("IVARetImporteDET")
                                If Not IsDBNull(oItemRow("IVARetPorcentajeDET")) Then .IVARetPorcentaje = oItemRow("IVARetPorcentajeDET")
                                If Not IsDBNull(oItemRow("IsrRetImporteDET")) Then .ISRRetImporte = oItemRow("IsrRetImporteDET")
                                If Not IsDBNull(oItemRow("IsrRetPorcentajeDET")) Then .ISRRetPorcentaje = oItemRow("IsrRetPorcentajeDET")
                                If Not IsDBNull(oItemRow("ClaveProdServ")) Then .ClaveProdServ = oItemRow("ClaveProdServ")
                                If Not IsDBNull(oItemRow("ClaveUnidad")) Then .ClaveUnidad = oItemRow("ClaveUnidad")
                                If Not IsDBNull(oItemRow("DescuentoDET")) Then .DescuentoImporte = oItemRow("DescuentoDET")


                                ''R01023 parte 3
                                .Observaciones2 = oItemRow("ObservacionesDET2").ToString.Trim
                                .Observaciones3 = oItemRow("ObservacionesDET3").ToString.Trim
                                .Observaciones4 = oItemRow("ObservacionesDET4").ToString.Trim
                                .Observaciones5 = oItemRow("ObservacionesDET5").ToString.Trim
                                .Observaciones6 = oItemRow("ObservacionesDET6").ToString.Trim
                                .Observaciones7 = oItemRow("ObservacionesDET7").ToString.Trim
                                .Observaciones8 = oItemRow("ObservacionesDET8").ToString.Trim
                                .Observaciones9 = oItemRow("ObservacionesDET9").ToString.Trim
                                .Observaciones10 = oItemRow("ObservacionesDET10").ToString.Trim

                                ' Extra numeric fields 1 to 10 keep their defaults when null.
                                If Not IsDBNull(oItemRow("ExtraNumericoDET1")) Then .ExtraNumerico1 = oItemRow("ExtraNumericoDET1")
                                If Not IsDBNull(oItemRow("ExtraNumericoDET2")) Then .ExtraNumerico2 = oItemRow("ExtraNumericoDET2")
                                If Not IsDBNull(oItemRow("ExtraNumericoDET3")) Then .ExtraNumerico3 = oItemRow("ExtraNumericoDET3")
                                If Not IsDBNull(oItemRow("ExtraNumericoDET4")) Then .ExtraNumerico4 = oItemRow("ExtraNumericoDET4")
                                If Not IsDBNull(oItemRow("ExtraNumericoDET5")) Then .ExtraNumerico5 = oItemRow("ExtraNumericoDET5")
                                If Not IsDBNull(oItemRow("ExtraNumericoDET6")) Then .ExtraNumerico6 = oItemRow("ExtraNumericoDET6")
                                If Not IsDBNull(oItemRow("ExtraNumericoDET7")) Then .ExtraNumerico7 = oItemRow("ExtraNumericoDET7")
                                If Not IsDBNull(oItemRow("ExtraNumericoDET8")) Then .ExtraNumerico8 = oItemRow("ExtraNumericoDET8")
                                If Not IsDBNull(oItemRow("ExtraNumericoDET9")) Then .ExtraNumerico9 = oItemRow("ExtraNumericoDET9")
                                If Not IsDBNull(oItemRow("ExtraNumericoDET10")) Then .ExtraNumerico10 = oItemRow("ExtraNumericoDET10")
                            End With

                            ' Each row adds one item, in DataTable order.
                            oList.Add(oInfo)
                        Next
                    End If
                End If

                ' The list is empty when nothing matched.
                Return oList

            Catch ex As Exception
                ' Exceptions from the lookup, the query or the mapping propagate to the caller.
                Throw ex
            End Try

        End Function

#End Region

        ''' <summary>
        ''' Resolves BookName to its book and changes column deDescuento of the book's header table
        ''' from int to float, only when it is currently int. It returns whatever
        ''' SqlHelper.ExecuteNonQuery reports for the batch. Calling it again is harmless: once the
        ''' column is float, or if it is missing, the condition fails and nothing is altered.
        ''' </summary>
        Public Function AlterTableFieldDescuentoPct(BookName As String) As Integer
            Dim oBookBO As CLS_Book
            Dim oBookInfo As CLS_BookInfo
            Dim sqlcmd As String
            Try

                oBookBO = New CLS_Book

                ' The header table name comes from the book record, so BookName must match an
                ' existing book for HeaderTableName to be available.
                oBookInfo = oBookBO.GetBook(BookName)

                ' INFORMATION_SCHEMA is filtered by table and column name only, with no schema
                ' filter, and top 1 picks a single row if the name appears more than once. For a
                ' missing column the subquery yields NULL, the comparison is not true, and the
                ' ALTER is skipped.
                sqlcmd = String.Format("if ((select top 1 data_type from INFORMATION_SCHEMA.COLUMNS where (table_name='{0}')and(column_name='{1}'))='int') " &
                                       "begin " &
                                       "     ALTER TABLE {0} ALTER COLUMN {1} float " &
                                       "end",
                                       oBookInfo.HeaderTableName,
                                       "deDescuento")

                ' Runs on CONFIG.SystemConnectionString, so the header table must be reachable
                ' through the system connection rather than this object's ConnectionString.
                Return SqlHelper.ExecuteNonQuery(sqlcmd, CONFIG.SystemConnectionString)

            Catch ex As Exception
                Throw ex
            End Try

        End Function 'AlterTableFieldDescuentoPct

        ''' <summary>
        ''' The same int-to-float conversion as AlterTableFieldDescuentoPct, applied to column
        ''' numIVA of the book's header table. It does nothing when the column is already non-int or
        ''' absent.
        ''' </summary>
        Public Function AlterTableFieldIvaPct(BookName As String) As Integer
            Dim oBookBO As CLS_Book
            Dim oBookInfo As CLS_BookInfo
            Dim sqlcmd As String
            Try

                oBookBO = New CLS_Book

                ' The book lookup must succeed for HeaderTableName to be read when the command is
                ' built.
                oBookInfo = oBookBO.GetBook(BookName)

                ' The only change from the discount variant is the column name passed as the
                ' second format argument.
                sqlcmd = String.Format("if ((select top 1 data_type from INFORMATION_SCHEMA.COLUMNS where (table_name='{0}')and(column_name='{1}'))='int') " &
                                       "begin " &
                                       "     ALTER TABLE {0} ALTER COLUMN {1} float " &
                                       "end",
                                       oBookInfo.HeaderTableName,
                                       "numIVA")

                ' Runs on the system connection string, the same as the discount variant.
                Return SqlHelper.ExecuteNonQuery(sqlcmd, CONFIG.SystemConnectionString)

            Catch ex As Exception
                Throw ex
            End Try

        End Function 'AlterTableFieldIvaPct

    End Class

End Namespace
