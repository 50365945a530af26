Imports System.Data.SqlClient
Imports System.Text
Imports LORVAVEX.EVRERA
Imports LORVAVEX.EVRERA.BackgroundTask
Imports LORVAVEX.EVRERA.DataAccess
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects
Imports LORVAVEX.MINETRA.Satelites.Guardata.Core.DataLayer

Namespace BusinessLayer
    ''' <summary>
    ''' The members of this class that only 032's C# piece (CLS_gMaestraBAL.cs) held, written in VB.
    ''' </summary>
    Partial Public Class CLS_gMaestraBAL

        Public Const GetGenericNomiExcelRFCName_GDT As String = "Guardata_NomiExcelRFC"
        Public Const GetGenericNomiExcelRFCName_AUD As String = "AuditaNET_NomiExcelRFC"
        Public Const GetGenericNomiName_GDT As String = "Guardata_Nomi"
        Public Const GetGenericNomiName_AUD As String = "AuditaNET_Nomi"

        ''' <summary>
        ''' Runs SP_ComprobantesConPagosSAT for one month and page, and returns its named tables.
        ''' FieldName is accepted but not used in this method.
        ''' </summary>
        Public Function GetDTbySP_ComprobantesConPagosSAT(Mes As String, MesNumero As Integer, Anio As Integer, IncludeCancelled As Boolean, Origen As String, FieldName As CLS_gMaestraInfo.FieldNames, pagina As Integer, ByRef Connection As SqlConnection) As DataSet
            Dim functionReturnValue As DataSet = Nothing
            Try
                Dim cancelada As Integer = If(IncludeCancelled, 1, 0)
                ' Commas are stripped from Origen before it is quoted. A list like
                ' "Clientes,Proveedores" reaches the procedure as a single joined word.
                Origen = Origen.Replace(",", "")
                Dim sb As New StringBuilder()
                ' Origen and the user's initials are spliced into the SQL text as quoted literals,
                ' so single quotes are doubled to keep them inside the literal. The remaining @
                ' tokens are left for PrepareMesYearCommand to fill.
                sb.AppendLine(String.Format("exec [dbo].[SP_ComprobantesConPagosSAT] '@FI', @FF, @MS, @YR, '{0}', '{1}', @RW, @PG, @CC", Origen.Replace("'", "''"), If([GLOBAL].gUsuario.Iniciales, String.Empty).Replace("'", "''")))
                Dim ds As New DataSet("ComprobantesConPagosSAT")
                ' The paging arguments passed here are page pagina with 1000 rows per page, and
                ' cancelada is 1 only when cancelled invoices are requested.
                Using command = New SqlDataAdapter(Me.PrepareMesYearCommand(Mes, MesNumero, Anio, 0, pagina, 1000, cancelada, sb.ToString()), ConnectionString)
                    ' The timeout is set to 999999 seconds, so a slow month-wide query is
                    ' effectively never cut off by the client.
                    command.SelectCommand.CommandTimeout = 999999
                    command.Fill(ds)
                End Using
                ' The procedure must return at least four result sets in this order: record count,
                ' payments, credit notes, then invoices. If fewer sets come back, the indexer
                ' throws. That exception is caught below, and the caller then gets Nothing.
                ds.Tables(0).TableName = "CantReg"
                ds.Tables(1).TableName = "Pag"
                ds.Tables(2).TableName = "NC"
                ds.Tables(3).TableName = m_BookName
                functionReturnValue = ds
            Catch ex As System.Exception
            End Try
            Return functionReturnValue
        End Function

        ''' <summary>
        ''' Fills the period tokens of a call to SP_ComprobantesConPagosSAT: @FI and @FF the first and
        ''' last day of the month (yyyyMMdd; @FF quoted here, @FI inside the call's quotes), or both the
        ''' day Dia when it is above 0; @MS the month number, @YR the year, @RW rows per page, @PG the
        ''' page and @CC whether cancelled documents count.
        ''' </summary>
        Private Function PrepareMesYearCommand(Mes As String, MesNumero As Integer, Anio As Integer, Dia As Integer, Pagina As Integer, Filas As Integer, Cancelada As Integer, Command As String) As String
            Dim first As New Date(Anio, MesNumero, If(Dia > 0, Dia, 1))
            Dim last As Date = If(Dia > 0, first, first.AddMonths(1).AddDays(-1))
            Return Command.Replace("@FI", first.ToString("yyyyMMdd")).Replace("@FF", "'" & last.ToString("yyyyMMdd") & "'").
                Replace("@MS", MesNumero.ToString).Replace("@YR", Anio.ToString).Replace("@RW", Filas.ToString).
                Replace("@PG", Pagina.ToString).Replace("@CC", Cancelada.ToString)
        End Function

        ''' <summary>
        ''' Failures are rethrown with the method name prefixed to the message. The original
        ''' exception and its stack trace are not kept.
        ''' </summary>
        Public Function GetComprobantesSAT(DateDay As Date, Origenes As String, Sellos As String) As DataTable
            Try
                Return Me.gMaestraDAL.GetComprobantesSAT(DateDay, Origenes, Sellos)
            Catch ex As Exception
                Throw New System.Exception(String.Format("GetComprobantesSAT: {0}", ex.Message))
            End Try
        End Function

        ''' <summary>
        ''' Installs SP_ComprobantesConPagosSAT from the library's resources, but only when it does not
        ''' already exist. The method always returns Nothing, and any error during creation is rethrown
        ''' with the method name prefixed.
        ''' </summary>
        Public Function ValidExistProcedures() As Object
            Try
                Dim bal As New CLS_MAESTRA()
                ' The real table names are looked up before the script is changed. The resource
                ' text holds fixed placeholder names that must be replaced with the names used in
                ' this database.
                Dim tbpagos = bal.GetHeaderTableName("ComplementosPagosPagoSAT")
                Dim tbpagosdoctorelacionado = bal.GetHeaderTableName("ComplementosPagosDoctoRelacionadoSAT")
                Dim tbnotascred = bal.GetHeaderTableName("gComprobanteSATENC")
                If Not VerifyIfFuncionExist("SP_ComprobantesConPagosSAT") Then
                    Dim sp As String = My.Resources.ResourceManager.GetString("SP_ComprobantesConPagosSAT", My.Resources.Culture)
                    sp = sp.Replace("COMPLEMENTOSPAGOSPAGOSAT", tbpagos)
                    sp = sp.Replace("COMLEMENTOSPAGOSDOCTORELACIONADOSSAT", tbpagosdoctorelacionado)
                    sp = sp.Replace("gComprobanteSATENC", tbnotascred)
                    SqlHelper.ExecuteNonQuery(sp, ConnectionString)
                End If
            Catch ex As System.Exception
                Throw New System.Exception(String.Format("ValidExistProcedures: {0}", ex.Message), ex)
            End Try
            Return Nothing
        End Function

        ''' <summary>
        ''' BackgroundCallBack is passed by ref so the DAL can report progress or replace the
        ''' callback.
        ''' </summary>
        Public Function GetEntityObjectsbyMesAñoNewSP(Mes As String, Anio As Integer, IncludeXML As Boolean, USUARIO As String, pFrom As Date, pTo As Date, pPorFechas As Boolean, pPagina As Integer, pRows As Integer, Origen As String, AgrupacionIdList As List(Of Integer), IsCancelledVisible As Boolean, ByRef BackgroundCallBack As CLS_BackgroundCallBack, pRFCReceptor As String, pRFCEmisor As String, pUUID As String) As Object
            Try
                Return Me.gMaestraDAL.GetEntityObjectsbyMesAñoNewSP(Mes, Anio, IncludeXML, USUARIO, pFrom, pTo, pPorFechas, pPagina, pRows, Origen,
                    AgrupacionIdList, IsCancelledVisible, BackgroundCallBack, pRFCReceptor, pRFCEmisor, pUUID)
            Catch ex As System.Exception
                Throw New System.Exception(ex.Message)
            End Try
        End Function

        Public Function GetEntityObjectsbyMesAño2Dt(Mes As String, Anio As Integer, IncludeXML As Boolean, FieldName As CLS_gMaestraInfo.FieldNames, Optional Origen As String = "'Clientes','Proveedores','Recibos de Nómina'") As DataTable
            Try
                Return Me.gMaestraDAL.GetEntityObjectsbyMesAño2dt(Mes, Anio, IncludeXML, FieldName, Origen)
            Catch ex As System.Exception
                Throw New System.Exception(ex.Message)
            End Try
        End Function

        Public Function GetEntitydtbyUUID(IncludeXML As Boolean, FieldName As CLS_gMaestraInfo.FieldNames, UUID As String, Optional Origen As String = "'Clientes','Proveedores','Recibos de Nómina'") As DataTable
            Try
                Return Me.gMaestraDAL.GetEntitydtbyUUID(IncludeXML, FieldName, UUID, Origen)
            Catch ex As System.Exception
                Throw New System.Exception(ex.Message)
            End Try
        End Function

        ''' <summary>
        ''' Finds a payroll report by name, or creates it, with the SQL and the prompts given; it is
        ''' saved only when its ActualizarPorChk is set. Returns the report Id, or 0 when none exists
        ''' and nothing was saved.
        ''' </summary>
        Private Function GetOrCreateNominaReport(ReportName As String, Description As String, SQLStatement As String, questions As List(Of CLS_ReportQuestionInfo)) As Integer
            Dim Id As Integer = 0
            Dim _ReportBAL As New CLS_ReportBAL()
            Dim ReportInfoObj = _ReportBAL.GetReport(ReportName)
            If ReportInfoObj Is Nothing OrElse ReportInfoObj.Id <= 0 Then ReportInfoObj = New CLS_ReportInfo()
            ReportInfoObj.Name = ReportName
            ReportInfoObj.Description = Description
            ReportInfoObj.ReportType = CLS_ReportInfo.eReportType.CTE
            ReportInfoObj.SQLStatement = SQLStatement
            If ReportInfoObj.ActualizarPorChk Then Id = _ReportBAL.Save(ReportInfoObj, questions)
            ' An existing report's Id takes precedence over the value returned by Save.
            If ReportInfoObj.Id > 0 Then Id = ReportInfoObj.Id
            Return Id
        End Function

        Private Shared Function DateQuestions() As List(Of CLS_ReportQuestionInfo)
            Return New List(Of CLS_ReportQuestionInfo) From {
                New CLS_ReportQuestionInfo With {.FilterName = "@FECHA_I", .FilterPrompt = "Fecha Inicial", .FieldType = "FECHA", .CompareOperator = "=", .Obligatorio = True},
                New CLS_ReportQuestionInfo With {.FilterName = "@FECHA_F", .FilterPrompt = "Fecha Final", .FieldType = "FECHA", .CompareOperator = "=", .Obligatorio = True}}
        End Function

        ''' <summary>
        ''' Finds the payroll Excel RFC report by name, or creates it. Satellite 0 selects the
        ''' Guardata name, and any other value selects AuditaNET.
        ''' </summary>
        Public Function GetOrCreateGetGenericGetNominaExcelRFC(Satellite As Integer, FieldsMaestra As CLS_gMaestraInfo.FieldNames, FieldsComprobante As CLS_gComprobanteInfo.FieldNames, FieldsRecibo As CLS_ReciboInfo.FieldNames) As Integer
            Dim SQLStatement As String = gMaestraDAL.GetNominaExcelRFC(Satellite, FieldsMaestra, FieldsComprobante, FieldsRecibo)
            ' The filter names @FECHA_I, @FECHA_F and @RFC must match the parameters in the SQL
            ' returned by GetNominaExcelRFC. The RFC prompt is required but defaults to "N".
            Dim questions As List(Of CLS_ReportQuestionInfo) = DateQuestions()
            questions.Add(New CLS_ReportQuestionInfo With {.FilterName = "@RFC", .FilterPrompt = "RFC", .FieldType = "TEXTO", .CompareOperator = "=", .Obligatorio = True, .DefaultValue = "N"})
            Return GetOrCreateNominaReport(If(Satellite = 0, GetGenericNomiExcelRFCName_GDT, GetGenericNomiExcelRFCName_AUD),
                                           String.Format("Nomina Excel RFC {0}", If(Satellite = 0, "Guardata", "AuditaNET")), SQLStatement, questions)
        End Function

        ''' <summary>
        ''' Same get-or-create flow as the Excel RFC report, but it registers only the two date
        ''' prompts.
        ''' </summary>
        Public Function GetOrCreateGetGenericGetNomina(Satellite As Integer, FieldsMaestra As CLS_gMaestraInfo.FieldNames, FieldsComprobante As CLS_gComprobanteInfo.FieldNames, FieldsRecibo As CLS_ReciboInfo.FieldNames) As Integer
            Dim SQLStatement As String = gMaestraDAL.GetNomina(Satellite, FieldsMaestra, FieldsComprobante, FieldsRecibo)
            Return GetOrCreateNominaReport(If(Satellite = 0, GetGenericNomiName_GDT, GetGenericNomiName_AUD),
                                           String.Format("Nomina {0}", If(Satellite = 0, "Guardata", "AuditaNET")), SQLStatement, DateQuestions())
        End Function

    End Class
End Namespace
