Imports System.Text
Imports System.Windows.Forms
Imports DevExpress.Office.Utils
Imports DevExpress.XtraPdfViewer.Localization
Imports LORVAVEX.CFDLib
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer
Imports LORVAVEX.MINETRA.Satelites.Facturak.Entity
Imports LORVAVEX.EVRERA
Imports LORVAVEX.EVRERA.DataAccess
Imports LORVAVEX.EVRERA.GLOBAL
Imports Oracle.ManagedDataAccess.Client

Namespace Data
Partial Public Class CLS_gMaestraDAL

    Public Function GetResultados(ByVal MaestraTable As String, ByVal Origen As String, ByVal RFC_Empresa As String, ByVal TablaActiva As String, ByVal ConexionNueva As String) As DataTable
        Dim popSQL As New System.Text.StringBuilder("WITH Documentos AS")
        popSQL.AppendLine()
        popSQL.AppendLine("(")
        popSQL.AppendLine(String.Format("SELECT       CFDI.Uuid AS UUID,CFDI.Version,CFDI.TipoComprobante,1 As ObjetoImpuesto,CFDI.Serie,CFDI.Folio, 'XMLTEXT' as XmlFile,'UPLOADED' as Estatus,'A' as EstatusRechazo, CFDI.Enviado,CFDI.Tools,CFDI.Id_Proyecto,CFDI.RFC_Empresa,CFDI.ReferenciaS,CFDI.Conexion,CFDI.PDF,CFDI.XmlEstatusSat,0 as Carga,0 AS IdFicha, CFDI.FechaS as Fecha,CFDI.RFC_Proveedor, 0 AS IdFacturas, CFDI.CodigoPostal,CFDI.Exportacion ", TablaActiva))
        If Origen = CLS_gMaestraInfo.TipoComprobanteFenreVik.INGRESO.ToString Or Origen = CLS_gMaestraInfo.TipoComprobanteFenreVik.EGRESO.ToString Then
            popSQL.AppendLine(String.Format("      FROM {0} CFDI WITH (NOLOCK)  where (CFDI.enviado <> 1 or CFDI.enviado IS NULL) AND CFDI.Id_Proyecto={1}", TablaActiva, RFC_Empresa))
        Else
            popSQL.AppendLine(String.Format("       FROM {0} CFDI WITH (NOLOCK) where CFDI.version LIKE '3.3%' AND CFDI.Id_Proyecto={1}", TablaActiva, RFC_Empresa))
        End If
        popSQL.AppendLine(")")
        popSQL.AppendLine(",Documentos_Final AS ")
        popSQL.AppendLine("( ")
        popSQL.AppendLine("    SELECT     Toc.UUID,Toc.Version as VersionCFDi,Toc.TipoComprobante,Toc.ObjetoImpuesto,Toc.Serie,Toc.Folio, Toc.XmlFile,Toc.Estatus,Toc.EstatusRechazo,Toc.Enviado,Toc.Tools,Toc.Id_Proyecto,Toc.RFC_Empresa AS Rfc_Emisor,Toc.ReferenciaS,Toc.Conexion,Toc.PDF,Toc.XmlEstatusSat,Toc.Carga,Toc.IdFicha,toc.Fecha,toc.RFC_Proveedor, Toc.IdFacturas,toc.CodigoPostal ,Toc.Exportacion")
        popSQL.AppendLine(String.Format("       FROM {0} Toc", TablaActiva))
        If Origen = CLS_gMaestraInfo.TipoComprobanteFenreVik.INGRESO.ToString Or Origen = CLS_gMaestraInfo.TipoComprobanteFenreVik.EGRESO.ToString Then
            popSQL.AppendLine(String.Format("    WHERE  (Toc.enviado <> 1 or Toc.enviado is null)  AND Toc.id_proyecto = {0}", RFC_Empresa))
        Else
            popSQL.AppendLine(String.Format("   WHERE  Toc.Id_Proyecto={0}", RFC_Empresa))
        End If
        popSQL.AppendLine(")")
        popSQL.AppendLine("")
        popSQL.AppendLine("SELECT")
        popSQL.AppendLine("    Doc.UUID,Doc.VersionCFDi as VersionCFDI,Doc.TipoComprobante,Doc.ObjetoImpuesto,Doc.Serie,Doc.Folio,Doc.XmlEstatusSat as Estatus,Doc.fecha as Emision ,Doc.Carga,Doc.RFC_Proveedor ,Doc.Rfc_Emisor as RFC_Empresa,doc.XmlFile,doc.Estatus,doc.EstatusRechazo,doc.Enviado,doc.Tools,doc.Id_Proyecto,doc.ReferenciaS,doc.Conexion,doc.PDF,doc.XmlEstatusSat,doc.IdFicha,doc.IdFacturas,doc.CodigoPostal,doc.Exportacion FROM Documentos_Final doc ")
        If Origen = CLS_gMaestraInfo.TipoComprobanteFenreVik.INGRESO.ToString Then
            popSQL.AppendLine("")
        ElseIf Origen = CLS_gMaestraInfo.TipoComprobanteFenreVik.EGRESO.ToString Then
            popSQL.AppendLine("")
        Else
            popSQL.AppendLine("")
        End If
        popSQL.AppendLine(String.Format("", RFC_Empresa))
        popSQL.AppendLine(String.Format("", MaestraTable))
        popSQL.AppendLine(String.Format(""))
        If Origen = CLS_gMaestraInfo.TipoComprobanteFenreVik.INGRESO.ToString Then
            popSQL.AppendLine(String.Format("", RFC_Empresa))
            popSQL.AppendLine(String.Format("", TablaActiva, RFC_Empresa))
        ElseIf Origen = CLS_gMaestraInfo.TipoComprobanteFenreVik.EGRESO.ToString Then
            popSQL.AppendLine(String.Format("", RFC_Empresa))
            popSQL.AppendLine(String.Format("", TablaActiva, RFC_Empresa))
        Else
            popSQL.AppendLine(String.Format("", RFC_Empresa))
            popSQL.AppendLine(String.Format("", TablaActiva, RFC_Empresa))
        End If
        popSQL.AppendLine()
        popSQL.AppendLine("")
        popSQL.AppendLine("")
        popSQL.AppendLine("")
        popSQL.AppendLine("")
        popSQL.AppendLine("")
        popSQL.AppendLine("")
        popSQL.AppendLine("")
        popSQL.AppendLine("")
        popSQL.AppendLine("")
        popSQL.AppendLine(String.Format("", TablaActiva))
        popSQL.AppendLine("")
        popSQL.AppendLine("")
        If Origen = CLS_gMaestraInfo.TipoComprobanteFenreVik.INGRESO.ToString Or Origen = CLS_gMaestraInfo.TipoComprobanteFenreVik.ACREEDOR.ToString Then
            popSQL.AppendLine(String.Format("", RFC_Empresa))
        Else
            popSQL.AppendLine(String.Format("", RFC_Empresa))
        End If
        popSQL.AppendLine()
        popSQL.AppendLine("")
        popSQL.AppendLine("")
        popSQL.AppendLine("")

        Return SqlHelper.ExecuteDatatable(popSQL.ToString(), ConexionNueva)
    End Function

    Public Function GetComprobantesOracle(ByVal FHAINI As Integer, ByVal FHAFIN As Integer, ByVal m_Servidor As String, ByVal m_protocolo As String, ByVal m_puerto As String, ByVal m_Service_Name As String, ByVal m_database As String, ByVal m_usuario As String, ByVal m_password As String, ByVal PaqueteOracle As String, ByVal FuncionProveedores As String, ByVal TipoComprobante As String) As DataTable
        Dim sTab As New DataSet
        Dim rnTable As New DataSet
        Dim cmd As OracleCommand
        Dim oQuery = String.Format("SP_ConsultaProveedoresContpaq_{0}_{1}_{2}", TipoComprobante, [GLOBAL].gUsuario.Login, Now.Hour, Now.Minute)
        Try
            Dim newconn As New OracleConnection(String.Format("Data Source={1}:{2}/{3};User Id={4};Password={5}", m_protocolo, m_Servidor, m_puerto, m_Service_Name, m_usuario, m_password))
            newconn.Open()
            cmd = New OracleCommand
            cmd.Connection = newconn
            cmd.CommandText = String.Format("{0}.{1}.{2}", m_database, PaqueteOracle, FuncionProveedores)
            cmd.CommandType = CommandType.StoredProcedure
            cmd.BindByName = True
            cmd.Parameters.Add(New OracleParameter("F_FHAINICIAL", OracleDbType.Decimal)).Value = FHAINI
            cmd.Parameters.Add(New OracleParameter("F_FHAFINAL", OracleDbType.Decimal)).Value = FHAFIN
            cmd.Parameters.Add("rn", OracleDbType.RefCursor).Direction = ParameterDirection.ReturnValue
            Dim adapter = New OracleDataAdapter(cmd)
            Try
                adapter.Fill(rnTable, oQuery)
                sTab = rnTable
                Return sTab.Tables(0)


            Catch ex As Exception
                MessageBox.Show(ex.Message.ToString)
                Return Nothing
            Finally
                newconn.Close()
            End Try
        Catch ex As Exception
            MessageBox.Show(ex.Message.ToString)
            Return Nothing
        End Try

    End Function

    Public Function GetResultadosDuplicados(ByVal MaestraTable As String, ByVal Origen As String, ByVal RFC_Empresa As String, ByVal TablaActiva As String, ByVal ConexionNueva As String) As Integer
        Dim popSQL As New System.Text.StringBuilder("WITH Documentos AS")
        popSQL.AppendLine()
        popSQL.AppendLine("")
        popSQL.AppendLine("(")
        popSQL.AppendLine("SELECT COUNT(1) PopDuplicados,UUID")
        popSQL.AppendLine(String.Format("FROM", TablaActiva))
        If Origen = CLS_gMaestraInfo.TipoComprobanteFenreVik.INGRESO.ToString Or Origen = CLS_gMaestraInfo.TipoComprobanteFenreVik.EGRESO.ToString Then
            popSQL.AppendLine(String.Format("    WHERE  (Toc.enviado <> 1 or Toc.enviado is null)  AND Toc.id_proyecto = {0}", RFC_Empresa))
        Else
            popSQL.AppendLine(String.Format("   WHERE  Toc.Id_Proyecto={0}", RFC_Empresa))
        End If
        popSQL.AppendLine(")")
        popSQL.AppendLine("")
        popSQL.AppendLine("SELECT ISNULL(SUM(PopDuplicados), 0) FROM Documentos WHERE Documentos.PopDuplicados > 1 ")
        Return CInt(SqlHelper.ExecuteScalar(popSQL.ToString(), ConexionNueva))

    End Function

    Public Function InsertBooksG2() As String
        Try
            IdMaestra = GetFolioG(CLS_gMaestraInfo.TableFolios.GMAESTRA.ToString, IdMaestra)
            IdComprobante = GetFolioG(CLS_gMaestraInfo.TableFolios.GMCOMPROBANTE.ToString, IdComprobante)
            IdRecibo = GetFolioG(CLS_gMaestraInfo.TableFolios.GMRECIBO.ToString, IdRecibo)

            For Each hder As DataRow In BooksList.Find(Function(p) p.TableName = CLS_gMaestraInfo.TableFolios.GMAESTRA.ToString).DataContent.Rows 'A LISTA DE FACTURAS LE ASIGNO FOLOI SECUENCIAL PARA GUARDARLO EN TODAS LAS TABLAS
                hder.Item(CLS_gMaestraInfo.ColumnasGMaestra.Folio_Maestra.ToString) = IdMaestra + Convert.ToInt32(hder.Item(CLS_gMaestraInfo.ColumnasGMaestra.Folio_Maestra.ToString).ToString)

            Next
            Dim ihder As DataRow
            For Each ihder In BooksList.Find(Function(p) p.TableName = CLS_gMaestraInfo.TableFolios.GMCOMPROBANTE.ToString).DataContent.Rows 'A LISTA DE FACTURAS LE ASIGNO FOLOI SECUENCIAL PARA GUARDARLO EN TODAS LAS TABLAS
                ihder.Item(CLS_gMaestraInfo.ColumnasGMaestra.FolioS_Comprobante.ToString) = IdComprobante + Convert.ToInt32(ihder.Item(CLS_gMaestraInfo.ColumnasGMaestra.FolioS_Comprobante.ToString).ToString)
                ihder.Item(CLS_gMaestraInfo.ColumnasGMaestra.Folio_Maestra.ToString) = IdMaestra + Convert.ToInt32(ihder.Item(CLS_gMaestraInfo.ColumnasGMaestra.Folio_Maestra.ToString).ToString)
            Next
            For Each inhder As DataRow In BooksList.Find(Function(p) p.TableName = CLS_gMaestraInfo.TableFolios.GMCOMPROBANTEDETALLE.ToString).DataContent.Rows 'A LISTA DE FACTURAS LE ASIGNO FOLOI SECUENCIAL PARA GUARDARLO EN TODAS LAS TABLAS
                inhder.Item(CLS_gMaestraInfo.ColumnasGMaestra.Folio_Comprobante.ToString) = IdComprobante + Convert.ToInt32(inhder.Item(CLS_gMaestraInfo.ColumnasGMaestra.Folio_Comprobante.ToString).ToString)
            Next
            Dim i As DataRow
            For Each i In BooksList.Find(Function(p) p.TableName = CLS_gMaestraInfo.TableFolios.GMRECIBO.ToString).DataContent.Rows
                i.Item(CLS_gMaestraInfo.ColumnasGMaestra.Folio_Comprobante.ToString) = IdRecibo + Convert.ToInt32(i.Item(CLS_gMaestraInfo.ColumnasGMaestra.Folio_Comprobante.ToString).ToString)
                i.Item(CLS_gMaestraInfo.ColumnasGMaestra.FolioS_Comprobante.ToString) = IdComprobante + Convert.ToInt32(i.Item(CLS_gMaestraInfo.ColumnasGMaestra.FolioS_Comprobante.ToString).ToString)

            Next
            BulkInsG(CLS_gMaestraInfo.TableFolios.GMAESTRA.ToString, CLS_gMaestraInfo.TableFolios.GMETEMPORAL.ToString, BooksList.Find(Function(p) p.TableName = CLS_gMaestraInfo.TableFolios.GMAESTRA.ToString).DataContent)
            BulkInsG(CLS_gMaestraInfo.TableFolios.GMCOMPROBANTE.ToString, CLS_gMaestraInfo.TableFolios.GMETEMPORAL.ToString, BooksList.Find(Function(p) p.TableName = CLS_gMaestraInfo.TableFolios.GMCOMPROBANTE.ToString).DataContent)
            BulkInsG(CLS_gMaestraInfo.TableFolios.GMCOMPROBANTE.ToString, CLS_gMaestraInfo.TableFolios.GMCOMPROBANTEDETALLE.ToString, BooksList.Find(Function(p) p.TableName = CLS_gMaestraInfo.TableFolios.GMCOMPROBANTEDETALLE.ToString).DataContent)
            BulkInsG(CLS_gMaestraInfo.TableFolios.GMRECIBO.ToString, CLS_gMaestraInfo.TableFolios.GMETEMPORAL.ToString, BooksList.Find(Function(p) p.TableName = CLS_gMaestraInfo.TableFolios.GMRECIBO.ToString).DataContent)
            UpdbloqG(CLS_gMaestraInfo.TableFolios.GMAESTRA.ToString, CLS_gMaestraInfo.TableFolios.GMETEMPORAL.ToString)
            UpdbloqG(CLS_gMaestraInfo.TableFolios.GMCOMPROBANTE.ToString, CLS_gMaestraInfo.TableFolios.GMETEMPORAL.ToString)
            UpdbloqG(CLS_gMaestraInfo.TableFolios.GMCOMPROBANTE.ToString, CLS_gMaestraInfo.TableFolios.GMCOMPROBANTEDETALLE.ToString)
            UpdbloqG(CLS_gMaestraInfo.TableFolios.GMRECIBO.ToString, CLS_gMaestraInfo.TableFolios.GMETEMPORAL.ToString)

            Return String.Empty
        Catch ex As Exception
            Return ex.Message
        End Try

    End Function
    Public Function ImportarFenreVikGuardataTest(ByVal FHAINI As Integer, ByVal FHAFIN As Integer, ByVal m_Servidor As String, ByVal m_protocolo As String, ByVal m_puerto As String, ByVal m_Service_Name As String, ByVal m_database As String, ByVal m_usuario As String, ByVal m_password As String, ByVal Origen As String, ByVal PaqueteOracle As String, ByVal FuncionProveedores As String, ByVal Procedimiento As String, ByVal MultiEmpresa As Integer, ByVal LicenciaM As String, Id_proyecto As Integer, ConexionStringNuevo As String, ByVal TablaActiva As String, ByVal RFC_Empresa As String) As DataTable
        Dim fqMaestra As String
        Dim sTab As New DataSet
        Dim rnTable As New DataSet
        If Not String.IsNullOrEmpty(ConexionStringNuevo) Then
            ConnectionString = ConexionStringNuevo
        End If
        fqMaestra = (New CLS_MAESTRA With {.ConnectionString = ConnectionString}).GetHeaderTableName(CLS_gMaestraInfo.FechasBuscar.Emision.ToString())
        Dim newconn As New OracleConnection(String.Format("Data Source={1}:{2}/{3};User Id={4};Password={5}", m_protocolo, m_Servidor, m_puerto, m_Service_Name, m_usuario, m_password))
        Try
            newconn.Open()
        Catch ex As Exception
            newconn.Close()
        End Try
        Dim cmd As New OracleCommand
        Try
            cmd.Connection = newconn
            cmd.CommandText = String.Format("{0}.{1}.{2}", m_database, PaqueteOracle, FuncionProveedores)
            cmd.CommandType = CommandType.StoredProcedure
            cmd.BindByName = True
            cmd.Parameters.Add(New OracleParameter("F_FHAINICIAL", OracleDbType.Decimal)).Value = FHAINI
            cmd.Parameters.Add(New OracleParameter("F_FHAFINAL", OracleDbType.Decimal)).Value = FHAFIN
            cmd.Parameters.Add("rn", OracleDbType.RefCursor).Direction = ParameterDirection.ReturnValue

            Dim adapter = New OracleDataAdapter(cmd)
            adapter.Fill(rnTable, String.Format("SELECT CCCOMPROB,PATHXML FROM DETALLE_EGRESO where idproveedor='{0}'", Origen))

            sTab = rnTable
            Return sTab.Tables(0)


        Catch ex As Exception
            newconn.Close()
            MessageBox.Show(ex.Message.ToString)
            Return Nothing
        Finally
            newconn.Close()
        End Try
    End Function

End Class
End Namespace
