Imports LORVAVEX.MINETRA.Satelites.Guardata.Core.EntityObjects

Imports LORVAVEX.EVRERA.DataAccess
Imports LORVAVEX.EVRERA
Imports System.Text
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer

Namespace DataLayer
    Partial Public Class CLS_ComprobanteDAO
        Inherits CLS_BaseDataObject

        Public Function FindBy(ComprobanteInfo As CLS_ComprobanteInfo) As Generic.List(Of CLS_ComprobanteInfo)
            Dim Result As Generic.List(Of CLS_ComprobanteInfo) = Nothing
            Try
                If ComprobanteInfo IsNot Nothing Then
                    Dim note As CLS_ComprobanteInfo = New CLS_ComprobanteInfo()

                    Dim whereClause As New StringBuilder("(num_doc > 0)")

                    With ComprobanteInfo
                        If String.Compare(.Email, note.Email, True) <> 0 Then
                            whereClause.Append(String.Format(" and {0} = '{1}'", "Email", Funciones.sqlEscape(.Email)))
                        End If
                        If .FolioNumber <> note.FolioNumber Then
                            whereClause.Append(String.Format(" and {0} = '{1}'", "FolioNumber", Funciones.sqlEscape(.FolioNumber)))
                        End If
                        If String.Compare(.FolioSeries, note.FolioSeries, True) <> 0 Then
                            whereClause.Append(String.Format(" and {0} = '{1}'", "FolioSeries", Funciones.sqlEscape(.FolioSeries)))
                        End If
                        If .OperationBookId <> note.OperationBookId Then
                            whereClause.Append(String.Format(" and {0} = {1}", "OperationBookId", .OperationBookId))
                        End If
                        If .OperationId <> note.OperationId Then
                            whereClause.Append(String.Format(" and {0} = {1}", "OperationId", .OperationId))
                        End If
                        If .OperationType <> note.OperationType Then
                            whereClause.Append(String.Format(" and {0} = {1}", "OperationType", .OperationType))
                        End If
                        If String.Compare(.ReceptorName, note.ReceptorName, True) <> 0 Then
                            whereClause.Append(String.Format(" and {0} = '{1}'", "ReceptorName", Funciones.sqlEscape(.ReceptorName)))
                        End If
                        If String.Compare(.ReceptorRfc, note.ReceptorRfc, True) <> 0 Then
                            whereClause.Append(String.Format(" and {0} = '{1}'", "ReceptorRFC", Funciones.sqlEscape(.ReceptorRfc)))
                        End If
                        If .SerieId <> note.SerieId Then
                            whereClause.Append(String.Format(" and {0} = {1}", "SerieId", .SerieId))
                        End If
                        If String.Compare(.UUID, note.UUID, True) <> 0 Then
                            whereClause.Append(String.Format(" and {0} = '{1}'", "UUID", Funciones.sqlEscape(.UUID)))
                        End If
                        If String.Compare(.EmisorClave, note.EmisorClave, True) <> 0 Then
                            whereClause.Append(String.Format(" and {0} = '{1}'", "EmisorClave", Funciones.sqlEscape(.EmisorClave)))
                        End If
                        If String.Compare(CStr(.EmisorRFC), CStr(note.EmisorRFC), True) <> 0 Then
                            whereClause.Append(String.Format(" and {0} = '{1}'", "EmisorRFC", Funciones.sqlEscape(CStr(.EmisorRFC))))
                        End If
                        If String.Compare(CStr(.EmisorName), CStr(note.EmisorName), True) <> 0 Then
                            whereClause.Append(String.Format(" and {0} = '{1}'", "EmisorName", Funciones.sqlEscape(CStr(.EmisorName))))
                        End If
                        If String.Compare(.Moneda, note.Moneda, True) <> 0 Then
                            whereClause.Append(String.Format(" and {0} = '{1}'", "Moneda", Funciones.sqlEscape(.Moneda)))
                        End If
                        If String.Compare(.Departamento, note.Departamento, True) <> 0 Then
                            whereClause.Append(String.Format(" and {0} = '{1}'", "Departamento", Funciones.sqlEscape(.Departamento)))
                        End If

                    End With

                    Dim RenderizadoYear As String = Format(ComprobanteInfo.InvoiceDate.Year, "0#")
                    Dim RenderizadoMonth As String = IIf(ComprobanteInfo.InvoiceDate.Month < 10, String.Format("0{0}", ComprobanteInfo.InvoiceDate.Month), ComprobanteInfo.InvoiceDate.Month.ToString())
                    Dim BookName_Main As String = String.Format("{0}{1}{2}", m_BookNamePrefix, RenderizadoYear, RenderizadoMonth)
                    Dim m_Mastertable As New CLS_MAESTRA()
                    m_Mastertable.ConnectionString = Me.ConnectionString

                    Dim HeaderTableName As String = m_Mastertable.GetHeaderTableName(BookName_Main)

                    If Not String.IsNullOrEmpty(HeaderTableName) Then
                        Dim query As String = String.Format("select * from {0} where {1}", HeaderTableName, whereClause.ToString())

                        'Ejecutando consulta
                        Dim resultData As DataTable = ExecuteDatatable(query, Nothing, Nothing)

                        'Procesando Datos
                        Dim list As New Generic.List(Of CLS_ComprobanteInfo)
                        If resultData IsNot Nothing Then
                            If resultData.Rows.Count > 0 Then
                                For Each row As DataRow In resultData.Rows
                                    list.Add(GetComprobante(row))
                                Next
                            End If

                        End If

                        Return list
                    Else
                        Throw New Exception(String.Format("No pude encontrar la tabla de encabezado del book {0}", BookName_Main))
                    End If
                Else
                    Throw New Exception("No recibí los parámetros necesarios para ejecutar esta función")
                End If
            Catch ex As Exception
                Dim ErrorMessage As String = String.Format("CLS_ComprobanteDAO.FindBy: {0}", ex.Message)
                Console.WriteLine(ErrorMessage)
                Throw New Exception(ErrorMessage)
            End Try
            Return Result
        End Function

        Public Function GetComprobanteAsTable(ComprobanteInfo As CLS_ComprobanteInfo) As DataTable
            Try
                Dim query As String
                Dim m_Mastertable As New CLS_MAESTRA()
                m_Mastertable.ConnectionString = Me.ConnectionString
                Dim HeaderTableName As String = m_Mastertable.GetHeaderTableName(ComprobanteInfo.ComprobanteBookId)

                If ComprobanteInfo.UUID <> "" Then
                    query = String.Format("select * from {0} where (num_doc>0)and(uuid='{1}') and isnull(SerieID,0)<>0;", HeaderTableName, Funciones.sqlEscape(ComprobanteInfo.UUID))
                Else
                    query = String.Format("select * from {0} where (num_doc>0)and(num_doc={1}) and isnull(SerieID,0)<>0;", HeaderTableName, ComprobanteInfo.Id)
                End If
                Return ExecuteDatatable(query, Nothing, Nothing)
            Catch ex As Exception
                Throw ex
            End Try
        End Function

        Public Function GetComprobanteRecibido(FolioNumber As String) As CLS_ComprobanteInfo
            Dim result As CLS_ComprobanteInfo = Nothing
            Try
                If FolioNumber IsNot Nothing Then
                    Dim QueryBooks As String = "select b.des_bloq, m.tab_enc from dbconf_bloq b left outer join dbmaestra m on (b.cve_bloq = m.cve_bloq) where b.des_bloq like 'eFact_Received%' and b.estatus = 'A' order by b.cve_bloq desc"

                    Dim Books As DataTable = SqlHelper.ExecuteDatatable(QueryBooks, Me.ConnectionString)

                    Dim FinalQuery As New StringBuilder()

                    If Books IsNot Nothing Then
                        If Books.Rows.Count > 0 Then
                            For Each row As DataRow In Books.Rows
                                Dim header_table As String = row.Item("tab_enc").ToString()

                                If Not String.IsNullOrEmpty(header_table) Then
                                    If Not String.IsNullOrEmpty(FinalQuery.ToString().Trim()) Then
                                        FinalQuery.AppendLine("union all ")
                                    End If
                                    FinalQuery.AppendLine(String.Format("select {0} from {1} where convert(nvarchar(50),isnull({2},0)) = '{3}' and num_doc > 0", GetComprobanteFieldList(False), header_table.Trim(), "FolioNumber", Funciones.sqlEscape(FolioNumber)))
                                End If
                            Next
                        End If
                    End If

                    If Not String.IsNullOrEmpty(FinalQuery.ToString().Trim()) Then
                        Dim Results As DataTable = SqlHelper.ExecuteDatatable(FinalQuery.ToString(), Me.ConnectionString, 600)

                        If Results IsNot Nothing Then
                            If Results.Rows.Count > 0 Then
                                Return GetComprobante(Results.Rows(0))
                            End If
                        End If
                    End If
                Else
                    Throw New Exception("No recibí los parámetros necesarios para ejecutar esta función")
                End If

            Catch ex As Exception
                Dim ErrorMessage As String = String.Format("CLS_ComprobanteDAO.GetComprobante: {0}", ex.Message)
                Console.WriteLine(ErrorMessage)
                Throw New Exception(ErrorMessage)
            End Try
            Return result
        End Function
        Public Function GetComprobanteRecibido(ComprobanteId As Integer) As CLS_ComprobanteInfo
            Dim result As CLS_ComprobanteInfo = Nothing
            Try
                If ComprobanteId > 0 Then
                    Dim QueryBooks As String = "select b.des_bloq, m.tab_enc from dbconf_bloq b left outer join dbmaestra m on (b.cve_bloq = m.cve_bloq) where b.des_bloq like 'eFact_Received%' and b.estatus = 'A' order by b.cve_bloq desc"

                    Dim Books As DataTable = SqlHelper.ExecuteDatatable(QueryBooks, Me.ConnectionString)

                    Dim FinalQuery As New StringBuilder()

                    If Books IsNot Nothing Then
                        If Books.Rows.Count > 0 Then
                            For Each row As DataRow In Books.Rows
                                Dim header_table As String = row.Item("tab_enc").ToString()

                                If Not String.IsNullOrEmpty(header_table) Then
                                    If Not String.IsNullOrEmpty(FinalQuery.ToString().Trim()) Then
                                        FinalQuery.AppendLine("union all ")
                                    End If
                                    FinalQuery.AppendLine(String.Format("select {0} from {1} where convert(nvarchar(50),isnull({2},0)) = '{3}' and num_doc > 0", GetComprobanteFieldList(True), header_table.Trim(), "num_doc", ComprobanteId))
                                End If
                            Next
                        End If
                    End If

                    If Not String.IsNullOrEmpty(FinalQuery.ToString().Trim()) Then
                        Dim Results As DataTable = SqlHelper.ExecuteDatatable(FinalQuery.ToString(), Me.ConnectionString, 600)

                        If Results IsNot Nothing Then
                            If Results.Rows.Count > 0 Then
                                Return GetComprobante(Results.Rows(0))
                            End If
                        End If
                    End If
                Else
                    Throw New Exception("No recibí los parámetros necesarios para ejecutar esta función")
                End If

            Catch ex As Exception
                Dim ErrorMessage As String = String.Format("CLS_ComprobanteDAO.GetComprobante: {0}", ex.Message)
                Console.WriteLine(ErrorMessage)
                Throw New Exception(ErrorMessage)
            End Try
            Return result
        End Function

        Public Function GetComprobantesEmitidosTable(ClientRFC As String) As DataTable
            Try
                Dim sql As String = String.Format("select b.cve_bloq, b.des_bloq, m.tab_enc from dbCONF_BLOQ b left outer join dbMaestra m on (b.cve_bloq = m.cve_bloq) where (b.des_bloq like '{0}%') and b.estatus = 'A'", m_BookNamePrefix)

                'Obteniendo renglones de comprobantes de los libros de comprobantes emitidos
                Dim table As DataTable = ExecuteDatatable(sql, Nothing, Nothing)
                Dim selectCmd As String = ""
                Dim Union As String = "UNION"

                For Each row As DataRow In table.Rows
                    Dim BookId As Integer = row("cve_bloq")
                    Dim TableName As String = row("tab_enc").ToString().Trim()

                    If Not String.IsNullOrEmpty(TableName) Then
                        selectCmd &= IIf(selectCmd <> "", String.Format("{0} {1} {0}", vbCrLf, Union), "")
                        selectCmd += String.Format("select CVE_BLOQ,NUM_DOC,USUARIO,ULTIMOUSR,Email,FolioSeries,FolioNumber, UUID,InvoiceDate, FechaTimbrado,ReceptorRFC,ReceptorName,SubTotal,Descuento,IVA,Total,isSent, NoControl, NoDeOrden, NoRemision, isCancelled,IsProgramado,isPaid,PaidOn, CVE_BLOQ as BookId, OperationBookId, OperationId, Moneda, Paridad, Departamento, OperationType from {0} where (num_doc>0)and(ReceptorRFC='{1}')", TableName, Funciones.sqlEscape(ClientRFC))
                    End If
                Next
                If String.IsNullOrEmpty(selectCmd) Then
                    Return New DataTable()
                End If
                selectCmd += String.Format("{0}{1}ORDER BY InvoiceDate DESC", vbCrLf, Space(1))

                'Regresando resultados
                Return ExecuteDatatable(selectCmd, Nothing, Nothing)
            Catch ex As Exception
                Throw ex
            End Try
        End Function


        Public Function GetComprobantesEmitidosByFecha(Fecha As DateTime) As DataTable
            Try
                Dim sql As String = String.Format("select b.cve_bloq, b.des_bloq, m.tab_enc from dbCONF_BLOQ b left outer join dbMaestra m on (b.cve_bloq = m.cve_bloq) where (b.des_bloq like '{0}%') and b.estatus = 'A'", m_BookNamePrefix)

                'Obteniendo renglones de comprobantes de los libros de comprobantes emitidos
                Dim table As DataTable = ExecuteDatatable(sql, Nothing, Nothing)
                Dim selectCmd As String = ""
                Dim Union As String = "UNION"

                Dim FechaInicial As DateTime = Fecha.AddHours(-1 * Fecha.Hour)
                FechaInicial = FechaInicial.AddMinutes(-1 * FechaInicial.Minute)
                FechaInicial = FechaInicial.AddSeconds(-1 * FechaInicial.Second)
                FechaInicial = FechaInicial.AddMilliseconds(-1 * FechaInicial.Millisecond)

                Dim FechaFinal As DateTime = FechaInicial.AddHours(23)
                FechaFinal = FechaFinal.AddMinutes(59)
                FechaFinal = FechaFinal.AddSeconds(59)
                FechaFinal = FechaFinal.AddMilliseconds(999)

                Dim FechaInicio_str As String = String.Concat(FechaInicial.Year.ToString(), "-", FechaInicial.Month.ToString(), "-", FechaInicial.Day.ToString(), " ", FechaInicial.Hour.ToString(), ":", FechaInicial.Minute.ToString(), ":", FechaInicial.Second.ToString(), ".", FechaInicial.Millisecond.ToString())
                Dim FechaFinal_str As String = String.Concat(FechaFinal.Year.ToString(), "-", FechaFinal.Month.ToString(), "-", FechaFinal.Day.ToString(), " ", FechaFinal.Hour.ToString(), ":", FechaFinal.Minute.ToString(), ":", FechaFinal.Second.ToString(), ".", FechaFinal.Millisecond.ToString())

                For Each row As DataRow In table.Rows
                    Dim BookId As Integer = row("cve_bloq")
                    Dim TableName As String = row("tab_enc").ToString().Trim()

                    If Not String.IsNullOrEmpty(TableName) Then
                        selectCmd &= IIf(selectCmd <> "", String.Format("{0} {1} {0}", vbCrLf, Union), "")
                        selectCmd += String.Format("select NUM_DOC,USUARIO,ULTIMOUSR,Email,FolioSeries,FolioNumber, UUID,InvoiceDate, FechaTimbrado,ReceptorRFC,ReceptorName,SubTotal,Descuento,IVA,Total,isSent, NoControl, NoDeOrden, NoRemision, isCancelled,isPaid, CVE_BLOQ as BookId, OperationBookId, OperationId, Moneda, Paridad, Departamento from {0} where (num_doc>0) and (InvoiceDate between '{1}' and '{2}')", TableName, FechaInicio_str, FechaFinal_str)
                    End If
                Next
                If String.IsNullOrEmpty(selectCmd) Then
                    Return New DataTable()
                End If
                selectCmd += String.Format("{0}{1}ORDER BY InvoiceDate DESC", vbCrLf, Space(1))

                'Regresando resultados
                Return ExecuteDatatable(selectCmd, Nothing, Nothing)
            Catch ex As Exception
                Throw ex
            End Try
        End Function

        ''' <summary>
        ''' Retorna los comprobantes de venta de un cliente en particular
        ''' </summary>
        ''' <param name="ClaveCliente">Clave del Cliente</param>
        ''' <returns>DataTable</returns>
        ''' <remarks></remarks>
        Public Function GetComprobantesEmitidosTable_ByClaveCliente(ClaveCliente As String) As DataTable
            Try
                Dim sql As String = String.Format("select b.cve_bloq, b.des_bloq, m.tab_enc from dbCONF_BLOQ b left outer join dbMaestra m on (b.cve_bloq = m.cve_bloq) where (b.des_bloq like '{0}%') and b.estatus = 'A'", m_BookNamePrefix)
                'Obteniendo renglones de comprobantes de los libros de comprobantes emitidos
                Dim table As DataTable = ExecuteDatatable(sql, Nothing, Nothing)
                Dim selectCmd As String = ""
                Dim Union As String = "UNION"

                For Each row As DataRow In table.Rows
                    Dim BookId As Integer = row("cve_bloq")
                    Dim TableName As String = row("tab_enc").ToString().Trim()
                    If Not String.IsNullOrEmpty(TableName) Then
                        selectCmd &= IIf(selectCmd <> "", String.Format("{0} {1} {0}", vbCrLf, Union), "")
                        selectCmd += String.Format("select CVE_BLOQ,NUM_DOC,USUARIO,ULTIMOUSR,Email,FolioSeries,FolioNumber, UUID,InvoiceDate, FechaTimbrado,ReceptorRFC,ReceptorName,SubTotal,Descuento,IVA,Total,isSent, NoControl, NoDeOrden, NoRemision, isCancelled,IsProgramado,isPaid,PaidOn, CVE_BLOQ as BookId, OperationBookId, OperationId, Moneda, Paridad, ClaveCliente, Departamento FROM {0} WHERE (num_doc>0) AND (ClaveCliente='{1}')", TableName, Funciones.sqlEscape(ClaveCliente))
                    End If
                Next
                If String.IsNullOrEmpty(selectCmd) Then
                    Return New DataTable()
                End If

                selectCmd += String.Format("{0}{1}ORDER BY InvoiceDate DESC", vbCrLf, Space(1))

                'Regresando resultados
                Return ExecuteDatatable(selectCmd, Nothing, Nothing)
            Catch ex As Exception
                Throw ex
            End Try
        End Function

        ''' <summary>
        ''' Obtiene los comprobantes para un cliente dado, un año y un mes dados
        ''' </summary>
        ''' <param name="ClaveCliente">Clave del cliente</param>
        ''' <param name="Anio">Año para el cual se desea extraer los comprobantes</param>
        ''' <param name="Mes">Mes para el cual se desea extraer los comprobantes</param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Function GetComprobantesEmitidosTable_ByClaveCliente(ClaveCliente As String, Anio As Integer, Mes As Integer) As DataTable
            Try
                Dim BookName_Main As String = m_BookNamePrefix + Anio.ToString() + Mes.ToString().PadLeft(2, "0"c)
                Dim m_Mastertable As New CLS_MAESTRA()
                m_Mastertable.ConnectionString = Me.ConnectionString
                Dim HeaderTableName As String = m_Mastertable.GetHeaderTableName(BookName_Main)
                Dim parametros As String() = {HeaderTableName, Funciones.sqlEscape(ClaveCliente), Anio.ToString(), Mes.ToString()}
                Dim sql As String = String.Format("select CVE_BLOQ,NUM_DOC,USUARIO,ULTIMOUSR,Email,FolioSeries,FolioNumber, UUID,InvoiceDate, FechaTimbrado,ReceptorRFC,ReceptorName,SubTotal,Descuento,IVA,Total,isSent, NoControl, NoDeOrden, NoRemision, isCancelled,IsProgramado,isPaid,PaidOn, CVE_BLOQ as BookId, OperationBookId, OperationId, Moneda, Paridad, ClaveCliente, Departamento FROM {0} WHERE (NUM_DOC>0) AND (ClaveCliente='{1}') and (YEAR(InvoiceDate)={2} and MONTH(InvoiceDate)={3})", parametros)

                'Obteniendo renglones de comprobantes de los libros de comprobantes emitidos
                Return ExecuteDatatable(sql, Nothing, Nothing)
            Catch ex As Exception
                Throw ex
            End Try
        End Function

        ''' <summary>
        ''' Retorna los comprobantes de venta de un cliente en particular
        ''' </summary>
        ''' <param name="RFCCliente">RFC del Cliente</param>
        ''' <returns>DataTable</returns>
        ''' <remarks></remarks>
        Public Function GetComprobantesEmitidosTable_ByRFCCliente(RFCCliente As String) As DataTable
            Try
                Dim sql As String = String.Format("select b.cve_bloq, b.des_bloq, m.tab_enc from dbCONF_BLOQ b left outer join dbMaestra m on (b.cve_bloq = m.cve_bloq) where (b.des_bloq like '{0}%') and b.estatus = 'A'", m_BookNamePrefix)
                'Obteniendo renglones de comprobantes de los libros de comprobantes emitidos
                Dim table As DataTable = ExecuteDatatable(sql, Nothing, Nothing)
                Dim selectCmd As String = ""
                Dim Union As String = "UNION"

                For Each row As DataRow In table.Rows
                    Dim BookId As Integer = row("cve_bloq")
                    Dim TableName As String = row("tab_enc").ToString().Trim()
                    If Not String.IsNullOrEmpty(TableName) Then
                        selectCmd &= IIf(selectCmd <> "", String.Format("{0} {1} {0}", vbCrLf, Union), "")
                        selectCmd += String.Format("select CVE_BLOQ,NUM_DOC,USUARIO,ULTIMOUSR,Email,FolioSeries,FolioNumber, UUID,InvoiceDate, FechaTimbrado,ReceptorRFC,ReceptorName,SubTotal,Descuento,IVA,Total,isSent, NoControl, NoDeOrden, NoRemision, isCancelled,IsProgramado,isPaid,PaidOn, CVE_BLOQ as BookId, OperationBookId, OperationId, Moneda, Paridad, ClaveCliente, Departamento FROM {0} WHERE (num_doc>0) AND (RECEPTORRFC='{1}')", TableName, Funciones.sqlEscape(RFCCliente))
                    End If
                Next
                If String.IsNullOrEmpty(selectCmd) Then
                    Return New DataTable()
                End If

                selectCmd += String.Format("{0}{1}ORDER BY InvoiceDate DESC", vbCrLf, Space(1))

                'Regresando resultados
                Return ExecuteDatatable(selectCmd, Nothing, Nothing)
            Catch ex As Exception
                Throw ex
            End Try
        End Function

        Public Function GetComprobantesEmitidosTable_ByFolioNumber(FolioNumber As Integer) As DataTable
            Try
                Dim sql As String = String.Format("select b.cve_bloq, b.des_bloq, m.tab_enc from dbCONF_BLOQ b left outer join dbMaestra m on (b.cve_bloq = m.cve_bloq) where (b.des_bloq like '{0}%') and b.estatus = 'A'", m_BookNamePrefix)

                'Obteniendo renglones de comprobantes de los libros de comprobantes emitidos
                Dim table As DataTable = ExecuteDatatable(sql, Nothing, Nothing)
                Dim selectCmd As String = ""
                Dim Union As String = "UNION"

                For Each row As DataRow In table.Rows
                    Dim BookId As Integer = row("cve_bloq")
                    Dim TableName As String = row("tab_enc").ToString().Trim()

                    If Not String.IsNullOrEmpty(TableName) Then
                        selectCmd &= IIf(selectCmd <> "", String.Format("{0} {1} {0}", vbCrLf, Union), "")
                        selectCmd += String.Format("select CVE_BLOQ,NUM_DOC,USUARIO,ULTIMOUSR,Email,FolioSeries,FolioNumber, UUID,InvoiceDate, FechaTimbrado,ReceptorRFC,ReceptorName,SubTotal,Descuento,IVA,Total,isSent, NoControl,isCancelled,IsProgramado,isPaid,PaidOn, CVE_BLOQ as BookId, OperationBookId, OperationId, Moneda, Paridad, Departamento from {0} where (num_doc>0)and(FolioNumber='{1}')", TableName, FolioNumber)
                    End If
                Next
                If String.IsNullOrEmpty(selectCmd) Then
                    Return New DataTable()
                End If

                'Regresando resultados
                Return ExecuteDatatable(selectCmd, Nothing, Nothing)
            Catch ex As Exception
                Throw ex
            End Try
        End Function

    End Class
End Namespace
