' Registers Crystal report definitions and one OLAP cube in the report catalog. Satellite 0
' selects the Guardata variants and any other value selects the AuditaNET variants. Five of the
' six GetOrCreateReport methods follow one path. Each looks the report up by name through
' CLS_ReportBAL, reuses it or starts a new CLS_ReportInfo, and overwrites its name, description,
' type and SQL text. It then builds the prompt questions, saves, and stores the matching embedded
' .rpt bytes as an attachment keyed by the section "dbCONF_REPORTES" and the report id. The SQL
' comes from gMaestraDAL script builders fed with field-name mappings, or from a fixed EXEC
' statement. GetCreateClientSupplierCube relies on GetOrCreateReportClientSuplierGeneric for its
' report source id, and ImportarFenreVikGuardata hands its arguments straight to m_gMaestraDAL.
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer
Imports CLS_FileAttach = LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.CLS_FileAttach
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.InternalBooks
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.InternalBooks
Imports LORVAVEX.MINETRA.Satelites.Guardata.Core.DataLayer
Imports LORVAVEX.MINETRA.Satelites.Guardata.Core.EntityObjects

Namespace BusinessLayer
    Partial Public Class CLS_gMaestraBAL

#Region " Data Access Layer Injection "

#End Region

#Region "Methods"

        ''' <summary>
        ''' Returns the catalog id of the suppliers 80/20 report for the given satellite. The result
        ''' is 0 when Save is skipped and the object carries no positive Id.
        ''' </summary>
        Public Function GetOrCreateReportComprasProveedores8020Generic(ByVal Satellite As Integer, ByVal FieldMaestra As CLS_gMaestraInfo.FieldNames, ByVal FieldComprobante As CLS_gComprobanteInfo.FieldNames) As Integer
            Dim rtn As Integer = 0

            Dim LayoutBO As New CLS_MAESTRA

            ' The data layer generates the SQL text from the satellite and the two field-name
            ' mappings; the text is stored verbatim on the report below.
            Dim strSQL As String = gMaestraDAL.GerReporteComprasProveedores8020GenericScript(Satellite, FieldMaestra, FieldComprobante)

            Dim reportBO As New CLS_ReportBAL

            ' Satellite 0 picks the Guardata name; 1, 2, -1 or any other value picks the AuditaNET
            ' name. The same test later picks the description text, the resource bytes and the
            ' file name, so all of them stay paired with this name.
            Dim ReportName As String = If(Satellite = 0, GetProveedores8020Guardata, GetProveedores8020AuditaNET)
            Dim reportObj As CLS_ReportInfo = reportBO.GetReport(ReportName)

            ' A missing report and one with a non-positive Id are both handled as not found, and a
            ' fresh object is filled in instead. A found report keeps its Id and its
            ' ActualizarPorChk flag; only the fields set below are overwritten.
            If reportObj Is Nothing OrElse reportObj.Id <= 0 Then
                reportObj = New CLS_ReportInfo
            End If

            reportObj.Name = ReportName
            ' The description is rebuilt on every call from the satellite, so any other text on a
            ' found report is replaced on the object. The new text reaches storage only if Save
            ' runs.
            reportObj.Description = String.Format("Formato de impresion {0}", If(Satellite = 0, "Guardata", "AuditaNET"))
            reportObj.ReportType = CLS_ReportInfo.eReportType.Crystal
            reportObj.SQLStatement = strSQL

            ' Both date questions are mandatory. The start compares with >= and the end with <=,
            ' so both boundary dates fall inside the range.
            Dim filters As New List(Of CLS_ReportQuestionInfo)

            Dim filter1 As New CLS_ReportQuestionInfo
            Dim filter2 As CLS_ReportQuestionInfo

            With filter1
                .FilterName = "@FechaInicial"
                .FilterPrompt = "Fecha de Inicio"
                .FieldType = "FECHA"
                .CompareOperator = ">="
                .Obligatorio = True
            End With
            filters.Add(filter1)

            filter2 = New CLS_ReportQuestionInfo
            With filter2
                .FilterName = "@FechaFinal"
                .FilterPrompt = "Fecha Final"
                .FieldType = "FECHA"
                .CompareOperator = "<="
                .Obligatorio = True
            End With
            filters.Add(filter2)

            ' Save runs only when ActualizarPorChk is set on the report object. Otherwise the
            ' questions built above are never handed over, and the catalog row and attachment are
            ' not touched.
            If reportObj.ActualizarPorChk Then rtn = reportBO.Save(reportObj, filters)

            ' A positive Id takes precedence over Save's return value. Example: a found report
            ' with Id 15 returns 15 whether or not Save ran. A new object whose Id is still not
            ' positive returns what Save gave back, say 42, or 0 if Save was skipped.
            If reportObj.Id > 0 Then
                rtn = reportObj.Id
            Else
                rtn = rtn
            End If

            ' This repeats the same ActualizarPorChk test, so the .rpt layout is rewritten only
            ' together with the report row.
            If reportObj.ActualizarPorChk Then
                Dim ReportData As Byte() = If(Satellite = 0, My.Resources.Compras_Proveedores_80_20_Guardata, My.Resources.Compras_Proveedores_80_20)
                Dim fileattachBO As New CLS_FileAttach
                ' The attachment is looked up by the section name and the report id held in rtn. A
                ' found record is reused and refilled; otherwise a new record is linked to the
                ' report through ProgramSec and IdSec.
                Dim fileattachFO As CLS_FileAttachInfo = fileattachBO.GetFileAttach("dbCONF_REPORTES", rtn, False)

                If fileattachFO Is Nothing OrElse fileattachFO.Id <= 0 Then
                    fileattachFO = New CLS_FileAttachInfo With {
                        .ProgramSec = "dbCONF_REPORTES",
                        .IdSec = rtn
                    }
                End If

                ' AttachDate is reset to the current local time on every refresh.
                fileattachFO.AttachDate = Now
                ' The file name follows the same satellite test as the resource bytes above, so
                ' the two must be changed together.
                fileattachFO.FileName = If(Satellite = 0, "Compras_Proveedores_80_20_Guardata.rpt", "Compras_Proveedores_80_20.rpt")
                fileattachFO.FileData = ReportData

                fileattachBO.Save(fileattachFO)

            End If

            Return rtn

        End Function

        Public Function ImportarFenreVikGuardata(FHAINI As Integer, FHAFIN As Integer, m_Servidor As String, m_protocolo As String, m_puerto As String, m_Service_Name As String _
                                                    , m_database As String, m_usuario As String, m_password As String, Origen As String, PaqueteOracle As String, FuncionProveedores As String _
                                                    , Procedimiento As String, MultiEmpresa As Integer, LicenciaM As String, Id_proyecto As Integer _
                                                    , ConexionStringNuevo As String, TablaActiva As String, RFC_Empresa As String) As String


            ' Pass-through: every argument goes to m_gMaestraDAL in the same order, and its string
            ' result is returned unchanged with no checks made here.
            Return m_gMaestraDAL.ImportarFenreVikGuardata(FHAINI, FHAFIN, m_Servidor, m_protocolo, m_puerto, m_Service_Name, m_database, m_usuario, m_password,
                                                       Origen, PaqueteOracle, FuncionProveedores, Procedimiento, MultiEmpresa, LicenciaM, Id_proyecto,
                                                       ConexionStringNuevo, TablaActiva, RFC_Empresa)

        End Function

        ''' <summary>
        ''' Same flow as the suppliers report. The script builder also receives a detail-field
        ''' mapping, and the product 80/20 resources serve as the layout.
        ''' </summary>
        Public Function GetOrCreateReportComprasProductos8020Generic(ByVal Satellite As Integer, ByVal FieldMaestra As CLS_gMaestraInfo.FieldNames, ByVal FieldComprobante As CLS_gComprobanteInfo.FieldNames, ByVal FieldsComprobanteDet As CLS_gComprobanteDetalleInfo.FieldNames) As Integer
            Dim rtn As Integer = 0

            Dim LayoutBO As New CLS_MAESTRA

            ' The generated SQL depends on all four inputs, so each call may store different text
            ' for the same report name.
            Dim strSQL As String = gMaestraDAL.GerReporteComprasProductos8020GenericScript(Satellite, FieldMaestra, FieldComprobante, FieldsComprobanteDet)

            Dim reportBO As New CLS_ReportBAL

            Dim ReportName As String = If(Satellite = 0, GetComprasProductos8020Guardata, GetComprasProductos8020AuditaNET)
            Dim reportObj As CLS_ReportInfo = reportBO.GetReport(ReportName)

            If reportObj Is Nothing OrElse reportObj.Id <= 0 Then
                reportObj = New CLS_ReportInfo
            End If

            reportObj.Name = ReportName
            reportObj.Description = String.Format("Formato de impresion {0}", If(Satellite = 0, "Guardata", "AuditaNET"))
            reportObj.ReportType = CLS_ReportInfo.eReportType.Crystal
            reportObj.SQLStatement = strSQL

            Dim filters As New List(Of CLS_ReportQuestionInfo)

            Dim filter1 As New CLS_ReportQuestionInfo
            Dim filter2 As CLS_ReportQuestionInfo

            With filter1
                .FilterName = "@FechaInicial"
                .FilterPrompt = "Fecha de Inicio"
                .FieldType = "FECHA"
                .CompareOperator = ">="
                .Obligatorio = True
            End With
            filters.Add(filter1)

            filter2 = New CLS_ReportQuestionInfo
            With filter2
                .FilterName = "@FechaFinal"
                .FilterPrompt = "Fecha Final"
                .FieldType = "FECHA"
                .CompareOperator = "<="
                .Obligatorio = True
            End With
            filters.Add(filter2)

            If reportObj.ActualizarPorChk Then rtn = reportBO.Save(reportObj, filters)

            If reportObj.Id > 0 Then
                rtn = reportObj.Id
            Else
                rtn = rtn
            End If

            If reportObj.ActualizarPorChk Then
                ' Guardata uses the Guardata-suffixed resource, and other satellites use the
                ' unsuffixed one. The file name set below mirrors this choice.
                Dim ReportData As Byte() = If(Satellite = 0, My.Resources.Compras_Producto_80_20_05_Guardata, My.Resources.Compras_Producto_80_20_05)
                Dim fileattachBO As New CLS_FileAttach
                Dim fileattachFO As CLS_FileAttachInfo = fileattachBO.GetFileAttach("dbCONF_REPORTES", rtn, False)

                If fileattachFO Is Nothing OrElse fileattachFO.Id <= 0 Then
                    fileattachFO = New CLS_FileAttachInfo With {
                        .ProgramSec = "dbCONF_REPORTES",
                        .IdSec = rtn
                    }
                End If

                fileattachFO.AttachDate = Now
                fileattachFO.FileName = If(Satellite = 0, "Compras_Producto_80_20_05_Guardata.rpt", "Compras_Producto_80_20_05.rpt")
                fileattachFO.FileData = ReportData

                fileattachBO.Save(fileattachFO)

            End If

            Return rtn

        End Function

        ''' <summary>
        ''' Builds the yearly income-versus-expense report. Its SQL is a fixed stored-procedure call
        ''' rather than a generated script, and it asks only for a year.
        ''' </summary>
        Public Function GetOrCreateReportIngresosVsEgresosGeneric(ByVal Satellite As Integer) As Integer
            Dim rtn As Integer = 0

            Dim LayoutBO As New CLS_MAESTRA

            ' The @ANIO after the equals sign is a placeholder answered by the "@ANIO" question
            ' added below, so that question's FilterName must match it.
            Dim strSQL As String = If(Satellite = 0, "EXEC [DBO].[usp_GUARDATA_GET_COMPRAS_TOTALES] @ANIO = @ANIO", "EXEC [DBO].[usp_AUDITANET_GET_COMPRAS_TOTALES] @ANIO = @ANIO")

            Dim reportBO As New CLS_ReportBAL

            Dim ReportName As String = If(Satellite = 0, GetIngresoVsEgresoAnualGuardata, GetIngresoVsEgresoAnualAuditaNET)
            Dim reportObj As CLS_ReportInfo = reportBO.GetReport(ReportName)

            If reportObj Is Nothing OrElse reportObj.Id <= 0 Then
                reportObj = New CLS_ReportInfo
            End If

            reportObj.Name = ReportName
            reportObj.Description = String.Format("Formato de impresion {0}", If(Satellite = 0, "Guardata", "AuditaNET"))
            reportObj.ReportType = CLS_ReportInfo.eReportType.Crystal
            reportObj.SQLStatement = strSQL

            Dim filters As New List(Of CLS_ReportQuestionInfo)

            Dim filter1 As New CLS_ReportQuestionInfo

            With filter1
                .FilterName = "@ANIO"
                .FilterPrompt = "Año"
                ' NUMERO with "=" asks for one exact year rather than a range.
                .FieldType = "NUMERO"
                .CompareOperator = "="
                .Obligatorio = True
            End With
            filters.Add(filter1)

            If reportObj.ActualizarPorChk Then rtn = reportBO.Save(reportObj, filters)

            If reportObj.Id > 0 Then
                rtn = reportObj.Id
            Else
                rtn = rtn
            End If

            If reportObj.ActualizarPorChk Then
                ' The two variants do not share a base name here: Guardata uses
                ' ResumenIngresoVsEgreso03_Guardata and other satellites use
                ' ResumenIngresoVsEgreso02. The file name below follows the same pair.
                Dim ReportData As Byte() = If(Satellite = 0, My.Resources.ResumenIngresoVsEgreso03_Guardata, My.Resources.ResumenIngresoVsEgreso02)
                Dim fileattachBO As New CLS_FileAttach
                Dim fileattachFO As CLS_FileAttachInfo = fileattachBO.GetFileAttach("dbCONF_REPORTES", rtn, False)

                If fileattachFO Is Nothing OrElse fileattachFO.Id <= 0 Then
                    fileattachFO = New CLS_FileAttachInfo With {
                        .ProgramSec = "dbCONF_REPORTES",
                        .IdSec = rtn
                    }
                End If

                fileattachFO.AttachDate = Now
                fileattachFO.FileName = If(Satellite = 0, "ResumenIngresoVsEgreso03_Guardata.rpt", "ResumenIngresoVsEgreso02.rpt")
                fileattachFO.FileData = ReportData

                fileattachBO.Save(fileattachFO)

            End If

            Return rtn
        End Function

        ''' <summary>
        ''' Sales-by-product 80/20 report. The script builder receives only the master and detail
        ''' mappings, with no comprobante mapping, and the prompts are the same date range used by
        ''' the purchase reports.
        ''' </summary>
        Public Function GetOrCreateReportVentasProducto8020Generic(ByVal Satellite As Integer, ByVal FieldMaestra As CLS_gMaestraInfo.FieldNames, ByVal FieldsComprobanteDet As CLS_gComprobanteDetalleInfo.FieldNames) As Integer
            Dim rtn As Integer = 0

            Dim LayoutBO As New CLS_MAESTRA

            Dim strSQL As String = gMaestraDAL.GerReporteVentasProductos8020GenericScript(Satellite, FieldMaestra, FieldsComprobanteDet)

            Dim reportBO As New CLS_ReportBAL

            Dim ReportName As String = If(Satellite = 0, GetVentasProductos8020Guardata, GetVentasProductos8020AuditaNET)
            Dim reportObj As CLS_ReportInfo = reportBO.GetReport(ReportName)

            If reportObj Is Nothing OrElse reportObj.Id <= 0 Then
                reportObj = New CLS_ReportInfo
            End If

            reportObj.Name = ReportName
            reportObj.Description = String.Format("Formato de impresion {0}", If(Satellite = 0, "Guardata", "AuditaNET"))
            reportObj.ReportType = CLS_ReportInfo.eReportType.Crystal
            reportObj.SQLStatement = strSQL

            Dim filters As New List(Of CLS_ReportQuestionInfo)

            Dim filter1 As New CLS_ReportQuestionInfo
            Dim filter2 As CLS_ReportQuestionInfo

            With filter1
                .FilterName = "@FechaInicial"
                .FilterPrompt = "Fecha de Inicio"
                .FieldType = "FECHA"
                .CompareOperator = ">="
                .Obligatorio = True
            End With
            filters.Add(filter1)

            filter2 = New CLS_ReportQuestionInfo
            With filter2
                .FilterName = "@FechaFinal"
                .FilterPrompt = "Fecha Final"
                .FieldType = "FECHA"
                .CompareOperator = "<="
                .Obligatorio = True
            End With
            filters.Add(filter2)

            If reportObj.ActualizarPorChk Then rtn = reportBO.Save(reportObj, filters)

            If reportObj.Id > 0 Then
                rtn = reportObj.Id
            Else
                rtn = rtn
            End If

            If reportObj.ActualizarPorChk Then
                ' Resource choice mirrors the file name below: Ventas_Producto_80_20_Guardata for
                ' satellite 0, Ventas_Producto_80_20 otherwise.
                Dim ReportData As Byte() = If(Satellite = 0, My.Resources.Ventas_Producto_80_20_Guardata, My.Resources.Ventas_Producto_80_20)
                Dim fileattachBO As New CLS_FileAttach
                Dim fileattachFO As CLS_FileAttachInfo = fileattachBO.GetFileAttach("dbCONF_REPORTES", rtn, False)

                If fileattachFO Is Nothing OrElse fileattachFO.Id <= 0 Then
                    fileattachFO = New CLS_FileAttachInfo With {
                        .ProgramSec = "dbCONF_REPORTES",
                        .IdSec = rtn
                    }
                End If

                fileattachFO.AttachDate = Now
                fileattachFO.FileName = If(Satellite = 0, "Ventas_Producto_80_20_Guardata.rpt", "Ventas_Producto_80_20.rpt")
                fileattachFO.FileData = ReportData

                fileattachBO.Save(fileattachFO)

            End If

            Return rtn

        End Function

        ''' <summary>
        ''' Yearly product report. It prompts for an ORIGEN text and a year instead of a date range,
        ''' and its script uses all three field mappings.
        ''' </summary>
        Public Function GetOrCreateReportProductsAnual2Generic(ByVal Satellite As Integer, ByVal FieldMaestra As CLS_gMaestraInfo.FieldNames, ByVal FieldComprobante As CLS_gComprobanteInfo.FieldNames, ByVal FieldsComprobanteDet As CLS_gComprobanteDetalleInfo.FieldNames) As Integer
            Dim rtn As Integer = 0

            Dim LayoutBO As New CLS_MAESTRA

            Dim strSQL As String = gMaestraDAL.GerReporteProductsAnual2GenericScript(Satellite, FieldMaestra, FieldComprobante, FieldsComprobanteDet)

            Dim reportBO As New CLS_ReportBAL

            Dim ReportName As String = If(Satellite = 0, GetProductosAnual2Guardata, GetProductosAnual2AuditaNET)
            Dim reportObj As CLS_ReportInfo = reportBO.GetReport(ReportName)

            If reportObj Is Nothing OrElse reportObj.Id <= 0 Then
                reportObj = New CLS_ReportInfo
            End If

            reportObj.Name = ReportName
            reportObj.Description = String.Format("Formato de impresion {0}", If(Satellite = 0, "Guardata", "AuditaNET"))
            reportObj.ReportType = CLS_ReportInfo.eReportType.Crystal
            reportObj.SQLStatement = strSQL

            Dim filters As New List(Of CLS_ReportQuestionInfo)

            Dim filter1 As New CLS_ReportQuestionInfo
            Dim filter2 As CLS_ReportQuestionInfo

            With filter1
                .FilterName = "@ORIGEN"
                .FilterPrompt = "ORIGEN"
                .FieldType = "TEXTO"
                .CompareOperator = "="
                .Obligatorio = True
                ' The ORIGEN question takes its help id from GetOrCreateReportHelp. That call runs
                ' every time this method runs, before the ActualizarPorChk test decides whether
                ' anything is saved.
                .HelpId = GetOrCreateReportHelp()
            End With
            filters.Add(filter1)

            filter2 = New CLS_ReportQuestionInfo
            With filter2
                .FilterName = "@ANIO"
                .FilterPrompt = "AÑO"
                .FieldType = "NUMERO"
                .CompareOperator = "="
                .Obligatorio = True
            End With
            filters.Add(filter2)

            If reportObj.ActualizarPorChk Then rtn = reportBO.Save(reportObj, filters)

            If reportObj.Id > 0 Then
                rtn = reportObj.Id
            Else
                rtn = rtn
            End If

            If reportObj.ActualizarPorChk Then
                ' The resource prefix gdt is used for satellite 0 and aud for other satellites;
                ' the file name below uses the same prefixes.
                Dim ReportData As Byte() = If(Satellite = 0, My.Resources.rpt_gdt_products01_0_2, My.Resources.rpt_aud_products01_0_2)
                Dim fileattachBO As New CLS_FileAttach
                Dim fileattachFO As CLS_FileAttachInfo = fileattachBO.GetFileAttach("dbCONF_REPORTES", rtn, False)

                If fileattachFO Is Nothing OrElse fileattachFO.Id <= 0 Then
                    fileattachFO = New CLS_FileAttachInfo With {
                        .ProgramSec = "dbCONF_REPORTES",
                        .IdSec = rtn
                    }
                End If

                fileattachFO.AttachDate = Now
                fileattachFO.FileName = If(Satellite = 0, "rpt_gdt_products01_0_2.rpt", "rpt_aud_products01_0_2.rpt")
                fileattachFO.FileData = ReportData

                fileattachBO.Save(fileattachFO)

            End If

            Return rtn

        End Function

        ''' <summary>
        ''' Returns the id from Save for the client/supplier yearly summary report, which serves as
        ''' the report source for the OLAP cube. Unlike the other report methods it stores no .rpt
        ''' attachment and does not test ActualizarPorChk.
        ''' </summary>
        Public Function GetOrCreateReportClientSuplierGeneric(ByVal Satellite As Integer, ByVal FieldMaestra As CLS_gMaestraInfo.FieldNames) As Integer

            Dim rtn As Integer = 0

            Dim LayoutBO As New CLS_MAESTRA

            Dim strSQL As String = gMaestraDAL.GerReporteClientSuplierGenericScript(Satellite, FieldMaestra)

            Dim reportBO As New CLS_ReportBAL

            Dim ReportName As String = If(Satellite = 0, GetClientSupplierRepCubeGuardata, GetClientSupplierRepCubeAuditaNET)
            Dim reportObj As CLS_ReportInfo = reportBO.GetReport(ReportName)

            If reportObj Is Nothing OrElse reportObj.Id <= 0 Then
                reportObj = New CLS_ReportInfo
            End If

            reportObj.Name = ReportName
            ' The description text differs from the other reports but still ends with the
            ' satellite label chosen by the same Satellite = 0 test.
            reportObj.Description = String.Format("Reporte resumen anual de clientes y proveedores {0}", If(Satellite = 0, "Guardata", "AuditaNET"))
            reportObj.ReportType = CLS_ReportInfo.eReportType.Crystal
            reportObj.SQLStatement = strSQL

            Dim filters As New List(Of CLS_ReportQuestionInfo)

            ' reportObj is never Nothing at this point, because a missing report was replaced
            ' above. The questions are therefore built and Save runs on every call.
            If reportObj IsNot Nothing Or reportObj.Id <= 0 Then

                Dim filter1 As New CLS_ReportQuestionInfo
                Dim filter2 As CLS_ReportQuestionInfo

                ' Question order here is year first, then ORIGEN, the reverse of the yearly
                ' products report.
                With filter1
                    .FilterName = "@ANIO"
                    .FilterPrompt = "Año"
                    .FieldType = "NUMERO"
                    .CompareOperator = "="
                    .Obligatorio = True
                End With
                filters.Add(filter1)

                filter2 = New CLS_ReportQuestionInfo
                With filter2
                    .FilterName = "@ORIGEN"
                    .FilterPrompt = "Origen"
                    .FieldType = "TEXTO"
                    .CompareOperator = "="
                    .Obligatorio = True
                    ' As in the yearly products report, the ORIGEN prompt's help id comes from
                    ' GetOrCreateReportHelp, called on each run.
                    .HelpId = GetOrCreateReportHelp()
                End With
                filters.Add(filter2)

                ' rtn is Save's return value taken as is; a positive Id on the object does not
                ' replace it as in the other report methods.
                rtn = reportBO.Save(reportObj, filters)

            Else
                rtn = reportObj.Id
            End If

            Return rtn

        End Function

        ''' <summary>
        ''' Creates the client/supplier cube only when a lookup by name finds none. An existing
        ''' cube, its report source and its layout are left untouched. Any exception is passed on
        ''' to the caller; otherwise the result is Nothing.
        ''' </summary>
        Public Function GetCreateClientSupplierCube(ByVal Satellite As Integer, ByVal FieldMaestra As CLS_gMaestraInfo.FieldNames) As Object

            Try

                ' Only Name is set on the probe object passed to FindBy. Any non-empty result, of
                ' whatever size, counts as the cube already existing.
                Dim reportCubeObj As New CLS_OLAPCubeInfo With
                    {.Name = If(Satellite = 0, GetClientSupplierCubeGuardata, GetClientSupplierCubeAuditaNET)}

                Dim reportCubeBO As New CLS_OLAPCube

                Dim reportCubes As New List(Of CLS_OLAPCubeInfo)

                reportCubes = reportCubeBO.FindBy(reportCubeObj)

                If reportCubes Is Nothing OrElse reportCubes.Count <= 0 Then

                    Dim id As Integer = 0
                    reportCubeObj = New CLS_OLAPCubeInfo

                    reportCubeObj.Name = If(Satellite = 0, GetClientSupplierCubeGuardata, GetClientSupplierCubeAuditaNET)
                    reportCubeObj.Description = reportCubeObj.Name
                    ' The report source must exist before the cube is saved, since its id is
                    ' stored on the cube. This call saves that report again each time a cube is
                    ' created.
                    reportCubeObj.ReportSourceId = GetOrCreateReportClientSuplierGeneric(Satellite, FieldMaestra)
                    reportCubeObj.AllowExportExcel = True
                    reportCubeObj.AllowPrintPreview = True
                    ' Save's return value becomes the cube id, and the layout attachment below is
                    ' linked to the cube through it.
                    id = reportCubeBO.Save(reportCubeObj)

                    reportCubeObj.Id = id

                    reportCubeObj.AllowExportExcel = True
                    reportCubeObj.AllowPrintPreview = True

                    Dim myFileStorage As New CLS_FileAttach
                    ' The layout is stored under section OlapCubeLayout with IdSec set to the new
                    ' cube id and the fixed file name "layout". The resource is a string, so it is
                    ' encoded as UTF-8 bytes for FileData.
                    Dim layoutFO As New CLS_FileAttachInfo With {.ProgramSec = "OlapCubeLayout",
                                                                 .IdSec = id,
                                                                 .AttachDate = Date.Now,
                                                                 .FileName = "layout",
                                                                 .FileData = System.Text.Encoding.UTF8.GetBytes(My.Resources.OlapCube20150804171813)}
                    myFileStorage.Save(layoutFO)
                End If

            Catch ex As Exception
                Throw
            End Try

            Return Nothing

        End Function

#End Region

    End Class
End Namespace
