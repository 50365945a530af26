' Registers the generic script reports for the Guardata and AuditaNET satellites in the report
' catalog, and passes several maintenance calls straight through to the data layer. Every report
' method follows the same path. It first gets the SQL text, either from the data layer, as a fixed
' EXEC statement, or as a script with a table name substituted. It then looks the report up by
' name through CLS_ReportBAL, reuses the entry when it has a positive Id or starts a new
' CLS_ReportInfo, and overwrites the name, description, type and SQL. Finally it builds the prompt
' questions and saves only when ActualizarPorChk is true. A Satellite of 0 selects the Guardata
' name and label. GerCreateGenericComprobantes and GerCreateGenericReporteFacturasDetallado look
' up the same report names, so both work on one catalog entry.
Imports CNCBASE = LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer
Imports SATBASE = LORVAVEX.MINETRA.Satelites.Guardata.Core.DataLayer.SIGPSW
Namespace BusinessLayer


Partial Public Class CLS_gMaestraBAL

    ''' <summary>
    ''' Builds the duplicate-receipts report from the three field-name sets and returns the catalog
    ''' Id of the report, or the Save result when the entry has no positive Id.
    ''' </summary>
    Public Function GetOrCreateGetGenericRecibosDuplicados(ByVal Satellite As Integer,
                                                   ByVal FieldsMaestra As Facturak.Entity.CLS_gMaestraInfo.FieldNames,
                                                   ByVal FieldsComprobante As Facturak.Entity.CLS_gComprobanteInfo.FieldNames,
                                                   ByVal FieldsRecibo As Facturak.Entity.CLS_ReciboInfo.FieldNames) As Integer
        ' Stays 0 when the flag blocks the save and the entry has no stored Id.
        Dim oResponse As Integer = 0
        Dim oMaestraDAL As New CNCBASE.CLS_MAESTRA

        Dim Query As String = gMaestraDAL.GetRecibosDuplicados(Satellite, FieldsMaestra, FieldsComprobante, FieldsRecibo)

        Dim oBalReport As New CoreFoundation.eBook.BusinessLayer.CLS_ReportBAL
        ' Only 0 picks the Guardata name; any other value, 1 or 2 for example, picks the AuditaNET
        ' name.
        Dim oReportName As String = If(Satellite = 0, GetGenericRecibosDuplicadosName_GDT, GetGenericRecibosDuplicadosName_AUD)
        Dim oReportInfo As CoreFoundation.eBook.EntityObjects.CLS_ReportInfo = oBalReport.GetReport(oReportName)
        ' An entry that is missing or has an Id of zero or less is treated as not stored, and a
        ' blank CLS_ReportInfo takes its place.
        If oReportInfo Is Nothing OrElse oReportInfo.Id <= 0 Then oReportInfo = New CoreFoundation.eBook.EntityObjects.CLS_ReportInfo
        ' Name, description, type and SQL are overwritten even on an existing entry, so a save
        ' pushes the freshly generated query over the stored one.
        oReportInfo.Name = oReportName
        oReportInfo.Description = $"RecibosDuplicados {If(Satellite = 0, "Guardata", "AuditaNET")}"

        oReportInfo.ReportType = CoreFoundation.eBook.EntityObjects.CLS_ReportInfo.eReportType._Script
        oReportInfo.SQLStatement = Query
        Dim FiltrosRecibosDuplicados As New List(Of CoreFoundation.eBook.EntityObjects.CLS_ReportQuestionInfo)
        Dim FechaInicialQuestion As New CoreFoundation.eBook.EntityObjects.CLS_ReportQuestionInfo
        With FechaInicialQuestion
            ' Together with @FHAFIN below, this gives a mandatory date range that includes both
            ' ends, because the operators are >= and <=.
            .FilterName = "@FHAINI"
            .FilterPrompt = "Fecha Inicial"
            .FieldType = "FECHA"
            .CompareOperator = ">="
            .Obligatorio = True
        End With
        FiltrosRecibosDuplicados.Add(FechaInicialQuestion)
        Dim FechaFinalQuestion As New CoreFoundation.eBook.EntityObjects.CLS_ReportQuestionInfo
        With FechaFinalQuestion
            .FilterName = "@FHAFIN"
            .FilterPrompt = "Fecha Final"
            .FieldType = "FECHA"
            .CompareOperator = "<="
            .Obligatorio = True
        End With
        FiltrosRecibosDuplicados.Add(FechaFinalQuestion)

        ' Nothing is written unless the loaded or new entry already carries this flag, because the
        ' method never sets it.
        If oReportInfo.ActualizarPorChk Then
            oResponse = oBalReport.Save(oReportInfo, FiltrosRecibosDuplicados)
        End If

        ' A positive Id on the entry takes priority over whatever Save returned.
        If oReportInfo.Id > 0 Then oResponse = oReportInfo.Id
        Return oResponse
    End Function

    ''' <summary>
    ''' Follows the same lookup, overwrite and conditional-save sequence as the duplicate-receipts
    ''' method for the Nómina Excel query.
    ''' </summary>
    Public Function GetOrCreateGetGenericGetNominaExcel(ByVal Satellite As Integer,
                                                   ByVal FieldsMaestra As Facturak.Entity.CLS_gMaestraInfo.FieldNames,
                                                   ByVal FieldsComprobante As Facturak.Entity.CLS_gComprobanteInfo.FieldNames,
                                                   ByVal FieldsRecibo As Facturak.Entity.CLS_ReciboInfo.FieldNames) As Integer
        Dim oResponse As Integer = 0
        Dim oMaestraDAL As New CNCBASE.CLS_MAESTRA

        Dim Query As String = gMaestraDAL.GetNominaExcel(Satellite, FieldsMaestra, FieldsComprobante, FieldsRecibo)

        Dim oBalReport As New CoreFoundation.eBook.BusinessLayer.CLS_ReportBAL
        Dim oReportName As String = If(Satellite = 0, GetGenericNomiExcelName_GDT, GetGenericNomiExcelName_AUD)
        Dim oReportInfo As CoreFoundation.eBook.EntityObjects.CLS_ReportInfo = oBalReport.GetReport(oReportName)
        If oReportInfo Is Nothing OrElse oReportInfo.Id <= 0 Then oReportInfo = New CoreFoundation.eBook.EntityObjects.CLS_ReportInfo
        oReportInfo.Name = oReportName
        oReportInfo.Description = $"Nomina Excel {If(Satellite = 0, "Guardata", "AuditaNET")}"
        oReportInfo.ReportType = CoreFoundation.eBook.EntityObjects.CLS_ReportInfo.eReportType._Script
        oReportInfo.SQLStatement = Query
        Dim FiltrosGetNominaExcel As New List(Of CoreFoundation.eBook.EntityObjects.CLS_ReportQuestionInfo)
        Dim FechaInicialQuestion As New CoreFoundation.eBook.EntityObjects.CLS_ReportQuestionInfo
        With FechaInicialQuestion
            ' The two date questions use @FECHA_I and @FECHA_F with "=" operators rather than a >=
            ' and <= pair; both are mandatory.
            .FilterName = "@FECHA_I"
            .FilterPrompt = "Fecha Inicial"
            .FieldType = "FECHA"
            .CompareOperator = "="
            .Obligatorio = True
        End With
        FiltrosGetNominaExcel.Add(FechaInicialQuestion)
        Dim FechaFinalQuestion As New CoreFoundation.eBook.EntityObjects.CLS_ReportQuestionInfo
        With FechaFinalQuestion
            .FilterName = "@FECHA_F"
            .FilterPrompt = "Fecha Final"
            .FieldType = "FECHA"
            .CompareOperator = "="
            .Obligatorio = True
        End With
        FiltrosGetNominaExcel.Add(FechaFinalQuestion)
        ' As with the duplicate-receipts report, the save depends on a flag this method does not
        ' set.
        If oReportInfo.ActualizarPorChk Then
            oResponse = oBalReport.Save(oReportInfo, FiltrosGetNominaExcel)
        End If

        If oReportInfo.Id > 0 Then oResponse = oReportInfo.Id

        Return oResponse
    End Function


    ''' <summary>
    ''' Creates the payment-complement report for suppliers or clients. Origen picks both the report
    ''' name and the wording of the description.
    ''' </summary>
    Public Function GetOrCreateGenericPagosProveedoresClientes(ByVal Satellite As Integer, ByVal Origen As String,
                                                   ByVal FieldsMaestra As Facturak.Entity.CLS_gMaestraInfo.FieldNames,
                                                   ByVal FieldsPagosPago As Facturak.Entity.CLS_Pago.FieldNames,
                                                   ByVal FieldsDocumenRel As Facturak.Entity.CLS_DoctoRelacionado.FieldNames)
        Dim oResponse As Integer = 0
        Dim oMaestraDAL As New CNCBASE.CLS_MAESTRA

        ' Origen is passed to the data layer, so the generated SQL can differ per origin as well
        ' as per satellite.
        Dim Query As String = gMaestraDAL.GetPagosProveedoresClientes(Satellite, Origen, FieldsMaestra, FieldsPagosPago, FieldsDocumenRel)

        Dim oBalReport As New CoreFoundation.eBook.BusinessLayer.CLS_ReportBAL
        Dim oReportName As String = String.Empty

        ' Only the exact text "Proveedores" picks the supplier name; any other Origen picks the
        ' client name. Satellite values other than 0 or 1 leave the name as String.Empty.
        If Satellite = 0 Then
            If Origen = "Proveedores" Then
                oReportName = GetGenericPagosProveedores_GDT
            Else
                oReportName = GetGenericPagosClientes_GDT
            End If
        End If
        If Satellite = 1 Then
            If Origen = "Proveedores" Then
                oReportName = GetGenericPagosProveedores_AUD
            Else
                oReportName = GetGenericPagosClientes_AUD
            End If
        End If


        Dim oReportInfo As CoreFoundation.eBook.EntityObjects.CLS_ReportInfo = oBalReport.GetReport(oReportName)
        If oReportInfo Is Nothing OrElse oReportInfo.Id <= 0 Then oReportInfo = New CoreFoundation.eBook.EntityObjects.CLS_ReportInfo
        oReportInfo.Name = oReportName
        ' Example: with Satellite 0 and Origen "Clientes", this yields "Complementos de Pagos
        ' Emitidos  Guardata", with two spaces, because the SAT part is empty. With Satellite 1
        ' and Origen "Proveedores", it yields "Complementos de Pagos Recibidos SAT AuditaNET".
        oReportInfo.Description = $"{If(Origen = "Proveedores", "Complementos de Pagos Recibidos", "Complementos de Pagos Emitidos")} {If(Satellite = 1, "SAT", "")} {If(Satellite = 0, "Guardata", "AuditaNET")}"
        oReportInfo.ReportType = CoreFoundation.eBook.EntityObjects.CLS_ReportInfo.eReportType._Script
        oReportInfo.SQLStatement = Query
        ' Forcing the flag on makes the check further down always true, so this report is saved on
        ' every call.
        oReportInfo.ActualizarPorChk = True
        Dim FiltrosPagos As New List(Of CoreFoundation.eBook.EntityObjects.CLS_ReportQuestionInfo)
        Dim AnioQuestion As New CoreFoundation.eBook.EntityObjects.CLS_ReportQuestionInfo
        With AnioQuestion
            .FilterName = "@AN_ACT"
            .FilterPrompt = "Año"
            .FieldType = "NUMERO"
            .CompareOperator = "="
            ' Attaches the year lookup help, so the prompt can offer a list. Month gets the same
            ' treatment below.
            .HelpId = CoreFoundation.eBook.BusinessLayer.InternalBooks.CLS_AniosBAL.GetHelp_Anios()
            .Obligatorio = True
        End With
        FiltrosPagos.Add(AnioQuestion)
        Dim MesQuestion As New CoreFoundation.eBook.EntityObjects.CLS_ReportQuestionInfo
        With MesQuestion
            .FilterName = "@MES"
            .FilterPrompt = "Mes"
            .FieldType = "NUMERO"
            .CompareOperator = "="
            .HelpId = CoreFoundation.eBook.BusinessLayer.InternalBooks.CLS_MesesBAL.GetHelp_Meses()
            .Obligatorio = True
        End With
        FiltrosPagos.Add(MesQuestion)
        Dim PorFechaPagoQuestion As New CoreFoundation.eBook.EntityObjects.CLS_ReportQuestionInfo
        With PorFechaPagoQuestion
            .FilterName = "@PORFECHAPAGO"
            .FilterPrompt = "Por fecha de pago (S,N)"
            .FieldType = "TEXTO"
            .CompareOperator = "="
            .Obligatorio = True
            ' Defaults to "N" (no filtering by payment date); the cancelled-documents question
            ' defaults to "S" (include them).
            .DefaultValue = "N"
        End With
        FiltrosPagos.Add(PorFechaPagoQuestion)

        Dim VerCanceladosQuestion As New CoreFoundation.eBook.EntityObjects.CLS_ReportQuestionInfo
        With VerCanceladosQuestion
            .FilterName = "@VERCANCELADOS"
            .FilterPrompt = "Incluir cancelados (S,N)"
            .FieldType = "TEXTO"
            .CompareOperator = "="
            .Obligatorio = True
            .DefaultValue = "S"
        End With
        FiltrosPagos.Add(VerCanceladosQuestion)

        If oReportInfo.ActualizarPorChk Then
            ' The flag is cleared before Save, so the entry is stored with ActualizarPorChk set to
            ' False.
            oReportInfo.ActualizarPorChk = False
            oResponse = oBalReport.Save(oReportInfo, FiltrosPagos)
        End If
        If oReportInfo.Id > 0 Then oResponse = oReportInfo.Id

        Return oResponse
    End Function

    ''' <summary>
    ''' Delegates directly to the data layer and returns its DataTable unchanged.
    ''' </summary>
    Public Function GetTableSchemaG(ByVal Book As String, ByVal tipo As String) As DataTable
        Return m_gMaestraDAL.GetTableSchemaG(Book, tipo)
    End Function

    ''' <summary>
    ''' Registers the annual payment summary, which uses a single fixed report name regardless of
    ''' satellite.
    ''' </summary>
    Public Function GetOrCreateResumenAnualPagosG()
        Dim resp As Integer = 0

        Dim Scr As String = GetResumenAnualScript()
        Dim qry As New CNCBASE.CLS_MAESTRA

        ' The script holds the literal token gGeneralConfigTableName, which is replaced here with
        ' the real table name for CLS_gGeneralConfigInfo. Every occurrence of the token is
        ' substituted.
        Scr = Scr.Replace("gGeneralConfigTableName", qry.GetHeaderTableName(EntityObjects.CLS_gGeneralConfigInfo.TableName))

        Dim oBalReport As New CoreFoundation.eBook.BusinessLayer.CLS_ReportBAL
        ' The name is fixed here rather than taken from a shared constant, so renaming it creates
        ' a separate catalog entry.
        Dim oReportName = "Guardata_ResumenAnualPagos"
        Dim oReportInfo As CoreFoundation.eBook.EntityObjects.CLS_ReportInfo = oBalReport.GetReport(oReportName)
        If oReportInfo Is Nothing OrElse oReportInfo.Id <= 0 Then oReportInfo = New CoreFoundation.eBook.EntityObjects.CLS_ReportInfo
        With oReportInfo
            .Name = oReportName
            .Description = "Reporte resumen anual de los comprobantes de Pago de Guardata."
            .ReportType = CoreFoundation.eBook.EntityObjects.CLS_ReportInfo.eReportType._Script
            .SQLStatement = Scr
        End With

        Dim Ln As New List(Of CoreFoundation.eBook.EntityObjects.CLS_ReportQuestionInfo)

        'Filtro Año
        Dim Anio = New CoreFoundation.eBook.EntityObjects.CLS_ReportQuestionInfo()
        With Anio
            .FilterName = "@ANIO"
            .FilterPrompt = "Año"
            .FieldType = "NUMERO"
            .CompareOperator = "="
            .Obligatorio = True
        End With
        Ln.Add(Anio)

        'Filtro Origen

        Dim Origen = New CoreFoundation.eBook.EntityObjects.CLS_ReportQuestionInfo()
        With Origen
            .FilterName = "@ORIGEN"
            .FilterPrompt = "Origen"
            .FieldType = "TEXTO"
            .CompareOperator = "="
            .Obligatorio = True
        End With
        Ln.Add(Origen)

        'Filtro Iniciales
        Dim Iniciales = New CoreFoundation.eBook.EntityObjects.CLS_ReportQuestionInfo()
        With Iniciales
            .FilterName = "@INICIALES"
            .FilterPrompt = "Iniciales"
            ' This question uses the field type "Clave", unlike the TEXTO and NUMERO types of the
            ' other three questions.
            .FieldType = "Clave"
            .CompareOperator = "="
            .Obligatorio = True
        End With
        Ln.Add(Iniciales)

        'Filtro FechaPago
        Dim FechaPago = New CoreFoundation.eBook.EntityObjects.CLS_ReportQuestionInfo()
        With FechaPago
            .FilterName = "@FECHAPAGO"
            .FilterPrompt = "FechaPago"
            .FieldType = "TEXTO"
            .CompareOperator = "="
            .Obligatorio = True
        End With
        Ln.Add(FechaPago)

        'guardar reporte
        If oReportInfo.ActualizarPorChk Then
            resp = oBalReport.Save(oReportInfo, Ln)
        End If

        ' The stored Id takes priority over the Save result when positive.
        If oReportInfo.Id > 0 Then
            resp = oReportInfo.Id
        End If

        ' Clearing the reference does not affect the value returned.
        oReportInfo = Nothing

        Return resp
    End Function

    ''' <summary>
    ''' Builds the generic receipts report from the data-layer script and always saves it, because
    ''' the flag is forced on first.
    ''' </summary>
    Public Function GerCreateGenericComprobantes(ByVal Satellite As Integer,
                                                   ByVal FieldsMaestra As Facturak.Entity.CLS_gMaestraInfo.FieldNames,
                                                   ByVal FieldsComprobante As Facturak.Entity.CLS_gComprobanteInfo.FieldNames)
        Dim oResponse As Integer = 0
        Dim oMaestraDAL As New CNCBASE.CLS_MAESTRA

        Dim Query As String = gMaestraDAL.GetGenericScriptComprobantes(Satellite, FieldsMaestra, FieldsComprobante)

        Dim oBalReport As New CoreFoundation.eBook.BusinessLayer.CLS_ReportBAL
        Dim oReportName As String = String.Empty
        ' Only Satellite values 0 and 1 map to a name; any other value leaves it empty before the
        ' lookup.
        If Satellite = 0 Then oReportName = GetGenericComprobantes_GDT
        If Satellite = 1 Then oReportName = GetGenericComprobantes_AUD

        Dim oReportInfo As CoreFoundation.eBook.EntityObjects.CLS_ReportInfo = oBalReport.GetReport(oReportName)
        If oReportInfo Is Nothing OrElse oReportInfo.Id <= 0 Then oReportInfo = New CoreFoundation.eBook.EntityObjects.CLS_ReportInfo
        oReportInfo.Name = oReportName
        oReportInfo.Description = $"{"Reportes Comprobantes "} {If(Satellite = 0, "Guardata", "AuditaNET")}"
        oReportInfo.ReportType = CoreFoundation.eBook.EntityObjects.CLS_ReportInfo.eReportType._Script
        oReportInfo.SQLStatement = Query
        ' Setting the flag here makes the save further down unconditional. Unlike the payment
        ' report, the flag is not cleared before saving.
        oReportInfo.ActualizarPorChk = True
        Dim FiltrosComprobante As New List(Of CoreFoundation.eBook.EntityObjects.CLS_ReportQuestionInfo)
        Dim FechaInicialQuestion As New CoreFoundation.eBook.EntityObjects.CLS_ReportQuestionInfo
        With FechaInicialQuestion
            .FilterName = "@FHAINI"
            .FilterPrompt = "Fecha Inicio"
            .FieldType = "FECHA"
            .CompareOperator = "="
            .Obligatorio = True
        End With
        FiltrosComprobante.Add(FechaInicialQuestion)

        Dim FechaFinQuestion As New CoreFoundation.eBook.EntityObjects.CLS_ReportQuestionInfo
        With FechaFinQuestion
            .FilterName = "@FHAFIN"
            .FilterPrompt = "Fecha Fin"
            .FieldType = "FECHA"
            .CompareOperator = "="
            .Obligatorio = True
        End With
        FiltrosComprobante.Add(FechaFinQuestion)

        Dim OrigenQuestion As New CoreFoundation.eBook.EntityObjects.CLS_ReportQuestionInfo
        With OrigenQuestion
            .FilterName = "@ORIGEN"
            .FilterPrompt = "Tipos de Origen"
            .FieldType = "TEXTO"
            .CompareOperator = "="
            .Obligatorio = True
        End With
        FiltrosComprobante.Add(OrigenQuestion)

        Dim SellosQuestion As New CoreFoundation.eBook.EntityObjects.CLS_ReportQuestionInfo
        With SellosQuestion
            .FilterName = "@SELLOS"
            .FilterPrompt = "Mostrar Sellos (S / N)"
            .FieldType = "TEXTO"
            .CompareOperator = "="
            ' Seals are hidden by default ("N"). The origin question has no default and is
            ' mandatory.
            .DefaultValue = "N"
            .Obligatorio = True
        End With
        FiltrosComprobante.Add(SellosQuestion)

        If oReportInfo.ActualizarPorChk Then
            oResponse = oBalReport.Save(oReportInfo, FiltrosComprobante)
        End If

        If oReportInfo.Id > 0 Then oResponse = oReportInfo.Id

        Return oResponse
    End Function

    ''' <summary>
    ''' Delegates to the data layer. Because the method is Overridable, a derived class may replace
    ''' the behaviour.
    ''' </summary>
    Public Overridable Function ActualizarFechaCambioEstatus(ByVal gMaestraInfo As Facturak.Entity.CLS_gMaestraInfo) As Boolean
        Return gMaestraDAL.ActualizarFechaCambioEstatus(gMaestraInfo)
    End Function

    ''' <summary>
    ''' FieldName is passed through unchanged with the record, and the data layer's Boolean result
    ''' is returned.
    ''' </summary>
    Public Overridable Function CancelOnSatellite(ByVal MaestraInfo As Facturak.Entity.CLS_gMaestraInfo, _
                                                                  ByVal FieldName As Facturak.Entity.CLS_gMaestraInfo.FieldNames) As Boolean
        Return gMaestraDAL.CancelOnSatellite(MaestraInfo, FieldName)
    End Function

    ''' <summary>
    ''' Each index method below either runs a create call returning Boolean or returns the DAL's
    ''' string for the same index, so the pairs must stay matched by name.
    ''' </summary>
    Public Overridable Function CreateAnioMesOrigenIndex() As Boolean
        Return m_gMaestraDAL.CreateAnioMesOrigenIndex()
    End Function

    Public Overridable Function BuidQueryAnioMesOrigenIndex() As String
        Return m_gMaestraDAL.BuidQueryAnioMesOrigenIndex()
    End Function

    Public Overridable Function CreateResumenAnualIndex() As Boolean
        Return m_gMaestraDAL.CreateResumenAnualIndex()
    End Function

    Public Overridable Function BuildQueryResumenAnualIndex() As String
        Return m_gMaestraDAL.BuildQueryResumenAnualIndex()
    End Function

    Public Overridable Function CreateComprobantesImportadosIndex() As Boolean
        Return m_gMaestraDAL.CreateComprobantesImportadosIndex()
    End Function

    Public Overridable Function BuildQueryComprobantesImportadosIndex() As String
        Return m_gMaestraDAL.BuildQueryComprobantesImportadosIndex()
    End Function

    Public Overridable Function CreateComprobantesConPagoIndex() As Boolean
        Return m_gMaestraDAL.CreateComprobantesConPagoIndex()
    End Function

    Public Overridable Function BuildQueryComprobantesConPagoIndex() As String
        Return m_gMaestraDAL.BuildQueryComprobantesConPagoIndex()
    End Function

    ''' <summary>
    ''' Registers the same receipts reports as GerCreateGenericComprobantes, but points them at
    ''' stored procedures instead of a generated script.
    ''' </summary>
    Public Function GerCreateGenericReporteFacturasDetallado(ByVal Satellite As Integer)

        Dim resp As Integer = 0

        Dim oMaestraDAL As New CNCBASE.CLS_MAESTRA

        ' The three parameters in the EXEC text match the FilterName values of the questions
        ' below. Renaming either side breaks the binding.
        Dim oQuery As String = If(Satellite = 0, "EXEC SP_RPT_Guardata_Comprobantes @FECHA_I,@FECHA_F ,@ORIGEN", "EXEC SP_RPT_AuditaNET_Comprobantes @FECHA_I,@FECHA_F ,@ORIGEN")

        Dim oBalReport As New CoreFoundation.eBook.BusinessLayer.CLS_ReportBAL
        Dim oReportName As String = String.Empty
        ' These are the same names GerCreateGenericComprobantes uses, so both methods look up and
        ' save the same catalog entry.
        If Satellite = 0 Then oReportName = GetGenericComprobantes_GDT
        If Satellite = 1 Then oReportName = GetGenericComprobantes_AUD

        Dim oReportInfo As CoreFoundation.eBook.EntityObjects.CLS_ReportInfo = oBalReport.GetReport(oReportName)
        If oReportInfo Is Nothing OrElse oReportInfo.Id <= 0 Then oReportInfo = New CoreFoundation.eBook.EntityObjects.CLS_ReportInfo
        oReportInfo.Name = oReportName
        oReportInfo.Description = $"{"Reportes Comprobantes "} {If(Satellite = 0, "Guardata", "AuditaNET")}"
        oReportInfo.ReportType = CoreFoundation.eBook.EntityObjects.CLS_ReportInfo.eReportType._Script
        oReportInfo.SQLStatement = oQuery
        ' The flag is forced on, so the save further down always runs.
        oReportInfo.ActualizarPorChk = True


        Dim FiltrosComprobante As New List(Of CoreFoundation.eBook.EntityObjects.CLS_ReportQuestionInfo)
        Dim FechaInicialQuestion As New CoreFoundation.eBook.EntityObjects.CLS_ReportQuestionInfo
        With FechaInicialQuestion
            .FilterName = "@FECHA_I"
            .FilterPrompt = "Fecha Inicial"
            .FieldType = "FECHA"
            ' These date questions use "Igual a" as the operator text and do not set Obligatorio.
            ' Only the origin question is marked mandatory.
            .CompareOperator = "Igual a"
        End With
        FiltrosComprobante.Add(FechaInicialQuestion)

        Dim FechaFinalQuestion As New CoreFoundation.eBook.EntityObjects.CLS_ReportQuestionInfo
        With FechaFinalQuestion
            .FilterName = "@FECHA_F"
            .FilterPrompt = "Fecha Final"
            .FieldType = "FECHA"
            .CompareOperator = "Igual a"
        End With
        FiltrosComprobante.Add(FechaFinalQuestion)

        Dim OrigenQuestion As New CoreFoundation.eBook.EntityObjects.CLS_ReportQuestionInfo
        With OrigenQuestion
            .FilterName = "@ORIGEN"
            .FilterPrompt = "Tipos de Origen"
            .FieldType = "TEXTO"
            .CompareOperator = "Igual a"
            ' The origin defaults to "Proveedores", the same text the payment method tests for.
            .DefaultValue = "Proveedores"
            .Obligatorio = True
        End With
        FiltrosComprobante.Add(OrigenQuestion)

        If oReportInfo.ActualizarPorChk Then
            resp = oBalReport.Save(oReportInfo, FiltrosComprobante)
        End If

        If oReportInfo.Id > 0 Then resp = oReportInfo.Id

        Return resp

    End Function

    Public Function GetOrCreateGetReporteFacturasDetallado(ByVal Satellite As Integer,
                                                   ByVal FieldsMaestra As Facturak.Entity.CLS_gMaestraInfo.FieldNames,
                                                   ByVal FieldsComprobante As Facturak.Entity.CLS_gComprobanteInfo.FieldNames,
                                                   ByVal FieldsComprobanteDet As Facturak.Entity.CLS_gComprobanteDetalleInfo.FieldNames) As Integer
        Dim oResponse As Integer = 0
        Dim oMaestraDAL As New CNCBASE.CLS_MAESTRA

        Dim BAL As CLS_gOrigen

        BAL = New CLS_gOrigen

        ' The help is obtained or created before anything else, and this happens even when the
        ' report ends up not being saved.
        Dim Help As Integer = BAL.GetOrCreateHelp()

        Dim Query As String = gMaestraDAL.GetFacturasDetallado(Satellite, FieldsMaestra, FieldsComprobante, FieldsComprobanteDet)

        Dim oBalReport As New CoreFoundation.eBook.BusinessLayer.CLS_ReportBAL

        ' As in the other If-based methods, 0 means Guardata and any other value means AuditaNET.
        Dim oReportName As String = If(Satellite = 0, GetFacturasDetallado_GDT, GetFacturasDetallado_AUD)


        Dim oReportInfo As CoreFoundation.eBook.EntityObjects.CLS_ReportInfo = oBalReport.GetReport(oReportName)
        If oReportInfo Is Nothing OrElse oReportInfo.Id <= 0 Then oReportInfo = New CoreFoundation.eBook.EntityObjects.CLS_ReportInfo
        oReportInfo.Name = oReportName
        oReportInfo.Description = $"Reporte FacturasDetallado {If(Satellite = 0, "Guardata", "AuditaNET")}"
        oReportInfo.ReportType = CoreFoundation.eBook.EntityObjects.CLS_ReportInfo.eReportType._Script
        oReportInfo.SQLStatement = Query

        Dim FiltrosFacturas As New List(Of CoreFoundation.eBook.EntityObjects.CLS_ReportQuestionInfo)
        Dim FechaInicialQuestion As New CoreFoundation.eBook.EntityObjects.CLS_ReportQuestionInfo
        With FechaInicialQuestion
            .FilterName = "@FECHA_I"
            .FilterPrompt = "Fecha Inicial"
            .FieldType = "FECHA"
            ' Neither date question is mandatory here, unlike the origin question below.
            .CompareOperator = "="
        End With
        FiltrosFacturas.Add(FechaInicialQuestion)

        Dim FechaFinalQuestion As New CoreFoundation.eBook.EntityObjects.CLS_ReportQuestionInfo
        With FechaFinalQuestion
            .FilterName = "@FECHA_F"
            .FilterPrompt = "Fecha Final"
            .FieldType = "FECHA"
            .CompareOperator = "="
        End With
        FiltrosFacturas.Add(FechaFinalQuestion)

        Dim Origen As New CoreFoundation.eBook.EntityObjects.CLS_ReportQuestionInfo
        With Origen
            .FilterName = "@ORIGEN"
            .FilterPrompt = "Origen"
            .FieldType = "TEXTO"
            .CompareOperator = "="
            .DefaultValue = "Proveedores"
            ' Links the prompt to the help Id obtained at the start of the method.
            .HelpId = Help
            .Obligatorio = True
        End With
        FiltrosFacturas.Add(Origen)


        ' Saving depends on the flag of the loaded or new entry, which this method leaves
        ' untouched.
        If oReportInfo.ActualizarPorChk Then
            oResponse = oBalReport.Save(oReportInfo, FiltrosFacturas)
        End If
        If oReportInfo.Id > 0 Then oResponse = oReportInfo.Id

        Return oResponse
    End Function


End Class
End Namespace
