' Builds and registers SQL-based report definitions for the eBook report engine, plus one import
' pass-through and one help-id lookup. Each GetOrCreate function follows the same sequence. It
' gets the SQL text, from gMaestraDAL or from a message resource. It looks up the stored report by
' name through CLS_ReportBAL and fills in name, description, type and SQL. It builds a list of
' question filters. When report.ActualizarPorChk is true, it saves the report with those filters
' and writes a .rpt attachment row keyed by the report id. Satellite picks the variant: 0 selects
' the CFDI resources and file names, any other value the cheque ones. The returned integer is the
' report id, or 0 when none was found or produced.
Imports LORVAVEX.EXCELL.OleDb.Utilities
Imports LORVAVEX.MINETRA.DLL.Functions.Forms
Imports LORVAVEX.MINETRA.CoreFoundation


Namespace Business
    ''' <summary>Clase de lógica de negocios para el manejo de Información de <c>gMaestra</c></summary>
    ''' <remarks>Facturación Electronica
    ''' Creada: 20/03/2019</remarks>
    Partial Public Class CLS_gMaestraBAL

#Region "Propiedades"

#End Region
#Region "Reportes"
        ''' <summary>funcion que NO guardar un reporte anual de ventas por mes</summary>
        ''' <returns>Entero con el valor del identificador del reporte asi como tambien genera los filtros que este coupa.</returns>
        Public Function GetOrCreateGetReporteVentasAnualGeneric(ByVal Satellite As Integer, ByVal FieldMaestra As Entity.CLS_gMaestraInfo.FieldNames, ByVal FieldComprobante As Entity.CLS_gComprobanteInfo.FieldNames) As Integer
            ' idRestult ends as report.Id when the report object has a positive Id. Otherwise it
            ' holds whatever Save returned, or this initial 0 when Save did not run.
            Dim idRestult As Integer = 0

            Dim Bd As New CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA()

            ' The three field-name sets are handed to the data layer, which produces the SQL text.
            ' The table column names in the query therefore come from the caller's FieldNames
            ' objects, not from this class.
            Dim Script As String = Me.gMaestraDAL.GerReporteVentasAnualScript(Satellite, FieldMaestra, FieldComprobante)

            Dim reportBal As New CoreFoundation.eBook.BusinessLayer.CLS_ReportBAL
            ' The chosen name is both the lookup key for GetReport and the value written back to
            ' report.Name. Changing these resources changes which stored report is found on the
            ' next call.
            Dim reportName As String = If(Satellite = 0,
                                          My.Messages.ReportVentasAnual_ReportName_CFDI, My.Messages.ReportVentasAnual_ReportName_CHQ)
            Dim report As eBook.EntityObjects.CLS_ReportInfo = reportBal.GetReport(reportName)

            ' A Nothing result and a result with Id <= 0 are handled the same way. A blank
            ' CLS_ReportInfo replaces them, so the assignments below fill either the stored report
            ' or a new one.
            If report Is Nothing OrElse report.Id <= 0 Then
                report = New eBook.EntityObjects.CLS_ReportInfo
            End If

            ' Name, description, type and SQL are reassigned on every call, overwriting what the
            ' stored report held. They reach storage only through the Save call further down.
            report.Name = reportName
            ' The description resource is used as a format string, and the satellite-specific
            ' label is passed as its single argument.
            report.Description = String.Format(My.Messages.GetOrCreateGetReporteVentasAnualGeneric_ReportDescription,
                                               If(Satellite = 0,
                                                  My.Messages.GetOrCreateGetReporteVentasAnualGeneric_ReportName1, My.Messages.GetOrCreateGetReporteVentasAnualGeneric_ReportName2))
            ' Marking the report as SQL type ties it to SQLStatement, which receives the script
            ' from the data layer.
            report.ReportType = eBook.EntityObjects.CLS_ReportInfo.eReportType.SQL
            report.SQLStatement = Script

            ' Aqui sigue complicado !!!  Creaemos los filtros y los valroes por default
            Dim filterList As New List(Of eBook.EntityObjects.CLS_ReportQuestionInfo)
            ' The single question for this report takes its name, prompt, control type and
            ' operator from resources. Its help list comes from
            ' DefaultBooks.Country.GetOrCreateHelp, which runs on every call whether or not the
            ' report is saved.
            Dim filter As New eBook.EntityObjects.CLS_ReportQuestionInfo
            filter.FilterName = My.Messages.GetOrCreateGetReporteVentasAnualGeneric_Name1
            filter.FilterPrompt = My.Messages.GetOrCreateGetReporteVentasAnualGeneric_Prompt1
            filter.FieldType = My.Messages.GetOrCreateGetReporteVentasAnualGeneric_eBookControlType1
            filter.CompareOperator = My.Messages.GetOrCreateGetReporteVentasAnualGeneric_eBookOperator1
            filter.HelpId = eBook.BusinessLayer.DefaultBooks.Country.GetOrCreateHelp
            filterList.Add(filter)


            ' Report and filters are persisted only when the report's ActualizarPorChk flag is
            ' set. When it is false, every assignment above stays on the in-memory object and the
            ' filter list is dropped.
            If report.ActualizarPorChk Then
                idRestult = reportBal.Save(report, filterList)
            End If

            ' A positive report.Id wins over Save's return value. For example, a stored report
            ' with Id 15 returns 15 even without saving. A new report whose Id stays 0 returns
            ' Save's result, or 0 if Save was skipped.
            If report.Id > 0 Then
                idRestult = report.Id
            Else
                idRestult = idRestult
            End If

            Dim fileAttach As eBook.EntityObjects.CLS_FileAttachInfo
            ' The attachment step is gated by the same flag as Save, so an attachment row is
            ' written only on calls where the report itself was saved.
            If report.ActualizarPorChk Then
                ' xmlData is never filled, so the attachment saved below carries a file name and
                ' date with FileData set to Nothing.
                Dim xmlData As Byte() = Nothing

                ' Grabamos el documento original
                Dim itemFileAttachBal As New eBook.BusinessLayer.CLS_FileAttach
                ' The attachment is looked up by the Reports program name together with the report
                ' id. Each report therefore maps to one attachment row that later calls reuse.
                fileAttach = itemFileAttachBal.GetFileAttach(eBook.DataLayer.Program.Reports.Name, idRestult, False) ' NO trajemos el binario
                If fileAttach Is Nothing OrElse fileAttach.Id <= 0 Then
                    ' A new attachment gets ProgramSec and IdSec equal to the key values used in
                    ' the lookup above. If idRestult is 0 here, the new row is keyed to id 0.
                    fileAttach = New eBook.EntityObjects.CLS_FileAttachInfo With {.ProgramSec = eBook.DataLayer.Program.Reports.Name, .IdSec = idRestult}
                End If
                ' The attachment date is reset to the local current time on every saving call,
                ' including when an existing row is reused.
                fileAttach.AttachDate = Now()

                ' The .rpt file name distinguishes the two satellites: 0 gives VentasAnual.rpt,
                ' any other value VentasAnualCheques.rpt.
                fileAttach.FileName = If(Satellite = 0, "VentasAnual.rpt", "VentasAnualCheques.rpt")

                fileAttach.FileData = xmlData
                itemFileAttachBal.Save(fileAttach)
            End If

            ' The id is returned even when nothing was saved, so callers receive the existing
            ' report's id or 0.
            Return idRestult
        End Function

        ''' <summary>funcion que NO guardar un reporte anual de comrpas por mes</summary>
        ''' <returns>Entero con el valor del identificador del reporte asi como tambien genera los filtros que este coupa.</returns>
        Public Function GetOrCreateGetReporteComprasAnualGeneric(ByVal Satellite As Integer, ByVal FieldMaestra As Entity.CLS_gMaestraInfo.FieldNames, ByVal FieldComprobante As Entity.CLS_gComprobanteInfo.FieldNames) As Integer
            ' Same sequence as the annual sales function, but with the purchases script, the
            ' purchase report names and purchase file names.
            Dim idRestult As Integer = 0

            Dim Bd As New CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA()

            ' The purchases SQL comes from the data layer's annual purchases script, built from
            ' the same two field-name sets as the sales one.
            Dim Script As String = Me.gMaestraDAL.GerReporteComprasAnualScript(Satellite, FieldMaestra, FieldComprobante)

            Dim reportBal As New CoreFoundation.eBook.BusinessLayer.CLS_ReportBAL
            ' Purchase report names use their own resource pair, so the sales and purchase reports
            ' are stored as separate records.
            Dim reportName As String = If(Satellite = 0,
                                          My.Messages.GetOrCreateGetReporteComprasAnualGeneric_ReportName1, My.Messages.GetOrCreateGetReporteComprasAnualGeneric_ReportName2)
            Dim report As eBook.EntityObjects.CLS_ReportInfo = reportBal.GetReport(reportName)

            If report Is Nothing OrElse report.Id <= 0 Then
                report = New eBook.EntityObjects.CLS_ReportInfo
            End If

            report.Name = reportName
            ' The description reuses the format text and satellite labels of the annual sales
            ' report. Only name, SQL and file name tell the two reports apart.
            report.Description = String.Format(My.Messages.GetOrCreateGetReporteVentasAnualGeneric_ReportDescription,
                                               If(Satellite = 0,
                                                  My.Messages.GetOrCreateGetReporteVentasAnualGeneric_ReportName1, My.Messages.GetOrCreateGetReporteVentasAnualGeneric_ReportName2))
            report.ReportType = eBook.EntityObjects.CLS_ReportInfo.eReportType.SQL
            report.SQLStatement = Script

            ' Aqui sigue complicado !!!  Creaemos los filtros y los valroes por default
            Dim filterList As New List(Of eBook.EntityObjects.CLS_ReportQuestionInfo)
            ' The question is built exactly like the annual sales one, including the country help
            ' list.
            Dim filter As New eBook.EntityObjects.CLS_ReportQuestionInfo
            filter.FilterName = My.Messages.GetOrCreateGetReporteVentasAnualGeneric_Name1
            filter.FilterPrompt = My.Messages.GetOrCreateGetReporteVentasAnualGeneric_Prompt1
            filter.FieldType = My.Messages.GetOrCreateGetReporteVentasAnualGeneric_eBookControlType1
            filter.CompareOperator = My.Messages.GetOrCreateGetReporteVentasAnualGeneric_eBookOperator1
            filter.HelpId = eBook.BusinessLayer.DefaultBooks.Country.GetOrCreateHelp
            filterList.Add(filter)


            ' As in the sales version, saving happens only when ActualizarPorChk is true on the
            ' fetched or new report object.
            If report.ActualizarPorChk Then
                idRestult = reportBal.Save(report, filterList)
            End If

            ' Id resolution follows the same order: a positive report.Id first, then Save's
            ' result, then 0.
            If report.Id > 0 Then
                idRestult = report.Id
            Else
                idRestult = idRestult
            End If

            Dim fileAttach As eBook.EntityObjects.CLS_FileAttachInfo
            If report.ActualizarPorChk Then
                Dim xmlData As Byte() = Nothing

                ' Grabamos el documento original
                Dim itemFileAttachBal As New eBook.BusinessLayer.CLS_FileAttach
                ' Attachment lookup uses the same Reports program key and the resolved report id.
                fileAttach = itemFileAttachBal.GetFileAttach(eBook.DataLayer.Program.Reports.Name, idRestult, False) ' NO trajemos el binario
                If fileAttach Is Nothing OrElse fileAttach.Id <= 0 Then
                    fileAttach = New eBook.EntityObjects.CLS_FileAttachInfo With {.ProgramSec = eBook.DataLayer.Program.Reports.Name, .IdSec = idRestult}
                End If
                fileAttach.AttachDate = Now()

                ' Satellite 0 stores ComprasAnual.rpt, any other value ComprasAnualCheques.rpt.
                fileAttach.FileName = If(Satellite = 0, "ComprasAnual.rpt", "ComprasAnualCheques.rpt")

                fileAttach.FileData = xmlData
                itemFileAttachBal.Save(fileAttach)
            End If

            Return idRestult
        End Function

        ''' <returns>Entero con el valor del identificador del reporte asi como tambien genera los filtros que este coupa.</returns>
        Public Function GetOrCreateReportVentasCliente8020Generic(ByVal Satellite As Integer, ByVal FieldMaestra As Entity.CLS_gMaestraInfo.FieldNames) As Integer
            ' Builds the client 80/20 sales report. Only the master-table field names reach the
            ' data layer, and two mandatory questions are created instead of one.
            Dim idRestult As Integer = 0

            Dim Bd As New CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA()

            ' The script builder receives only the satellite and master field names, unlike the
            ' annual reports, which also pass comprobante fields.
            Dim Script As String = Me.gMaestraDAL.GerReporteVentasClientes8020GenericScript(Satellite, FieldMaestra)

            Dim reportBal As New CoreFoundation.eBook.BusinessLayer.CLS_ReportBAL
            ' CFDI and cheque variants have separate names, so each is looked up and stored as its
            ' own report.
            Dim reportName As String = If(Satellite = 0,
                                          My.Messages.ReportVentasClientes8020_ReportName_CFDI, My.Messages.ReportVentasClientes8020_ReportName_CHQ)
            Dim report As eBook.EntityObjects.CLS_ReportInfo = reportBal.GetReport(reportName)

            If report Is Nothing OrElse report.Id <= 0 Then
                report = New eBook.EntityObjects.CLS_ReportInfo
            End If

            report.Name = reportName
            report.Description = String.Format(My.Messages.GetOrCreateGetReporteVentasAnualGeneric_ReportDescription,
                                               If(Satellite = 0,
                                                  My.Messages.GetOrCreateGetReporteVentasAnualGeneric_ReportName1, My.Messages.GetOrCreateGetReporteVentasAnualGeneric_ReportName2))
            report.ReportType = eBook.EntityObjects.CLS_ReportInfo.eReportType.SQL
            report.SQLStatement = Script

            ' Aqui sigue complicado !!!  Creaemos los filtros y los valroes por default
            Dim filterList As New List(Of eBook.EntityObjects.CLS_ReportQuestionInfo)
            ' The first question targets the client id column with a Like comparison on a textbox,
            ' marked Obligatorio, with no help list attached.
            Dim filter As New eBook.EntityObjects.CLS_ReportQuestionInfo
            filter.FilterName = My.Messages.ReportColunm_IdCliente
            filter.FilterPrompt = My.Messages.ReportColunm_NombreCliente
            filter.FieldType = My.Messages.eBook_Control_Textbox
            filter.CompareOperator = My.Messages.eBook_Operator_Like
            filter.Obligatorio = True
            filterList.Add(filter)

            ' The second question targets the branch id with an Equals comparison, also mandatory.
            ' The two questions are added to the list in this order.
            Dim filter2 As New eBook.EntityObjects.CLS_ReportQuestionInfo
            filter2.FilterName = My.Messages.ReportColunm_IDSucursal
            filter2.FilterPrompt = My.Messages.ReportColunm_NombreSucursal
            filter2.FieldType = My.Messages.eBook_Control_Textbox
            filter2.CompareOperator = My.Messages.eBook_Operator_Equals
            filter2.Obligatorio = True
            filterList.Add(filter2)


            ' Both questions are persisted together with the report in one Save call, only when
            ' ActualizarPorChk is set.
            If report.ActualizarPorChk Then
                idRestult = reportBal.Save(report, filterList)
            End If

            ' A positive report.Id takes precedence over the value Save returned.
            If report.Id > 0 Then
                idRestult = report.Id
            Else
                idRestult = idRestult
            End If

            Dim fileAttach As eBook.EntityObjects.CLS_FileAttachInfo
            If report.ActualizarPorChk Then
                Dim xmlData As Byte() = Nothing

                ' Grabamos el documento original
                Dim itemFileAttachBal As New eBook.BusinessLayer.CLS_FileAttach
                ' The attachment row is keyed by the Reports program name and the id resolved
                ' above.
                fileAttach = itemFileAttachBal.GetFileAttach(eBook.DataLayer.Program.Reports.Name, idRestult, False) ' NO trajemos el binario
                If fileAttach Is Nothing OrElse fileAttach.Id <= 0 Then
                    fileAttach = New eBook.EntityObjects.CLS_FileAttachInfo With {.ProgramSec = eBook.DataLayer.Program.Reports.Name, .IdSec = idRestult}
                End If
                fileAttach.AttachDate = Now()

                ' Both branches produce the same file name, so the attachment name does not vary
                ' with Satellite for this report.
                fileAttach.FileName = If(Satellite = 0, "ReporteVentasCliente8020.rpt", "ReporteVentasCliente8020.rpt")

                fileAttach.FileData = xmlData
                itemFileAttachBal.Save(fileAttach)
            End If

            Return idRestult
        End Function
        ''' <returns>Entero con el valor del identificador del reporte asi como tambien genera los filtros que este coupa.</returns>
        Public Function GetOrCreateReportComprasProveedores8020Generic(ByVal Satellite As Integer, ByVal FieldMaestra As Entity.CLS_gMaestraInfo.FieldNames, ByVal FieldComprobante As Entity.CLS_gComprobanteInfo.FieldNames) As Integer
            Dim idRestult As Integer = 0

            Dim Bd As New CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA()

            ' Builds the supplier 80/20 purchases report. The script uses master and comprobante
            ' field names, and the questions match the client 80/20 report.
            Dim Script As String = Me.gMaestraDAL.GerReporteComprasProveedores8020GenericScript(Satellite, FieldMaestra, FieldComprobante)

            Dim reportBal As New CoreFoundation.eBook.BusinessLayer.CLS_ReportBAL
            ' Names come from the supplier purchase resources, one per satellite.
            Dim reportName As String = If(Satellite = 0,
                                          My.Messages.ReportComprasProveedores_ReportName_CFDI, My.Messages.ReportComprasProveedores_ReportName_CHQ)
            Dim report As eBook.EntityObjects.CLS_ReportInfo = reportBal.GetReport(reportName)

            If report Is Nothing OrElse report.Id <= 0 Then
                report = New eBook.EntityObjects.CLS_ReportInfo
            End If

            report.Name = reportName
            report.Description = String.Format(My.Messages.GetOrCreateGetReporteVentasAnualGeneric_ReportDescription,
                                               If(Satellite = 0,
                                                  My.Messages.GetOrCreateGetReporteVentasAnualGeneric_ReportName1, My.Messages.GetOrCreateGetReporteVentasAnualGeneric_ReportName2))
            report.ReportType = eBook.EntityObjects.CLS_ReportInfo.eReportType.SQL
            report.SQLStatement = Script

            ' Aqui sigue complicado !!!  Creaemos los filtros y los valroes por default
            Dim filterList As New List(Of eBook.EntityObjects.CLS_ReportQuestionInfo)
            ' The first question reuses the client id column, prompt and Like operator from the
            ' client 80/20 report, marked mandatory.
            Dim filter As New eBook.EntityObjects.CLS_ReportQuestionInfo
            filter.FilterName = My.Messages.ReportColunm_IdCliente
            filter.FilterPrompt = My.Messages.ReportColunm_NombreCliente
            filter.FieldType = My.Messages.eBook_Control_Textbox
            filter.CompareOperator = My.Messages.eBook_Operator_Like
            filter.Obligatorio = True
            filterList.Add(filter)

            ' The branch question is the same as in the client 80/20 report: Equals comparison,
            ' mandatory.
            Dim filter2 As New eBook.EntityObjects.CLS_ReportQuestionInfo
            filter2.FilterName = My.Messages.ReportColunm_IDSucursal
            filter2.FilterPrompt = My.Messages.ReportColunm_NombreSucursal
            filter2.FieldType = My.Messages.eBook_Control_Textbox
            filter2.CompareOperator = My.Messages.eBook_Operator_Equals
            filter2.Obligatorio = True
            filterList.Add(filter2)


            ' Save runs only when ActualizarPorChk is true; otherwise the two questions are
            ' discarded.
            If report.ActualizarPorChk Then
                idRestult = reportBal.Save(report, filterList)
            End If

            ' The id comes from report.Id when positive, else from Save, else 0.
            If report.Id > 0 Then
                idRestult = report.Id
            Else
                idRestult = idRestult
            End If

            Dim fileAttach As eBook.EntityObjects.CLS_FileAttachInfo
            If report.ActualizarPorChk Then
                Dim xmlData As Byte() = Nothing

                ' Grabamos el documento original
                Dim itemFileAttachBal As New eBook.BusinessLayer.CLS_FileAttach
                fileAttach = itemFileAttachBal.GetFileAttach(eBook.DataLayer.Program.Reports.Name, idRestult, False) ' NO trajemos el binario
                If fileAttach Is Nothing OrElse fileAttach.Id <= 0 Then
                    fileAttach = New eBook.EntityObjects.CLS_FileAttachInfo With {.ProgramSec = eBook.DataLayer.Program.Reports.Name, .IdSec = idRestult}
                End If
                fileAttach.AttachDate = Now()

                ' The file name is identical for both satellite values.
                fileAttach.FileName = If(Satellite = 0, "ReporteComprasProveedores.rpt", "ReporteComprasProveedores.rpt")

                fileAttach.FileData = xmlData
                itemFileAttachBal.Save(fileAttach)
            End If

            Return idRestult
        End Function

        ''' <summary>function que NO importa desde guardata</summary>
        Public Function ImportarFenreVikGuardata(ByVal FHAINI As Integer, ByVal FHAFIN As Integer, ByVal m_Servidor As String, ByVal m_protocolo As String, ByVal m_puerto As String, ByVal m_Service_Name As String,
                                    ByVal m_database As String, ByVal m_usuario As String, ByVal m_password As String, ByVal Origen As String, ByVal PaqueteOracle As String,
                                    ByVal FuncionProveedores As String, ByVal Procedimiento As String, ByVal MultiEmpresa As Integer, ByVal LicenciaM As String,
                                    ByVal Id_proyecto As Integer, ByVal ConexionStringNuevo As String, ByVal TablaActiva As String, ByVal RFC_Empresa As String) As String
            ' All nineteen arguments are forwarded in the received order to
            ' Me.dd.ImportarFenreVikGuardata, and its string result is returned as is. No checks
            ' or conversions happen in this layer.
            Return Me.dd.ImportarFenreVikGuardata(FHAINI, FHAFIN, m_Servidor, m_protocolo, m_puerto, m_Service_Name, m_database, m_usuario, m_password, Origen, PaqueteOracle,
                                    FuncionProveedores, Procedimiento, MultiEmpresa, LicenciaM, Id_proyecto, ConexionStringNuevo, TablaActiva, RFC_Empresa)
        End Function
        ''' <returns>Entero con el valor del identificador del reporte asi como tambien genera los filtros que este coupa.</returns>
        Public Function GetOrCreateReportComprasProductos8020Generic(ByVal Satellite As Integer, ByVal FieldMaestra As Entity.CLS_gMaestraInfo.FieldNames, ByVal FieldComprobante As Entity.CLS_gComprobanteInfo.FieldNames, ByVal FieldsComprobanteDet As Entity.CLS_gComprobanteDetalleInfo.FieldNames) As Integer
            ' Builds the product 80/20 purchases report. This variant passes master, comprobante
            ' and comprobante-detail field names to the script builder.
            Dim idRestult As Integer = 0

            Dim Bd As New CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA()

            ' The detail field names let the data layer reach line-item columns in the generated
            ' SQL.
            Dim Script As String = Me.gMaestraDAL.GerReporteComprasProductos8020GenericScript(Satellite, FieldMaestra, FieldComprobante, FieldsComprobanteDet)

            Dim reportBal As New CoreFoundation.eBook.BusinessLayer.CLS_ReportBAL
            ' Report names come from the product purchase resources, with separate CFDI and cheque
            ' entries.
            Dim reportName As String = If(Satellite = 0,
                                          My.Messages.ReportComprasProductos_ReportName_CFDI, My.Messages.ReportComprasProductos_ReportName_CHQ)
            Dim report As eBook.EntityObjects.CLS_ReportInfo = reportBal.GetReport(reportName)

            If report Is Nothing OrElse report.Id <= 0 Then
                report = New eBook.EntityObjects.CLS_ReportInfo
            End If

            report.Name = reportName
            report.Description = String.Format(My.Messages.GetOrCreateGetReporteVentasAnualGeneric_ReportDescription,
                                               If(Satellite = 0,
                                                  My.Messages.GetOrCreateGetReporteVentasAnualGeneric_ReportName1, My.Messages.GetOrCreateGetReporteVentasAnualGeneric_ReportName2))
            report.ReportType = eBook.EntityObjects.CLS_ReportInfo.eReportType.SQL
            report.SQLStatement = Script

            ' Aqui sigue complicado !!!  Creaemos los filtros y los valroes por default
            Dim filterList As New List(Of eBook.EntityObjects.CLS_ReportQuestionInfo)
            ' Questions repeat the client 80/20 pattern: client id with Like, then branch id with
            ' Equals, both mandatory.
            Dim filter As New eBook.EntityObjects.CLS_ReportQuestionInfo
            filter.FilterName = My.Messages.ReportColunm_IdCliente
            filter.FilterPrompt = My.Messages.ReportColunm_NombreCliente
            filter.FieldType = My.Messages.eBook_Control_Textbox
            filter.CompareOperator = My.Messages.eBook_Operator_Like
            filter.Obligatorio = True
            filterList.Add(filter)

            Dim filter2 As New eBook.EntityObjects.CLS_ReportQuestionInfo
            filter2.FilterName = My.Messages.ReportColunm_IDSucursal
            filter2.FilterPrompt = My.Messages.ReportColunm_NombreSucursal
            filter2.FieldType = My.Messages.eBook_Control_Textbox
            filter2.CompareOperator = My.Messages.eBook_Operator_Equals
            filter2.Obligatorio = True
            filterList.Add(filter2)


            ' Report and both questions are saved together only when ActualizarPorChk is true.
            If report.ActualizarPorChk Then
                idRestult = reportBal.Save(report, filterList)
            End If

            ' The returned id prefers the report object's positive Id over Save's return value.
            If report.Id > 0 Then
                idRestult = report.Id
            Else
                idRestult = idRestult
            End If

            Dim fileAttach As eBook.EntityObjects.CLS_FileAttachInfo
            If report.ActualizarPorChk Then
                Dim xmlData As Byte() = Nothing

                ' Grabamos el documento original
                Dim itemFileAttachBal As New eBook.BusinessLayer.CLS_FileAttach
                fileAttach = itemFileAttachBal.GetFileAttach(eBook.DataLayer.Program.Reports.Name, idRestult, False) ' NO trajemos el binario
                If fileAttach Is Nothing OrElse fileAttach.Id <= 0 Then
                    fileAttach = New eBook.EntityObjects.CLS_FileAttachInfo With {.ProgramSec = eBook.DataLayer.Program.Reports.Name, .IdSec = idRestult}
                End If
                fileAttach.AttachDate = Now()

                ' Unlike the other 80/20 reports, the file name differs by satellite:
                ' ComprasProductos.rpt for 0 and ReporteComprasProductos.rpt otherwise.
                fileAttach.FileName = If(Satellite = 0, "ComprasProductos.rpt", "ReporteComprasProductos.rpt")

                fileAttach.FileData = xmlData
                itemFileAttachBal.Save(fileAttach)
            End If

            Return idRestult
        End Function

        ''' <returns>Entero con el valor del identificador del reporte asi como tambien genera los filtros que este coupa.</returns>
        Public Function GetOrCreateReportIngresosVsEgresosGeneric(ByVal Satellite As Integer) As Integer
            ' Builds the income versus expenses report. It takes no field-name sets, because the
            ' SQL comes directly from message resources.
            Dim idRestult As Integer = 0

            Dim Bd As New CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA()

            ' Satellite 0 takes the CFDI script resource and any other value the cheque script, so
            ' the query is fixed text rather than built by the data layer.
            Dim Script As String = If(Satellite = 0,
                                      My.Messages.ReportIngresosEgresos_ScripCFDI, My.Messages.ReportIngresosEgresos_ScripCFDI_CHQ)

            Dim reportBal As New CoreFoundation.eBook.BusinessLayer.CLS_ReportBAL
            Dim reportName As String = If(Satellite = 0,
                                          My.Messages.ReportIngresosEgresos_ReportName_CFDI, My.Messages.ReportIngresosEgresos_ReportName_CHQ)
            Dim report As eBook.EntityObjects.CLS_ReportInfo = reportBal.GetReport(reportName)

            If report Is Nothing OrElse report.Id <= 0 Then
                report = New eBook.EntityObjects.CLS_ReportInfo
            End If

            report.Name = reportName
            report.Description = String.Format(My.Messages.GetOrCreateGetReporteVentasAnualGeneric_ReportDescription,
                                               If(Satellite = 0,
                                                  My.Messages.GetOrCreateGetReporteVentasAnualGeneric_ReportName1, My.Messages.GetOrCreateGetReporteVentasAnualGeneric_ReportName2))
            report.ReportType = eBook.EntityObjects.CLS_ReportInfo.eReportType.SQL
            report.SQLStatement = Script

            ' Aqui sigue complicado !!!  Creaemos los filtros y los valroes por default
            Dim filterList As New List(Of eBook.EntityObjects.CLS_ReportQuestionInfo)
            ' The single question reuses the annual report's name, control type and operator. It
            ' has its own prompt resource, is marked mandatory and has no help list.
            Dim filter As New eBook.EntityObjects.CLS_ReportQuestionInfo
            filter.FilterName = My.Messages.GetOrCreateGetReporteVentasAnualGeneric_Name1
            filter.FilterPrompt = My.Messages.ReportIngresosEgresos_QuestionPrompt
            filter.FieldType = My.Messages.GetOrCreateGetReporteVentasAnualGeneric_eBookControlType1
            filter.CompareOperator = My.Messages.GetOrCreateGetReporteVentasAnualGeneric_eBookOperator1
            filter.Obligatorio = True
            filterList.Add(filter)


            ' Saving depends on ActualizarPorChk, exactly as in the other builders.
            If report.ActualizarPorChk Then
                idRestult = reportBal.Save(report, filterList)
            End If

            ' A positive report.Id wins; otherwise Save's value, or 0 when Save did not run.
            If report.Id > 0 Then
                idRestult = report.Id
            Else
                idRestult = idRestult
            End If

            Dim fileAttach As eBook.EntityObjects.CLS_FileAttachInfo
            If report.ActualizarPorChk Then
                Dim xmlData As Byte() = Nothing

                ' Grabamos el documento original
                Dim itemFileAttachBal As New eBook.BusinessLayer.CLS_FileAttach
                fileAttach = itemFileAttachBal.GetFileAttach(eBook.DataLayer.Program.Reports.Name, idRestult, False) ' NO trajemos el binario
                If fileAttach Is Nothing OrElse fileAttach.Id <= 0 Then
                    fileAttach = New eBook.EntityObjects.CLS_FileAttachInfo With {.ProgramSec = eBook.DataLayer.Program.Reports.Name, .IdSec = idRestult}
                End If
                fileAttach.AttachDate = Now()

                ' The cheque variant's file name contains parentheses:
                ' IngresosEgresos(Cheque).rpt.
                fileAttach.FileName = If(Satellite = 0, "IngresosEgresos.rpt", "IngresosEgresos(Cheque).rpt")

                fileAttach.FileData = xmlData
                itemFileAttachBal.Save(fileAttach)
            End If

            Return idRestult
        End Function

        ''' <returns>Entero con el valor del identificador del reporte asi como tambien genera los filtros que este coupa.</returns>
        Public Function GetOrCreateReportVentasProducto8020Generic(ByVal Satellite As Integer, ByVal FieldMaestra As Entity.CLS_gMaestraInfo.FieldNames, ByVal FieldsComprobanteDet As Entity.CLS_gComprobanteDetalleInfo.FieldNames) As Integer
            ' Builds the product 80/20 sales report from master and comprobante-detail field
            ' names, with the same two questions as the other 80/20 reports.
            Dim idRestult As Integer = 0

            Dim Bd As New CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA()

            ' No comprobante field names are passed here. The builder gets only master and detail
            ' fields.
            Dim Script As String = Me.gMaestraDAL.GerReporteVentasProductos8020GenericScript(Satellite, FieldMaestra, FieldsComprobanteDet)

            Dim reportBal As New CoreFoundation.eBook.BusinessLayer.CLS_ReportBAL
            Dim reportName As String = If(Satellite = 0,
                                          My.Messages.ReportVentasProductos8020_ReportName_CFDI, My.Messages.ReportVentasProductos8020_ReportName_CHQ)
            Dim report As eBook.EntityObjects.CLS_ReportInfo = reportBal.GetReport(reportName)

            If report Is Nothing OrElse report.Id <= 0 Then
                report = New eBook.EntityObjects.CLS_ReportInfo
            End If

            report.Name = reportName
            report.Description = String.Format(My.Messages.GetOrCreateGetReporteVentasAnualGeneric_ReportDescription,
                                               If(Satellite = 0,
                                                  My.Messages.GetOrCreateGetReporteVentasAnualGeneric_ReportName1, My.Messages.GetOrCreateGetReporteVentasAnualGeneric_ReportName2))
            report.ReportType = eBook.EntityObjects.CLS_ReportInfo.eReportType.SQL
            report.SQLStatement = Script

            ' Aqui sigue complicado !!!  Creaemos los filtros y los valroes por default
            Dim filterList As New List(Of eBook.EntityObjects.CLS_ReportQuestionInfo)
            ' The client id question uses a textbox with Like and is mandatory, matching the other
            ' 80/20 builders.
            Dim filter As New eBook.EntityObjects.CLS_ReportQuestionInfo
            filter.FilterName = My.Messages.ReportColunm_IdCliente
            filter.FilterPrompt = My.Messages.ReportColunm_NombreCliente
            filter.FieldType = My.Messages.eBook_Control_Textbox
            filter.CompareOperator = My.Messages.eBook_Operator_Like
            filter.Obligatorio = True
            filterList.Add(filter)

            ' The branch id question uses Equals and is mandatory.
            Dim filter2 As New eBook.EntityObjects.CLS_ReportQuestionInfo
            filter2.FilterName = My.Messages.ReportColunm_IDSucursal
            filter2.FilterPrompt = My.Messages.ReportColunm_NombreSucursal
            filter2.FieldType = My.Messages.eBook_Control_Textbox
            filter2.CompareOperator = My.Messages.eBook_Operator_Equals
            filter2.Obligatorio = True
            filterList.Add(filter2)


            ' Report and questions are saved only when ActualizarPorChk is true.
            If report.ActualizarPorChk Then
                idRestult = reportBal.Save(report, filterList)
            End If

            ' The id resolution order is the same as elsewhere: positive report.Id, then Save's
            ' return, then 0.
            If report.Id > 0 Then
                idRestult = report.Id
            Else
                idRestult = idRestult
            End If

            Dim fileAttach As eBook.EntityObjects.CLS_FileAttachInfo
            If report.ActualizarPorChk Then
                Dim xmlData As Byte() = Nothing

                ' Grabamos el documento original
                Dim itemFileAttachBal As New eBook.BusinessLayer.CLS_FileAttach
                fileAttach = itemFileAttachBal.GetFileAttach(eBook.DataLayer.Program.Reports.Name, idRestult, False) ' NO trajemos el binario
                If fileAttach Is Nothing OrElse fileAttach.Id <= 0 Then
                    fileAttach = New eBook.EntityObjects.CLS_FileAttachInfo With {.ProgramSec = eBook.DataLayer.Program.Reports.Name, .IdSec = idRestult}
                End If
                fileAttach.AttachDate = Now()

                ' The same file name is used for both satellites.
                fileAttach.FileName = If(Satellite = 0, "Productos8020.rpt", "Productos8020.rpt")

                fileAttach.FileData = xmlData
                itemFileAttachBal.Save(fileAttach)
            End If

            Return idRestult
        End Function

        ''' <summary>Funcion que guarda un reporte anual de productos mediante la consula de facturas y datos fiscales y empresariales</summary>
        ''' <param name="Satellite">represeta a quien se le creara el reporte (Cheque o CFDI)</param>
        ''' <param name="FieldMaestra">Objeto que contei todos los nombres de los campos de la tabla Maestra</param>
        ''' <param name="FieldComprobante">Objeto que contei todos los nombres de los campos de la tabla Comprobante</param>
        ''' <param name="FieldsComprobanteDet">Objeto que contei todos los nombres de los campos de la tabla ComprobanteDetalle</param>
        ''' <returns>Entero con el valor del identificador del reporte asi como tambien genera los filtros que este coupa.</returns>
        Public Function GetOrCreateReportProductsAnual2Generic(ByVal Satellite As Integer, ByVal FieldMaestra As Entity.CLS_gMaestraInfo.FieldNames, ByVal FieldComprobante As Entity.CLS_gComprobanteInfo.FieldNames, ByVal FieldsComprobanteDet As Entity.CLS_gComprobanteDetalleInfo.FieldNames) As Integer
            ' Builds the annual products report. Its first question offers a list of companies
            ' backed by the company help catalogue, and its second asks for a product.
            Dim idRestult As Integer = 0
            Dim Bd As New CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA()
            ' All three field-name sets go to the data layer, which returns the annual products
            ' SQL.
            Dim Script As String = Me.gMaestraDAL.GerReporteProductsAnual2GenericScript(Satellite, FieldMaestra, FieldComprobante, FieldsComprobanteDet)
            Dim reportBal As New CoreFoundation.eBook.BusinessLayer.CLS_ReportBAL
            Dim reportName As String = If(Satellite = 0,
                                          My.Messages.ReportProductosAnual_ReportName_CFDI, My.Messages.ReportProductosAnual_ReportName_CHQ)
            Dim report As eBook.EntityObjects.CLS_ReportInfo = reportBal.GetReport(reportName)

            If report Is Nothing OrElse report.Id <= 0 Then
                report = New eBook.EntityObjects.CLS_ReportInfo
            End If

            report.Name = reportName
            report.Description = String.Format(My.Messages.GetOrCreateGetReporteVentasAnualGeneric_ReportDescription,
                                               If(Satellite = 0,
                                                  My.Messages.GetOrCreateGetReporteVentasAnualGeneric_ReportName1, My.Messages.GetOrCreateGetReporteVentasAnualGeneric_ReportName2))
            report.ReportType = eBook.EntityObjects.CLS_ReportInfo.eReportType.SQL
            report.SQLStatement = Script

            ' Aqui sigue complicado !!!  Creaemos los filtros y los valroes por default
            Dim filterList As New List(Of eBook.EntityObjects.CLS_ReportQuestionInfo)
            ' The company question uses a list-of-values control. Its help id comes from
            ' GerPublicHelpDataID, which makes a new CLS_CompaniaBAL call each time this function
            ' runs.
            Dim filter As New eBook.EntityObjects.CLS_ReportQuestionInfo
            filter.FilterName = My.Messages.ReportColunm_IdEmpresa
            filter.FilterPrompt = My.Messages.ReportColunm_NombreEmpers
            filter.FieldType = My.Messages.eBook_Control_List_Values
            filter.CompareOperator = My.Messages.GetOrCreateGetReporteVentasAnualGeneric_eBookOperator1
            filter.Obligatorio = True
            filter.HelpId = Me.GerPublicHelpDataID()
            filterList.Add(filter)
            ' The product question reuses the annual report's name, control type and operator with
            ' a product prompt, and is mandatory.
            Dim filter2 As New eBook.EntityObjects.CLS_ReportQuestionInfo
            filter2.FilterName = My.Messages.GetOrCreateGetReporteVentasAnualGeneric_Name1
            filter2.FilterPrompt = My.Messages.ReportColunm_Product
            filter2.FieldType = My.Messages.GetOrCreateGetReporteVentasAnualGeneric_eBookControlType1
            filter2.CompareOperator = My.Messages.GetOrCreateGetReporteVentasAnualGeneric_eBookOperator1
            filter2.Obligatorio = True
            filterList.Add(filter2)


            ' Saving is gated by ActualizarPorChk; the help lookup above has already run either
            ' way.
            If report.ActualizarPorChk Then
                idRestult = reportBal.Save(report, filterList)
            End If

            ' The returned id prefers a positive report.Id over Save's return value.
            If report.Id > 0 Then
                idRestult = report.Id
            Else
                idRestult = idRestult
            End If

            Dim fileAttach As eBook.EntityObjects.CLS_FileAttachInfo
            If report.ActualizarPorChk Then
                Dim xmlData As Byte() = Nothing

                ' Grabamos el documento original
                Dim itemFileAttachBal As New eBook.BusinessLayer.CLS_FileAttach
                fileAttach = itemFileAttachBal.GetFileAttach(eBook.DataLayer.Program.Reports.Name, idRestult, False) ' NO trajemos el binario
                If fileAttach Is Nothing OrElse fileAttach.Id <= 0 Then
                    fileAttach = New eBook.EntityObjects.CLS_FileAttachInfo With {.ProgramSec = eBook.DataLayer.Program.Reports.Name, .IdSec = idRestult}
                End If
                fileAttach.AttachDate = Now()

                ' The file name is identical for both satellite values.
                fileAttach.FileName = If(Satellite = 0, "ReporteProductosAnuales.rpt", "ReporteProductosAnuales.rpt")

                fileAttach.FileData = xmlData
                itemFileAttachBal.Save(fileAttach)
            End If

            Return idRestult
        End Function

        ''' <summary>
        ''' Help id of the company catalogue, used by the company question of the reports.
        ''' </summary>
        Public Function GerPublicHelpDataID() As Integer
            ' A new CLS_CompaniaBAL is created on every call, and its GetHelpCompany result is
            ' returned without change.
            Return New CLS_CompaniaBAL().GetHelpCompany()
        End Function

#End Region

    End Class
End Namespace
