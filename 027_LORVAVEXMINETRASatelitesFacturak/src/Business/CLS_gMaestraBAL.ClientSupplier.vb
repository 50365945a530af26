' Creates, or loads and refreshes, the ad hoc reports, the OLAP cube and the dashboard for the
' client/supplier satellites, and passes data, Oracle and import calls through to the data layer.
' Each Get…/Create method finds an item by a fixed name, rewrites its fields, builds its prompt
' questions and saves through the eBook business classes, returning the stored Id. The cube method
' chains into the report method, so asking for the cube also creates the report it reads from.
' ImportFromDataBase runs an import stored procedure and reports progress only through the
' callback it is given. VerifyDefaultFunctions and FunctionExists write and run SQL against the
' same ConnectionString.
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.DataLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.InternalBooks
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.DataLayer.InternalBooks
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.InternalBooks
Imports LORVAVEX.MINETRA.Satelites.Facturak.Entity
Imports LORVAVEX.MINETRA.Satelites.Facturak.Data
Imports System.Data.SqlClient
Imports System.Transactions
Imports LORVAVEX.MINETRA.Satelites.ReglasNegocio.BusinessLayer
Imports System.Linq
Imports System.Text
Imports LORVAVEX.EVRERA.BackgroundTask

Namespace Business
Partial Public Class CLS_gMaestraBAL

    ''' <summary>
    ''' Returns the Id of the generic report for the given satellite, creating it on first use and
    ''' otherwise overwriting its definition with freshly generated SQL.
    ''' </summary>
    Public Function GetOrCreateReportClientSuplierGeneric(ByVal Satellite As Integer, ByVal FieldMaestra As CLS_gMaestraInfo.FieldNames) As Integer
        Dim IdReport As Integer = 0
        Dim DaoMaestra As New CLS_MAESTRA
        Dim strScript As String = gMaestraDAL.GerReporteClientSuplierGenericScript(Satellite, FieldMaestra)

        Dim Bal As New LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.CLS_ReportBAL
        ' Satellite 0 picks the first name; any other value, not only 1, picks the second.
        Dim sName As String = If(Satellite = 0, My.PPL.ID917100390, My.PPL.ID917100440)
        Dim objReport As CLS_ReportInfo = Bal.GetReport(sName)
        ' A missing report and one with a non-positive Id are handled alike: a blank info object
        ' is filled in, so the save below inserts instead of updating.
        If objReport Is Nothing OrElse objReport.Id <= 0 Then
            objReport = New CLS_ReportInfo
        End If
        ' These fields are set on every call, so an existing report always ends up with the
        ' current script and description, even when it already existed.
        objReport.Name = sName
        objReport.Description = String.Format(My.PPL.ID917100383, If(Satellite = 0, My.PPL.ID917059122, My.PPL.ID917105593))
        objReport.ReportType = CLS_ReportInfo.eReportType.AdHoc
        objReport.SQLStatement = strScript

        ' The questions are rebuilt from scratch each time and handed to Save together with the
        ' report.
        Dim ReportQuestion As New List(Of CLS_ReportQuestionInfo)
        If Not objReport Is Nothing Or objReport.Id <= 0 Then
            '1) Año
            Dim AnioQuestion As New CLS_ReportQuestionInfo
            AnioQuestion.FilterName = My.PPL.ID917046371
            AnioQuestion.FilterPrompt = My.PPL.ID917059372
            AnioQuestion.FieldType = My.PPL.ID917076158
            AnioQuestion.CompareOperator = My.PPL.ID917077898
            AnioQuestion.Obligatorio = True
            ReportQuestion.Add(AnioQuestion)

            '2) Mes
            Dim MesQuestion As New CLS_ReportQuestionInfo
            MesQuestion.FilterName = My.PPL.ID917103658
            MesQuestion.FilterPrompt = My.PPL.ID917076109
            MesQuestion.FieldType = My.PPL.ID917076214
            MesQuestion.CompareOperator = My.PPL.ID917077898
            MesQuestion.Obligatorio = True
            ' The month prompt's help list comes from GetTabEstdComprobante, which may insert a
            ' help entry as a side effect. If no header table is found it returns 0.
            MesQuestion.HelpId = GetTabEstdComprobante()
            ReportQuestion.Add(MesQuestion)

            ' Bal.Save receives the report and its questions together, and its return value is the
            ' Id handed back to the caller.
            IdReport = Bal.Save(objReport, ReportQuestion)
        Else
            IdReport = objReport.Id
        End If

        Return IdReport
    End Function


    ''' <summary>
    ''' Creates the cube only when no cube with the satellite's name exists. An existing cube is
    ''' left as it is, including its report source. Any exception raised inside is passed on to
    ''' the caller.
    ''' </summary>
    Public Function GetCreateClientSupplierCube(ByVal Satellite As Integer, ByVal FieldMaestra As CLS_gMaestraInfo.FieldNames) As Object
        Dim objCube As CLS_OLAPCubeInfo
        Dim BalCube As CLS_OLAPCube
        Dim CubeList As List(Of CLS_OLAPCubeInfo)
        Try
            objCube = New CLS_OLAPCubeInfo
            ' The same satellite rule as the report name: 0 gives the first cube name, anything
            ' else the second.
            objCube.Name = If(Satellite = 0, My.PPL.ID917100280, My.PPL.ID917100313)
            BalCube = New CLS_OLAPCube
            CubeList = New List(Of CLS_OLAPCubeInfo)
            CubeList = BalCube.FindBy(objCube)
            ' A null or empty result from FindBy is the only case that creates anything; the
            ' lookup matches on the name alone.
            If CubeList Is Nothing OrElse Not CubeList.Count > 0 Then
                Dim IdCube As Integer = 0
                objCube = New CLS_OLAPCubeInfo
                objCube.Name = If(Satellite = 0, My.PPL.ID917100280, My.PPL.ID917100313)
                objCube.Description = objCube.Name
                ' Building the cube first creates or refreshes the generic report, so the cube's
                ' source Id is valid before the cube is saved.
                objCube.ReportSourceId = GetOrCreateReportClientSuplierGeneric(Satellite, FieldMaestra)
                objCube.AllowExportExcel = True
                objCube.AllowPrintPreview = True
                ' The Id returned by Save is copied back into the object so the attachment below
                ' can point at the new cube.
                IdCube = BalCube.Save(objCube)
                objCube.Id = IdCube
                objCube.AllowExportExcel = True
                objCube.AllowPrintPreview = True

                Dim BalAttach As New CoreFoundation.eBook.BusinessLayer.CLS_FileAttach
                ' The attachment record is tied to the cube through IdSec = IdCube and is stored
                ' with no file bytes, only a name and the current time.
                Dim objAttach As New CLS_FileAttachInfo With {.ProgramSec = My.PPL.ID917100242, .IdSec = IdCube, .AttachDate = DateTime.Now, .FileName = My.PPL.ID917100217, .FileData = Nothing}
                BalAttach.Save(objAttach)
            End If
        Catch ex As Exception
            Throw
        End Try
    End Function


    ''' <summary>
    ''' Returns the dashboard's Id, building it from a fixed name with embedded XML content and
    ''' three required filter prompts.
    ''' </summary>
    Public Function GetOrCreateReportDashBoardEmpresasVsSATAnual() As Integer
        Dim IdDashboard As Integer = 0

        Dim DaoMaestra As New CLS_MAESTRA
        Dim strScript As String = gMaestraDAL.GetReporteEmpresaVsSATAnualGenericScript()

        Dim Bal As New LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.InternalBooks.CLS_DashboardBAL
        Dim sName As String = My.PPL.ID917100212
        ' The lookup goes name → Id → entity; when nothing is found the check below replaces the
        ' result with a new, empty dashboard.
        Dim objDashboard As CLS_DashboardInfo = Bal.GetEntityObject(Bal.GetId(sName))
        If objDashboard Is Nothing OrElse objDashboard.Id <= 0 Then
            objDashboard = New CLS_DashboardInfo
        End If
        objDashboard.Name = sName
        objDashboard.Description = My.PPL.ID917100178
        objDashboard.XMLName = My.PPL.ID917100105
        objDashboard.XMLContent = My.ppc.ID917100105
        objDashboard.DashboardType = CLS_DashboardInfo.eDashboardType.XML

        Dim DashboardQuestion As New List(Of CLS_DashboardQuestionInfo)
        '1) Año
        Dim AnioQuestion As New CLS_DashboardQuestionInfo
        AnioQuestion.FilterName = My.PPL.ID917046371
        AnioQuestion.FilterPrompt = My.PPL.ID917059372
        AnioQuestion.FieldType = My.PPL.ID917076158
        AnioQuestion.CompareOperator = My.PPL.ID917077898
        AnioQuestion.Obligatorio = True
        DashboardQuestion.Add(AnioQuestion)

        '2) Mes
        Dim MesQuestion As New CLS_DashboardQuestionInfo
        MesQuestion.FilterName = My.PPL.ID917103658
        MesQuestion.FilterPrompt = My.PPL.ID917076109
        MesQuestion.FieldType = My.PPL.ID917076214
        MesQuestion.CompareOperator = My.PPL.ID917077898
        MesQuestion.Obligatorio = True
        DashboardQuestion.Add(MesQuestion)

        '3) de Pago
        Dim TAtingToTypeCodeQuestion As New CLS_DashboardQuestionInfo
        TAtingToTypeCodeQuestion.FilterName = My.PPL.ID917103672
        TAtingToTypeCodeQuestion.FilterPrompt = My.PPL.ID917103627
        TAtingToTypeCodeQuestion.FieldType = My.PPL.ID917076218
        TAtingToTypeCodeQuestion.CompareOperator = My.PPL.ID917077898
        TAtingToTypeCodeQuestion.Obligatorio = True
        DashboardQuestion.Add(TAtingToTypeCodeQuestion)

        ' Saving depends on UpdateByChk as it is on the loaded or new object. If it is False,
        ' nothing is written and the result depends only on the Id check below.
        If objDashboard.UpdateByChk Then
            IdDashboard = Bal.Save(objDashboard, DashboardQuestion)
        End If

        ' A positive Id already on the object takes precedence over the value Save returned. A new
        ' dashboard therefore returns Save's result, and an existing one returns its stored Id.
        If objDashboard.Id > 0 Then
            IdDashboard = objDashboard.Id
        End If

        Return IdDashboard

    End Function


    ''' <summary>
    ''' Finds or inserts the help entry used by the month prompt and returns its Id, or 0 when the
    ''' header table name lookup yields null or empty.
    ''' </summary>
    Private Function GetTabEstdComprobante() As Integer
        Dim BalBook As New CoreFoundation.eBook.BusinessLayer.CLS_Book
        Dim bookId As Integer = BalBook.GetBookId(My.PPL.ID917100072)
        Dim DaoMaestra As New CLS_MAESTRA
        Dim TabEst As CLS_TabEstInfo
        Dim TabEstList As List(Of CLS_TabEstInfo)
        Dim ID As Integer
        Dim STableName As String
        ID = 0

        STableName = DaoMaestra.GetHeaderTableName(My.PPL.ID917100072)
        If Not String.IsNullOrEmpty(STableName) Then
            Dim DAOHELP As New LORVAVEX.MINETRA.CoreFoundation.eBook.DataLayer.CLS_HELP
            TabEst = New CLS_TabEstInfo
            TabEst.Description = My.PPL.ID917100070
            TabEstList = New List(Of CLS_TabEstInfo)
            ' The search matches on Description only; when several entries match, the first one in
            ' the list is used.
            TabEstList = DAOHELP.FindBy(TabEst)
            If TabEstList IsNot Nothing AndAlso TabEstList.Count > 0 Then
                ID = TabEstList(0).Id
            Else
                ' No match: the remaining fields are filled on the same object used as the search
                ' filter, so the inserted row carries that Description as well.
                TabEst.Field1 = My.PPL.ID917075893
                TabEst.Field2 = My.PPL.ID917074906
                ' The code is built by formatting the book Id found for the header table name into
                ' a fixed pattern.
                TabEst.Code = String.Format(My.PPL.ID917068861, DaoMaestra.GetBookIdbyTableName(STableName))
                TabEst.Header1 = My.PPL.ID917075893
                TabEst.Header2 = My.PPL.ID917074906
                TabEst.TableName = STableName
                ' Insert's return value becomes both the object's Id and the method's result.
                TabEst.Id = DAOHELP.Insert(TabEst)
                ID = TabEst.Id
            End If
        End If
        Return ID
    End Function


    ''' <summary>
    ''' Creates or refreshes the invoice/payment report for a satellite and origin, using an SQL
    ''' script generated from the master, payment and related-document field sets.
    ''' </summary>
    Public Function GetOrCreateGenericFacturasPagosProveedoresClientes(ByVal Satellite As Integer, ByVal Origen As String, ByVal FieldsMaestra As CLS_gMaestraInfo.FieldNames, ByVal FieldsPagosPago As CLS_Pago.FieldNames, ByVal FieldsDocumenRel As CLS_DoctoRelacionado.FieldNames) As Object
        Dim IdReport As Integer = 0
        Dim DaoMaestra As New CLS_MAESTRA
        Dim strScript As String = gMaestraDAL.GetFacturasPagosProveedoresClientesScript(Satellite, Origen, FieldsMaestra, FieldsPagosPago, FieldsDocumenRel)

        Dim Bal As New LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.CLS_ReportBAL
        Dim sName As String = String.Empty
        ' Four names come from two choices: Satellite 0 or 1, and whether Origen equals one fixed
        ' value. For example, Satellite = 1 with a matching Origen gives the third name. A
        ' Satellite other than 0 or 1 leaves sName as String.Empty for both the lookup and the
        ' saved name.
        If Satellite = 0 Then
            If Origen = My.PPL.ID917075119 Then
                sName = My.PPL.ID917100036
            Else
                sName = My.PPL.ID917101001
            End If
        End If
        If Satellite = 1 Then
            If Origen = My.PPL.ID917075119 Then
                sName = My.PPL.ID917100987
            Else
                sName = My.PPL.ID917100911
            End If
        End If

        Dim objReport As CLS_ReportInfo = Bal.GetReport(sName)
        If objReport Is Nothing OrElse objReport.Id <= 0 Then
            objReport = New CLS_ReportInfo
        End If
        objReport.Name = sName
        ' The description takes three format arguments. The middle one is filled only for
        ' Satellite 1; the others depend on the origin match and on whether Satellite is 0.
        objReport.Description = String.Format(My.PPL.ID917106133, If(Origen = My.PPL.ID917075119, My.PPL.ID917100803, My.PPL.ID917100880), If(Satellite = 1, My.PPL.ID917106087, String.Empty), If(Satellite = 0, My.PPL.ID917059122, My.PPL.ID917105593))
        objReport.ReportType = CLS_ReportInfo.eReportType.AdHoc
        objReport.SQLStatement = strScript
        objReport.ActualizarPorChk = True

        Dim ReportQuestion As New List(Of CLS_ReportQuestionInfo)

        Dim PaisQuestion As New CLS_ReportQuestionInfo
        PaisQuestion.FilterName = My.PPL.ID917106097
        PaisQuestion.FilterPrompt = My.PPL.ID917059372
        PaisQuestion.FieldType = My.PPL.ID917076158
        PaisQuestion.CompareOperator = My.PPL.ID917077898
        ' The country and state prompts get their help lists from DefaultBooks, whose
        ' GetOrCreateHelp may create them on first use.
        PaisQuestion.HelpId = DefaultBooks.Country.GetOrCreateHelp()
        PaisQuestion.Obligatorio = True
        ReportQuestion.Add(PaisQuestion)

        Dim EstadoQuestion As New CLS_ReportQuestionInfo
        EstadoQuestion.FilterName = My.PPL.ID917046399
        EstadoQuestion.FilterPrompt = My.PPL.ID917059410
        EstadoQuestion.FieldType = My.PPL.ID917076158
        EstadoQuestion.CompareOperator = My.PPL.ID917077898
        EstadoQuestion.HelpId = DefaultBooks.State.GetOrCreateHelp()
        EstadoQuestion.Obligatorio = True
        ReportQuestion.Add(EstadoQuestion)

        Dim TercerQuestion As New CLS_ReportQuestionInfo
        TercerQuestion.FilterName = My.PPL.ID917106063
        TercerQuestion.FilterPrompt = My.PPL.ID917106067
        TercerQuestion.FieldType = My.PPL.ID917076214
        TercerQuestion.CompareOperator = My.PPL.ID917077898
        TercerQuestion.Obligatorio = True
        ' The third and fourth prompts are required but carry default values, so the user starts
        ' with a preset answer.
        TercerQuestion.DefaultValue = My.PPL.ID917050960
        ReportQuestion.Add(TercerQuestion)

        Dim CuartaQuestion As New CLS_ReportQuestionInfo
        CuartaQuestion.FilterName = My.PPL.ID917106033
        CuartaQuestion.FilterPrompt = My.PPL.ID917105988
        CuartaQuestion.FieldType = My.PPL.ID917076214
        CuartaQuestion.CompareOperator = My.PPL.ID917077898
        CuartaQuestion.Obligatorio = True
        CuartaQuestion.DefaultValue = My.PPL.ID917047113
        ReportQuestion.Add(CuartaQuestion)

        ' The flag was set to True above, so the save runs on every call. It is cleared first, so
        ' the report is stored with ActualizarPorChk = False.
        If objReport.ActualizarPorChk Then
            objReport.ActualizarPorChk = False
            IdReport = Bal.Save(objReport, ReportQuestion)
        End If

        ' As with the dashboard, an existing report's own Id is returned instead of Save's result.
        If objReport.Id > 0 Then
            IdReport = objReport.Id
        End If

        Return IdReport
    End Function


    Public Function GetEntityObjectsByUUID(ByVal Satellite As Integer, ByVal gBookName As String, ByVal UUID As String, ByVal FieldName As CLS_gMaestraInfo.FieldNames) As CLS_gMaestraInfo
        ' Passes the lookup straight to gMaestraDAL with no checks of its own; a missing UUID
        ' gives whatever the data layer returns.
        Return gMaestraDAL.GetEntityObjectsByUUID(Satellite, gBookName, UUID, FieldName)
    End Function


    Public Function GetComprobantesOracle(ByVal FHAINI As Integer, ByVal FHAFIN As Integer, ByVal m_Servidor As String, ByVal m_protocolo As String, ByVal m_puerto As String, ByVal m_Service_Name As String, ByVal m_database As String, ByVal m_usuario As String, ByVal m_password As String, ByVal PaqueteOracle As String, ByVal FuncionProveedores As String, ByVal TipoComprobante As String) As DataTable
        ' Passes the date range and the Oracle connection parts unchanged to dd and returns its
        ' table.
        Return dd.GetComprobantesOracle(FHAINI, FHAFIN, m_Servidor, m_protocolo, m_puerto, m_Service_Name, m_database, m_usuario, m_password, PaqueteOracle, FuncionProveedores, TipoComprobante)
    End Function


    Public Function GetResultados(ByVal MaestraTable As String, ByVal Origen As String, ByVal RFC_Empresa As String, ByVal TablaActiva As String, ByVal ConexionNueva As String) As DataTable
        ' Passes the table, origin, company and connection arguments unchanged to dd.
        Return dd.GetResultados(MaestraTable, Origen, RFC_Empresa, TablaActiva, ConexionNueva)
    End Function


    Public Function LoadTableConcentrado() As DataTable
        ' Returns the same dd.LoadTableResult call as LoadTableResult below.
        Return dd.LoadTableResult()
    End Function


    Public Function LoadTableResult() As DataTable
        Return dd.LoadTableResult()
    End Function


    Public Function GetResultadosDuplicados(ByVal MaestraTable As String, ByVal Origen As String, ByVal RFC_Empresa As String, ByVal TablaActiva As String, ByVal ConexionNueva As String) As Integer
        ' Passes the same arguments as GetResultados to dd and returns the integer that dd
        ' produces.
        Return dd.GetResultadosDuplicados(MaestraTable, Origen, RFC_Empresa, TablaActiva, ConexionNueva)
    End Function


    ''' <summary>
    ''' Runs the import procedure for one year and month. Every outcome is reported through CallBack
    ''' and nothing is thrown to the caller: a start event, then a success or an error event, then a
    ''' closing event that the Finally block always sends.
    ''' </summary>
    Public Sub ImportFromDataBase(ByVal CallBack As CLS_BackgroundCallBack, ByVal Anio As Integer, ByVal Mes As Integer, ByVal BorrarOrigen As Boolean, ByVal Sobrescribir As Boolean)
        Dim Parametros As Hashtable
        Dim dt As DataTable
        Dim Reloj As Stopwatch
        Dim SpName As String
        Dim SpNameCustom As String
        Try
            Reloj = New Stopwatch
            Reloj.Start()
            CallBack.FireEvent(New CLS_BackgroundResponseInfo With {.StepCustom = My.PPL.ID917100789})

            ' The flags are sent as 1 or 0, not as Booleans. For example, BorrarOrigen = True and
            ' Sobrescribir = False give 1 and 0.
            Parametros = New Hashtable
            Parametros.Add(My.PPL.ID917046371, Anio)
            Parametros.Add(My.PPL.ID917046399, Mes)
            Parametros.Add(My.PPL.ID917100743, If(BorrarOrigen, 1, 0))
            Parametros.Add(My.PPL.ID917100715, If(Sobrescribir, 1, 0))

            SpName = My.PPL.ID917100735
            SpNameCustom = My.PPL.ID917100694
            dt = Nothing
            ' A custom procedure, if one exists, takes precedence over the standard one. If
            ' neither exists, the error names the standard procedure. Both calls use the same
            ' parameters and a timeout value of 36000.
            If LORVAVEX.EVRERA.DataAccess.SqlHelper.StoreProcedureExists(SpNameCustom) Then
                dt = LORVAVEX.EVRERA.DataAccess.SqlHelper.GetTableFromStoredProcedure(SpNameCustom, Parametros, ConnectionString, 36000)
            Else
                If LORVAVEX.EVRERA.DataAccess.SqlHelper.StoreProcedureExists(SpName) Then
                    dt = LORVAVEX.EVRERA.DataAccess.SqlHelper.GetTableFromStoredProcedure(SpName, Parametros, ConnectionString, 36000)
                Else
                    Throw New Exception(String.Format(My.PPL.ID917100614, SpName))
                End If
            End If

            ' The procedure reports failure by returning a table that has a specific column and at
            ' least one row. The first row's value in that column becomes the exception message,
            ' which the Catch below turns into an error event.
            If (dt IsNot Nothing AndAlso dt.Columns.Contains(My.PPL.ID917100598)) AndAlso dt.Rows.Count > 0 Then
                Throw New Exception(dt.Rows(0)(My.PPL.ID917100598).ToString())
            End If

            Reloj.Stop()
            ' The elapsed time goes into the success event only; the timer is stopped only when no
            ' error occurred.
            CallBack.FireEvent(New CLS_BackgroundResponseInfo With {.StepCustom = My.PPL.ID917100551, .MssgGral = Reloj.Elapsed.Duration().ToString()})
        Catch ex As Exception
            CallBack.FireEvent(New CLS_BackgroundResponseInfo With {.StepCustom = My.PPL.ID917045843, .StrValue = String.Format(My.PPL.ID917100564, ex.Message)})
        Finally
            CallBack.FireEvent(New CLS_BackgroundResponseInfo With {.StepCustom = My.PPL.ID917101554})
        End Try
    End Sub


    Public Function ImportarFenreVikGuardataTest(ByVal FHAINI As Integer, ByVal FHAFIN As Integer, ByVal m_Servidor As String, ByVal m_protocolo As String, ByVal m_puerto As String, ByVal m_Service_Name As String, ByVal m_database As String, ByVal m_usuario As String, ByVal m_password As String, ByVal Origen As String, ByVal PaqueteOracle As String, ByVal FuncionProveedores As String, ByVal Procedimiento As String, ByVal MultiEmpresa As Integer, ByVal LicenciaM As String, ByVal Id_proyecto As Integer, ByVal ConexionStringNuevo As String, ByVal TablaActiva As String, ByVal RFC_Empresa As String) As DataTable
        ' Passes all connection, procedure, licence and target-table arguments unchanged to dd and
        ' returns its table.
        Return dd.ImportarFenreVikGuardataTest(FHAINI, FHAFIN, m_Servidor, m_protocolo, m_puerto, m_Service_Name, m_database, m_usuario, m_password, Origen, PaqueteOracle, FuncionProveedores, Procedimiento, MultiEmpresa, LicenciaM, Id_proyecto, ConexionStringNuevo, TablaActiva, RFC_Empresa)
    End Function


    Public Function GetEntityObjectsByUUIDFenreVik(ByVal UUID As String, ByVal COnexionFenreVik As String) As CLS_gMaestraInfo
        Try
            ' Any failure is rethrown as a plain Exception with only the original message, so the
            ' caller loses the original type and stack.
            Return dd.GetEntityObjectsByUUIDFenreVik(UUID, COnexionFenreVik)
        Catch ex As Exception
            Throw New Exception(ex.Message)
        End Try
    End Function


    Public Function InsertarNominaWsFenreVik(ByVal gMaestra As CLS_gMaestraInfo, ByVal ConexionFenreVik As String) As String
        ' Passes the master record and connection string to dd and returns the string it produces.
        Return dd.InsertarNominaWsFenreVik(gMaestra, ConexionFenreVik)
    End Function


    ''' <summary>
    ''' Creates or replaces two SQL functions. For each one, FunctionExists chooses between two
    ''' keyword strings, which are placed into the header line before the fixed body lines. The two
    ''' scripts are run as separate statements, one after the other.
    ''' </summary>
    Public Overridable Sub VerifyDefaultFunctions()
        Dim FunctionName As Object
        Dim Action As String
        Dim sb As New StringBuilder
        FunctionName = My.PPL.ID917101508
        Action = If(FunctionExists(CStr(FunctionName)), My.PPL.ID917101501, My.PPL.ID917101486)
        sb.AppendLine(String.Format(My.PPL.ID917101449, Action, FunctionName))
        sb.AppendLine(My.PPL.ID917101408)
        sb.AppendLine(My.PPL.ID917101389)
        sb.AppendLine(My.PPL.ID917101380)
        sb.AppendLine(My.PPL.ID917101392)
        sb.AppendLine(My.PPL.ID917107866)
        ' The first script runs before the second function is checked, so an exception here stops
        ' the second one from being built or run.
        LORVAVEX.EVRERA.DataAccess.SqlHelper.ExecuteNonQuery(sb.ToString(), ConnectionString)

        Dim sb2 As New StringBuilder
        FunctionName = My.PPL.ID917101990
        Action = If(FunctionExists(CStr(FunctionName)), My.PPL.ID917101501, My.PPL.ID917101486)
        sb2.AppendLine(String.Format(My.PPL.ID917101955, Action, FunctionName))
        sb2.AppendLine(My.PPL.ID917101834)
        sb2.AppendLine(My.PPL.ID917101389)
        sb2.AppendLine(My.PPL.ID917101380)
        sb2.AppendLine(My.PPL.ID917101854)
        sb2.AppendLine(My.PPL.ID917107866)
        LORVAVEX.EVRERA.DataAccess.SqlHelper.ExecuteNonQuery(sb2.ToString(), ConnectionString)
    End Sub


    ''' <summary>
    ''' Builds a query with the function name spliced directly into the text and converts the scalar
    ''' it returns with CBool. Any error is rethrown with the message only.
    ''' </summary>
    Private Function FunctionExists(ByVal FunctionName As String) As Boolean
        Try
            Dim sb As New StringBuilder
            sb.AppendLine(My.PPL.ID917107959 & FunctionName & My.PPL.ID917107900)
            sb.AppendLine(My.PPL.ID917107853)
            sb.AppendLine(My.PPL.ID917107866)
            sb.AppendLine(My.PPL.ID917107860)
            sb.AppendLine(My.PPL.ID917107815)
            sb.AppendLine(My.PPL.ID917107866)
            Return CBool(LORVAVEX.EVRERA.DataAccess.SqlHelper.ExecuteScalar(sb.ToString(), ConnectionString))
        Catch ex As Exception
            Throw New Exception(ex.Message)
        End Try
    End Function
End Class
End Namespace
