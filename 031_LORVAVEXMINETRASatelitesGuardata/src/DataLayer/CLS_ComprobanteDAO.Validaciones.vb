Imports System.Text
Imports LORVAVEX.MINETRA.Satelites.Guardata.Core.EntityObjects
Imports LORVAVEX.EVRERA.DataAccess
Imports LORVAVEX.EVRERA.LogicBusiness

Namespace DataLayer
    Partial Public Class CLS_ComprobanteDAO
        Inherits CLS_BaseDataObject

#Region "CLS_ComprobanteDAO - Propiedades Adicionales"
#End Region

#Region "CLS_ComprobanteDAO - Métodos Adicionales"
        Public Function RemoverSeriePago(ByVal dt As DataTable, ByVal dtPagos As DataTable) As DataTable
            Dim Eliminado As Integer
            Try
                For i As Integer = 0 To dt.Rows.Count - 1
                    Dim DrFacturas As DataRow = dt.Rows(i)
                    For Each DrPagos As DataRow In dtPagos.Rows
                        If DrFacturas("UUID").ToString = DrPagos("PUUID").ToString Then
                            DrFacturas.Delete()
                            Exit For
                        End If
                    Next
                    Eliminado = Eliminado + 1
                    If Eliminado >= dt.Rows.Count Then Exit For
                Next

                For Each DrPagos As DataRow In dtPagos.Rows
                    Dim DrFac() As DataRow = dt.Select(String.Format("UUID='{0}'", DrPagos("UUID")))
                    If DrFac.Length > 0 Then
                        For Each rFac As DataRow In DrFac
                            rFac("Complementos") = True
                        Next
                    End If
                Next

                Return dt

            Catch ex As Exception
                Throw ex
            End Try
        End Function
        Public Function GetComprobante2(ByVal UUID As String, BooId As Integer) As CLS_ComprobanteInfo
            Dim ObjReturn As CLS_ComprobanteInfo = Nothing

            Try

                If String.IsNullOrEmpty(UUID) = False AndAlso BooId > 0 Then
                    Dim Maestra = New CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA() With {.ConnectionString = Me.ConnectionString}
                    Dim TableName As String = Maestra.GetHeaderTableName(BooId)
                    If String.IsNullOrEmpty(TableName) = False Then
                        Dim SQL As New StringBuilder
                        SQL.AppendLine(String.Format("select {0} from {1} where {2} = '{3}' and num_doc > 0", GetComprobanteFieldList(False), TableName, "UUID", Replace(UUID, "'", "''")))
                        Dim dt As DataTable = SqlHelper.ExecuteDatatable(SQL.ToString, ConnectionString)
                        If dt IsNot Nothing AndAlso dt.Rows.Count > 0 Then
                            ObjReturn = GetComprobante(dt.Rows(0))
                        End If
                    Else
                        Throw New Exception(String.Format("No fue posible encontrar la tabla de encabezado del book {0}.", BooId))
                    End If
                Else
                    Throw New Exception("No recibí los parámetros necesarios para ejecutar esta función")
                End If


            Catch ex As Exception
                Dim strErr As String = String.Format("CLS_ComprobanteDAO.GetComprobante2: {0}", ex.Message)
                Console.WriteLine(strErr)
                Throw New Exception(strErr)
            End Try

            Return ObjReturn
        End Function

        Public Function GetComprobanteByNum_DocFecha(ByVal Num_Doc As String, ByVal FechaAlta As DateTime) As CLS_ComprobanteInfo
            Dim objComprobante As CLS_ComprobanteInfo = Nothing

            Try

                If Num_Doc > 0 Then

                    Dim AnioFA As String = Format(FechaAlta.Year, "0#")
                    Dim MesFA As String = CType(IIf(FechaAlta.Month < 10, String.Format("0{0}", FechaAlta.Month), FechaAlta.Month.ToString), String)
                    Dim ClaveB As String = String.Format("{0}{1}{2}", CLS_ComprobanteDAO.m_BookNamePrefix, AnioFA, MesFA)
                    Dim Maestra = New CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA() With {.ConnectionString = Me.ConnectionString}
                    Dim TableName As String = Maestra.GetHeaderTableName(ClaveB)

                    Dim sql As New StringBuilder
                    sql.AppendLine(String.Format("select * from {0} where num_doc = '{1}' and num_doc > 0", TableName, Replace(Num_Doc, "'", "''")))
                    If sql.ToString().Trim() <> "" Then
                        Dim dt As DataTable = LORVAVEX.EVRERA.DataAccess.SqlHelper.ExecuteDatatable(sql.ToString(), Me.ConnectionString, 90)
                        If dt IsNot Nothing AndAlso dt.Rows.Count > 0 Then
                            objComprobante = GetComprobante(dt.Rows(0))
                        End If
                    End If

                Else
                    Throw New Exception("No recibí los parámetros necesarios para ejecutar esta función")
                End If

            Catch ex As Exception
                Dim strErr As String = String.Format("CLS_ComprobanteDAO.GetComprobante: {0}", ex.Message)
                Console.WriteLine(strErr)
                Throw New Exception(strErr)
            End Try

            Return objComprobante
        End Function


        Public Function FolioRepetidoBMensual(ByVal FolioNumber As String, ByVal Fecha As Date) As Boolean
            Dim Resultado As Boolean = False

            Try

                Using cmd As CLS_SqlCommandWithTransaction = New CLS_SqlCommandWithTransaction(Me.ConnectionString)
                    Dim sql As New StringBuilder
                    sql.AppendFormat("select b.des_bloq, m.tab_enc from dbconf_bloq b left outer join dbmaestra m on (b.cve_bloq = m.cve_bloq) where b.des_bloq = '{0}{1}{2}' and b.estatus = 'A' order by b.cve_bloq desc", Me.m_BookNamePrefix, Fecha.Year, Fecha.Month.ToString.PadLeft(2, "0"))
                    Dim dt As DataTable = cmd.ExecuteDatable(sql.ToString())
                    If dt.Rows.Count > 0 Then
                        sql.Clear()
                        sql.AppendFormat("select * from {0} where num_doc > 0 and {1} = '{2}'", dt.Rows(0)("tab_enc"), "FolioNumber", Replace(FolioNumber, "'", "''"))
                        dt.Clear()
                        dt = cmd.ExecuteDatable(sql.ToString())
                        If dt.Rows.Count > 0 Then
                            Resultado = True
                        End If
                    End If

                End Using

            Catch ex As Exception
                Throw New Exception(ex.Message)
            End Try

            Return Resultado

        End Function


        Public Function UniqueUUIDBMes(ByVal UUID As String, ByVal Fecha As Date) As Boolean
            Dim Resultado As Boolean = False

            Try

                Using cmd As CLS_SqlCommandWithTransaction = New CLS_SqlCommandWithTransaction(Me.ConnectionString)
                    Dim sql As New StringBuilder
                    sql.AppendFormat("select b.des_bloq, m.tab_enc from dbconf_bloq b left outer join dbmaestra m on (b.cve_bloq = m.cve_bloq) where b.des_bloq = '{0}{1}{2}' and b.estatus = 'A' order by b.cve_bloq desc", Me.m_BookNamePrefix, Fecha.Year, Fecha.Month.ToString.PadLeft(2, "0"))
                    Dim dt As DataTable = cmd.ExecuteDatable(sql.ToString())
                    If dt.Rows.Count > 0 Then
                        sql.Clear()
                        sql.AppendFormat("select * from {0} where num_doc > 0 and {1} = '{2}'", dt.Rows(0)("tab_enc"), "UUID", Replace(UUID, "'", "''"))
                        dt.Clear()
                        dt = cmd.ExecuteDatable(sql.ToString())
                        If dt.Rows.Count = 0 Then
                            Resultado = True
                        End If
                    End If

                End Using

            Catch ex As Exception
                Throw New Exception(ex.Message)
            End Try

            Return Resultado

        End Function

        Public Function ValidFolioSerie(ByVal FolioSerie As String) As DataTable
            Dim Resultado As DataTable = Nothing

            Try

                Using cmd As CLS_SqlCommandWithTransaction = New CLS_SqlCommandWithTransaction(Me.ConnectionString)
                    Dim sql As New StringBuilder
                    sql.AppendFormat("select b.des_bloq, m.tab_enc,m.tab_det from dbconf_bloq b left outer join dbmaestra m on (b.cve_bloq = m.cve_bloq) where b.des_bloq = 'efact_S{0}09' and b.estatus = 'A' order by b.cve_bloq desc", Replace(FolioSerie, "'", "''"))
                    Dim dt As DataTable = cmd.ExecuteDatable(sql.ToString())
                    If dt.Rows.Count > 0 Then
                        Resultado = dt
                    End If

                End Using

            Catch ex As Exception
                Throw New Exception(ex.Message)
            End Try

            Return Resultado

        End Function

        Public Function UniqueUUIDSerie(ByVal UUID As String, ByVal TabEnc As String) As Object
            Dim Resultado As Object = False

            Try

                Using cmd As CLS_SqlCommandWithTransaction = New CLS_SqlCommandWithTransaction(Me.ConnectionString)
                    Dim sql As New StringBuilder
                    sql.AppendFormat("select * from {0} where num_doc > 0 and {1} = '{2}'", TabEnc, "UUID", Replace(UUID, "'", "''"))
                    Dim dt As DataTable = cmd.ExecuteDatable(sql.ToString())
                    If dt.Rows.Count = 0 Then
                        Resultado = True

                    End If

                End Using

            Catch ex As Exception
                Throw New Exception(ex.Message)
            End Try

            Return Resultado

        End Function

        Public Function ValidarOC(ByVal OrdenCompra As String, ByVal Book_Name As String) As Integer
            Try
                If Not IsNumeric(OrdenCompra) Then Return 0

                Dim dt As DataTable

                Dim sql As New StringBuilder
                Dim Maestra = New CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA() With {.ConnectionString = Me.ConnectionString}
                Dim tableName As String = Maestra.GetHeaderTableName(Book_Name)

                sql.AppendFormat("Select * from {0} where NoDeOrden={1}", tableName, OrdenCompra)
                dt = SqlHelper.ExecuteDatatable(sql.ToString, Me.ConnectionString)

                If dt.Rows.Count > 0 Then Return 1

            Catch ex As Exception

                Throw ex

            End Try

        End Function
#End Region

    End Class
End Namespace
