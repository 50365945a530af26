Imports System.Data.SqlClient
Imports System.Text
Imports CFDLib
Imports LORVAVEX.MINETRA.Satelites
Imports LORVAVEX.EVRERA
Imports LORVAVEX.EVRERA.DataAccess


Partial Public Class CLS_ComprobanteDAO
    Inherits CLS_BaseDataObject

    Public Function GetComprobante(ByVal Row As DataRow) As CLS_ComprobanteInfo

        Try
            Dim ComprobanteInfo As New CLS_ComprobanteInfo
            With ComprobanteInfo
                .Id = CInt(Row(_CLS_ComprobanteInfo.k_Id))
                If Not IsDBNull(Row(_CLS_ComprobanteInfo.k_ComprobanteBookId)) Then
                    .ComprobanteBookId = CInt(Row(_CLS_ComprobanteInfo.k_ComprobanteBookId))
                End If
                .Version = Row(_CLS_ComprobanteInfo.k_Version).ToString
                .FolioApprovalNumber = CInt(Row(_CLS_ComprobanteInfo.k_FolioApprovalNumber))
                .FolioApprovalYear = CInt(Row(_CLS_ComprobanteInfo.k_FolioApprovalYear))
                .FolioSeries = Row(_CLS_ComprobanteInfo.k_FolioSeries).ToString
                If Not IsDBNull(Row(_CLS_ComprobanteInfo.k_FolioNumber)) Then
                    .FolioNumber = CStr(Row(_CLS_ComprobanteInfo.k_FolioNumber))
                End If
                .CertificateSerialNumber = Row(_CLS_ComprobanteInfo.k_CertificateSerialNumber).ToString
                .OriginalString = Row(_CLS_ComprobanteInfo.k_OriginalString).ToString
                .DigitalSeal = Row(_CLS_ComprobanteInfo.k_DigitalSeal).ToString
                .CFDXML = Row(_CLS_ComprobanteInfo.k_CFDXML).ToString.Trim
                If .CFDXML.StartsWith(ChrW(65279), StringComparison.Ordinal) Then
                    .CFDXML = .CFDXML.Remove(0, 1)
                End If
                .InvoiceDate = CDate(Row(_CLS_ComprobanteInfo.k_InvoiceDate))
                .CreatedOn = CDate(Row(_CLS_ComprobanteInfo.k_CreatedOn))
                .OperationType = CInt(Row(_CLS_ComprobanteInfo.k_OperationType))
                .SerieId = CInt(Row(_CLS_ComprobanteInfo.k_SerieId))
                If Not IsDBNull(Row(_CLS_ComprobanteInfo.k_OperationBookId)) Then
                    .OperationBookId = CInt(Row(_CLS_ComprobanteInfo.k_OperationBookId))
                End If
                .OperationId = CInt(Row(_CLS_ComprobanteInfo.k_OperationId))
                If Not IsDBNull(Row(_CLS_ComprobanteInfo.k_IsSent)) Then
                    .IsSent = CBool(Row(_CLS_ComprobanteInfo.k_IsSent))
                End If
                .Email = Row(_CLS_ComprobanteInfo.k_Email).ToString
                .IsCancelled = CBool(Row(_CLS_ComprobanteInfo.k_IsCancelled))
                .CancelledOn = IIf(Not IsDBNull(Row(_CLS_ComprobanteInfo.k_CancelledOn)), Row(_CLS_ComprobanteInfo.k_CancelledOn), Nothing)
                If Not IsDBNull(Row(_CLS_ComprobanteInfo.k_isCancelledSAT)) Then
                    .isCancelledSAT = CBool(Row(_CLS_ComprobanteInfo.k_isCancelledSAT))
                End If
                If Not IsDBNull(Row(_CLS_ComprobanteInfo.k_CancelledOnSAT)) AndAlso IsDate(Row(_CLS_ComprobanteInfo.k_CancelledOnSAT)) AndAlso Row(_CLS_ComprobanteInfo.k_CancelledOnSAT) > New Date(1900, 1, 1) Then
                    .CancelledOnSAT = Row(_CLS_ComprobanteInfo.k_CancelledOnSAT)
                End If
                .IsProgramado = IIf(Not IsDBNull(Row(_CLS_ComprobanteInfo.k_IsProgramado)), Row(_CLS_ComprobanteInfo.k_IsProgramado), False)
                .IsPaid = IIf(Not IsDBNull(Row(_CLS_ComprobanteInfo.k_IsPaid)), Row(_CLS_ComprobanteInfo.k_IsPaid), False)
                If Not IsDBNull(Row(_CLS_ComprobanteInfo.k_PaidOn)) AndAlso IsDate(Row(_CLS_ComprobanteInfo.k_PaidOn)) AndAlso Row(_CLS_ComprobanteInfo.k_PaidOn) > New Date(1900, 1, 1) Then
                    .PaidOn = Row(_CLS_ComprobanteInfo.k_PaidOn)
                End If

                .NumeroControl = Row(_CLS_ComprobanteInfo.k_NumeroControl).ToString

                .ReceptorRfc = Row(_CLS_ComprobanteInfo.k_ReceptorRfc).ToString
                .ReceptorName = Row(_CLS_ComprobanteInfo.k_ReceptorName).ToString

                .SubTotal = CDec(Row(_CLS_ComprobanteInfo.k_SubTotal))
                .Iva = CDec(Row(_CLS_ComprobanteInfo.k_Iva))
                If Not IsDBNull(Row(_CLS_ComprobanteInfo.k_IvaRetenido)) Then .IvaRetenido = CDec(Row(_CLS_ComprobanteInfo.k_IvaRetenido))
                If Not IsDBNull(Row(_CLS_ComprobanteInfo.k_IsrRetenido)) Then .IsrRetenido = CDec(Row(_CLS_ComprobanteInfo.k_IsrRetenido))
                .Total = CDec(Row(_CLS_ComprobanteInfo.k_Total))
                .UUID = Row(_CLS_ComprobanteInfo.k_UUID).ToString.Trim
                If Not IsDBNull(Row(_CLS_ComprobanteInfo.k_FechaTimbrado)) Then .FechaTimbrado = CDate(Row(_CLS_ComprobanteInfo.k_FechaTimbrado))
                .EmisorClave = Row(_CLS_ComprobanteInfo.k_EmisorClave).ToString.Trim
                .EmisorRFC = Row(_CLS_ComprobanteInfo.k_EmisorRFC).ToString.Trim
                .EmisorName = Row(_CLS_ComprobanteInfo.k_EmisorName).ToString.Trim
                .Moneda = CStr(IIf(String.IsNullOrEmpty(Row(_CLS_ComprobanteInfo.k_Moneda).ToString) OrElse Row(_CLS_ComprobanteInfo.k_Moneda).ToString = "NULL", _CLS_ComprobanteInfo.k_MonedaPesos, Row(_CLS_ComprobanteInfo.k_Moneda).ToString))
                If Not IsDBNull(Row(_CLS_ComprobanteInfo.k_Paridad)) Then .Paridad = CDec(Row(_CLS_ComprobanteInfo.k_Paridad))
                If Not IsDBNull(Row(_CLS_ComprobanteInfo.k_Departamento)) Then .Departamento = CStr(Row(_CLS_ComprobanteInfo.k_Departamento))
                If Not IsDBNull(Row(_CLS_ComprobanteInfo.k_IsInGuardata)) Then .IsInGuardata = CBool(Row(_CLS_ComprobanteInfo.k_IsInGuardata))

                If Not IsDBNull(Row(_CLS_ComprobanteInfo.k_IsValid)) Then .IsValid = CBool(Row(_CLS_ComprobanteInfo.k_IsValid))
                If Not IsDBNull(Row(_CLS_ComprobanteInfo.k_IsCancelledInGuardata)) Then .IsCancelledInGuardata = CBool(Row(_CLS_ComprobanteInfo.k_IsCancelledInGuardata))
                If Not IsDBNull(Row(_CLS_ComprobanteInfo.k_PDFFile)) Then .PDFFile = CStr(Row(_CLS_ComprobanteInfo.k_PDFFile))
                If Not IsDBNull(Row(_CLS_ComprobanteInfo.k_ClaveCliente)) Then .ClaveCliente = CStr(Row(_CLS_ComprobanteInfo.k_ClaveCliente))
                If Not IsDBNull(Row(_CLS_ComprobanteInfo.k_AcuseCancelado)) Then .AcuseCancelado = CStr(Row(_CLS_ComprobanteInfo.k_AcuseCancelado))
                If Not IsDBNull(Row(_CLS_ComprobanteInfo.k_PSECFDI)) Then .PSECFDI = Row(_CLS_ComprobanteInfo.k_PSECFDI).ToString
                If Not IsDBNull(Row(_CLS_ComprobanteInfo.k_TotalEnLetras)) Then .TotalEnLetras = Row(_CLS_ComprobanteInfo.k_TotalEnLetras).ToString
                If Not IsDBNull(Row(_CLS_ComprobanteInfo.k_CertificadoSAT)) Then .CertificadoSAT = Row(_CLS_ComprobanteInfo.k_CertificadoSAT).ToString
                If Not IsDBNull(Row(_CLS_ComprobanteInfo.k_TimbreDigital)) Then .TimbreDigital = Row(_CLS_ComprobanteInfo.k_TimbreDigital).ToString
                If Row.Table.Columns.Contains(_CLS_ComprobanteInfo.k_FechaActualizacionSAT) Then
                    If Not IsDBNull(Row(_CLS_ComprobanteInfo.k_FechaActualizacionSAT)) Then .FechaActualizacionSAT = CDate(Row(_CLS_ComprobanteInfo.k_FechaActualizacionSAT))
                End If
                If Row.Table.Columns.Contains(_CLS_ComprobanteInfo.k_EstatusSAT) Then
                    If Not IsDBNull(Row(_CLS_ComprobanteInfo.k_EstatusSAT)) Then .EstatusSAT = CStr(Row(_CLS_ComprobanteInfo.k_EstatusSAT))
                End If
                If Row.Table.Columns.Contains(_CLS_ComprobanteInfo.k_EstatusRelacion) Then
                    If Not IsDBNull(Row(_CLS_ComprobanteInfo.k_EstatusRelacion)) Then .EstatusRelacion = CBool(Row(_CLS_ComprobanteInfo.k_EstatusRelacion))
                End If
                If Row.Table.Columns.Contains(_CLS_ComprobanteInfo.k_Sucursal) Then
                    If Not IsDBNull(Row(_CLS_ComprobanteInfo.k_Sucursal)) Then .Sucursal = CStr(Row(_CLS_ComprobanteInfo.k_Sucursal))
                End If
                If Row.Table.Columns.Contains(_CLS_ComprobanteInfo.k_LugarExpedicion) Then
                    If Not IsDBNull(Row(_CLS_ComprobanteInfo.k_LugarExpedicion)) Then .LugarExpedicion = CStr(Row(_CLS_ComprobanteInfo.k_LugarExpedicion))
                End If
                If Not IsDBNull(Row(_CLS_ComprobanteInfo.k_EstadoPagado)) Then .EstadoPagado = CInt(Row(_CLS_ComprobanteInfo.k_EstadoPagado))

                If Not IsDBNull(Row(_CLS_ComprobanteInfo.k_EstatusCancelacion)) Then .EstatusCancelacion = CType(Row(_CLS_ComprobanteInfo.k_EstatusCancelacion), CLS_ComprobanteInfo.eEstatusCancelacion)
                If Not IsDBNull(Row(_CLS_ComprobanteInfo.k_PSECFDICAN)) Then .PSECFDICAN = Row(_CLS_ComprobanteInfo.k_PSECFDICAN)
                If Not IsDBNull(Row(_CLS_ComprobanteInfo.k_FolioCancelacion)) Then .FolioCancelacion = CType(Row(_CLS_ComprobanteInfo.k_FolioCancelacion), String)
                If Not IsDBNull(Row(_CLS_ComprobanteInfo.k_IDCliente)) Then .IDCliente = CType(Row(_CLS_ComprobanteInfo.k_IDCliente), Integer)
                If Not IsDBNull(Row(_CLS_ComprobanteInfo.k_AgrupacionId)) Then .AgrupacionId = CType(Row(_CLS_ComprobanteInfo.k_AgrupacionId), Integer)
            End With
            Return ComprobanteInfo
        Catch ex As Exception
            Throw ex
        End Try
    End Function

    Public Function GetComprobante(ByVal ComprobanteInfo As CLS_ComprobanteInfo) As CLS_ComprobanteInfo

        Dim objComprobante As CLS_ComprobanteInfo = Nothing
        Try
            Dim dataTable As DataTable = GetComprobanteAsTable(ComprobanteInfo)
            Dim Row As DataRow
            If dataTable IsNot Nothing Then
                If dataTable.Rows.Count > 0 Then
                    Row = dataTable.Rows(0)
                    objComprobante = GetComprobante(Row)
                    objComprobante.ComprobanteBookId = ComprobanteInfo.ComprobanteBookId
                End If
            End If
            Return objComprobante
        Catch ex As Exception
            Throw ex
        End Try
    End Function

    Public Function GetComprobante(ByVal SerieName As String, ByVal OperationId As Integer) As CLS_ComprobanteInfo
        Dim ObjCompInfo As CLS_ComprobanteInfo = Nothing
        Try
            If Not SerieName Is Nothing AndAlso OperationId > 0 Then
                Dim dtComprobante As DataTable = SqlHelper.ExecuteDatatable(SQLQUERY_GetCOMPFieldsList, ConnectionString, 90)
                Dim comprobanteStringBuilder As New StringBuilder
                If dtComprobante IsNot Nothing Then
                    If dtComprobante.Rows.Count > 0 Then
                        For Each rowField As DataRow In dtComprobante.Rows
                            If Not String.IsNullOrEmpty(rowField(_CLS_ComprobanteInfo.k_FieldName).ToString) Then
                                If Not String.IsNullOrEmpty(comprobanteStringBuilder.ToString.Trim) Then comprobanteStringBuilder.AppendLine(" cross apply ")
                                comprobanteStringBuilder.AppendLine(String.Format(SQLQUERY_GetCOMPFromChuck, GetComprobanteFieldList(False), rowField(_CLS_ComprobanteInfo.k_FieldName).ToString.Trim, _CLS_ComprobanteInfo.k_FolioSeries, SerieName.Replace("'", "''"), _CLS_ComprobanteInfo.k_OperationId, OperationId))
                            End If
                        Next
                    End If
                End If
                If Not String.IsNullOrEmpty(comprobanteStringBuilder.ToString.Trim) Then
                    Dim dtCOMP As DataTable = SqlHelper.ExecuteDatatable(comprobanteStringBuilder.ToString, ConnectionString, 90)
                    If Not dtCOMP Is Nothing Then
                        If dtCOMP.Rows.Count > 0 Then
                            'Ubico la información del objeto 
                            ObjCompInfo = GetComprobante(dtCOMP.Rows(0))
                        End If
                    End If
                End If
            Else
                Throw New Exception("No se especificó el nombre de la serie y/o folio de operación")
            End If
        Catch ex As Exception
            Dim msg As String = String.Format("Error al recuperar el comprobante: {0}.", ex.Message)
            Console.WriteLine(msg)
            Throw New Exception(msg)
        End Try
        Return ObjCompInfo
    End Function

    Public Function GetComprobanteByBookIdNum_Doc(ByVal Num_Doc As String, ByVal BookId As String) As CLS_ComprobanteInfo
        Dim ObjCompInfo As CLS_ComprobanteInfo = Nothing
        Try

            If Not Num_Doc Is Nothing AndAlso BookId > 0 Then
                Dim dtCOMP As DataTable = SqlHelper.ExecuteDatatable(String.Format(SQLQUERY_GetComprobanteByBookIdNumDoc, BookId.Replace("'", "''"), _CLS_ComprobanteInfo.k_Id, Num_Doc.Replace("'", "''")), ConnectionString, 90)
                If dtCOMP IsNot Nothing Then
                    If dtCOMP.Rows.Count > 0 Then
                        'Ubico la información del objeto 
                        ObjCompInfo = GetComprobante(dtCOMP.Rows(0))
                    End If
                End If
            Else
                Throw New Exception("No se especificó el nombre de la serie y/o folio de operación")
            End If
        Catch ex As Exception
            Dim msg As String = String.Format("Error al recuperar el comprobante: {0}.", ex.Message)
            Console.WriteLine(msg)
            Throw New Exception(msg)
        End Try
        Return ObjCompInfo
    End Function

    Public Function GetComprobante(ByVal SerieName As String, ByVal OperationId As Integer, ByVal MesesConsulta As Integer) As CLS_ComprobanteInfo
        Dim ObjCompInfo As CLS_ComprobanteInfo = Nothing
        Dim dtCOMP As DataTable
        Dim dtComprobante As DataTable
        Dim SQLQuery As String
        Try
            If Not SerieName Is Nothing AndAlso OperationId > 0 Then
                SQLQuery = SQLQUERY_GetCOMPFieldsListByDateRange
                Dim fecha As Date = Now
                Dim Año As Integer = fecha.Year
                Dim strAño As String = Año.ToString
                fecha = Now
                Dim mes As Integer = fecha.Month
                Dim strMes As String = mes.ToString
                Dim ParamFiltros As String = String.Format(SQLQuery, strAño, strMes)
                'Se ejecuta la consulta con los filtros de CFDI
                dtComprobante = SqlHelper.ExecuteDatatable(String.Format(sqlcons9, MesesConsulta, ParamFiltros), ConnectionString, 90)
                Dim comprobanteStringBuilder As New StringBuilder
                If Not dtComprobante Is Nothing AndAlso dtComprobante.Rows.Count > 0 Then
                    For Each rowField As DataRow In dtComprobante.Rows
                        If Not String.IsNullOrEmpty(rowField(_CLS_ComprobanteInfo.k_FieldName).ToString) Then
                            If Not String.IsNullOrEmpty(comprobanteStringBuilder.ToString.Trim) Then comprobanteStringBuilder.AppendLine(" cross apply ")
                            comprobanteStringBuilder.AppendLine(String.Format(SQLQUERY_GetCOMPFromChuck, GetComprobanteFieldList(False), rowField(_CLS_ComprobanteInfo.k_FieldName).ToString.Trim, _CLS_ComprobanteInfo.k_FolioSeries, SerieName.Replace("'", "''"), _CLS_ComprobanteInfo.k_OperationId, OperationId))
                        End If
                    Next
                End If
                If Not String.IsNullOrEmpty(comprobanteStringBuilder.ToString.Trim) Then
                    dtCOMP = SqlHelper.ExecuteDatatable(comprobanteStringBuilder.ToString, ConnectionString, 90)
                    If Not dtCOMP Is Nothing Then
                        If dtCOMP.Rows.Count > 0 Then
                            'Ubico la información del objeto 
                            ObjCompInfo = GetComprobante(dtCOMP.Rows(0))
                        End If
                    End If
                End If
            Else
                Throw New Exception("No se especificó el nombre de la serie y/o folio de operación")
            End If
        Catch ex As Exception
            Dim msg As String = String.Format("Error al recuperar el comprobante: {0}.", ex.Message)
            Console.WriteLine(msg)
            Throw New Exception(msg)
        End Try
        Return ObjCompInfo
    End Function

    Public Function GetComprobanteBySerieFolio(ByVal SerieName As String, ByVal FolioNumber As String) As CLS_ComprobanteInfo
        Dim ObjCompInfo As CLS_ComprobanteInfo = Nothing
        Dim dtCOMP As DataTable
        Try
            If Not SerieName Is Nothing Then
                Dim dtComprobante As DataTable = SqlHelper.ExecuteDatatable(SQLQUERY_GetCOMPFieldsList, ConnectionString)
                Dim comprobanteStringBuilder As New StringBuilder
                If dtComprobante IsNot Nothing Then
                    If dtComprobante.Rows.Count > 0 Then
                        For Each rowField As DataRow In dtComprobante.Rows
                            If Not String.IsNullOrEmpty(rowField(_CLS_ComprobanteInfo.k_FieldName).ToString) Then
                                If Not String.IsNullOrEmpty(comprobanteStringBuilder.ToString.Trim) Then comprobanteStringBuilder.AppendLine(" cross apply ")
                                comprobanteStringBuilder.AppendLine(String.Format(SQLQUERY_GetCOMPFromSerieAndFolio, GetComprobanteFieldList(False), rowField(_CLS_ComprobanteInfo.k_FieldName).ToString.Trim, _CLS_ComprobanteInfo.k_FolioSeries, SerieName.Replace("'", "''"), _CLS_ComprobanteInfo.k_FolioNumber, If(FolioNumber, String.Empty).Replace("'", "''")))
                            End If
                        Next
                    End If
                End If
                If Not String.IsNullOrEmpty(comprobanteStringBuilder.ToString.Trim) Then
                    dtCOMP = SqlHelper.ExecuteDatatable(comprobanteStringBuilder.ToString, ConnectionString)
                    If Not dtCOMP Is Nothing Then
                        If dtCOMP.Rows.Count > 0 Then
                            'Ubico la información del objeto 
                            ObjCompInfo = GetComprobante(dtCOMP.Rows(0))
                        End If
                    End If
                End If
            Else
                Throw New Exception("No se especificó el nombre de la serie y/o folio de operación")
            End If
        Catch ex As Exception
            Dim msg As String = String.Format("Error al recuperar el comprobante: {0}.", ex.Message)
            Console.WriteLine(msg)
            Throw New Exception(msg)
        End Try
        Return ObjCompInfo
    End Function

    Public Function GetComprobanteByUUID(ByVal UUID As String) As CLS_ComprobanteInfo
        Dim ObjCompInfo As CLS_ComprobanteInfo = Nothing
        Dim dtCOMP As DataTable
        Try
            If UUID IsNot Nothing Then
                Dim dtComprobante As DataTable = SqlHelper.ExecuteDatatable(SQLQUERY_GetCOMPFieldsList, ConnectionString)
                Dim comprobanteStringBuilder As New StringBuilder
                If dtComprobante IsNot Nothing Then
                    If dtComprobante.Rows.Count > 0 Then
                        For Each rowField As DataRow In dtComprobante.Rows
                            If Not String.IsNullOrEmpty(rowField(_CLS_ComprobanteInfo.k_FieldName).ToString) Then
                                If Not String.IsNullOrEmpty(comprobanteStringBuilder.ToString.Trim) Then comprobanteStringBuilder.AppendLine(" cross apply ")
                                comprobanteStringBuilder.AppendLine(String.Format(SQLQUERY_GetCOMPFromUUID, GetComprobanteFieldList(False), rowField(_CLS_ComprobanteInfo.k_FieldName).ToString.Trim, _CLS_ComprobanteInfo.k_UUID, UUID.Replace("'", "''")))
                            End If
                        Next
                    End If
                End If
                If Not String.IsNullOrEmpty(comprobanteStringBuilder.ToString.Trim) Then
                    dtCOMP = SqlHelper.ExecuteDatatable(comprobanteStringBuilder.ToString, ConnectionString)
                    If Not dtCOMP Is Nothing Then
                        If dtCOMP.Rows.Count > 0 Then
                            'Ubico la información del objeto 
                            ObjCompInfo = GetComprobante(dtCOMP.Rows(0))
                        End If
                    End If
                End If
            Else
                Throw New Exception("No se especificó el nombre de la serie y/o folio de operación")
            End If
        Catch ex As Exception
            Dim msg As String = String.Format("Error al recuperar el comprobante: {0}.", ex.Message)
            Console.WriteLine(msg)
            Throw New Exception(msg)
        End Try
        Return ObjCompInfo
    End Function

End Class
