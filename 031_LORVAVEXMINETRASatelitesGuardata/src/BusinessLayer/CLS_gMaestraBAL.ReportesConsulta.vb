' Registers or refreshes the SQL-based consultation reports for the Guardata and AuditaNET
' satellites in the eBook report catalog. Each public function follows the same sequence. It asks
' gMaestraDAL for the report script and picks a catalog name from Satellite (0 means Guardata, any
' other value AuditaNET). It looks the report up by that name through CLS_ReportBAL and writes the
' name, type and script onto either the found object or a new one. It then builds the prompt
' questions and calls Save only when the report's ActualizarPorChk flag is set. The annual sales,
' annual purchases and customer 80-20 functions also store an embedded .rpt resource as a file
' attachment keyed to the resulting report Id.
Imports LORVAVEX.MINETRA.CoreFoundation
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.InternalBooks

Namespace BusinessLayer
Partial Public Class CLS_gMaestraBAL

#Region "Reportes de consulta a Base de Datos"

    ''' <summary>
    ''' Reporte que las facturas resumen de compras o ventas seleccionadas fecha inical / Final
    ''' </summary>
    ''' <param name="Satellite"></param>
    ''' <param name="FieldsMaestra"></param>
    ''' <param name="FieldsComprobante"></param>
    ''' <returns></returns>
    Public Function GetOrCreateGetReporteFacturasResumen(ByVal Satellite As Integer,
                                                         ByVal FieldsMaestra As Satelites.Facturak.Entity.CLS_gMaestraInfo.FieldNames,
                                                         ByVal FieldsComprobante As Satelites.Facturak.Entity.CLS_gComprobanteInfo.FieldNames) As Integer


        ' lResult starts at 0 and is returned as 0 when Save is skipped and the report object has
        ' no positive Id.
        Dim lResult As Integer = 0
        Dim DALCloud As New eBOOK.DataLayer.CLS_MAESTRA
        Dim objBO_Origen As New CLS_gOrigen
        Dim lIdOrigen As Integer
        ' Id of the origin help list, used below as the lookup source for the @ORIGEN prompt; it
        ' is obtained before the report is touched, whether or not the report is later saved.
        lIdOrigen = objBO_Origen.GetOrCreateHelp
        ' The DAL builds the SQL text from the satellite selector and the two field-name sets; the
        ' script is assigned to the report on every call but only reaches storage if Save runs.
        Dim vSQLScript As String = gMaestraDAL.GetReporteFacturasResumen(Satellite, FieldsMaestra, FieldsComprobante)

        Dim objBO As New eBook.BusinessLayer.CLS_ReportBAL

        ' Satellite = 0 selects the Guardata catalog name; any other value, e.g. 1 or 2, selects
        ' the AuditaNET name, so there are only two outcomes.
        Dim lNombreReporte As String = If(Satellite = 0, GetReporteFacturasResumen_GDT, GetReporteFacturasResumen_AUD)
        Dim objReporte As eBook.EntityObjects.CLS_ReportInfo = objBO.GetReport(lNombreReporte)

        ' A missing lookup result, or one with Id <= 0, is treated as not yet registered and
        ' replaced by a blank report object; a found report is edited in place, so its Id and its
        ' ActualizarPorChk setting are kept.
        If objReporte Is Nothing OrElse objReporte.Id <= 0 Then objReporte = New eBook.EntityObjects.CLS_ReportInfo
        With objReporte
            .Name = lNombreReporte
            .Description = String.Format("Reporte Resumen de Facturas {0}", If(Satellite = 0, "Guardata", "AuditaNET"))
            .ReportType = eBook.EntityObjects.CLS_ReportInfo.eReportType.SQL
            .SQLStatement = vSQLScript
        End With

        ' Prompt questions for this report; they are handed to Save together with the report
        ' object.
        Dim objListPreguntas As New List(Of eBook.EntityObjects.CLS_ReportQuestionInfo)

        Dim objParam As New eBook.EntityObjects.CLS_ReportQuestionInfo
        With objParam
            ' FilterName carries an @ prefix in the style of a SQL parameter; this report spells
            ' its dates @FECHA_I and @FECHA_F, unlike the @FECHAINICIAL and @FECHAFINAL used by
            ' the top-100 reports below.
            .FilterName = "@FECHA_I"
            .FilterPrompt = "Fecha Inicial"
            .FieldType = "FECHA"
            .CompareOperator = "="
        End With

        objListPreguntas.Add(objParam)

        Dim objPara As New eBook.EntityObjects.CLS_ReportQuestionInfo
        With objPara
            .FilterName = "@FECHA_F"
            .FilterPrompt = "Fecha Final"
            .FieldType = "FECHA"
            .CompareOperator = "="

        End With

        objListPreguntas.Add(objPara)

        ' Origin prompt: a mandatory text value defaulting to Proveedores, whose choices come from
        ' the help list obtained at the start of the method.
        Dim ObjParamOrigen As New eBook.EntityObjects.CLS_ReportQuestionInfo
        With ObjParamOrigen
            .FilterName = "@ORIGEN"
            .FilterPrompt = "Origen"
            .FieldType = "TEXTO"
            .CompareOperator = "="
            .DefaultValue = "Proveedores"
            .HelpId = lIdOrigen
            .Obligatorio = True
        End With

        objListPreguntas.Add(ObjParamOrigen)

        ' Save runs only when the report's ActualizarPorChk flag is set; otherwise the script and
        ' questions built above are discarded with the local objects, and the stored report stays
        ' as it was.
        If objReporte.ActualizarPorChk Then

            lResult = objBO.Save(objReporte, objListPreguntas)

        End If
        ' A positive Id on the report object takes precedence over Save's return value. For
        ' example, an existing report with Id 57 returns 57 whether or not Save ran. A report
        ' whose Id is still not positive returns Save's result, or 0 if Save was skipped.
        If objReporte.Id > 0 Then lResult = objReporte.Id
        Return lResult

    End Function

    ''' <summary>
    ''' Reporte que muestra los 100 mejores clientes de una empresa
    ''' </summary>
    ''' <param name="Satellite"></param>
    ''' <param name="FieldsMaestra"></param>
    ''' <param name="FieldsComprobante"></param>
    ''' <returns></returns>
    Public Function GetOrCreateGetReporteGetVentasCliente_100(ByVal Satellite As Integer,
                                                         ByVal FieldsMaestra As Satelites.Facturak.Entity.CLS_gMaestraInfo.FieldNames,
                                                         ByVal FieldsComprobante As Satelites.Facturak.Entity.CLS_gComprobanteInfo.FieldNames) As Integer


        Dim lResult As Integer = 0
        Dim DALCloud As New eBOOK.DataLayer.CLS_MAESTRA
        ' Top-100 customer sales script, built from the same maestra and comprobante field sets as
        ' the invoice summary report.
        Dim vSQLScript As String = gMaestraDAL.GetReporteGetVentasCliente_100(Satellite, FieldsMaestra, FieldsComprobante)
        Dim objBO As New eBook.BusinessLayer.CLS_ReportBAL

        ' Same two-way naming rule as the summary report: 0 gives the _GDT name, anything else the
        ' _AUD name.
        Dim lNombreReporte As String = If(Satellite = 0, GetReporteGetVentasCliente_100_GDT, GetReporteGetVentasCliente_100_AUD)
        Dim objReporte As eBook.EntityObjects.CLS_ReportInfo = objBO.GetReport(lNombreReporte)

        If objReporte Is Nothing OrElse objReporte.Id <= 0 Then objReporte = New eBook.EntityObjects.CLS_ReportInfo

        With objReporte
            .Name = lNombreReporte
            ' The description embeds the satellite label, so it is rewritten on every call, even
            ' for a report found in storage.
            .Description = String.Format("Ventas x clientes totales - total de clientes {0}", If(Satellite = 0, "Guardata", "AuditaNET"))
            .ReportType = eBook.EntityObjects.CLS_ReportInfo.eReportType.SQL
            .SQLStatement = vSQLScript
        End With

        Dim objListPreguntas As New List(Of eBook.EntityObjects.CLS_ReportQuestionInfo)

        ' Only two date prompts here, with no origin prompt and neither marked mandatory.
        Dim objParam As New eBook.EntityObjects.CLS_ReportQuestionInfo
        With objParam
            .FilterName = "@FECHAINICIAL"
            .FilterPrompt = "Fecha Inicial"
            .FieldType = "FECHA"
            ' The operator is '=' for both dates here, unlike the 80-20 report further down, which
            ' uses '>=' and '<='.
            .CompareOperator = "="
        End With

        objListPreguntas.Add(objParam)

        Dim objPara As New eBook.EntityObjects.CLS_ReportQuestionInfo
        With objPara
            .FilterName = "@FECHAFINAL"
            .FilterPrompt = "Fecha Final"
            .FieldType = "FECHA"
            .CompareOperator = "="
        End With

        objListPreguntas.Add(objPara)
        ' Same save gate as above: an existing report with ActualizarPorChk off keeps its stored
        ' script and questions.
        If objReporte.ActualizarPorChk Then

            lResult = objBO.Save(objReporte, objListPreguntas)

        End If
        If objReporte.Id > 0 Then lResult = objReporte.Id
        Return lResult

    End Function


    ''' <summary>
    ''' Reporte que muestra los 100 mejores proveedores en un rango de fechas
    ''' </summary>
    ''' <param name="Satellite"></param>
    ''' <param name="FieldsMaestra"></param>
    ''' <param name="FieldsComprobante"></param>
    ''' <returns></returns>
    Public Function GetOrCreateGetReporteGetComprasProveedor_100(ByVal Satellite As Integer,
                                                         ByVal FieldsMaestra As Satelites.Facturak.Entity.CLS_gMaestraInfo.FieldNames,
                                                         ByVal FieldsComprobante As Satelites.Facturak.Entity.CLS_gComprobanteInfo.FieldNames) As Integer


        Dim lResult As Integer = 0
        Dim DALCloud As New eBOOK.DataLayer.CLS_MAESTRA
        ' Top-100 supplier purchases script; the signature, naming rule and date prompts mirror
        ' the customer sales report.
        Dim vSQLScript As String = gMaestraDAL.GetReporteGetComprasProveedor_100(Satellite, FieldsMaestra, FieldsComprobante)
        Dim objBO As New eBook.BusinessLayer.CLS_ReportBAL

        Dim lNombreReporte As String = If(Satellite = 0, GetReporteGetComprasProveedor_100_GDT, GetReporteGetComprasProveedor_100_AUD)
        Dim objReporte As eBook.EntityObjects.CLS_ReportInfo = objBO.GetReport(lNombreReporte)

        If objReporte Is Nothing OrElse objReporte.Id <= 0 Then objReporte = New eBook.EntityObjects.CLS_ReportInfo


        ' Description is not set in this method, so a report found in storage keeps its stored
        ' description and a new one keeps whatever CLS_ReportInfo starts with.
        With objReporte
            .Name = lNombreReporte
            .ReportType = eBook.EntityObjects.CLS_ReportInfo.eReportType.SQL
            .SQLStatement = vSQLScript
        End With

        Dim objListPreguntas As New List(Of eBook.EntityObjects.CLS_ReportQuestionInfo)

        Dim objParam As New eBook.EntityObjects.CLS_ReportQuestionInfo
        With objParam
            .FilterName = "@FECHAINICIAL"
            .FilterPrompt = "Fecha Inicial"
            .FieldType = "FECHA"
            .CompareOperator = "="
        End With

        objListPreguntas.Add(objParam)

        Dim objPara As New eBook.EntityObjects.CLS_ReportQuestionInfo
        With objPara
            .FilterName = "@FECHAFINAL"
            .FilterPrompt = "Fecha Final"
            .FieldType = "FECHA"
            .CompareOperator = "="
        End With

        objListPreguntas.Add(objPara)
        If objReporte.ActualizarPorChk Then

            lResult = objBO.Save(objReporte, objListPreguntas)

        End If
        ' Returns the report's positive Id when present, otherwise Save's result or 0.
        If objReporte.Id > 0 Then lResult = objReporte.Id
        Return lResult

    End Function


    ''' <summary>
    ''' Reporte que muestra los 100 productos mas comprados en un rango de fechas
    ''' </summary>
    ''' <param name="Satellite"></param>
    ''' <param name="FieldsMaestra"></param>
    ''' <param name="FieldsComprobante"></param>
    ''' <returns></returns>
    Public Function GetOrCreateGetReporteGetComprasProducto_100(ByVal Satellite As Integer,
                                                         ByVal FieldsMaestra As Satelites.Facturak.Entity.CLS_gMaestraInfo.FieldNames,
                                                         ByVal FieldsComprobante As Satelites.Facturak.Entity.CLS_gComprobanteInfo.FieldNames,
                                                         ByVal FieldsComprobanteDet As Satelites.Facturak.Entity.CLS_gComprobanteDetalleInfo.FieldNames) As Integer


        Dim lResult As Integer = 0
        Dim DALCloud As New eBOOK.DataLayer.CLS_MAESTRA
        ' Product purchases also need the comprobante detail field set, passed through to the DAL
        ' as a fourth argument.
        Dim vSQLScript As String = gMaestraDAL.GetReporteGetComprasProducto_100(Satellite, FieldsMaestra, FieldsComprobante, FieldsComprobanteDet)
        Dim objBO As New eBook.BusinessLayer.CLS_ReportBAL

        Dim lNombreReporte As String = If(Satellite = 0, GetReporteGetComprasProducto_100_GDT, GetReporteGetComprasProducto_100_AUD)
        Dim objReporte As eBook.EntityObjects.CLS_ReportInfo = objBO.GetReport(lNombreReporte)

        If objReporte Is Nothing OrElse objReporte.Id <= 0 Then objReporte = New eBook.EntityObjects.CLS_ReportInfo


        ' As in the supplier report, Description is left untouched here.
        With objReporte
            .Name = lNombreReporte
            .ReportType = eBook.EntityObjects.CLS_ReportInfo.eReportType.SQL
            .SQLStatement = vSQLScript
        End With

        Dim objListPreguntas As New List(Of eBook.EntityObjects.CLS_ReportQuestionInfo)

        Dim objParam As New eBook.EntityObjects.CLS_ReportQuestionInfo
        With objParam
            .FilterName = "@FECHAINICIAL"
            .FilterPrompt = "Fecha Inicial"
            .FieldType = "FECHA"
            .CompareOperator = "="
        End With

        objListPreguntas.Add(objParam)

        Dim objPara As New eBook.EntityObjects.CLS_ReportQuestionInfo
        With objPara
            .FilterName = "@FECHAFINAL"
            .FilterPrompt = "Fecha Final"
            .FieldType = "FECHA"
            .CompareOperator = "="
        End With

        objListPreguntas.Add(objPara)
        If objReporte.ActualizarPorChk Then

            lResult = objBO.Save(objReporte, objListPreguntas)

        End If
        If objReporte.Id > 0 Then lResult = objReporte.Id
        Return lResult

    End Function


    ''' <summary>
    ''' Reporte que muestra los 100 productos mas vendidos en un rango de fechas
    ''' </summary>
    ''' <param name="Satellite"></param>
    ''' <returns></returns>
    Public Function GetOrCreateGetReporteGetVentasProducto_100(ByVal Satellite As Integer,
                                                         ByVal FieldsMaestra As Satelites.Facturak.Entity.CLS_gMaestraInfo.FieldNames) As Integer


        Dim lResult As Integer = 0
        Dim DALCloud As New eBOOK.DataLayer.CLS_MAESTRA
        ' Product sales script takes only the maestra field set, unlike the product purchases
        ' report, which also needs the comprobante and detail fields.
        Dim vSQLScript As String = gMaestraDAL.GetReporteGetVentasProducto_100(Satellite, FieldsMaestra)
        Dim objBO As New eBook.BusinessLayer.CLS_ReportBAL

        Dim lNombreReporte As String = If(Satellite = 0, GetReporteGetVentasProducto_100_GDT, GetReporteGetVentasProducto_100_AUD)
        Dim objReporte As eBook.EntityObjects.CLS_ReportInfo = objBO.GetReport(lNombreReporte)

        If objReporte Is Nothing OrElse objReporte.Id <= 0 Then objReporte = New eBook.EntityObjects.CLS_ReportInfo


        ' Description is not set here either, so a stored report keeps its own.
        With objReporte
            .Name = lNombreReporte
            .ReportType = eBook.EntityObjects.CLS_ReportInfo.eReportType.SQL
            .SQLStatement = vSQLScript
        End With

        Dim objListPreguntas As New List(Of eBook.EntityObjects.CLS_ReportQuestionInfo)

        Dim objParam As New eBook.EntityObjects.CLS_ReportQuestionInfo
        With objParam
            .FilterName = "@FECHAINICIAL"
            .FilterPrompt = "Fecha Inicial"
            .FieldType = "FECHA"
            .CompareOperator = "="
        End With

        objListPreguntas.Add(objParam)

        Dim objPara As New eBook.EntityObjects.CLS_ReportQuestionInfo
        With objPara
            .FilterName = "@FECHAFINAL"
            .FilterPrompt = "Fecha Final"
            .FieldType = "FECHA"
            .CompareOperator = "="
        End With

        objListPreguntas.Add(objPara)
        If objReporte.ActualizarPorChk Then

            lResult = objBO.Save(objReporte, objListPreguntas)

        End If
        If objReporte.Id > 0 Then lResult = objReporte.Id
        Return lResult

    End Function


    ''' <summary>
    ''' Reporte de Facturas Duplicadas
    ''' </summary>
    ''' <param name="Satellite"></param>
    ''' <returns></returns>
    Public Function GetOrCreateGetReporteGetFacturasDuplicadas(ByVal Satellite As Integer,
                                                         ByVal FieldsMaestra As Satelites.Facturak.Entity.CLS_gMaestraInfo.FieldNames) As Integer


        Dim lResult As Integer = 0
        Dim DALCloud As New eBOOK.DataLayer.CLS_MAESTRA
        ' Duplicate-invoice script takes only the satellite and the maestra field set.
        Dim vSQLScript As String = gMaestraDAL.GetReporteGetFacturasDuplicadas(Satellite, FieldsMaestra)
        Dim objBO As New eBook.BusinessLayer.CLS_ReportBAL

        Dim lNombreReporte As String = If(Satellite = 0, GetReporteGetFacturasDuplicadas_GDT, GetReporteGetFacturasDuplicadas_AUD)
        Dim objReporte As eBook.EntityObjects.CLS_ReportInfo = objBO.GetReport(lNombreReporte)

        If objReporte Is Nothing OrElse objReporte.Id <= 0 Then objReporte = New eBook.EntityObjects.CLS_ReportInfo


        With objReporte
            .Name = lNombreReporte
            .Description = String.Format("Facturas Duplicadas {0}", If(Satellite = 0, "Guardata", "AuditaNET"))
            .ReportType = eBook.EntityObjects.CLS_ReportInfo.eReportType.SQL
            .SQLStatement = vSQLScript
        End With

        ' The question list stays empty, so Save receives the report with no prompts defined.
        Dim objListPreguntas As New List(Of eBook.EntityObjects.CLS_ReportQuestionInfo)

        If objReporte.ActualizarPorChk Then

            lResult = objBO.Save(objReporte, objListPreguntas)

        End If
        If objReporte.Id > 0 Then lResult = objReporte.Id
        Return lResult

    End Function

#End Region


#Region "Reportes Generico Ventas"

    Public Function GetOrCreateGetReporteVentasAnualGeneric(ByVal Satellite As Integer,
                                                              ByVal FieldMaestra As Satelites.Facturak.Entity.CLS_gMaestraInfo.FieldNames,
                                                              ByVal FieldComprobante As Satelites.Facturak.Entity.CLS_gComprobanteInfo.FieldNames) As Integer


        Dim lResult As Integer = 0
        Dim DALCloud As New eBOOK.DataLayer.CLS_MAESTRA
        ' Annual sales script from the DAL; unlike the reports above, this function also stores a
        ' layout file for the report.
        Dim vSQLScript As String = gMaestraDAL.GerReporteVentasAnualScript(Satellite, FieldMaestra, FieldComprobante)
        Dim objBO As New eBook.BusinessLayer.CLS_ReportBAL

        ' Guardata and AuditaNET use separate catalog names, again chosen only by whether
        ' Satellite is 0.
        Dim lNombreReporte As String = If(Satellite = 0, GetVentasAnualGuardata, GetVentasAnualAuditaNET)
        Dim objReporte As eBook.EntityObjects.CLS_ReportInfo = objBO.GetReport(lNombreReporte)

        If objReporte Is Nothing OrElse objReporte.Id <= 0 Then objReporte = New eBook.EntityObjects.CLS_ReportInfo

        With objReporte
            .Name = lNombreReporte
            .Description = String.Format("Formato de impresion {0}", If(Satellite = 0, "Guardata", "AuditaNET"))
            .ReportType = eBook.EntityObjects.CLS_ReportInfo.eReportType.SQL
            .SQLStatement = vSQLScript
        End With

        Dim objListPreguntas As New List(Of eBook.EntityObjects.CLS_ReportQuestionInfo)

        Dim objParam As New eBook.EntityObjects.CLS_ReportQuestionInfo
        With objParam
            ' Single numeric year prompt whose choices come from the years help list returned by
            ' CLS_AniosBAL.GetHelp_Anios.
            .FilterName = "@ANIO"
            .FilterPrompt = "Año a Consultar"
            .FieldType = "NUMERO"
            .CompareOperator = "="
            .HelpId = CLS_AniosBAL.GetHelp_Anios
        End With

        objListPreguntas.Add(objParam)

        If objReporte.ActualizarPorChk Then

            lResult = objBO.Save(objReporte, objListPreguntas)

        End If

        ' After this line lResult holds the report's positive Id if it has one, otherwise Save's
        ' return value or 0. The attachment below is keyed to this value, so Save, this line and
        ' the attachment block must stay in this order.
        If objReporte.Id > 0 Then lResult = objReporte.Id Else lResult = lResult

        ' The layout file is refreshed under the same ActualizarPorChk gate as the report itself,
        ' so a report that is not flagged keeps its stored attachment untouched.
        If objReporte.ActualizarPorChk Then

            ' Satellite = 0 picks the Guardata variant of the embedded resource and any other
            ' value picks the plain one, matching the file name set below.
            Dim ReportFileAtach As Byte() = If(Satellite = 0, My.Resources.Ventas_Totales03_Guardata, My.Resources.Ventas_Totales03)
            Dim objFileAttachBO As New eBook.BusinessLayer.CLS_FileAttach
            Dim objFileAttach As eBook.EntityObjects.CLS_FileAttachInfo
            ' Looks up an existing attachment for this report by the configuration table name and
            ' the report Id held in lResult.
            objFileAttach = objFileAttachBO.GetFileAttach("dbCONF_REPORTES", lResult, False)

            ' When no attachment is found, or its Id is not positive, a new one is created and
            ' bound to the same table name and report Id used for the lookup.
            If objFileAttach Is Nothing OrElse objFileAttach.Id <= 0 Then
                objFileAttach = New eBook.EntityObjects.CLS_FileAttachInfo With {.ProgramSec = "dbCONF_REPORTES", .IdSec = lResult}
            End If

            ' Date, file name and bytes are overwritten on every flagged run, for both found and
            ' new attachments.
            objFileAttach.AttachDate = Now
            objFileAttach.FileName = If(Satellite = 0, "Ventas_Totales03_Guardata.rpt", "Ventas_Totales03.rpt")
            objFileAttach.FileData = ReportFileAtach

            objFileAttachBO.Save(objFileAttach)

        End If



        Return lResult

    End Function

#End Region

#Region "Comrpas Anual GENERIC"

    Public Function GetOrCreateGetReporteComprasAnualGeneric(ByVal Satellite As Integer,
                                                              ByVal FieldMaestra As Satelites.Facturak.Entity.CLS_gMaestraInfo.FieldNames,
                                                              ByVal FieldComprobante As Satelites.Facturak.Entity.CLS_gComprobanteInfo.FieldNames) As Integer


        Dim lResult As Integer = 0
        Dim DALCloud As New eBOOK.DataLayer.CLS_MAESTRA
        ' Annual purchases counterpart of the sales function, with the same year prompt and
        ' attachment steps and the Compras_Totales02 layout.
        Dim vSQLScript As String = gMaestraDAL.GerReporteComprasAnualScript(Satellite, FieldMaestra, FieldComprobante)
        Dim objBO As New eBook.BusinessLayer.CLS_ReportBAL

        Dim lNombreReporte As String = If(Satellite = 0, GetComprasAnualGuardata, GetComprasAnualAuditaNET)
        Dim objReporte As eBook.EntityObjects.CLS_ReportInfo = objBO.GetReport(lNombreReporte)

        If objReporte Is Nothing OrElse objReporte.Id <= 0 Then objReporte = New eBook.EntityObjects.CLS_ReportInfo

        With objReporte
            .Name = lNombreReporte
            .Description = String.Format("Formato de impresion {0}", If(Satellite = 0, "Guardata", "AuditaNET"))
            .ReportType = eBook.EntityObjects.CLS_ReportInfo.eReportType.SQL
            .SQLStatement = vSQLScript
        End With

        Dim objListPreguntas As New List(Of eBook.EntityObjects.CLS_ReportQuestionInfo)

        Dim objParam As New eBook.EntityObjects.CLS_ReportQuestionInfo
        With objParam
            .FilterName = "@ANIO"
            .FilterPrompt = "Año a Consultar"
            .FieldType = "NUMERO"
            .CompareOperator = "="
            .HelpId = CLS_AniosBAL.GetHelp_Anios
        End With

        objListPreguntas.Add(objParam)

        If objReporte.ActualizarPorChk Then

            lResult = objBO.Save(objReporte, objListPreguntas)

        End If

        ' lResult now holds the report Id, or Save's result, or 0, and becomes the key for the
        ' attachment below.
        If objReporte.Id > 0 Then lResult = objReporte.Id Else lResult = lResult

        If objReporte.ActualizarPorChk Then

            ' Guardata (Satellite = 0) gets the _Guardata resource and file name; every other
            ' satellite gets the plain Compras_Totales02 pair.
            Dim ReportFileAtach As Byte() = If(Satellite = 0, My.Resources.Compras_Totales02_Guardata, My.Resources.Compras_Totales02)
            Dim objFileAttachBO As New eBook.BusinessLayer.CLS_FileAttach
            Dim objFileAttach As eBook.EntityObjects.CLS_FileAttachInfo
            ' The attachment lookup and creation follow the same table-name and report-Id keying
            ' as the annual sales function.
            objFileAttach = objFileAttachBO.GetFileAttach("dbCONF_REPORTES", lResult, False)

            If objFileAttach Is Nothing OrElse objFileAttach.Id <= 0 Then
                objFileAttach = New eBook.EntityObjects.CLS_FileAttachInfo With {.ProgramSec = "dbCONF_REPORTES", .IdSec = lResult}
            End If

            objFileAttach.AttachDate = Now
            objFileAttach.FileName = If(Satellite = 0, "Compras_Totales02_Guardata.rpt", "Compras_Totales02.rpt")
            objFileAttach.FileData = ReportFileAtach

            objFileAttachBO.Save(objFileAttach)

        End If

        Return lResult

    End Function
#End Region


#Region "CLIENTE 80-20 de Ventas"


    Public Function GetOrCreateReportVentasCliente8020Generic(ByVal Satellite As Integer,
                                                              ByVal FieldMaestra As Satelites.Facturak.Entity.CLS_gMaestraInfo.FieldNames) As Integer


        Dim lResult As Integer = 0
        Dim DALCloud As New eBOOK.DataLayer.CLS_MAESTRA
        ' Customer 80-20 script takes only the satellite and the maestra field set.
        Dim vSQLScript As String = gMaestraDAL.GerReporteVentasClientes8020GenericScript(Satellite, FieldMaestra)
        Dim objBO As New eBook.BusinessLayer.CLS_ReportBAL

        Dim lNombreReporte As String = If(Satellite = 0, GetClientes8020Guardata, GetClientes8020AuditaNET)
        Dim objReporte As eBook.EntityObjects.CLS_ReportInfo = objBO.GetReport(lNombreReporte)

        If objReporte Is Nothing OrElse objReporte.Id <= 0 Then objReporte = New eBook.EntityObjects.CLS_ReportInfo

        With objReporte
            .Name = lNombreReporte
            .Description = String.Format("Formato de impresion {0}", If(Satellite = 0, "Guardata", "AuditaNET"))
            .ReportType = eBook.EntityObjects.CLS_ReportInfo.eReportType.SQL
            .SQLStatement = vSQLScript
        End With

        Dim objListPreguntas As New List(Of eBook.EntityObjects.CLS_ReportQuestionInfo)

        Dim objParam As New eBook.EntityObjects.CLS_ReportQuestionInfo
        ' Unlike the earlier reports, both dates here are mandatory and use '>=' for the start
        ' date and '<=' for the end date.
        With objParam
            .FilterName = "@FechaInicial"
            .FilterPrompt = "Fecha de Inicio"
            .FieldType = "FECHA"
            .CompareOperator = ">="
            .Obligatorio = True
        End With

        objListPreguntas.Add(objParam)

        Dim objParam2 As New eBook.EntityObjects.CLS_ReportQuestionInfo
        With objParam2
            .FilterName = "@FechaFinal"
            .FilterPrompt = "Fecha Final"
            .FieldType = "FECHA"
            .CompareOperator = "<="
            .Obligatorio = True
        End With

        objListPreguntas.Add(objParam2)

        If objReporte.ActualizarPorChk Then

            lResult = objBO.Save(objReporte, objListPreguntas)

        End If

        ' As in the annual functions, lResult is fixed here before it is used as the attachment
        ' key.
        If objReporte.Id > 0 Then lResult = objReporte.Id Else lResult = lResult

        If objReporte.ActualizarPorChk Then

            ' Satellite = 0 selects the Guardata 80-20 layout resource; any other value selects
            ' the plain one.
            Dim ReportFileAtach As Byte() = If(Satellite = 0, My.Resources.Ventas_Cliente_80_20_Guardata, My.Resources.Ventas_Cliente_80_20)
            Dim objFileAttachBO As New eBook.BusinessLayer.CLS_FileAttach
            Dim objFileAttach As eBook.EntityObjects.CLS_FileAttachInfo
            ' Finds the attachment already bound to this report, if any, by table name and report
            ' Id.
            objFileAttach = objFileAttachBO.GetFileAttach("dbCONF_REPORTES", lResult, False)

            If objFileAttach Is Nothing OrElse objFileAttach.Id <= 0 Then
                objFileAttach = New eBook.EntityObjects.CLS_FileAttachInfo With {.ProgramSec = "dbCONF_REPORTES", .IdSec = lResult}
            End If

            objFileAttach.AttachDate = Now
            objFileAttach.FileName = If(Satellite = 0, "Ventas_Cliente_80_20_Guardata.rpt", "Ventas_Cliente_80_20.rpt")
            objFileAttach.FileData = ReportFileAtach

            ' Saving the attachment does not change lResult, so the value returned is still the
            ' report Id or Save result computed above.
            objFileAttachBO.Save(objFileAttach)

        End If

        Return lResult

    End Function

#End Region

End Class
End Namespace
