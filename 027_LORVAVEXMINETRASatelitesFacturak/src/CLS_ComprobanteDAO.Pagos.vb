Imports System.Text
Imports System.Data.SqlClient
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.Facturak
Imports LORVAVEX.EVRERA.DataAccess
Imports LORVAVEX.EVRERA.GLOBAL
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums
Imports LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.Facturak.CLS_ComprobanteInfo
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer

Partial Public Class CLS_ComprobanteDAO
    Inherits CLS_BaseDataObject

    Public Function GetComprobantesEmitidos33ConPagos(ByVal ClientRFC As String, ByVal EbookDataBase As String) As DataSet
        Dim Query As String
        Dim Detail As DataTable
        Dim sqlConnection As New SqlConnection(CONN_STRING_BOOK)
        sqlConnection.Open()
        Try
            Dim ComprobanteTableName As String = New CLS_MAESTRA().GetHeaderTableName(Book_Comprobante)
            Dim ComprobanteConceptosTableName As String = New CLS_MAESTRA().GetHeaderTableName(TableName_ComprobanteConceptos)
            Dim CFDIRemitenteDestinatarioTableName As String = New CLS_MAESTRA().GetHeaderTableName(Book_CFDIRemitenteDestinatario)
            Dim ComprobantePagosTableName As String = New CLS_MAESTRA().GetHeaderTableName(Book_ComprobantePagos)
            Dim DoctoRelacionadoTableName As String = New CLS_MAESTRA().GetHeaderTableName(TableName_ComprobanteDoctoRelacionado)

            Dim CamposClientes As String = ""
            If gGeneralConfig.IdSINFProject Then
                CamposClientes = "cu_ClienteRFC"
            Else
                If SystemDbType = DbSystemType.SQLServer Then
                    CamposClientes = "ISNULL(ISNULL(cu_RazonSocial,cu_Nombre),'') +ISNULL(cu_ApellidoPaterno,'')+ ' ' + ISNULL(cu_ApellidoMaterno,'')"
                Else
                    CamposClientes = "NVL(NVL(NVL(NVL(TO_CHAR(cu_RazonSocial),TO_CHAR(cu_Nombre)),' '),' ')+NVL(cu_ApellidoPaterno,' ')+ ' ' + NVL(cu_ApellidoMaterno,' '),' ')"
                End If
            End If
            ClientRFC = Replace(ClientRFC, "'", "''")
            Query = String.Format("Select [{0}].Id, [{0}].cu_ClienteRFC from [{0}] Where {1} ", ComprobanteTableName, String.Format(" cu_ClienteRFC='{0}'", ClientRFC))
            Dim dtCLientes As DataTable = ExecuteDatatable(Query, Nothing, Nothing)
            Dim i As Integer = 1
            Dim vals As String
            Query = String.Empty
            Dim Plantilla As String = "SELECT [" & ComprobanteTableName & "].Id, [" & ComprobanteTableName & "].cu_UUID" &
                       " FROM [" & ComprobanteTableName & "]" &
                       " WHERE [" & ComprobanteTableName & "].cu_UUID =(Select TOP 1 " & ComprobantePagosTableName & ".cu_ComprobanteUUID from " & ComprobantePagosTableName & " WHERE " & ComprobantePagosTableName & ".cu_DoctoRelacionadoUUID='{0}')"
            Dim TotalClientes As Integer = dtCLientes.Rows.Count
            For Each rw As DataRow In dtCLientes.Rows
                Dim vClienteId As Integer = rw.Item("Id")
                Dim vClienteRFC As String = rw.Item("cu_ClienteRFC").ToString.Trim
                Query = Query & String.Format(Plantilla, vClienteRFC, ClientRFC, IIf(i = 1, vbCrLf, String.Empty))
                Query = Query & IIf(TotalClientes > i, String.Format(" Union {0}", vals), String.Empty)
                i = i + 1
            Next rw

            Query += "  order by cu_PagoFechaPago desc"


            Query = Query & " " & Space(1)
            Query = Query & String.Format("Select distinct FR.* from ({0}) FR Where FR.[Emisor_Receptor]='{1}'", Query, ClientRFC)
            Query = Query & String.Format(" union Select distinct [Id]  ,[cu_DoctoRelacionadoId] AS Id,'' as cu_Serie,[cu_DoctoRelacionadoFolio] as cu_Folio,[cu_DoctoRelacionadoMonedaDR] as cu_Moneda,[cu_DoctoRelacionadoMetodoDePagoDR] as cu_MetodoPago," &
                 "[cu_PagoFechaPago] as cu_FechaTimbrado,'PAG' as cu_TipoDeComprobante,0 as cu_PagoImporte,[cu_DoctoRelacionadoUUID] as cu_UUID, '' as 'Emisor_Receptor' from {1} where [pa_ComprobanteCFDIId]='{0}' AND [pa_ComprobanteCFDIId] is null ", ClientRFC, ComprobantePagosTableName)


            Query += " Order by [pa_ComprobanteCFDIId] DESC," + ComprobantePagosTableName + "." + Cat_Campo.Id + " DESC"
            Dim Comprobantes As DataTable = SqlHelper.ExecuteDatatable(Query, sqlConnection, 900)
            Detail = SqlHelper.ExecuteDatatable(Query, sqlConnection, 900)
            Detail.TableName = "Detalle"
            Comprobantes.TableName = "Pagos"
            Dim Nada As New DataSet("Comprobantes")
            Nada.Tables.Add(Detail)
            Nada.Tables.Add(Comprobantes)
            If Comprobantes.Rows.Count > 0 Then
                Nada.Relations.Add(New DataRelation("ComprobantePagos", Detail.Columns("Id"), Comprobantes.Columns("Id"), False))
            End If
            Return Nada
        Catch ex As Exception
            Throw ex
        Finally
            sqlConnection.Close()
        End Try
    End Function

    Public Function GetComprobantesDocumentRelation(ByVal ClientRFC As String, ByVal UUID As String, ByVal FolioNumber As Integer, ByVal Serie As String) As DataSet
        Dim Query As String = String.Empty
        Dim Dto As DataTable
        Dim Header As DataTable
        Dim sqlConnection As New SqlClient.SqlConnection(CONN_STRING_BOOK)
        sqlConnection.Open()
        Try
            Dim ComprobanteTableName As String = New CLS_MAESTRA().GetHeaderTableName(Book_Comprobante)
            Dim CFDIRemitenteDestinatarioTableName As String = New CLS_MAESTRA().GetHeaderTableName(Book_CFDIRemitenteDestinatario)
            Dim CamposClientes As String = ""
            If gGeneralConfig.IdSINFProject Then
                CamposClientes = "cu_ClienteRFC"
            Else
                If SystemDbType = DbSystemType.SQLServer Then
                    CamposClientes = "ISNULL(ISNULL(cu_RazonSocial,cu_Nombre),'') +ISNULL(cu_ApellidoPaterno,'')+ ' ' + ISNULL(cu_ApellidoMaterno,'')"
                Else
                    CamposClientes = "NVL(NVL(NVL(NVL(TO_CHAR(cu_RazonSocial),TO_CHAR(cu_Nombre)),' '),' ')+NVL(cu_ApellidoPaterno,' ')+ ' ' + NVL(cu_ApellidoMaterno,' '),' ')"
                End If
            End If
            ClientRFC = Replace(ClientRFC, "'", "''")
            UUID = Replace(UUID, "'", "''")
            Query = String.Format("Select [{0}].Id, [{0}].cu_ClienteRFC from [{0}] Where {1} ", ComprobanteTableName, String.Format(" cu_ClienteRFC='{0}'", ClientRFC))

            Dim dtClientes As DataTable = ExecuteDatatable(Query, Nothing, Nothing)
            Dim vals As String
            Dim i As Integer = 1
            Query = String.Empty
            Dim Plantilla As String = "SELECT [" & ComprobanteTableName & "].Id, [" & ComprobanteTableName & "].cu_UUID" &
                       " FROM [" & ComprobanteTableName & "]" &
                       " WHERE [" & ComprobanteTableName & "].cu_UUID ='{0}'"
            Dim TotalClientes As Integer = dtClientes.Rows.Count

            For Each rw As DataRow In dtClientes.Rows
                Dim vClienteRFC As String = rw.Item("cu_ClienteRFC").ToString.Trim
                Query = Query & String.Format(Plantilla, UUID, vClienteRFC, IIf(i = 1, vbCrLf, String.Empty))
                Query = Query & IIf(TotalClientes > i, String.Format(" Union {0}", vals), String.Empty)
                i = i + 1
            Next rw

            Query = Query & " " & Space(1)
            Query &= String.Format(" Select distinct cu_Serie as 'cf_Serie',cu_Folio as 'cf_Folio',cu_DoctoRelacionadoId,'ORIGEN' as Tipo from {0} Inner Join [{1}] ON [{0}].[cu_ComprobanteDRId]=[{1}].Id WHERE [{1}].cu_UUID='{2}'" & vbCrLf,
             ComprobanteTableName,
             Book_ComprobanteDRFacturaOrigen,
             UUID)
            Query &= String.Format(" union  SELECT DISTINCT cu_Serie as 'cf_Serie',cu_Folio as 'cf_Folio',[{1}].[cu_ComprobanteDRId] AS cu_DoctoRelacionadoId,'RELACION' AS Tipo FROM [{0}] Inner Join [{1}] ON [{0}].Id=[{1}].cu_ComprobanteDRId INNER JOIN [{2}] ON [{2}].Id=[{1}].cu_ComprobanteRId WHERE [{2}].cu_UUID='{3}'",
             ComprobanteTableName,
             Book_ComprobanteDocumentosRelacionados,
             Book_ComprobanteDRFacturaRelacionada,
             UUID)


            Query &= " " & Space(1)
            Query = Query & String.Format("Select distinct FR.* from ({0}) FR Where FR.[Emisor_Receptor]='{1}'", Query, ClientRFC)
            Query = Query & String.Format(" union Select distinct [Id]  ,[cu_DoctoRelacionadoId] AS Id,'' as cu_Serie,[cu_DoctoRelacionadoFolio] as cu_Folio,[cu_DoctoRelacionadoMonedaDR] as cu_Moneda,[cu_DoctoRelacionadoMetodoDePagoDR] as cu_MetodoPago," &
               "[cu_PagoFechaPago] as cu_FechaTimbrado,'PAG' as cu_TipoDeComprobante,0 as cu_PagoImporte,[cu_DoctoRelacionadoUUID] as cu_UUID, '' as 'Emisor_Receptor' from {1} where [pa_ComprobanteCFDIId]='{0}' AND [pa_ComprobanteCFDIId] is null ", ClientRFC, Book_ComprobantePagos)
            Query = Query & " " & Space(1)

            Query = Query & " Order by [cf_FechaTimbrado] DESC ,cf_Folio DESC"
            Dto = SqlHelper.ExecuteDatatable(Query, sqlConnection, 900)
            Query = String.Empty
            Query = Query & String.Format("Select [Id],[cu_DoctoRelacionadoFolio] as'cf_Folio' ,[cu_DoctoRelacionadoMonedaDR] as 'cf_Moneda',[cu_DoctoRelacionadoId] as 'cu_DoctoRelacionadoId','PAG' as 'cf_TipoDeComprobante',[cu_PagoImporte] as'cf_Total' ,[cu_DoctoRelacionadoUUID] as 'cf_UUID', [cu_PagoFechaPago] as 'cu_FechaTimbrado'  FROM [{0}]", Book_ComprobantePagos)

            Dto.TableName = "Comprobantes"
            Header = SqlHelper.ExecuteDatatable(Query, sqlConnection, 900)
            Header.TableName = "DetallePagos"

            Dim ComprobantesDataSet As DataSet = New DataSet("Comprobantes")
            ComprobantesDataSet.Tables.Add(Dto)
            ComprobantesDataSet.Tables.Add(Header)
            ComprobantesDataSet.Relations.Add(New DataRelation("DetallePagos", Dto.Columns("cu_DoctoRelacionadoId"), Header.Columns("cu_DoctoRelacionadoId"), False))

            Return ComprobantesDataSet
        Catch ex As Exception
            Throw ex
        Finally
            sqlConnection.Close()
        End Try
    End Function

    Public Function UpdateStatusPagado2(ByVal ComprobanteInfo As CLS_ComprobanteInfo) As Integer
        Try
            Dim Fields As New List(Of CLS_FieldValues)
            With ComprobanteInfo
                Fields.Add(New CLS_FieldValues("c_EstadoPagado", .EstadoPagado, ModEnums.FieldType.Str))
            End With
            Return Functions.UpdateinBook(ComprobanteInfo.ComprobanteBookId, Fields, Nothing, ComprobanteInfo.Id, ConnectionString)
        Catch ex As Exception
            Throw ex
        End Try
    End Function
    Public Function ValidarOC(ByVal OrdenCompra As Integer) As Integer
        Try
            Dim Query As New StringBuilder
            Dim _ComprobanteBookName = New CLS_MAESTRA With {.ConnectionString = Me.ConnectionString}.GetHeaderTableName(Book_Comprobante)
            Query.AppendFormat("select Id from {0} where [{0}].[cfr_Reference]={1}", _ComprobanteBookName, OrdenCompra)

            Dim dt As DataTable = SqlHelper.ExecuteDatatable(Query.ToString, Me.ConnectionString)
            If dt.Rows.Count > 0 Then
                Return 1
            End If
        Catch ex As Exception
            Throw ex
        End Try
    End Function
    Public Function GetComprobantesTableEx1(ByVal Book_Name As String, ByVal Anio As Integer, ByVal Mes As Integer) As DataTable
        Dim _MaestraDao As New CLS_MAESTRA With {.ConnectionString = Me.ConnectionString}
        Dim Query As String
        Try
            Dim _ComprobanteBookName = _MaestraDao.GetHeaderTableName(Book_Name)
            Dim _CadenaMD5BookName = _MaestraDao.GetHeaderTableName(Book_CadenaCFDIMD5)
            Dim _RemitenteDestinatarioBookName = _MaestraDao.GetHeaderTableName(Book_CFDIRemitenteDestinatario)
            Dim whrTipoCMP_I As String = String.Empty
            Dim TipoComprobanteIngreso = New CLS_TipoComprobanteBAL().GetTipoComprobanteByDescription(TipoComprobante_Ingreso)
            If TipoComprobanteIngreso IsNot Nothing Then
                whrTipoCMP_I = String.Format("[cu_TipoDeComprobante]='{0}'", TipoComprobanteIngreso.Id)
            End If
            If _CadenaMD5BookName = String.Empty Then
                Query = String.Format(QueryComprobanteCadenaModeloBook2, _ComprobanteBookName, _RemitenteDestinatarioBookName, Anio.ToString, Mes.ToString, whrTipoCMP_I)
            Else
                Dim Filtros = New String() {_ComprobanteBookName, _CadenaMD5BookName, Anio.ToString, Mes.ToString, _RemitenteDestinatarioBookName, whrTipoCMP_I}
                Query = QueryComprobanteCadenaModeloBook(Filtros)
            End If

            Return SqlHelper.ExecuteDatatable(Query, ConnectionString)

        Catch ex As Exception
            Throw ex
        End Try
    End Function

    Private Function QueryComprobanteCadenaModeloBook(ByVal Filtros() As String) As String
        Dim Query As String
        Dim sb As New StringBuilder
        Try

            Query = String.Format(sb.ToString, Filtros)

            Return Query
        Catch ex As Exception
            Throw ex
        End Try
    End Function

End Class
