Imports LORVAVEX.MINETRA.Data
Imports LORVAVEX.EVRERA.DataAccess
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataBase
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.Data
Imports LORVAVEX.EVRERA
Imports LORVAVEX.EVRERA.[GLOBAL]
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.Entity
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer

Imports LORVAVEX.MINETRA.Satelites.Facturak.Entity

Namespace Data

    Partial Public Class CLS_gMaestraDAL
        Private _bookTable As String
        Private _lookupConnectionString As String

#Region "Metodos Sobreescritibles"
        Public Function GetImpuestosbyMesAñoSum3_3(Mes As String, Anio As Integer, Optional Origen As String = "'Clientes','Proveedores','Recibos de Nómina'") As DataTable
            Try
                Dim eBOOKsql As New CLS_MAESTRA
                eBOOKsql.ConnectionString = _lookupConnectionString
                Me._bookTable = eBOOKsql.GetHeaderTableName(BookName)

                Dim ImpuestosTName As String = eBOOKsql.GetHeaderTableName("Impuestos")
                Dim RecepTableName As String = eBOOKsql.GetHeaderTableName("Recepcion")

                If Not String.IsNullOrEmpty(Me._bookTable) Then
                    Dim xSQL As String

                    xSQL = xSQL.Replace("<Mes>", Mes)
                    xSQL = xSQL.Replace("<Año>", Anio)
                    xSQL = xSQL.Replace("<Origen>", Origen)
                    xSQL = xSQL.Replace("Proveedores", Me._bookTable)
                    xSQL = xSQL.Replace("Impuestos", ImpuestosTName)
                    xSQL = xSQL.Replace("Recepcion", RecepTableName)

                    Dim dt As DataTable = SqlHelper.ExecuteDatatable(xSQL.ToString(), Me.ConnectionString)
                    If dt IsNot Nothing AndAlso dt.Rows.Count > 0 Then
                        Return dt

                    End If
                End If
            Catch ex As Exception
                Throw New Exception(ex.Message)
            End Try

            Return Nothing
        End Function

        Public Function GetFacturasAndImpuestosbyMesAñoSum(Mes As String, Anio As Integer, Optional Origen As String = "'Clientes','Proveedores','Recibos de Nómina'") As DataTable

            Try
                Dim eBOOKsql As New CLS_MAESTRA
                eBOOKsql.ConnectionString = _lookupConnectionString
                Dim xSQL As String
                Me._bookTable = eBOOKsql.GetHeaderTableName(BookName)
                If Not String.IsNullOrEmpty(Me._bookTable) Then
                    xSQL = xSQL.Replace("<Mes>", Mes)
                    xSQL = xSQL.Replace("<Año>", Anio)
                    xSQL = xSQL.Replace("<Origen>", Origen)
                    Dim dt As DataTable = SqlHelper.ExecuteDatatable(xSQL.ToString(), Me.ConnectionString, 900)
                    If dt IsNot Nothing Then
                        If dt.Rows.Count > 0 Then
                            Return dt

                        End If
                    End If
                End If
            Catch ex As Exception
                Throw New Exception(ex.Message)
            End Try

            Return Nothing

        End Function
        Public Function GetFacturasAndImpuestosbyMesAñoSum3_3(Mes As String, Anio As Integer, Optional Origen As String = "'Clientes','Proveedores','Recibos de Nómina'") As DataTable
            Try
                Dim eBOOKsql As New CLS_MAESTRA
                eBOOKsql.ConnectionString = _lookupConnectionString
                Dim tmp As New Satelites.Facturak.Business.CLS_ReciboBAL
                Me._bookTable = eBOOKsql.GetHeaderTableName(BookName)

                Dim ImpuestosTName As String = eBOOKsql.GetHeaderTableName("Impuestos")
                Dim RecepTableName As String = eBOOKsql.GetHeaderTableName("Recepcion")

                If Not String.IsNullOrEmpty(Me._bookTable) Then
                    Dim xSQL As String

                    xSQL = xSQL.Replace("<Mes>", Mes)
                    xSQL = xSQL.Replace("<Año>", Anio)
                    xSQL = xSQL.Replace("<Origen>", Origen)
                    xSQL = xSQL.Replace("Proveedores", Me._bookTable)
                    xSQL = xSQL.Replace("Impuestos", ImpuestosTName)
                    xSQL = xSQL.Replace("Recepcion", RecepTableName)

                    Dim dt As DataTable = SqlHelper.ExecuteDatatable(xSQL.ToString(), Me.ConnectionString)
                    If dt IsNot Nothing AndAlso dt.Rows.Count > 0 Then
                        Return dt

                    End If
                End If
            Catch ex As Exception
                Throw New Exception(ex.Message)
            End Try

            Return Nothing
        End Function

        Public Function GetDTbyMesAño(Mes As String, Anio As Integer, IncludeXML As Boolean) As DataTable
            Dim fields As New System.Text.StringBuilder
            Try
                Dim eBOOKsql As New CLS_MAESTRA
                eBOOKsql.ConnectionString = _lookupConnectionString
                Me._bookTable = eBOOKsql.GetHeaderTableName(BookName)
                If Not String.IsNullOrEmpty(Me._bookTable) Then
                    fields.AppendLine(String.Format("select {0}, {1}, {2}, {3}, {4},", FieldName.ID, FieldName.AgrupacionId,
                                                       FieldName.Año, FieldName.Cancelado, FieldName.CanceladoContabilizado))
                    fields.AppendLine(String.Format("{0}, {1}, {2}, {3},", FieldName.ClaveNomina, FieldName.FechaFacturacion, FieldName.FechaGeneracionPoliza, FieldName.FechaPago))
                    fields.AppendLine(String.Format("{0}, {1}, {2}, {3}, {4},", FieldName.FechaTimbrado, FieldName.Folio, FieldName.IdPDF, FieldName.Informacion, FieldName.IsValid))
                    fields.AppendLine(String.Format("{0}, {1}, {2}, {3}, {4},", FieldName.Iva, FieldName.Mes, FieldName.Moneda, FieldName.Origen, FieldName.PeriodicidadPago))
                    fields.AppendLine(String.Format("{0}, {1}, {2}, {3}, {4},", FieldName.PolizaGenerada, FieldName.RazonSocialEmisor, FieldName.RazonSocialReceptor, FieldName.RFCEmisor, FieldName.RFCReceptor))
                    fields.AppendLine(String.Format("{0}, {1}, {2}, {3}, {4},", FieldName.Serie, FieldName.Subtotal, FieldName.TipoComprobante, FieldName.TipoDeCambio, FieldName.TipoNomina))
                    fields.AppendLine(String.Format("{0}, {1},", FieldName.Total, FieldName.uuid))
                    fields.AppendLine(String.Format("{0},", FieldName.AcuseCancelado))
                    fields.AppendLine(String.Format("{0},", FieldName.ISHPorcentaje))
                    fields.AppendLine(String.Format("{0},", FieldName.ISHImporte))
                    fields.AppendLine(String.Format("{0},", FieldName.VersionCFDI))
                    fields.AppendLine(String.Format("{0},", FieldName.FormaDePago))
                    fields.AppendLine(String.Format("{0}", FieldName.MetodoDePago))

                    If IncludeXML Then
                        fields.AppendLine(String.Format(", {0}", FieldName.XML))
                    End If

                    fields.AppendLine(String.Format("from {0} where {3}='{1}' and {4}={2}", _bookTable, If(Mes, String.Empty).Replace("'", "''"), Anio, FieldName.Mes, FieldName.Año))

                    Dim dt As DataTable = SqlHelper.ExecuteDatatable(fields.ToString, Me.ConnectionString)
                    If dt IsNot Nothing Then
                        If dt.Rows.Count > 0 Then
                            Return dt

                        End If
                    End If
                End If
            Catch ex As Exception
                Throw New Exception(ex.Message)
            End Try

            Return Nothing

        End Function

        Public Function GetDTbyMesAño(Mes As String, Anio As Integer, IncludeCancelled As Boolean, FieldName As CLS_gMaestraInfo.FieldNames, Optional ByVal Origen As String = "'Clientes','Proveedores','Recibos de Nómina'") As DataTable
            Dim fields As New System.Text.StringBuilder
            Try
                Dim eBOOKsql As New CLS_MAESTRA
                eBOOKsql.ConnectionString = _lookupConnectionString

                Me._bookTable = eBOOKsql.GetHeaderTableName(BookName)

                If Not String.IsNullOrEmpty(Me._bookTable) Then

                    Dim filtroSerie As String = String.Format("and {0}<>'Recibos de Nómina'", FieldName.Origen)
                    Dim filtroFolio As String = String.Format("and {0}<>'Recibos de Nómina'", FieldName.Origen)
                    Dim iniciales As String = If(gUsuario.Iniciales, String.Empty).Replace("'", "''")

                    If CInt(SqlHelper.ExecuteScalar(String.Format("SELECT COUNT(*) FROM USUARIOS INNER JOIN GRUPOS ON USUARIOS.IDGRUPO=GRUPOS.ID WHERE ISNULL(GRUPOS.ESADMIN,0)<>1 AND USUARIOS.INICIALES='{0}'", iniciales), CONFIG.SystemConnectionString)) > 0 Then
                        filtroSerie = filtroSerie & String.Format("AND {0}=(SELECT SERIEPUNTOVENTA FROM USUARIOS WHERE USUARIOS.INICIALES='{1}')", FieldName.Serie, iniciales)
                    End If

                    If String.Compare(FieldName.Folio, "MESAÑO", True) = 0 Then
                    Else
                        If CInt(SqlHelper.ExecuteScalar(String.Format("SELECT COUNT(*) FROM USUARIOS INNER JOIN GRUPOS ON USUARIOS.IDGRUPO=GRUPOS.ID WHERE ISNULL(GRUPOS.ESADMIN,0)<>1 AND USUARIOS.INICIALES='{0}'", iniciales), CONFIG.SystemConnectionString)) > 0 Then
                            filtroFolio = filtroFolio & String.Format("AND {0}=(SELECT TOP 1 eFacturasBook.SucursalId FROM USUARIOS INNER JOIN eFacturasBook ON  eFacturasBooK.SerieId= USUARIOS.SERIEPUNTOVENTA WHERE USUARIOS.INICIALES='{1}')", FieldName.Sucursal, iniciales)
                        End If
                    End If

                    Dim filtroFolioSerie As String = String.Format("{0} {1}", filtroFolio, filtroSerie)

                    fields.AppendLine(String.Format("select {0}, {1}, {2}, {3},", FieldName.ID, FieldName.AgrupacionId,
                                                       FieldName.Año, FieldName.Cancelado))
                    fields.AppendLine(String.Format("{0}, {1}, {2},", FieldName.ClaveNomina, FieldName.FechaFacturacion, FieldName.FechaPago))
                    fields.AppendLine(String.Format("{0}, {1}, {2}, {3},", FieldName.FechaTimbrado, FieldName.Folio, FieldName.IdPDF, FieldName.IsValid))
                    fields.AppendLine(String.Format("{0}, {1}, {2}, {3}, {4},", FieldName.Iva, FieldName.Mes, FieldName.Moneda, FieldName.Origen, FieldName.PeriodicidadPago))
                    fields.AppendLine(String.Format("{0}, {1}, {2}, {3},", FieldName.RazonSocialEmisor, FieldName.RazonSocialReceptor, FieldName.RFCEmisor, FieldName.RFCReceptor))
                    fields.AppendLine(String.Format("{0}, {1}, {2}, {3},", FieldName.Serie, FieldName.Subtotal, FieldName.TipoDeCambio, FieldName.TipoNomina))
                    fields.AppendLine(String.Format("{0}, {1},", FieldName.Origen, FieldName.TipoComprobante))

                    fields.AppendLine(String.Format("{0}, {1},", FieldName.Total, FieldName.uuid))
                    fields.AppendLine(String.Format("{0},", FieldName.Descuento))
                    fields.AppendLine(String.Format("{0},", FieldName.ISHPorcentaje))
                    fields.AppendLine(String.Format("{0},", FieldName.ISHImporte))
                    fields.AppendLine(String.Format("{0},", FieldName.VersionCFDI))
                    fields.AppendLine(String.Format("{0},", FieldName.FormaDePago))
                    fields.AppendLine(String.Format("{0}", FieldName.MetodoDePago))
                    fields.AppendLine(String.Format("from {0} where {3}='{1}' and {4}={2}", _bookTable, If(Mes, String.Empty).Replace("'", "''"), Anio, FieldName.Mes, FieldName.Año))
                    '1. FieldName.Origen, 2. Origen 3. filtroFolioSerie
                    fields.AppendLine(String.Format("and {0} in ({1}) {2}", FieldName.Origen, Origen, filtroFolioSerie))

                    fields.AppendLine(String.Format("and {0}<>''", FieldName.TipoComprobante))

                    fields.AppendLine(String.Format("and {0}<>''", FieldName.uuid))


                    If IncludeCancelled = False Then
                        fields.AppendLine(String.Format("and ISNULL({0},0)=0", FieldName.Cancelado))
                    End If

                    Dim dt As DataTable = SqlHelper.ExecuteDatatable(fields.ToString, Me.ConnectionString, 1800)
                    If dt IsNot Nothing Then
                        Return dt

                    End If
                End If
            Catch ex As Exception
                Throw New Exception(ex.Message)
            End Try

            Return Nothing
        End Function

        Public Function GetDTbyMesAñoCalculado(Mes As String, Anio As Integer, IncludeCancelled As Boolean, ByVal Origen As String, FieldName As CLS_gMaestraInfo.FieldNames, ByRef Connection As SqlClient.SqlConnection) As Boolean
            Dim fields As New System.Text.StringBuilder
            Try
                Dim eBOOKsql As New CLS_MAESTRA
                eBOOKsql.ConnectionString = _lookupConnectionString
                Me._bookTable = eBOOKsql.GetHeaderTableName(BookName)
                If Not String.IsNullOrEmpty(Me._bookTable) Then

                    Dim filtroSerie As String = String.Format("and {0}<>'Recibos de Nómina'", FieldName.Origen)
                    Dim filtroFolio As String = String.Format("and {0}<>'Recibos de Nómina'", FieldName.Origen)
                    Dim iniciales As String = If(gUsuario.Iniciales, String.Empty).Replace("'", "''")

                    If CInt(SqlHelper.ExecuteScalar(String.Format("SELECT COUNT(*) FROM USUARIOS INNER JOIN GRUPOS ON USUARIOS.IDGRUPO=GRUPOS.ID WHERE ISNULL(GRUPOS.ESADMIN,0)<>1 AND USUARIOS.INICIALES='{0}'", iniciales), CONFIG.SystemConnectionString)) > 0 Then
                        filtroSerie = filtroSerie & String.Format("AND {0}=(SELECT SERIEPUNTOVENTA FROM USUARIOS WHERE USUARIOS.INICIALES='{1}')", FieldName.Serie, iniciales)
                    End If

                    If String.Compare(FieldName.Folio, "MESAÑO", True) = 0 Then
                    Else
                        If CInt(SqlHelper.ExecuteScalar(String.Format("SELECT COUNT(*) FROM USUARIOS INNER JOIN GRUPOS ON USUARIOS.IDGRUPO=GRUPOS.ID WHERE ISNULL(GRUPOS.ESADMIN,0)<>1 AND USUARIOS.INICIALES='{0}'", iniciales), CONFIG.SystemConnectionString)) > 0 Then
                            filtroFolio = filtroFolio & String.Format("AND {0}=(SELECT TOP 1 eFacturasBook.SucursalId FROM USUARIOS INNER JOIN eFacturasBook ON  eFacturasBooK.SerieId= USUARIOS.SERIEPUNTOVENTA WHERE USUARIOS.INICIALES='{1}')", FieldName.Sucursal, iniciales)
                        End If
                    End If

                    Dim filtroFolioSerie As String = String.Format("{0} {1}", filtroFolio, filtroSerie)

                    fields.AppendLine(String.Format("{0}, {1}, {2}, {3}", FieldName.ID, FieldName.AgrupacionId,
                                                       FieldName.Año, FieldName.Cancelado))
                    fields.AppendLine(String.Format("{0}, {1}, {2}", FieldName.ClaveNomina, FieldName.FechaFacturacion, FieldName.FechaPago))
                    fields.AppendLine(String.Format("{0}, {1}, {2}, {3}", FieldName.FechaTimbrado, FieldName.Folio, FieldName.IdPDF, FieldName.IsValid))
                    fields.AppendLine(String.Format("{0}, {1}, {2}, {3}, {4}", FieldName.Iva, FieldName.Mes, FieldName.Moneda, FieldName.Origen, FieldName.PeriodicidadPago))
                    fields.AppendLine(String.Format("{0}, {1}, {2}, {3}", FieldName.RazonSocialEmisor, FieldName.RazonSocialReceptor, FieldName.RFCEmisor, FieldName.RFCReceptor))
                    fields.AppendLine(String.Format("{0}, {1}, {2}, {3}", FieldName.Serie, FieldName.Subtotal, FieldName.TipoDeCambio, FieldName.TipoNomina))
                    fields.AppendLine(String.Format("{0}, {1}", FieldName.Origen, FieldName.TipoComprobante))

                    fields.AppendLine(String.Format("{0}, {1}", FieldName.Total, FieldName.uuid))
                    fields.AppendLine(String.Format("{0}", FieldName.Descuento))
                    fields.AppendLine(String.Format("{0}", FieldName.ISHPorcentaje))
                    fields.AppendLine(String.Format("{0}", FieldName.ISHImporte))
                    fields.AppendLine(String.Format("{0}", FieldName.VersionCFDI))
                    fields.AppendLine(String.Format("{0}", FieldName.FormaDePago))
                    fields.AppendLine(String.Format("{0}", FieldName.MetodoDePago))
                    fields.AppendLine(String.Format(""))
                    fields.AppendLine(String.Format("from {0} where mes='{1}' and año={2}", _bookTable, If(Mes, String.Empty).Replace("'", "''"), Anio, FieldName.Mes, FieldName.Año))
                    '1. FieldName.Origen, 2. Origen 3. filtroFolioSerie
                    fields.AppendLine(String.Format("and {0} in ({1}) {2}", FieldName.Origen, Origen, filtroFolioSerie))

                    fields.AppendLine(String.Format("{0}", FieldName.TipoComprobante))

                    fields.AppendLine(String.Format("{0}", FieldName.uuid))


                    If IncludeCancelled = False Then
                        fields.AppendLine(String.Format("{0}", FieldName.Cancelado))
                    End If

                    fields.AppendLine(String.Format("{0}", FieldName.uuid))


                    SqlHelper.ExecuteDatatable(fields.ToString, Connection, 1800)
                    Return True
                End If
            Catch ex As Exception
                Throw New Exception(ex.Message)
            End Try

            Return False
        End Function
#End Region

        Public Function GetNCDtByUUIDs(Anio As Integer, Mes As Integer, UUIDs As String, FieldsMaestra As CLS_gMaestraInfo.FieldNames,
                                       FieldsComprobante As CLS_gComprobanteInfo.FieldNames) As DataTable
            Dim sqlstring As New System.Text.StringBuilder

            Try
                Dim eBOOKsql As New CLS_MAESTRA
                Dim cmp As Object = String.Empty
                Dim cplemp As Object = String.Empty

                If Me.BookName = "Clientes" Then
                    Dim HeaderComplmentoPago As String = eBOOKsql.GetHeaderTableName(
                        String.Format("{0}Complemento_Pago", "Clientes"))
                    Dim HeaderClNC As String = eBOOKsql.GetHeaderTableName("NotasDeCreditoClientes")
                    cmp = HeaderComplmentoPago
                    cplemp = HeaderClNC
                Else
                    Dim HeaderProveedores As String = eBOOKsql.GetHeaderTableName("Proveedores")
                    Dim HeaderNCP As String = eBOOKsql.GetHeaderTableName("NotasDeCreditoProveedores")
                    cmp = HeaderProveedores
                    cplemp = HeaderNCP
                End If
                sqlstring.AppendLine(String.Format("/**SE CALCULAN LAS NOTAS DE CREDITO PARA LA DEVOLUCION DE COMPRAS********************************/"))
                If Not String.IsNullOrEmpty(UUIDs) Then
                    sqlstring.AppendLine(String.Format("declare @MCP TABLE"))
                    sqlstring.AppendLine(String.Format("("))
                    sqlstring.AppendLine(String.Format("ID INT"))
                    sqlstring.AppendLine(String.Format(") /*{0}-{1}*/", Anio, Mes))
                    sqlstring.AppendLine(String.Format("insert into @MCP (ID) select NC.{5} from {0} NC where NC.{3}<>'1899-12-30 00:00:00.000' and NC.{4}<>'' and NC.{2}<>NC.{1}",
                                                       cplemp, FieldsComprobante.UUID, FieldsComprobante.CfdiRelacionadoUUID, FieldsComprobante.FechaTimbrado, FieldsComprobante.CfdiRelacionadoTipoRelacion, FieldsComprobante.Id))
                    sqlstring.AppendLine(String.Format("declare @Facturas TABLE"))
                    sqlstring.AppendLine(String.Format("(UUID NVARCHAR(50))"))
                    sqlstring.AppendLine(String.Format("insert into @Facturas (UUID) values ('{0}')", UUIDs))
                    sqlstring.AppendLine(String.Format("DECLARE @NC TABLE"))
                    sqlstring.AppendLine(String.Format("("))
                    sqlstring.AppendLine(String.Format("ID INT"))
                    sqlstring.AppendLine(String.Format(")"))
                    sqlstring.AppendLine(String.Format("INSERT INTO @NC SELECT C.ID FROM {0} C INNER JOIN @Facturas F ON C.{1}=F.UUID WHERE C.{2}<>0", cmp, FieldsMaestra.uuid, FieldsMaestra.Total))
                    sqlstring.AppendLine(String.Format("UNION SELECT C.ID FROM {0} C INNER JOIN @MCP M ON C.ID=M.ID WHERE C.{2}<>0 AND C.{1}<>''", cmp, FieldsMaestra.uuid, FieldsMaestra.Total))
                    sqlstring.AppendLine(String.Format(" "))
                    sqlstring.AppendLine(String.Format("/*TABLA RESULTADO DE LAS FACTURAS NORMALES*/"))
                End If

                sqlstring.AppendLine(String.Format("select"))
                sqlstring.AppendLine(String.Format("{0},", FieldsMaestra.FechaFacturacion))
                sqlstring.AppendLine(String.Format("{0},", FieldsMaestra.uuid))
                sqlstring.AppendLine(String.Format("{0},", FieldsMaestra.Serie))
                sqlstring.AppendLine(String.Format("{0},", FieldsMaestra.Folio))
                sqlstring.AppendLine(String.Format("{0},", FieldsMaestra.Total))
                sqlstring.AppendLine(String.Format("{0} as TotalNC,", FieldsMaestra.Total))
                sqlstring.AppendLine(String.Format("ID,"))
                sqlstring.AppendLine(String.Format("{0},", FieldsMaestra.Cancelado))
                sqlstring.AppendLine(String.Format("{0},", FieldsMaestra.Moneda))
                sqlstring.AppendLine(String.Format("{0}", FieldsMaestra.TipoDeCambio))
                sqlstring.AppendLine(String.Format("from {0} where {1}<>''", cmp, FieldsMaestra.uuid))
                If Not String.IsNullOrEmpty(UUIDs) Then
                    sqlstring.AppendLine(String.Format("and ID in (select ID from @NC)"))
                End If
                sqlstring.AppendLine(String.Format("order by ID"))
                sqlstring.AppendLine(String.Format(" "))
                Dim dt As DataTable = SqlHelper.ExecuteDatatable(sqlstring.ToString(), CONFIG.CONN_STRING_BOOK, 900)
                If dt IsNot Nothing Then
                    Return dt

                End If
            Catch ex As Exception
                Throw New Exception(ex.Message)
            End Try

        End Function

    End Class

End Namespace
