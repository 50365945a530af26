' Registers or refreshes SQL-backed report definitions for satellite 0 or 1, and passes the
' nómina, cancellation and index calls straight through to the data layer. Every report method
' follows the same path: get the SQL text, look up the report by a name chosen from Satellite, and
' reuse that record or start a new one. It then overwrites the name, type, SQL and usually the
' description, builds an ordered list of filter questions and saves both together. The returned
' integer is the report id. The delegating members add no logic and return whatever gMaestraDAL or
' dd return.
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer
Imports LORVAVEX.MINETRA.Satelites.Facturak.Entity
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer

Namespace Business
Partial Public Class CLS_gMaestraBAL

    ''' <summary>
    ''' Gets the SQL from gMaestraDAL.GetGenericScriptComprobantes using the master and voucher
    ''' field sets, then stores it on the satellite's generic report with four mandatory questions.
    ''' The first two questions share one field type and the last two share another. Only the fourth
    ''' has a default value. The save always runs here because the flag is forced on, and the id is
    ''' chosen as described at the final steps.
    ''' </summary>
    Public Function GerCreateGenericComprobantes(ByVal Satellite As Integer, ByVal FieldsMaestra As CLS_gMaestraInfo.FieldNames, ByVal FieldsComprobante As CLS_gComprobanteInfo.FieldNames)

        Dim ro As CLS_ReportInfo
        Dim roid As Integer = 0
        Dim FedBar As CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA = New CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA
        ' The SQL is built before any report lookup, so an exception from the data layer leaves
        ' the stored report untouched.
        Dim ReportLocationsName As String = gMaestraDAL.GetGenericScriptComprobantes(Satellite, FieldsMaestra, FieldsComprobante)

        Dim eReport As CLS_ReportBAL = New CLS_ReportBAL()
        Dim reportname As String = String.Empty
        ' Only 0 and 1 pick a name. Any other Satellite leaves reportname empty and the lookup
        ' still runs with it, while the description ternary below treats every nonzero value like
        ' 1.
        If Satellite = 0 Then
            reportname = p.a(917105834)
        End If
        If Satellite = 1 Then
            reportname = p.a(917105846)
        End If

        ro = eReport.GetReport(reportname)
        ' A lookup that returns nothing, or a record whose Id is zero or below, is replaced by a
        ' fresh CLS_ReportInfo. The properties set next then either update the stored report in
        ' place or describe a new one.
        If ro Is Nothing OrElse ro.Id <= 0 Then
            ro = New CLS_ReportInfo()
        End If
        ro.Name = reportname
        ' The description is filled from one format string with two arguments: a fixed label and a
        ' satellite label, where 0 picks one string and any other value the other.
        ro.Description = String.Format(p.a(917105813), p.a(917105763), If(Satellite = 0, p.a(917059122), p.a(917105593)))
        ro.ReportType = CLS_ReportInfo.eReportType.eReportFromSQL
        ro.SQLStatement = ReportLocationsName
        ' Forcing this flag on makes the save below run on every call, so the stored SQL and
        ' questions are always refreshed from the current field sets.
        ro.ActualizarPorChk = True

        ' The questions are saved in the order they are added, and the same q variable is
        ' reassigned for each one, so every question is a separate object.
        Dim questions As List(Of CLS_ReportQuestionInfo) = New List(Of CLS_ReportQuestionInfo)
        Dim q As CLS_ReportQuestionInfo
        q = New CLS_ReportQuestionInfo
        q.FilterName = p.a(917105457)
        q.FilterPrompt = p.a(917077217)
        q.FieldType = p.a(917076591)
        q.CompareOperator = p.a(917077898)
        q.Obligatorio = True
        questions.Add(q)

        q = New CLS_ReportQuestionInfo
        q.FilterName = p.a(917105386)
        q.FilterPrompt = p.a(917077188)
        q.FieldType = p.a(917076591)
        q.CompareOperator = p.a(917077898)
        q.Obligatorio = True
        questions.Add(q)

        q = New CLS_ReportQuestionInfo
        q.FilterName = p.a(917103658)
        q.FilterPrompt = p.a(917105742)
        q.FieldType = p.a(917076214)
        q.CompareOperator = p.a(917077898)
        q.Obligatorio = True
        questions.Add(q)

        q = New CLS_ReportQuestionInfo
        q.FilterName = p.a(917105748)
        q.FilterPrompt = p.a(917105698)
        q.FieldType = p.a(917076214)
        q.CompareOperator = p.a(917077898)
        ' Only this question carries a default value; the other three start empty and all four are
        ' mandatory.
        q.DefaultValue = p.a(917050960)
        q.Obligatorio = True
        questions.Add(q)

        ' Save receives the report and its questions together, and its return value becomes the
        ' candidate id.
        If ro.ActualizarPorChk Then
            roid = eReport.Save(ro, questions)
        End If
        ' A positive ro.Id after saving overrides Save's result, so a report that already existed
        ' returns its own Id. If the save is skipped and the Id is not positive, the method
        ' returns 0.
        If ro.Id > 0 Then
            roid = ro.Id
        End If
        Return roid
    End Function

#Region "Nómina"

    ''' <summary>
    ''' Delegates directly to the data layer and returns its Boolean result unchanged.
    ''' </summary>
    Public Overridable Function ActualizarFechaCambioEstatus(ByVal gMaestraInfo As CLS_gMaestraInfo) As Boolean
        Return gMaestraDAL.ActualizarFechaCambioEstatus(gMaestraInfo)
    End Function

#End Region

    ''' <summary>
    ''' Delegates to the data layer with the master record and the field-name set chosen by the
    ''' caller; no checks are made here.
    ''' </summary>
    Public Overridable Function CancelOnSatellite(ByVal MaestraInfo As CLS_gMaestraInfo, ByVal FieldName As Satelites.Facturak.Entity.CLS_gMaestraInfo.FieldNames) As Boolean
        Return gMaestraDAL.CancelOnSatellite(MaestraInfo, FieldName)
    End Function

#Region "SQLIndex"

    ''' <summary>
    ''' Each index has a Create member that returns dd's Boolean result and a matching BuildQuery
    ''' member that returns dd's statement text; both forward with no extra logic.
    ''' </summary>
    Public Overridable Function CreateAnioMesOrigenIndex() As Boolean
        Return dd.CreateAnioMesOrigenIndex()
    End Function

    Public Overridable Function BuidQueryAnioMesOrigenIndex() As String
        Return dd.BuidQueryAnioMesOrigenIndex()
    End Function

    Public Overridable Function CreateResumenAnualIndex() As Boolean
        Return dd.CreateResumenAnualIndex()
    End Function

    Public Overridable Function BuildQueryResumenAnualIndex() As String
        Return dd.BuildQueryResumenAnualIndex()
    End Function

    Public Overridable Function CreateComprobantesImportadosIndex() As Boolean
        Return dd.CreateComprobantesImportadosIndex()
    End Function

    Public Overridable Function BuildQueryComprobantesImportadosIndex() As String
        Return dd.BuildQueryComprobantesImportadosIndex()
    End Function

    Public Overridable Function CreateComprobantesConPagoIndex() As Boolean
        Return dd.CreateComprobantesConPagoIndex()
    End Function

    Public Overridable Function BuildQueryComprobantesConPagoIndex() As String
        Return dd.BuildQueryComprobantesConPagoIndex()
    End Function

#End Region

#Region "Reportes"

    ''' <summary>
    ''' Uses the same report names and description as GerCreateGenericComprobantes, so each call
    ''' overwrites the SQL and questions stored by the other on that record. The SQL is a fixed
    ''' string picked by Satellite rather than one built by gMaestraDAL. Of the three questions,
    ''' only the last is mandatory and has a default.
    ''' </summary>
    Public Function GerCreateGenericReporteFacturasDetallado(ByVal Satellite As Integer)

        Dim ro As CLS_ReportInfo
        Dim roid As Integer = 0
        Dim FedBar As CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA = New CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA
        ' The ternary sends any nonzero Satellite to the second string, unlike the name selection
        ' below, which handles only 0 and 1.
        Dim fldAdelante = If(Satellite = 0, p.a(917106627), p.a(917105665))
        Dim ReportLocationsName As String = fldAdelante

        Dim eReport As CLS_ReportBAL = New CLS_ReportBAL()
        Dim reportname As String = String.Empty
        If Satellite = 0 Then
            reportname = p.a(917105834)
        End If
        If Satellite = 1 Then
            reportname = p.a(917105846)
        End If

        ro = eReport.GetReport(reportname)
        If ro Is Nothing OrElse ro.Id <= 0 Then
            ro = New CLS_ReportInfo()
        End If
        ro.Name = reportname
        ro.Description = String.Format(p.a(917105813), p.a(917105763), If(Satellite = 0, p.a(917059122), p.a(917105593)))
        ro.ReportType = CLS_ReportInfo.eReportType.eReportFromSQL
        ro.SQLStatement = ReportLocationsName
        ro.ActualizarPorChk = True

        Dim questions As List(Of CLS_ReportQuestionInfo) = New List(Of CLS_ReportQuestionInfo)
        Dim q As CLS_ReportQuestionInfo

        q = New CLS_ReportQuestionInfo
        q.FilterName = p.a(917105311)
        q.FilterPrompt = p.a(917105423)
        q.FieldType = p.a(917076591)
        ' These three questions use a different compare-operator string from the one used by the
        ' other report methods in this file.
        q.CompareOperator = p.a(917106562)
        questions.Add(q)

        q = New CLS_ReportQuestionInfo
        q.FilterName = p.a(917105260)
        q.FilterPrompt = p.a(917105400)
        q.FieldType = p.a(917076591)
        q.CompareOperator = p.a(917106562)
        questions.Add(q)

        q = New CLS_ReportQuestionInfo
        q.FilterName = p.a(917103658)
        q.FilterPrompt = p.a(917105742)
        q.FieldType = p.a(917076214)
        q.CompareOperator = p.a(917106562)
        q.DefaultValue = p.a(917075119)
        q.Obligatorio = True
        questions.Add(q)

        ' The flag was forced on above, so the save always runs; the positive-Id rule then decides
        ' the returned value.
        If ro.ActualizarPorChk Then
            roid = eReport.Save(ro, questions)
        End If
        If ro.Id > 0 Then
            roid = ro.Id
        End If
        Return roid

    End Function

    ''' <summary>
    ''' Builds the detailed invoice SQL from the master, voucher and voucher-detail field sets and
    ''' attaches a help entry to the third question. Unlike the generic methods, this one never sets
    ''' ActualizarPorChk. Whether Save runs therefore depends on the flag carried by the fetched
    ''' record, or on the default of a new CLS_ReportInfo.
    ''' </summary>
    Public Function GetOrCreateGetReporteFacturasDetallado(ByVal Satellite As Integer, ByVal FieldsMaestra As CLS_gMaestraInfo.FieldNames, ByVal FieldsComprobante As CLS_gComprobanteInfo.FieldNames, ByVal FieldsComprobanteDet As CLS_gComprobanteDetalleInfo.FieldNames) As Integer
        Dim ro As CLS_ReportInfo
        Dim roid As Integer = 0
        Dim FedBar As CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA = New CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA
        Dim oOrigen = New CLS_gOrigen()


        ' The help entry is fetched or created before the report is built, and its id is stored on
        ' the third question's HelpId so that question can offer that help.
        Dim idhelp As Integer = oOrigen.GetOrCreateHelp()
        Dim ReportLocationsName As String = gMaestraDAL.GetFacturasDetallado(Satellite, FieldsMaestra, FieldsComprobante, FieldsComprobanteDet)

        Dim eReport As CLS_ReportBAL = New CLS_ReportBAL()
        ' The name is chosen by a ternary, so any nonzero Satellite maps to the second name
        ' instead of leaving it empty.
        Dim reportname As String = If(Satellite = 0, p.a(917106546), p.a(917106576))
        ro = eReport.GetReport(reportname)
        If ro Is Nothing OrElse ro.Id <= 0 Then
            ro = New CLS_ReportInfo()
        End If
        ro.Name = reportname
        ' This format string takes a single argument, the satellite label.
        ro.Description = String.Format(p.a(917106517), If(Satellite = 0, p.a(917059122), p.a(917105593)))
        ro.ReportType = CLS_ReportInfo.eReportType.eReportFromSQL
        ro.SQLStatement = ReportLocationsName

        Dim questions As List(Of CLS_ReportQuestionInfo) = New List(Of CLS_ReportQuestionInfo)
        Dim q As CLS_ReportQuestionInfo

        q = New CLS_ReportQuestionInfo
        q.FilterName = p.a(917105311)
        q.FilterPrompt = p.a(917105423)
        q.FieldType = p.a(917076591)
        q.CompareOperator = p.a(917077898)
        questions.Add(q)

        q = New CLS_ReportQuestionInfo
        q.FilterName = p.a(917105260)
        q.FilterPrompt = p.a(917105400)
        q.FieldType = p.a(917076591)
        q.CompareOperator = p.a(917077898)
        questions.Add(q)

        ' The third question is the only mandatory one and the only one with a default value and a
        ' help link; the first two are optional and share one field type.
        q = New CLS_ReportQuestionInfo
        q.FilterName = p.a(917103658)
        q.FilterPrompt = p.a(917076109)
        q.FieldType = p.a(917076214)
        q.CompareOperator = p.a(917077898)
        q.DefaultValue = p.a(917075119)
        q.HelpId = idhelp
        q.Obligatorio = True
        questions.Add(q)

        ' If the flag is off on a newly created record, nothing is saved and the method returns 0
        ' unless ro.Id is already positive.
        If ro.ActualizarPorChk Then
            roid = eReport.Save(ro, questions)
        End If
        If ro.Id > 0 Then
            roid = ro.Id
        End If
        Return roid
    End Function

    ''' <summary>
    ''' Follows the same steps as GetOrCreateGetReporteFacturasDetallado, with its own names and
    ''' description. The SQL comes from GetReporteFacturasResumen using only the master and voucher
    ''' field sets. It has the same three questions, with the help id on the third.
    ''' </summary>
    Public Function GetOrCreateGetReporteFacturasResumen(ByVal Satellite As Integer, ByVal FieldsMaestra As CLS_gMaestraInfo.FieldNames, ByVal FieldsComprobante As CLS_gComprobanteInfo.FieldNames) As Integer
        Dim ro As CLS_ReportInfo
        Dim roid As Integer = 0
        Dim FedBar As CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA = New CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA
        Dim oOrigen = New CLS_gOrigen()

        ' The help entry is created or reused on every call, before the report lookup, even when
        ' the report already exists.
        Dim idhelp As Integer = oOrigen.GetOrCreateHelp()

        Dim ReportLocationsName As String = gMaestraDAL.GetReporteFacturasResumen(Satellite, FieldsMaestra, FieldsComprobante)

        Dim eReport As CLS_ReportBAL = New CLS_ReportBAL()

        Dim reportname As String = If(Satellite = 0, p.a(917106409), p.a(917106441))
        ro = eReport.GetReport(reportname)
        If ro Is Nothing OrElse ro.Id <= 0 Then
            ro = New CLS_ReportInfo()
        End If
        ro.Name = reportname
        ro.Description = String.Format(p.a(917106422), If(Satellite = 0, p.a(917059122), p.a(917105593)))
        ro.ReportType = CLS_ReportInfo.eReportType.eReportFromSQL
        ro.SQLStatement = ReportLocationsName

        Dim questions As List(Of CLS_ReportQuestionInfo) = New List(Of CLS_ReportQuestionInfo)
        Dim q As CLS_ReportQuestionInfo

        q = New CLS_ReportQuestionInfo
        q.FilterName = p.a(917105311)
        q.FilterPrompt = p.a(917105423)
        q.FieldType = p.a(917076591)
        q.CompareOperator = p.a(917077898)
        questions.Add(q)

        q = New CLS_ReportQuestionInfo
        q.FilterName = p.a(917105260)
        q.FilterPrompt = p.a(917105400)
        q.FieldType = p.a(917076591)
        q.CompareOperator = p.a(917077898)
        questions.Add(q)

        q = New CLS_ReportQuestionInfo
        q.FilterName = p.a(917103658)
        q.FilterPrompt = p.a(917076109)
        q.FieldType = p.a(917076214)
        q.CompareOperator = p.a(917077898)
        q.DefaultValue = p.a(917075119)
        q.HelpId = idhelp
        q.Obligatorio = True
        questions.Add(q)

        If ro.ActualizarPorChk Then
            roid = eReport.Save(ro, questions)
        End If
        If ro.Id > 0 Then
            roid = ro.Id
        End If
        Return roid
    End Function

    ''' <summary>
    ''' Stores the customer-sales SQL from gMaestraDAL with two optional questions. Their filter
    ''' names differ from the invoice reports, but their prompts and field type are the same. No
    ''' help link is used, and ActualizarPorChk is left as the record carries it.
    ''' </summary>
    Public Function GetOrCreateGetReporteGetVentasCliente_100(ByVal Satellite As Integer, ByVal FieldsMaestra As CLS_gMaestraInfo.FieldNames, ByVal FieldsComprobante As CLS_gComprobanteInfo.FieldNames) As Integer

        Dim ro As CLS_ReportInfo
        Dim roid As Integer = 0
        Dim fedBal = New CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA
        Dim ReportLocationsName As String = gMaestraDAL.GetReporteGetVentasCliente_100(Satellite, FieldsMaestra, FieldsComprobante)
        Dim eReport As CLS_ReportBAL = New CLS_ReportBAL()
        ' Any nonzero Satellite selects the second report name.
        Dim reportname As String = If(Satellite = 0, p.a(917106307), p.a(917106348))
        ro = eReport.GetReport(reportname)
        If ro Is Nothing OrElse ro.Id <= 0 Then
            ro = New CLS_ReportInfo()
        End If
        ro.Name = reportname
        ro.Description = String.Format(p.a(917106279), If(Satellite = 0, p.a(917059122), p.a(917105593)))
        ro.ReportType = CLS_ReportInfo.eReportType.eReportFromSQL
        ro.SQLStatement = ReportLocationsName

        Dim questions As List(Of CLS_ReportQuestionInfo) = New List(Of CLS_ReportQuestionInfo)

        Dim q As CLS_ReportQuestionInfo

        q = New CLS_ReportQuestionInfo
        q.FilterName = p.a(917106223)
        q.FilterPrompt = p.a(917105423)
        q.FieldType = p.a(917076591)
        q.CompareOperator = p.a(917077898)
        questions.Add(q)

        q = New CLS_ReportQuestionInfo
        q.FilterName = p.a(917106227)
        q.FilterPrompt = p.a(917105400)
        q.FieldType = p.a(917076591)
        q.CompareOperator = p.a(917077898)
        questions.Add(q)

        ' Save runs only when the fetched or new record already has the flag set. Otherwise the
        ' method returns the existing positive Id or 0.
        If ro.ActualizarPorChk Then
            roid = eReport.Save(ro, questions)
        End If
        If ro.Id > 0 Then
            roid = ro.Id
        End If
        Return roid
    End Function

    ''' <summary>
    ''' Same shape as the customer-sales report, but the SQL comes from
    ''' GetReporteGetComprasProveedor_100. No Description is assigned, so an existing report keeps
    ''' its stored description and a new one keeps whatever CLS_ReportInfo starts with.
    ''' </summary>
    Public Function GetOrCreateGetReporteGetComprasProveedor_100(ByVal Satellite As Integer, ByVal FieldsMaestra As CLS_gMaestraInfo.FieldNames, ByVal FieldsComprobante As CLS_gComprobanteInfo.FieldNames) As Integer

        Dim ro As CLS_ReportInfo
        Dim roid As Integer = 0
        Dim fedBal = New CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA

        Dim ReportLocationsName As String = gMaestraDAL.GetReporteGetComprasProveedor_100(Satellite, FieldsMaestra, FieldsComprobante)

        Dim eReport As CLS_ReportBAL = New CLS_ReportBAL()

        Dim reportname As String = If(Satellite = 0, p.a(917099005), p.a(917106181))
        ro = eReport.GetReport(reportname)
        If ro Is Nothing OrElse ro.Id <= 0 Then
            ro = New CLS_ReportInfo()
        End If
        ro.Name = reportname
        ' Only name, type and SQL are overwritten on a reused record; every other stored property
        ' is kept as loaded.
        ro.ReportType = CLS_ReportInfo.eReportType.eReportFromSQL
        ro.SQLStatement = ReportLocationsName

        Dim questions As List(Of CLS_ReportQuestionInfo) = New List(Of CLS_ReportQuestionInfo)

        Dim q As CLS_ReportQuestionInfo

        q = New CLS_ReportQuestionInfo
        q.FilterName = p.a(917106223)
        q.FilterPrompt = p.a(917105423)
        q.FieldType = p.a(917076591)
        q.CompareOperator = p.a(917077898)
        questions.Add(q)

        q = New CLS_ReportQuestionInfo
        q.FilterName = p.a(917106227)
        q.FilterPrompt = p.a(917105400)
        q.FieldType = p.a(917076591)
        q.CompareOperator = p.a(917077898)
        questions.Add(q)

        If ro.ActualizarPorChk Then
            roid = eReport.Save(ro, questions)
        End If
        If ro.Id > 0 Then
            roid = ro.Id
        End If
        Return roid
    End Function

    ''' <summary>
    ''' Builds the purchases-by-product SQL from three field sets, including the voucher-detail set.
    ''' It stores the SQL with the same two optional filter questions and no description.
    ''' </summary>
    Public Function GetOrCreateGetReporteGetComprasProducto_100(ByVal Satellite As Integer, ByVal FieldsMaestra As CLS_gMaestraInfo.FieldNames, ByVal FieldsComprobante As CLS_gComprobanteInfo.FieldNames, ByVal FieldsComprobanteDet As CLS_gComprobanteDetalleInfo.FieldNames) As Integer

        Dim ro As CLS_ReportInfo
        Dim roid As Integer = 0
        Dim fedBal = New CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA

        Dim ReportLocationsName As String = gMaestraDAL.GetReporteGetComprasProducto_100(Satellite, FieldsMaestra, FieldsComprobante, FieldsComprobanteDet)

        Dim eReport As CLS_ReportBAL = New CLS_ReportBAL()

        ' Any nonzero Satellite selects the second report name.
        Dim reportname As String = If(Satellite = 0, p.a(917098891), p.a(917098962))
        ro = eReport.GetReport(reportname)
        If ro Is Nothing OrElse ro.Id <= 0 Then
            ro = New CLS_ReportInfo()
        End If
        ro.Name = reportname
        ro.ReportType = CLS_ReportInfo.eReportType.eReportFromSQL
        ro.SQLStatement = ReportLocationsName

        Dim questions As List(Of CLS_ReportQuestionInfo) = New List(Of CLS_ReportQuestionInfo)

        Dim q As CLS_ReportQuestionInfo

        q = New CLS_ReportQuestionInfo
        q.FilterName = p.a(917106223)
        q.FilterPrompt = p.a(917105423)
        q.FieldType = p.a(917076591)
        q.CompareOperator = p.a(917077898)
        questions.Add(q)

        q = New CLS_ReportQuestionInfo
        q.FilterName = p.a(917106227)
        q.FilterPrompt = p.a(917105400)
        q.FieldType = p.a(917076591)
        q.CompareOperator = p.a(917077898)
        questions.Add(q)

        If ro.ActualizarPorChk Then
            roid = eReport.Save(ro, questions)
        End If
        If ro.Id > 0 Then
            roid = ro.Id
        End If
        Return roid
    End Function

    ''' <summary>
    ''' Builds the sales-by-product SQL from the master field set alone. It stores the SQL with the
    ''' same two optional questions and no description, following the shared lookup, save and id
    ''' rules.
    ''' </summary>
    Public Function GetOrCreateGetReporteGetVentasProducto_100(ByVal Satellite As Integer, ByVal FieldsMaestra As CLS_gMaestraInfo.FieldNames) As Integer
        Dim ro As CLS_ReportInfo
        Dim roid As Integer = 0
        Dim fedBal = New CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA

        Dim ReportLocationsName As String = gMaestraDAL.GetReporteGetVentasProducto_100(Satellite, FieldsMaestra)

        Dim eReport As CLS_ReportBAL = New CLS_ReportBAL()

        ' Any nonzero Satellite selects the second report name.
        Dim reportname As String = If(Satellite = 0, p.a(917098823), p.a(917098849))
        ro = eReport.GetReport(reportname)
        If ro Is Nothing OrElse ro.Id <= 0 Then
            ro = New CLS_ReportInfo()
        End If
        ro.Name = reportname
        ro.ReportType = CLS_ReportInfo.eReportType.eReportFromSQL
        ro.SQLStatement = ReportLocationsName

        Dim questions As List(Of CLS_ReportQuestionInfo) = New List(Of CLS_ReportQuestionInfo)

        Dim q As CLS_ReportQuestionInfo

        q = New CLS_ReportQuestionInfo
        q.FilterName = p.a(917106223)
        q.FilterPrompt = p.a(917105423)
        q.FieldType = p.a(917076591)
        q.CompareOperator = p.a(917077898)
        questions.Add(q)

        q = New CLS_ReportQuestionInfo
        q.FilterName = p.a(917106227)
        q.FilterPrompt = p.a(917105400)
        q.FieldType = p.a(917076591)
        q.CompareOperator = p.a(917077898)
        questions.Add(q)

        If ro.ActualizarPorChk Then
            roid = eReport.Save(ro, questions)
        End If
        If ro.Id > 0 Then
            roid = ro.Id
        End If
        Return roid
    End Function

    ''' <summary>
    ''' Registers the duplicate-invoice report with SQL from gMaestraDAL and a satellite-specific
    ''' description. No filter questions are built.
    ''' </summary>
    Public Function GetOrCreateGetReporteGetFacturasDuplicadas(ByVal Satellite As Integer, ByVal FieldsMaestra As CLS_gMaestraInfo.FieldNames) As Integer
        Dim ro As CLS_ReportInfo
        Dim roid As Integer = 0
        Dim fedBal = New CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA
        Dim ReportLocationsName As String = gMaestraDAL.GetReporteGetFacturasDuplicadas(Satellite, FieldsMaestra)
        Dim eReport As CLS_ReportBAL = New CLS_ReportBAL()
        Dim reportname As String = If(Satellite = 0, p.a(917098768), p.a(917098810))
        ro = eReport.GetReport(reportname)
        If ro Is Nothing OrElse ro.Id <= 0 Then
            ro = New CLS_ReportInfo()
        End If
        ro.Name = reportname
        ro.Description = String.Format(p.a(917098743), If(Satellite = 0, p.a(917059122), p.a(917105593)))
        ro.ReportType = CLS_ReportInfo.eReportType.eReportFromSQL
        ro.SQLStatement = ReportLocationsName
        ' An empty list is passed, so Save receives this report with no filter questions at all.
        Dim questions As New List(Of CLS_ReportQuestionInfo)
        If ro.ActualizarPorChk Then
            roid = eReport.Save(ro, questions)
        End If
        ' As in the other methods, a positive Id takes priority over Save's return value, and 0
        ' comes back when neither applies.
        If ro.Id > 0 Then
            roid = ro.Id
        End If
        Return roid
    End Function

#End Region

End Class
End Namespace
