' Reads receivables policy fields from an operation's header table, which is looked up per book.
' Each method asks CLS_MAESTRA for the book's header table name, builds a SELECT with the filter
' value inlined and its single quotes doubled, runs it through SqlHelper.ExecuteDatatable on the
' inherited ConnectionString, and reads only the first row. Rows with num_doc of zero or less are
' always excluded. The folio lookup also searches the series returned for "PAG" when the caller's
' series has no match.
Imports System.Data

Imports LORVAVEX.MINETRA.Satelites.Guardata.Core.BusinessLayer
Imports LORVAVEX.MINETRA.Satelites.Guardata.Core.EntityObjects
Imports LORVAVEX.EVRERA.DataAccess

Namespace DataLayer
    Partial Public Class CLS_OperacionDAO
        Inherits CLS_BaseDataObject

        ''' <summary>
        ''' Returns Nothing when no row has this UUID, and throws when the book has no header table
        ''' name. Only Id, BookId, both cxcFolioPoliza fields, FormaPago and MetodoPago are filled.
        ''' </summary>
        Public Function GetOperacionPolizaCXCByUUID(ByVal SerieInfo As CLS_SerieInfo, ByVal UUID As String) As CLS_OperacionInfo
            Try
                Dim OperacionInfo As CLS_OperacionInfo = Nothing
                Dim MaestroDao As New CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA With {.ConnectionString = ConnectionString}
                Dim _datatable As String = MaestroDao.GetHeaderTableName(SerieInfo.BookId)
                If Not String.IsNullOrEmpty(_datatable) Then
                    ' Quote doubling turns AB'C into 'AB''C' inside the literal. A Nothing UUID
                    ' becomes an empty string, so it only matches rows whose UUID is empty. The
                    ' table name goes in exactly as GetHeaderTableName returned it.
                    Dim _Sql As String = String.Format("select * from {0} where (num_doc>0) and (UUID='{1}') ", _datatable, If(UUID, "").Replace("'", "''"))
                    Dim _table As DataTable = SqlHelper.ExecuteDatatable(_Sql, ConnectionString)
                    If _table IsNot Nothing AndAlso _table.Rows.Count > 0 Then
                        ' With several matching rows, the first one returned is used. There is no
                        ' ORDER BY, so which row comes first is not fixed.
                        Dim dr As DataRow = _table.Rows(0)
                        OperacionInfo = New CLS_OperacionInfo

                        OperacionInfo.Id = dr("num_doc")
                        OperacionInfo.BookId = dr("cve_bloq")
                        ' IIf evaluates both branches. ToString on a DBNull value yields an empty
                        ' string, so this does not fail on null.
                        OperacionInfo.cxcFolioPoliza = IIf(IsDBNull(dr("cxcFolioPoliza")), "", dr("cxcFolioPoliza").ToString)
                        OperacionInfo.cxcFolioPolizaCanc = IIf(IsDBNull(dr("cxcFolioPolizaCanc")), "", dr("cxcFolioPolizaCanc").ToString)
                        ' Missing payment form and method become "." instead of the empty string
                        ' used for the folio fields.
                        OperacionInfo.FormaPago = IIf(Not IsDBNull(dr("FormaDePago")), dr("FormaDePago").ToString, ".")
                        OperacionInfo.MetodoPago = IIf(Not IsDBNull(dr("MetodoDePago")), dr("MetodoDePago").ToString, ".")
                    End If
                    Return OperacionInfo
                Else
                    Throw New Exception(String.Format("No fue posible encontrar el book de encabezado de la serie {0}", SerieInfo.BookId))
                End If
            Catch ex As Exception
                Throw ex
            End Try
        End Function

        ''' <summary>
        ''' Filters on FolioNumber instead of UUID and fills only Id, BookId and the two policy
        ''' folios. FormaPago and MetodoPago keep the defaults of a new CLS_OperacionInfo.
        ''' </summary>
        Public Function GetOperacionPolizaCXCByFolioNumber(ByVal SerieInfo As CLS_SerieInfo, ByVal FolioNumber As String) As CLS_OperacionInfo
            Try
                Dim OperacionInfo As CLS_OperacionInfo = Nothing
                Dim MaestroDao As New CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA With {.ConnectionString = ConnectionString}
                Dim _datatable As String = MaestroDao.GetHeaderTableName(SerieInfo.BookId)
                If Not String.IsNullOrEmpty(_datatable) Then
                    Dim _Sql As String = String.Format("select * from {0} where (num_doc>0) and (FolioNumber='{1}') ", _datatable, If(FolioNumber, "").Replace("'", "''"))
                    Dim _table As DataTable = SqlHelper.ExecuteDatatable(_Sql, ConnectionString)
                    If _table IsNot Nothing AndAlso _table.Rows.Count > 0 Then
                        Dim dr As DataRow = _table.Rows(0)
                        OperacionInfo = New CLS_OperacionInfo

                        OperacionInfo.Id = dr("num_doc")
                        OperacionInfo.BookId = dr("cve_bloq")
                        OperacionInfo.cxcFolioPoliza = IIf(IsDBNull(dr("cxcFolioPoliza")), "", dr("cxcFolioPoliza").ToString)
                        OperacionInfo.cxcFolioPolizaCanc = IIf(IsDBNull(dr("cxcFolioPolizaCanc")), "", dr("cxcFolioPolizaCanc").ToString)
                    Else 'sino lo encuentra lo guscar en la serie de pagos
                        Dim SerieBAL As New CLS_SerieBAL
                        ' Fallback: the SerieInfo parameter is replaced by the series returned for
                        ' "PAG", and the same folio is searched in that book's header table.
                        SerieInfo = SerieBAL.GetSeriesBySerie("PAG")

                        _datatable = MaestroDao.GetHeaderTableName(SerieInfo.BookId)
                        _Sql = String.Format("select * from {0} where (num_doc>0) and (FolioNumber='{1}') ", _datatable, If(FolioNumber, "").Replace("'", "''"))
                        _table = SqlHelper.ExecuteDatatable(_Sql, ConnectionString)
                        ' If the "PAG" table has no match either, OperacionInfo stays Nothing and
                        ' is returned as such.
                        If _table IsNot Nothing AndAlso _table.Rows.Count > 0 Then
                            Dim dr As DataRow = _table.Rows(0)
                            OperacionInfo = New CLS_OperacionInfo

                            OperacionInfo.Id = dr("num_doc")
                            OperacionInfo.BookId = dr("cve_bloq")
                            OperacionInfo.cxcFolioPoliza = IIf(IsDBNull(dr("cxcFolioPoliza")), "", dr("cxcFolioPoliza").ToString)
                            OperacionInfo.cxcFolioPolizaCanc = IIf(IsDBNull(dr("cxcFolioPolizaCanc")), "", dr("cxcFolioPolizaCanc").ToString)
                        End If
                    End If

                    Return OperacionInfo
                Else
                    ' Reached only when the caller's original series has no header table name. The
                    ' fallback path never gets here.
                    Throw New Exception(String.Format("No fue posible encontrar el book de encabezado de la serie {0}", SerieInfo.BookId))
                End If
            Catch ex As Exception
                Throw ex
            End Try
        End Function

        ''' <summary>
        ''' Despite the local being named uuid, the result is the cxcFolioPoliza column of the first
        ''' matching row. It is Nothing when no row matches or that column is null. Unlike
        ''' GetOperacionPolizaCXCByFolioNumber, there is no "PAG" fallback.
        ''' </summary>
        Public Function getOperacionByFolioNumber(ByVal SerieInfo As CLS_SerieInfo, ByVal FolioNumber As String) As String
            Try
                Dim uuid As String = Nothing
                Dim OperacionInfo As CLS_OperacionInfo = Nothing
                Dim MaestroDao As New CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA With {.ConnectionString = ConnectionString}
                Dim _datatable As String = MaestroDao.GetHeaderTableName(SerieInfo.BookId)
                If Not String.IsNullOrEmpty(_datatable) Then
                    Dim _Sql As String = String.Format("select * from {0} where (num_doc>0) and (FolioNumber='{1}') ", _datatable, If(FolioNumber, "").Replace("'", "''"))
                    Dim _table As DataTable = SqlHelper.ExecuteDatatable(_Sql, ConnectionString)
                    If _table IsNot Nothing AndAlso _table.Rows.Count > 0 Then
                        Dim dr As DataRow = _table.Rows(0)
                        If Not IsDBNull(dr("cxcFolioPoliza")) Then
                            uuid = dr("cxcFolioPoliza").ToString()
                        End If
                    End If

                    Return uuid
                Else
                    Throw New Exception(String.Format("No fue posible encontrar el book de encabezado de la serie {0}", SerieInfo.BookId))
                End If
            Catch ex As Exception
                Throw ex
            End Try
        End Function

        ''' <summary>
        ''' Tries the books in list order and returns the UUID from the first book whose header
        ''' table has a row with this NoControl. If that row's UUID is null, the result is an empty
        ''' string. Books with no header table name are skipped rather than causing a throw.
        ''' </summary>
        Public Function GetUUIDByNoControl(NoControl As String, BookSeries As List(Of Integer)) As Object
            Try
                Dim MaestroDao As New CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA With {.ConnectionString = ConnectionString}
                If BookSeries IsNot Nothing Then
                    For Each BookId As Integer In BookSeries
                        Dim _datatable As String = MaestroDao.GetHeaderTableName(BookId)
                        If Not String.IsNullOrEmpty(_datatable) Then
                            Dim _Sql As String = String.Format("SELECT * FROM {0} WHERE [NUM_DOC] > 0 AND NoControl = '{1}'", _datatable, If(NoControl, "").Replace("'", "''"))
                            Dim _table As DataTable = SqlHelper.ExecuteDatatable(_Sql, ConnectionString)
                            If _table IsNot Nothing AndAlso _table.Rows.Count > 0 Then
                                ' IIf returns Object, so callers receive the string typed as
                                ' Object.
                                Return IIf(IsDBNull(_table.Rows(0).Item("UUID")), String.Empty, _table.Rows(0).Item("UUID").ToString)
                            End If
                        End If
                    Next
                End If
            Catch ex As Exception
                Throw ex
            End Try
            ' Reached when BookSeries is Nothing, is empty, or no book has a matching row.
            Return Nothing
        End Function

    End Class
End Namespace
