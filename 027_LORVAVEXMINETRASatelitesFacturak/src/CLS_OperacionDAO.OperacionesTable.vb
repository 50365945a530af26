' Builds and runs one UNION ALL query that lists operation headers from every book tied to a
' document series, scoped to the current user in gUsuario. Branch assignments add a WHERE clause
' that is repeated in every part of the union, while series assignments shrink the list of series
' that get iterated. Series the caller asks to skip, and series whose book appears among the PAG
' series, contribute no part. A second variant builds the same query with a plainer Folio column.
' The class also collects series book ids and checks whether a book table exists before its fields
' are added.
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.BusinessLayer
Imports LORVAVEX.MINETRA.Cryptography
Imports LORVAVEX.Utility
Imports LORVAVEX.CFDi
Imports LORVAVEX.EVRERA
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer
Imports LORVAVEX.MINETRA.Satelites.Facturak.DataLayer
Imports LORVAVEX.EVRERA.DataAccess

Partial Public Class CLS_OperacionDAO
    Inherits CLS_BaseDataObject

    ''' <summary>
    ''' Returns Nothing when no series are left after skipping, so callers must handle a null table.
    ''' IsGenerated picks the join: INNER JOIN Users keeps only headers with a matching VendedorID,
    ''' while LEFT JOIN OperacionDetalle repeats a header once per detail row. CamposExtra is pasted
    ''' as-is into the select list of every union part.
    ''' </summary>
    Public Function GetOperacionesTable(ByVal IsGenerated As Boolean, Optional ByVal CamposExtra As String = "", Optional ByVal SkipSeriesId As List(Of Integer) = Nothing) As DataTable
        Try
            Dim DAOOper As New LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA With {
                .ConnectionString = ConnectionString
            }
            ' OperName is the header table of this object's own BookName; it is used only to
            ' decide on and build the branch filter.
            Dim OperName = DAOOper.GetHeaderTableName(BookName)
            Dim Filtro As String = String.Empty

            ''Se añade filtro por series y sucursal del usuario en turno
            If Not String.IsNullOrEmpty(OperName) Then

                Dim UserSucursalBAL As New BusinessLayer.CLS_UserSucursalBAL With {
                    .ConnectionString = ConnectionString
                }

                Dim Sucursales = UserSucursalBAL.GetUserSucursal(gUsuario.Login)

                ' The branch filter is added only when the user has at least one branch assigned;
                ' with none, rows from all branches are returned.
                If Sucursales.Count > 0 Then
                    ' Doubling single quotes keeps a login that contains an apostrophe inside the
                    ' SQL string literal.
                    Filtro = String.Format("WHERE {0}.SucursalID IN (SELECT SucursalID FROM UserSucursal WHERE UserName = '{1}')", OperName, Replace(gUsuario.Login, "'", "''"))
                End If

            End If

            Dim FilterBySerie As Boolean = False
            ' Series are restricted only when the user-serie book has a header table and the user
            ' has series rows; otherwise every document series is used.
            If Not String.IsNullOrEmpty(DAOOper.GetHeaderTableName(DataLayer.CLS_UserSerieDAO.m_BookNamePrefix)) Then
                Dim UserSerieBAL As New BusinessLayer.CLS_UserSerieBAL With {
                    .ConnectionString = ConnectionString
                }
                Dim Series = UserSerieBAL.GetUserSerie(gUsuario.Login)
                If Series.Count > 0 Then
                    FilterBySerie = True
                End If
            End If

            Dim DAOSerie As New DataLayer.CLS_SerieDAO() With {
                .ConnectionString = ConnectionString
            }

            Dim SeriesComprobntes As List(Of CLS_SerieInfo)
            If FilterBySerie Then
                ' GetSeriesComprobantes receives this WHERE text, so only series assigned to the
                ' login in UserSerie come back.
                SeriesComprobntes = DAOSerie.GetSeriesComprobantes(String.Format("WHERE UserSerie.UserName = '{0}'", Replace(gUsuario.Login, "'", "''")))
            Else
                SeriesComprobntes = DAOSerie.GetSeriesComprobantes()
            End If
            Dim DALSerie As New LORVAVEX.MINETRA.Satelites.Facturak.DataLayer.CLS_SerieDAO()
            ' PAGSeries is searched with DataTable.Select below; any series whose BookId matches
            ' an Id there is left out of the query.
            Dim PAGSeries = DALSerie.GetSeriesPAG()

            Dim SQL As String = String.Empty

            For Each SerieComprobante In SeriesComprobntes

                ' Skipping compares SerieComprobante.Id, not BookId, with the caller's list;
                ' Nothing or an empty list skips nothing.
                If SkipSeriesId IsNot Nothing AndAlso SkipSeriesId.Count > 0 Then

                    Dim SkipThis As Boolean = False

                    For Each SerieId In SkipSeriesId

                        If SerieComprobante.Id = SerieId Then
                            SkipThis = True
                            Exit For
                        End If

                    Next

                    If SkipThis Then Continue For

                End If

                ' For BookId 7 the filter is "Id = 7"; one or more matching rows drops this
                ' series.
                If PAGSeries.Select(String.Format("Id = {0}", SerieComprobante.BookId)).Length > 0 Then Continue For

                Dim Operaciones As String = DAOOper.GetHeaderTableName(SerieComprobante.BookId)

                ' UNION ALL joins every part after the first and keeps duplicate rows; all parts
                ' share one column list, so the union stays valid.
                If Not String.IsNullOrEmpty(SQL) Then
                    SQL &= String.Format("{0}", "UNION ALL ")
                End If

                ' Worked: Serie " A " trims to 'A' and Folio '100' gives Documento 'A100'. With
                ' OrdenCompra 'X1', Folio becomes '100  (OC:X1)'; otherwise it is '100 ' with a
                ' trailing space. Slot {5} places Filtro after both joins.
                SQL &= String.Format("SELECT  Operaciones.Id, Operaciones.FechaHora, Isnull(Operaciones.FechaModificacion, Operaciones.FechaHora) as FechaModificacion, {3} + Operaciones.Folio AS Documento,Razon_Social,TipoCambioID, CASE WHEN ISNULL(Operaciones.OrdenCompra, '') <> '' THEN Operaciones.Folio + '  (OC:' + Operaciones.OrdenCompra + ')' ELSE Operaciones.Folio + ' ' END AS Folio{4}, Retencion_IVA, Retencion_ISR, Retencion_ImpuestoLocal, Descuento FROM {0} as Operaciones {1} {2} {5} ", Operaciones, If(IsGenerated, "INNER JOIN Users ON Users.Id = Operaciones.VendedorID", "LEFT JOIN OperacionDetalle WITH (NOLOCK) ON OperacionDetalle.OperacionID = Operaciones.Id"), "INNER JOIN Clientes ON Clientes.Id = Operaciones.ClienteID", "'" & SerieComprobante.Serie.Trim().Replace("'", "''") & "'", If(CamposExtra = String.Empty, String.Empty, String.Format(", {0}", CamposExtra)), Filtro)

            Next

            ' Every series was skipped, or none were returned.
            If String.IsNullOrEmpty(SQL) Then Return Nothing

            Return ExecuteDatatable(SQL, Nothing, Nothing)
        Catch ex As Exception
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' Builds the same query as GetOperacionesTable, including the Nothing result when no series
    ''' remain; only the Folio column differs.
    ''' </summary>
    Public Function GetOperacionesTableALDEVIA(ByVal IsGenerated As Boolean, Optional ByVal CamposExtra As String = "", Optional ByVal SkipSeriesId As List(Of Integer) = Nothing) As DataTable
        Try
            Dim DAOOper As New LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA With {
                .ConnectionString = ConnectionString
            }
            Dim OperName = DAOOper.GetHeaderTableName(BookName)
            Dim Filtro As String = String.Empty

            ''Se añade filtro por series y sucursal del usuario en turno
            If Not String.IsNullOrEmpty(OperName) Then

                Dim UserSucursalBAL As New BusinessLayer.CLS_UserSucursalBAL With {
                    .ConnectionString = ConnectionString
                }

                Dim Sucursales = UserSucursalBAL.GetUserSucursal(gUsuario.Login)

                If Sucursales.Count > 0 Then
                    Filtro = String.Format("WHERE {0}.SucursalID IN (SELECT SucursalID FROM UserSucursal WHERE UserName = '{1}')", OperName, Replace(gUsuario.Login, "'", "''"))
                End If

            End If

            Dim FilterBySerie As Boolean = False
            If Not String.IsNullOrEmpty(DAOOper.GetHeaderTableName(DataLayer.CLS_UserSerieDAO.m_BookNamePrefix)) Then
                Dim UserSerieBAL As New BusinessLayer.CLS_UserSerieBAL With {
                    .ConnectionString = ConnectionString
                }
                Dim Series = UserSerieBAL.GetUserSerie(gUsuario.Login)
                If Series.Count > 0 Then
                    FilterBySerie = True
                End If
            End If

            Dim DAOSerie As New DataLayer.CLS_SerieDAO() With {
                .ConnectionString = ConnectionString
            }

            Dim SeriesComprobntes As List(Of CLS_SerieInfo)
            If FilterBySerie Then
                SeriesComprobntes = DAOSerie.GetSeriesComprobantes(String.Format("WHERE UserSerie.UserName = '{0}'", Replace(gUsuario.Login, "'", "''")))
            Else
                SeriesComprobntes = DAOSerie.GetSeriesComprobantes()
            End If
            Dim DALSerie As New LORVAVEX.MINETRA.Satelites.Facturak.DataLayer.CLS_SerieDAO()
            Dim PAGSeries = DALSerie.GetSeriesPAG()

            Dim SQL As String = String.Empty

            For Each SerieComprobante In SeriesComprobntes

                If SkipSeriesId IsNot Nothing AndAlso SkipSeriesId.Count > 0 Then

                    Dim SkipThis As Boolean = False

                    For Each SerieId In SkipSeriesId

                        If SerieComprobante.Id = SerieId Then
                            SkipThis = True
                            Exit For
                        End If

                    Next

                    If SkipThis Then Continue For

                End If

                If PAGSeries.Select(String.Format("Id = {0}", SerieComprobante.BookId)).Length > 0 Then Continue For

                Dim Operaciones As String = DAOOper.GetHeaderTableName(SerieComprobante.BookId)

                If Not String.IsNullOrEmpty(SQL) Then
                    SQL &= String.Format("{0}", "UNION ALL ")
                End If

                ' Folio is the raw folio here, with no purchase-order suffix and no trailing
                ' space, so Documento and Folio differ only by the series prefix.
                SQL &= String.Format("SELECT  Operaciones.Id, Operaciones.FechaHora, Isnull(Operaciones.FechaModificacion, Operaciones.FechaHora) as FechaModificacion, {3} + Operaciones.Folio AS Documento,Razon_Social,TipoCambioID, Operaciones.Folio AS Folio{4}, Retencion_IVA, Retencion_ISR, Retencion_ImpuestoLocal, Descuento FROM {0} as Operaciones {1} {2} {5} ", Operaciones, If(IsGenerated, "INNER JOIN Users ON Users.Id = Operaciones.VendedorID", "LEFT JOIN OperacionDetalle WITH (NOLOCK) ON OperacionDetalle.OperacionID = Operaciones.Id"), "INNER JOIN Clientes ON Clientes.Id = Operaciones.ClienteID", "'" & SerieComprobante.Serie.Trim().Replace("'", "''") & "'", If(CamposExtra = String.Empty, String.Empty, String.Format(", {0}", CamposExtra)), Filtro)

            Next

            If String.IsNullOrEmpty(SQL) Then Return Nothing

            Return ExecuteDatatable(SQL, Nothing, Nothing)
        Catch ex As Exception
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' Collects the BookId of every document series with no user, skip or PAG filtering; a book
    ''' shared by several series appears more than once.
    ''' </summary>
    Public Function GetSeriesBookId() As List(Of Integer)

        Dim SeriesId As New List(Of Integer)

        Try
            Dim DAOSerie As New DataLayer.CLS_SerieDAO() With {
                .ConnectionString = ConnectionString
            }

            Dim Series = DAOSerie.GetSeriesComprobantes()

            For Each Serie In Series
                SeriesId.Add(Serie.BookId)
            Next

            Return SeriesId
        Catch ex As Exception
            Throw ex
        End Try

    End Function


    ''' <summary>
    ''' Counts user tables (xtype 'U') named BookName in sysobjects over the system connection,
    ''' which gives 0 or 1. The count is then passed to both field-adding steps.
    ''' </summary>
    Public Overridable Function CheckFields(ByVal BookName As String) As Integer
        Try
            Dim NumRows = CType(SqlHelper.ExecuteScalar(String.Format("SELECT Count(*) FROM sysobjects WHERE name = '{0}' AND xtype = 'U'", Replace(BookName, "'", "''")), [GLOBAL].CONFIG.SystemConnectionString), Integer)

            ' AgregaCampos runs before AddDetailFields, and both receive the same existence count.
            AgregaCampos(BookName, NumRows)
            AddDetailFields(BookName, NumRows)

        Catch ex As Exception
            Throw ex
        End Try
    End Function

End Class
