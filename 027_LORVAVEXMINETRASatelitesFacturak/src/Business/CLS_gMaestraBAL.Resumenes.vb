' Registers report definitions in the report catalog and runs the stored procedures that return
' the monthly and yearly summaries. Each GetOrCreate method looks up its report by name through
' CLS_ReportBAL.GetReport and starts a fresh CLS_ReportInfo when nothing usable comes back. It
' then overwrites the header and builds a new filter list, saves only when ActualizarPorChk is
' set, and returns the stored Id in preference to the save result. The GetResumen methods put
' their arguments and gUsuario.Iniciales into a Hashtable and call SqlHelper on
' CONFIG.SystemConnectionString. The filter names Anio, Mes, MostrarCancelados, Origen and
' Iniciales in the summary definitions are the same keys those methods send.
Imports DevExpress.XtraEditors
Imports LORVAVEX.MINETRA.CoreFoundation.eBook
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.DefaultBooks
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer
Imports LORVAVEX.MINETRA.Satelites.Facturak.Entity
Imports LORVAVEX.EVRERA.GLOBAL
Imports System.Text
Namespace Business
    Partial Public Class CLS_gMaestraBAL

#Region "Section Reportes"

#Region "Reporte Resumen Mensual"

        ''' <summary>
        ''' Defines the monthly summary report with an empty SQL text and the filters Anio, Mes,
        ''' MostrarCancelados, Origen and Iniciales. These match, key for key, the Hashtable that
        ''' GetResumenMensual builds, so renaming a filter here without changing that method breaks
        ''' the pairing.
        ''' </summary>
        Public Overridable Function GetOrCreateResumenMensual() As Integer

            Dim dc As New CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA
            Dim Table As String = dc.GetHeaderTableName()
            Dim Id As Integer = 0

            Dim rb As CoreFoundation.eBook.BusinessLayer.CLS_ReportBAL
            Dim rp As CoreFoundation.eBook.EntityObjects.CLS_ReportInfo
            Dim sSQLStatement As String = String.Empty
            Dim Filters As List(Of CoreFoundation.eBook.EntityObjects.CLS_ReportQuestionInfo)
            Dim aFilterReport As CoreFoundation.eBook.EntityObjects.CLS_ReportQuestionInfo

#Region "Configura encabezado del reporte"
            rb = New CoreFoundation.eBook.BusinessLayer.CLS_ReportBAL
            rp = rb.GetReport(Reportes.ResumenMensual)
            ' A found report with Id <= 0 is treated the same as Nothing and replaced by a new
            ' object, so only a definition that already has a positive Id is reused and later
            ' updated in place.
            If rp Is Nothing OrElse rp.Id <= 0 Then
                rp = New CoreFoundation.eBook.EntityObjects.CLS_ReportInfo
            End If
            ' The header is overwritten on every call, so any name, description, type or SQL
            ' edited in the catalog is replaced the next time this definition is saved.
            With rp
                .Name = Reportes.ResumenMensual
                .Description = "Muestra en forma de resumen los gastos (facturas) realizadas durante un mes (desglosado por día) de un año. Sólo se muestran los totales de gastos del mes"
                .ReportType = CoreFoundation.eBook.EntityObjects.CLS_ReportInfo.eReportType.Facturacion
                ' sSQLStatement is never assigned after its declaration, so the stored SQL text is
                ' String.Empty for this report.
                .SQLStatement = sSQLStatement
            End With
#End Region

#Region "Crear los filtros del reporte"
            ' The filter list is rebuilt from scratch on each call and is not merged with any
            ' filters the loaded report already has; Save receives only these five entries, in
            ' this order.
            Filters = New List(Of CoreFoundation.eBook.EntityObjects.CLS_ReportQuestionInfo)

            'Filtro requerido año
            aFilterReport = New CoreFoundation.eBook.EntityObjects.CLS_ReportQuestionInfo
            With aFilterReport
                .FilterName = "Anio"
                .FilterPrompt = FilterPrompts.Año
                ' FieldType is given as a plain string here, while other methods in this class
                ' pass FieldType or ModEnums.FieldType members to the same property.
                .FieldType = "DataGridFilter"
                .CompareOperator = eFilterOperator.Equal
            End With
            Filters.Add(aFilterReport)

            'Filtro requerido mes
            aFilterReport = New CoreFoundation.eBook.EntityObjects.CLS_ReportQuestionInfo
            With aFilterReport
                .FilterName = "Mes"
                .FilterPrompt = FilterPrompts.Mes
                .FieldType = "DataGridFilter"
                .CompareOperator = eFilterOperator.Equal
            End With
            Filters.Add(aFilterReport)

            'Filtro Incluye Cancelados
            aFilterReport = New CoreFoundation.eBook.EntityObjects.CLS_ReportQuestionInfo
            With aFilterReport
                ' Of the three summary definitions, only the plain monthly one has this filter,
                ' matching the MostrarCancelados argument that only GetResumenMensual accepts.
                .FilterName = "MostrarCancelados"
                .FilterPrompt = "Mostrar Cancelados"
                .FieldType = "DataGridFilter"
                .CompareOperator = eFilterOperator.Equal
            End With
            Filters.Add(aFilterReport)

            'Filtro Origen
            aFilterReport = New CoreFoundation.eBook.EntityObjects.CLS_ReportQuestionInfo
            With aFilterReport
                .FilterName = "Origen"
                .FilterPrompt = "Origen"
                .FieldType = "DataGridListFilter"
                .CompareOperator = eFilterOperator.Equal
            End With
            Filters.Add(aFilterReport)

            'Filtro Iniciales
            aFilterReport = New CoreFoundation.eBook.EntityObjects.CLS_ReportQuestionInfo
            With aFilterReport
                .FilterName = "Iniciales"
                .FilterPrompt = "Iniciales del Usuario"
                ' The Iniciales filter uses this field type string as written; the data methods do
                ' not read a value from this filter and always send gUsuario.Iniciales instead.
                .FieldType = "PRIVATE.CONFIG.INIX2"
                .CompareOperator = eFilterOperator.Equal
            End With
            Filters.Add(aFilterReport)
#End Region

#Region "Save report"
            ' When the flag is False, neither the header changes nor the new filter list are
            ' persisted, Save is not called, and Id stays 0 until the check below.
            If rp.ActualizarPorChk Then
                Id = rb.Save(rp, Filters)
            End If

            ' A positive rp.Id wins over Save's return value, so a report that was loaded returns
            ' its catalog Id. When nothing was saved and rp has no positive Id, the method returns
            ' 0.
            If rp.Id > 0 Then
                Id = rp.Id
            Else
                Id = Id
            End If

            ' Clearing rp only drops this local reference after the Id has already been copied.
            rp = Nothing

#End Region

            Return Id

        End Function

#End Region

#Region "Reporte Resumen Anual"

        ''' <summary>
        ''' Yearly counterpart of the monthly definition. It has only the Anio, Origen and Iniciales
        ''' filters, which are the three keys GetResumenAnual sends, and it has no month or
        ''' cancelled-documents filter.
        ''' </summary>
        Public Overridable Function GetOrCreateResumenAnual() As Integer

            Dim dc As New CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA
            Dim Table As String = dc.GetHeaderTableName()
            Dim Id As Integer = 0

            Dim rb As CoreFoundation.eBook.BusinessLayer.CLS_ReportBAL
            Dim rp As CoreFoundation.eBook.EntityObjects.CLS_ReportInfo
            Dim sSQLStatement As String = String.Empty
            Dim Filters As List(Of CoreFoundation.eBook.EntityObjects.CLS_ReportQuestionInfo)
            Dim aFilterReport As CoreFoundation.eBook.EntityObjects.CLS_ReportQuestionInfo

#Region "Configura encabezado del reporte"
            rb = New CoreFoundation.eBook.BusinessLayer.CLS_ReportBAL
            rp = rb.GetReport(Reportes.ResumenAnual)
            ' Same reuse rule as the monthly report: a definition with Id <= 0 is replaced rather
            ' than updated.
            If rp Is Nothing OrElse rp.Id <= 0 Then
                rp = New CoreFoundation.eBook.EntityObjects.CLS_ReportInfo
            End If
            With rp
                .Name = Reportes.ResumenAnual
                .Description = "Muestra en forma de resumen los gastos (facturas) realizadas durante todos los meses de un año. Sólo se muestran los totales de gastos del mes"
                .ReportType = CoreFoundation.eBook.EntityObjects.CLS_ReportInfo.eReportType.Facturacion
                .SQLStatement = sSQLStatement
            End With
#End Region

#Region "Crear los filtros del reporte"
            Filters = New List(Of CoreFoundation.eBook.EntityObjects.CLS_ReportQuestionInfo)

            'Filtro requerido año
            aFilterReport = New CoreFoundation.eBook.EntityObjects.CLS_ReportQuestionInfo
            With aFilterReport
                .FilterName = "Anio"
                .FilterPrompt = FilterPrompts.Año
                .FieldType = "DataGridFilter"
                .CompareOperator = eFilterOperator.Equal
            End With
            Filters.Add(aFilterReport)


            'Filtro Origen
            aFilterReport = New CoreFoundation.eBook.EntityObjects.CLS_ReportQuestionInfo
            With aFilterReport
                .FilterName = "Origen"
                .FilterPrompt = "Origen"
                .FieldType = "DataGridListFilter"
                .CompareOperator = eFilterOperator.Equal
            End With
            Filters.Add(aFilterReport)

            'Filtro Iniciales
            aFilterReport = New CoreFoundation.eBook.EntityObjects.CLS_ReportQuestionInfo
            With aFilterReport
                .FilterName = "Iniciales"
                .FilterPrompt = "Iniciales del Usuario"
                .FieldType = "PRIVATE.CONFIG.INIX2"
                .CompareOperator = eFilterOperator.Equal
            End With
            Filters.Add(aFilterReport)
#End Region

#Region "Save report"
            ' Saving depends on the loaded or new report's ActualizarPorChk. This method never
            ' sets the flag itself, unlike GetOrCreateGenericPagosProveedoresClientes.
            If rp.ActualizarPorChk Then
                Id = rb.Save(rp, Filters)
            End If

            If rp.Id > 0 Then
                Id = rp.Id
            Else
                Id = Id
            End If

            rp = Nothing

#End Region

            Return Id

        End Function

#End Region

#Region "Reporte Resumen Mensual Cancelados"

        ''' <summary>
        ''' Definition for the cancelled-documents monthly summary. It has the same filters as the
        ''' monthly one except MostrarCancelados, matching the keys GetResumenMensualCancelados puts
        ''' in its Hashtable.
        ''' </summary>
        Public Overridable Function GetOrCreateResumenMensualCancelados() As Integer

            Dim dc As New CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA
            Dim Table As String = dc.GetHeaderTableName()
            Dim Id As Integer = 0

            Dim rb As CoreFoundation.eBook.BusinessLayer.CLS_ReportBAL
            Dim rp As CoreFoundation.eBook.EntityObjects.CLS_ReportInfo
            Dim sSQLStatement As String = String.Empty
            Dim Filters As List(Of CoreFoundation.eBook.EntityObjects.CLS_ReportQuestionInfo)
            Dim aFilterReport As CoreFoundation.eBook.EntityObjects.CLS_ReportQuestionInfo

#Region "Configura encabezado del reporte"
            rb = New CoreFoundation.eBook.BusinessLayer.CLS_ReportBAL
            rp = rb.GetReport(Reportes.ResumenMensualCancelados)
            ' An unsaved or missing definition is replaced by a new CLS_ReportInfo before the
            ' header is filled in.
            If rp Is Nothing OrElse rp.Id <= 0 Then
                rp = New CoreFoundation.eBook.EntityObjects.CLS_ReportInfo
            End If
            With rp
                .Name = Reportes.ResumenMensualCancelados
                .Description = "Muestra en forma de resumen los gastos Canceladas (facturas) realizadas durante un mes (desglosado por día) de un año. Sólo se muestran los totales de gastos del mes"
                .ReportType = CoreFoundation.eBook.EntityObjects.CLS_ReportInfo.eReportType.Facturacion
                .SQLStatement = sSQLStatement
            End With
#End Region

#Region "Crear los filtros del reporte"
            Filters = New List(Of CoreFoundation.eBook.EntityObjects.CLS_ReportQuestionInfo)

            'Filtro requerido año
            aFilterReport = New CoreFoundation.eBook.EntityObjects.CLS_ReportQuestionInfo
            With aFilterReport
                .FilterName = "Anio"
                .FilterPrompt = FilterPrompts.Año
                .FieldType = "DataGridFilter"
                .CompareOperator = eFilterOperator.Equal
            End With
            Filters.Add(aFilterReport)

            'Filtro requerido mes
            aFilterReport = New CoreFoundation.eBook.EntityObjects.CLS_ReportQuestionInfo
            With aFilterReport
                .FilterName = "Mes"
                .FilterPrompt = FilterPrompts.Mes
                .FieldType = "DataGridFilter"
                .CompareOperator = eFilterOperator.Equal
            End With
            Filters.Add(aFilterReport)

            'Filtro Origen
            aFilterReport = New CoreFoundation.eBook.EntityObjects.CLS_ReportQuestionInfo
            With aFilterReport
                .FilterName = "Origen"
                .FilterPrompt = "Origen"
                .FieldType = "DataGridListFilter"
                .CompareOperator = eFilterOperator.Equal
            End With
            Filters.Add(aFilterReport)

            'Filtro Iniciales
            aFilterReport = New CoreFoundation.eBook.EntityObjects.CLS_ReportQuestionInfo
            With aFilterReport
                .FilterName = "Iniciales"
                .FilterPrompt = "Iniciales del Usuario"
                .FieldType = "PRIVATE.CONFIG.INIX2"
                .CompareOperator = eFilterOperator.Equal
            End With
            Filters.Add(aFilterReport)
#End Region

#Region "Save report"
            ' As in the other summaries, the header and filters are discarded unless
            ' ActualizarPorChk is True on rp.
            If rp.ActualizarPorChk Then
                Id = rb.Save(rp, Filters)
            End If

            ' Returns the catalog Id when rp has one; otherwise it returns Save's result, or 0
            ' when Save was skipped.
            If rp.Id > 0 Then
                Id = rp.Id
            Else
                Id = Id
            End If

            rp = Nothing

#End Region

            Return Id

        End Function

#End Region

        ''' <summary>
        ''' Unlike the two monthly methods, Origen gets no default here, so Nothing or an empty
        ''' string is placed in the Hashtable as received. The caller cannot choose the initials;
        ''' they are always read from gUsuario.
        ''' </summary>
        Public Function GetResumenAnual(Anio As Integer, Origen As String) As DataTable

            Dim ht As New Hashtable()

            ht.Add("Anio", Anio)
            ht.Add("Origen", Origen)
            ht.Add("Iniciales", gUsuario.Iniciales)

            ' The procedure name is fixed, and the result is whatever DataTable SqlHelper returns
            ' for it on the system connection string.
            Return PROCNASA.DataAccess.SqlHelper.GetTableFromStoredProcedure("minetra_gMaestra_GetResumenAnual", ht, CONFIG.SystemConnectionString)

        End Function

        Public Overridable Function GetResumenMensual(Anio As Integer, Mes As Integer, MostrarCancelados As Boolean, Origen As String) As DataTable

            ' A null or empty Origen is replaced by "Personalizado", so a blank Origen selection
            ' still sends a concrete value to the procedure.
            If String.IsNullOrEmpty(Origen) Then
                Origen = "Personalizado"
            End If
            Dim ht As New Hashtable()
            ht.Add("Anio", Anio)
            ht.Add("Mes", Mes)
            ' IIf returns a boxed Integer, so the procedure receives 1 or 0 rather than a Boolean.
            ' For example, MostrarCancelados = True puts 1 under the key "MostrarCancelados".
            ht.Add("MostrarCancelados", IIf(MostrarCancelados, 1, 0))


            ht.Add("Origen", Origen)
            ht.Add("Iniciales", gUsuario.Iniciales)

            Return PROCNASA.DataAccess.SqlHelper.GetTableFromStoredProcedure("minetra_gMaestra_GetResumenMensual", ht, CONFIG.SystemConnectionString)

        End Function
        ''' <summary>
        ''' The stored procedure name is built from NombreReporte. For example,
        ''' "ResumenMensualCancelados" calls minetra_gMaestra_GetResumenMensualCancelados, so the
        ''' argument must be exactly the suffix of an existing procedure.
        ''' </summary>
        Public Overridable Function GetResumenMensualCancelados(Anio As Integer, Mes As Integer, Origen As String, NombreReporte As String) As DataTable

            ' Same defaulting as GetResumenMensual: a null or empty Origen becomes "Personalizado"
            ' before the Hashtable is built.
            If String.IsNullOrEmpty(Origen) Then
                Origen = "Personalizado"
            End If
            Dim ht As New Hashtable()
            ht.Add("Anio", Anio)
            ht.Add("Mes", Mes)
            ht.Add("Origen", Origen)
            ht.Add("Iniciales", gUsuario.Iniciales)
            Return PROCNASA.DataAccess.SqlHelper.GetTableFromStoredProcedure(String.Format("minetra_gMaestra_Get{0}", NombreReporte), ht, CONFIG.SystemConnectionString)
        End Function
        ''' <summary>
        ''' Unlike the other definitions, this one builds its SQL inline instead of taking it from
        ''' gMaestraDAL. Satellite = 0 selects the "Complemento de Pago" report, and any other value
        ''' selects "Pago Fiscal". The description says "Facturas" or "Nominas" by the same test.
        ''' </summary>
        Public Function GetOrCreateGetGenericPayments(Satellite As Integer) As Integer
            Dim dc As New CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA
            Dim Id As Integer = 0

            ' The empty AppendLine right after the constructor ends the first line, and every
            ' later AppendLine adds a line break. Clauses therefore stay separated even where a
            ' fragment has no leading space, as with "LEFT OUTER JOIN" and "WHERE".
            Dim sSQLStatement As New StringBuilder("SELECT p.Folio as Num, ")
            sSQLStatement.AppendLine()

            ' Quoted aliases such as 'Date Stamping' and 'Payment Date' become column names
            ' containing spaces in the result set.
            sSQLStatement.AppendLine("gm.FechaTimbrado 'Date Stamping', gm.Concepto, p.FechaPago 'Payment Date', p.TipoCambioP, p.Moneda as CurrencyK, p.FormaPago, p.ImporteP,")
            sSQLStatement.AppendLine("gm.Identificador, dr.IdDocumento, dr.ImporteSaldoAnt, dr.ImportePagado, dr.ImporteSaldoInsoluto,")
            sSQLStatement.AppendLine("gm.Estatus as Status, gm.FechaCancelacion as DataCancelation")
            ' Every gMaestra row joins to its Pagos rows through MaestraId. A row with several
            ' Pagos or DoctoRelacionado rows appears once per combination of them.
            sSQLStatement.AppendLine(" FROM gMaestra gm LEFT OUTER JOIN Pagos p ON gm.Id = p.MaestraId")
            sSQLStatement.AppendLine(" ")
            ' Comprobante is joined on MaestraId, but none of its columns are in the select list.
            sSQLStatement.AppendLine("LEFT OUTER JOIN DoctoRelacionado dr ON gm.Id = dr.MaestraId LEFT OUTER JOIN Comprobante c ON gm.Id = c.MaestraId")
            sSQLStatement.AppendLine(" ")
            ' Only gMaestra rows whose ControlPadre is set are listed.
            sSQLStatement.AppendLine("WHERE gm.ControlPadre IS NOT NULL")
            ' The WHERE clause tests p.Folio, so gMaestra rows without a matching Pagos row drop
            ' out even though the join is an outer one. The @Num token in the pattern carries the
            ' name of the Num filter defined below.
            sSQLStatement.AppendLine("AND p.Folio like '%@Num%'")

            Dim rb As CoreFoundation.eBook.BusinessLayer.CLS_ReportBAL
            Dim strReporte As String
            Dim Filters As List(Of CoreFoundation.eBook.EntityObjects.CLS_ReportQuestionInfo)
            Dim aFilterReport As CoreFoundation.eBook.EntityObjects.CLS_ReportQuestionInfo
            Dim SqlFinal As String = sSQLStatement.ToString()

            rb = New CoreFoundation.eBook.BusinessLayer.CLS_ReportBAL

            ' Any Satellite value other than 0, not only 1, takes the "Pago Fiscal" branch.
            strReporte = If(Satellite = 0, "Complemento de Pago", "Pago Fiscal")
            Dim rp As CoreFoundation.eBook.EntityObjects.CLS_ReportInfo = rb.GetReport(strReporte)
            If rp Is Nothing OrElse rp.Id <= 0 Then
                rp = New CoreFoundation.eBook.EntityObjects.CLS_ReportInfo
            End If
            With rp
                .Name = strReporte
                .Description = String.Format("Muestra el listado de documentos de tipo Ingreso ({0}) que se han emitido durante un rango de días", If(Satellite = 0, "Facturas", "Nominas"))
                .ReportType = CoreFoundation.eBook.EntityObjects.CLS_ReportInfo.eReportType.Facturacion
                .SQLStatement = SqlFinal
            End With

            Filters = New List(Of CoreFoundation.eBook.EntityObjects.CLS_ReportQuestionInfo)
            aFilterReport = New CoreFoundation.eBook.EntityObjects.CLS_ReportQuestionInfo
            With aFilterReport
                .FilterName = "Num"
                .FilterPrompt = "Folio"
                ' The single Folio filter is a combo and is not required (Obligatorio = False), so
                ' the report can be run without choosing a folio.
                .FieldType = CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Combo
                .CompareOperator = eFilterOperator.Equal
                .Obligatorio = False
            End With
            Filters.Add(aFilterReport)


            ' The flag is cleared before Save, so the object handed to Save carries
            ' ActualizarPorChk = False. The summary reports above save without touching the flag.
            If rp.ActualizarPorChk Then
                rp.ActualizarPorChk = False
                Id = rb.Save(rp, Filters)
            End If

            ' Returns the loaded or assigned catalog Id when positive; otherwise it returns Save's
            ' result, or 0 when Save did not run.
            If rp.Id > 0 Then
                Id = rp.Id
            End If

            Return Id

        End Function


#End Region


#Region "AQUI INICIA SECCION DE REPORTES 2.0"

#Region "RECIBOS DUPLICADOS"
        ''' <summary>
        ''' Report definition for duplicated documents. Its SQL comes from
        ''' gMaestraDAL.GetRecibosDuplicados using the three field-name sets, so the column list is
        ''' decided there, not here. Satellite = 0 picks ComprobantesDuplicados, and any other value
        ''' picks NominasDuplicados.
        ''' </summary>
        Public Function GetOrCreateGetGenericRecibosDuplicados(Satellite As Integer, FieldsMaestra As CLS_gMaestraInfo.FieldNames, FieldsComprobante As CLS_gComprobanteInfo.FieldNames, FieldsRecibo As CLS_ReciboInfo.FieldNames) As Integer
            Dim dc As New CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA
            Dim Id As Integer = 0

            Dim rb As CoreFoundation.eBook.BusinessLayer.CLS_ReportBAL
            Dim rp As CoreFoundation.eBook.EntityObjects.CLS_ReportInfo
            Dim Filters As List(Of CoreFoundation.eBook.EntityObjects.CLS_ReportQuestionInfo)
            Dim aFilterReport As CoreFoundation.eBook.EntityObjects.CLS_ReportQuestionInfo

            ' The SQL is produced before the catalog lookup and is written into the header whether
            ' the report is new or already stored.
            Dim sSQLStatement As String = gMaestraDAL.GetRecibosDuplicados(Satellite, FieldsMaestra, FieldsComprobante, FieldsRecibo)

            rb = New CoreFoundation.eBook.BusinessLayer.CLS_ReportBAL
            Dim strReporte As String = If(Satellite = 0, Reportes.ComprobantesDuplicados, Reportes.NominasDuplicados)
            rp = rb.GetReport(strReporte)
            If rp Is Nothing OrElse rp.Id <= 0 Then
                rp = New CoreFoundation.eBook.EntityObjects.CLS_ReportInfo
            End If
            With rp
                .Name = strReporte
                .Description = String.Format("Muestra el listado {0} que se han emitido durante un rango de días que se encuentran duplicados", If(Satellite = 0, "Facturas", "Nominas"))
                .ReportType = CoreFoundation.eBook.EntityObjects.CLS_ReportInfo.eReportType.Facturacion
                .SQLStatement = sSQLStatement
            End With

            Filters = New List(Of CoreFoundation.eBook.EntityObjects.CLS_ReportQuestionInfo)
            aFilterReport = New CoreFoundation.eBook.EntityObjects.CLS_ReportQuestionInfo
            With aFilterReport
                ' The start and end dates are separate required filters, both with the Between
                ' operator, so a run needs both ends of the range.
                .FilterName = "FechaInicial"
                .FilterPrompt = "Fecha de Inicio"
                .FieldType = "Date"
                .CompareOperator = eFilterOperator.Between
                .Obligatorio = True
            End With
            Filters.Add(aFilterReport)

            aFilterReport = New CoreFoundation.eBook.EntityObjects.CLS_ReportQuestionInfo
            With aFilterReport
                .FilterName = "FechaFinal"
                .FilterPrompt = "Fecha de Final"
                .FieldType = "Date"
                .CompareOperator = eFilterOperator.Between
                .Obligatorio = True
            End With
            Filters.Add(aFilterReport)

            ' Unlike the payments reports, the flag is left as loaded and is not reset before
            ' Save.
            If rp.ActualizarPorChk Then
                Id = rb.Save(rp, Filters)
            End If

            If rp.Id > 0 Then
                Id = rp.Id
            End If

            Return Id
        End Function
#End Region

#Region "OBTIENE FORMATO DE BAJA EN NOMINAS"
        ''' <summary>
        ''' Same shape as the duplicates definition, with SQL from gMaestraDAL.GetNominaExcel.
        ''' Satellite = 0 maps to GetFormatoDispBajas, and any other value maps to GetNominaExcel.
        ''' </summary>
        Public Function GetOrCreateGetGenericGetNominaExcel(Satellite As Integer, FieldsMaestra As CLS_gMaestraInfo.FieldNames, FieldsComprobante As CLS_gComprobanteInfo.FieldNames, FieldsRecibo As CLS_ReciboInfo.FieldNames) As Integer
            Dim dc As New CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA
            Dim Id As Integer = 0

            Dim rb As CoreFoundation.eBook.BusinessLayer.CLS_ReportBAL
            Dim rp As CoreFoundation.eBook.EntityObjects.CLS_ReportInfo
            Dim Filters As List(Of CoreFoundation.eBook.EntityObjects.CLS_ReportQuestionInfo)
            Dim aFilterReport As CoreFoundation.eBook.EntityObjects.CLS_ReportQuestionInfo

            Dim sSQLStatement As String = gMaestraDAL.GetNominaExcel(Satellite, FieldsMaestra, FieldsComprobante, FieldsRecibo)

            rb = New CoreFoundation.eBook.BusinessLayer.CLS_ReportBAL
            Dim strReporte As String = If(Satellite = 0, Reportes.GetFormatoDispBajas, Reportes.GetNominaExcel)
            rp = rb.GetReport(strReporte)
            If rp Is Nothing OrElse rp.Id <= 0 Then
                rp = New CoreFoundation.eBook.EntityObjects.CLS_ReportInfo
            End If
            With rp
                .Name = strReporte
                .Description = String.Format("Muestra el listado de {0} que se han emitido filtrados por fecha y opcionalmente por el folio", If(Satellite = 0, "Facturas", "Nominas"))
                .ReportType = CoreFoundation.eBook.EntityObjects.CLS_ReportInfo.eReportType.Facturacion
                .SQLStatement = sSQLStatement
            End With

            Filters = New List(Of CoreFoundation.eBook.EntityObjects.CLS_ReportQuestionInfo)
            aFilterReport = New CoreFoundation.eBook.EntityObjects.CLS_ReportQuestionInfo
            With aFilterReport
                .FilterName = "FechaInicial"
                .FilterPrompt = "Fecha de Inicio"
                .FieldType = "Date"
                ' Here both date filters use Equal rather than Between, even though they bound a
                ' range as in the duplicates report.
                .CompareOperator = eFilterOperator.Equal
                .Obligatorio = True
            End With
            Filters.Add(aFilterReport)

            aFilterReport = New CoreFoundation.eBook.EntityObjects.CLS_ReportQuestionInfo
            With aFilterReport
                .FilterName = "FechaFinal"
                .FilterPrompt = "Fecha de Final"
                .FieldType = "Date"
                .CompareOperator = eFilterOperator.Equal
                .Obligatorio = True
            End With
            Filters.Add(aFilterReport)

            ' The header and filters reach the catalog only when the report's ActualizarPorChk is
            ' True.
            If rp.ActualizarPorChk Then
                Id = rb.Save(rp, Filters)
            End If

            If rp.Id > 0 Then
                Id = rp.Id
            End If

            Return Id
        End Function
#End Region

        ''' <summary>
        ''' The function has no As clause, so callers receive the Integer Id as an Object. Its SQL
        ''' comes from gMaestraDAL.GetPagosProveedoresClientes with the Satellite, Origen and
        ''' field-name sets given.
        ''' </summary>
        Public Function GetOrCreateGenericPagosProveedoresClientes(Satellite As Integer, Origen As String, FieldsMaestra As CLS_gMaestraInfo.FieldNames, FieldsPagosPago As CLS_Pago.FieldNames, FieldsDocumenRel As CLS_DoctoRelacionado.FieldNames)

            Dim dc As New CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA
            Dim Id As Integer = 0

            Dim rb As CoreFoundation.eBook.BusinessLayer.CLS_ReportBAL
            Dim rp As CoreFoundation.eBook.EntityObjects.CLS_ReportInfo
            Dim Filters As List(Of CoreFoundation.eBook.EntityObjects.CLS_ReportQuestionInfo)
            Dim aFilterReport As CoreFoundation.eBook.EntityObjects.CLS_ReportQuestionInfo

            Dim sSQLStatement As String = gMaestraDAL.GetPagosProveedoresClientes(Satellite, Origen, FieldsMaestra, FieldsPagosPago, FieldsDocumenRel)

            rb = New CoreFoundation.eBook.BusinessLayer.CLS_ReportBAL
            Dim strReporte As String = String.Empty
            ' The report name follows Satellite and Origen. Satellite 0 with "G" gives
            ' GetFacturasPagosProveedores, and 0 with anything else gives
            ' GetFacturasPagosClientes. Satellite 1 gives the matching Recibos names. Any other
            ' Satellite leaves strReporte as String.Empty when GetReport is called.
            If Satellite = 0 Then
                If Origen = "G" Then
                    strReporte = Reportes.GetFacturasPagosProveedores
                Else
                    strReporte = Reportes.GetFacturasPagosClientes
                End If
            End If
            If Satellite = 1 Then
                If Origen = "G" Then
                    strReporte = Reportes.GetRecibosPagosProveedores
                Else
                    strReporte = Reportes.GetRecibosPagosClientes
                End If
            End If
            rp = rb.GetReport(strReporte)
            If rp Is Nothing OrElse rp.Id <= 0 Then
                rp = New CoreFoundation.eBook.EntityObjects.CLS_ReportInfo
            End If
            With rp
                .Name = strReporte
                ' Example: Satellite = 1 and Origen = "G" give "Muestra el listado de Pagos de
                ' Proveedores de Nomina que se han emitido en Nominas". Satellite = 0 with another
                ' Origen leaves an empty middle part, which gives a double space after "de
                ' Clientes" and ends in "Facturas".
                .Description = String.Format("Muestra el listado de Pagos {0} {1} que se han emitido en {2}", If(Origen = "G", "de Proveedores", "de Clientes"), If(Satellite = 1, "de Nomina", String.Empty), If(Satellite = 0, "Facturas", "Nominas"))
                .ReportType = CoreFoundation.eBook.EntityObjects.CLS_ReportInfo.eReportType.Facturacion
                .SQLStatement = sSQLStatement
                ' Forcing the flag to True guarantees the block below saves this definition on
                ' every call, whatever value the loaded report had.
                .ActualizarPorChk = True
            End With

            Filters = New List(Of CoreFoundation.eBook.EntityObjects.CLS_ReportQuestionInfo)
            aFilterReport = New CoreFoundation.eBook.EntityObjects.CLS_ReportQuestionInfo
            With aFilterReport
                .FilterName = "Anio"
                .FilterPrompt = FilterPrompts.Año
                ' Year and month are text filters whose HelpId comes from the shared year and
                ' month help lookups, and both are required.
                .FieldType = FieldType.Texto
                .CompareOperator = eFilterOperator.Equal
                .HelpId = CoreFoundation.eBook.BusinessLayer.InternalBooks.CLS_AniosBAL.GetHelp_Anios()
                .Obligatorio = True
            End With
            Filters.Add(aFilterReport)

            aFilterReport = New CoreFoundation.eBook.EntityObjects.CLS_ReportQuestionInfo
            With aFilterReport
                .FilterName = "Mes"
                .FilterPrompt = FilterPrompts.Mes
                .FieldType = FieldType.Texto
                .CompareOperator = eFilterOperator.Equal
                .HelpId = CoreFoundation.eBook.BusinessLayer.InternalBooks.CLS_MesesBAL.GetHelp_Meses()
                .Obligatorio = True
            End With
            Filters.Add(aFilterReport)

            aFilterReport = New CoreFoundation.eBook.EntityObjects.CLS_ReportQuestionInfo
            With aFilterReport
                .FilterName = "Origen"
                .FilterPrompt = "Origen de Factura"
                .FieldType = CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Combo
                .CompareOperator = eFilterOperator.Equal
                .Obligatorio = True
                ' The default Origen is "Personalizado", the same value the monthly summary
                ' methods substitute for a blank Origen.
                .DefaultValue = "Personalizado"
            End With
            Filters.Add(aFilterReport)

            aFilterReport = New CoreFoundation.eBook.EntityObjects.CLS_ReportQuestionInfo
            With aFilterReport
                .FilterName = "sOrigen"
                .FilterPrompt = "Central de Pagos"
                .FieldType = CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Combo
                .CompareOperator = eFilterOperator.Equal
                .Obligatorio = True
                ' The default for the payment-centre filter is stored with the mixed casing
                ' "CentraliZado" exactly as written.
                .DefaultValue = "CentraliZado"
            End With
            Filters.Add(aFilterReport)


            ' The flag set above is cleared again before Save, so Save runs on each call and
            ' receives ActualizarPorChk = False.
            If rp.ActualizarPorChk Then
                rp.ActualizarPorChk = False
                Id = rb.Save(rp, Filters)
            End If

            ' A positive Id on rp takes precedence over the value Save returned.
            If rp.Id > 0 Then
                Id = rp.Id
            End If

            Return Id

        End Function

        ''' <summary>
        ''' Delegates to the dd member with the same Book and tipo arguments; assigning to the
        ''' function name is what returns the DataTable.
        ''' </summary>
        Public Function GetTableSchemaG(Book As String, tipo As String) As DataTable
            GetTableSchemaG = dd.GetTableSchemaG(Book, tipo)
        End Function


        ''' <summary>
        ''' Has no As clause, so the Integer Id is returned as an Object. Builds the yearly payments
        ''' definition with an empty SQL text and four required filters: Anio, Origen, Iniciales and
        ''' sCriterio.
        ''' </summary>
        Public Function GetOrCreateResumenAnualPagosG()

            Dim Id As Integer = 0

            Dim rb As CoreFoundation.eBook.BusinessLayer.CLS_ReportBAL
            Dim rp As CoreFoundation.eBook.EntityObjects.CLS_ReportInfo
            Dim sSQLStatement As String = String.Empty
            Dim Filters As List(Of CoreFoundation.eBook.EntityObjects.CLS_ReportQuestionInfo)
            Dim aFilterReport As CoreFoundation.eBook.EntityObjects.CLS_ReportQuestionInfo

#Region "Configura encabezado del reporte"
            rb = New CoreFoundation.eBook.BusinessLayer.CLS_ReportBAL
            ' The lookup and the header both use Reportes.ResumenuAnualPagosG, so the stored
            ' report and the name written back stay the same.
            rp = rb.GetReport(Reportes.ResumenuAnualPagosG)
            If rp Is Nothing OrElse rp.Id <= 0 Then
                rp = New CoreFoundation.eBook.EntityObjects.CLS_ReportInfo
            End If
            With rp
                .Name = Reportes.ResumenuAnualPagosG
                .Description = "Muestra los pagos de documentos realizados durante un año ya sea facturas de gastos o recibos de gastos"
                .ReportType = CoreFoundation.eBook.EntityObjects.CLS_ReportInfo.eReportType.Facturacion
                .SQLStatement = sSQLStatement
            End With
#End Region


#Region "Crear los filtros del reporte"
            Filters = New List(Of CoreFoundation.eBook.EntityObjects.CLS_ReportQuestionInfo)

            'Filtro requerido año
            aFilterReport = New CoreFoundation.eBook.EntityObjects.CLS_ReportQuestionInfo
            With aFilterReport
                .FilterName = "Anio"
                .FilterPrompt = FilterPrompts.Año
                .FieldType = "DataGridFilter"
                .CompareOperator = eFilterOperator.Equal
                ' In this report, unlike the three summary definitions above, each filter is
                ' marked Obligatorio = True.
                .Obligatorio = True
            End With
            Filters.Add(aFilterReport)

            'Filtro Origen
            aFilterReport = New CoreFoundation.eBook.EntityObjects.CLS_ReportQuestionInfo
            With aFilterReport
                .FilterName = "Origen"
                .FilterPrompt = "Origen"
                .FieldType = "DataGridListFilter"
                .CompareOperator = eFilterOperator.Equal
                .Obligatorio = True
            End With
            Filters.Add(aFilterReport)

            'Filtro Iniciales
            aFilterReport = New CoreFoundation.eBook.EntityObjects.CLS_ReportQuestionInfo
            With aFilterReport
                .FilterName = "Iniciales"
                .FilterPrompt = "Iniciales del Usuario"
                .FieldType = "PRIVATE.CONFIG.INIX2"
                .CompareOperator = eFilterOperator.Equal
                .Obligatorio = True
            End With
            Filters.Add(aFilterReport)

            'Filtro Serie Folio
            aFilterReport = New CoreFoundation.eBook.EntityObjects.CLS_ReportQuestionInfo
            With aFilterReport
                ' sCriterio is a list filter whose prompt offers choosing documents without stamp
                ' or without series. Like the others, its name is passed through to the report as
                ' written.
                .FilterName = "sCriterio"
                .FilterPrompt = "Selecciona Documentos con Sin Timbre o Sin Serie"
                .FieldType = "DataGridListFilter"
                .CompareOperator = eFilterOperator.Equal
                .Obligatorio = True
            End With
            Filters.Add(aFilterReport)
#End Region

#Region "Save report"
            ' As in the summary reports, nothing is persisted unless the report's ActualizarPorChk
            ' is already True.
            If rp.ActualizarPorChk Then
                Id = rb.Save(rp, Filters)
            End If

            ' Returns the catalog Id when positive; otherwise it returns Save's result, or 0 when
            ' Save was skipped.
            If rp.Id > 0 Then
                Id = rp.Id
            Else
                Id = Id
            End If

            rp = Nothing

#End Region

            Return Id

        End Function


#End Region

    End Class
End Namespace
