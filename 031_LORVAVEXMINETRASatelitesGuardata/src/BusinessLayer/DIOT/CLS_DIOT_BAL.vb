' Loads, checks and imports the data behind the DIOT declaration. Query and report methods go
' through the CLS_DIOT_DAL held in DIOTDAL, and the constructor loads a country catalog into
' dtPaises for GetCountryCode. Importing runs in two calls. LoadFiles scans a folder, unpacking
' any .zip first, and sends the resulting tblFiles table to the caller through an UPDATEFILES
' event. The caller then passes that table to ImportFiles, which reads each file with
' LoadDataFiles using getColumns, deletes existing keys with EliminarFilas and stores each row
' through Save and getEntityObject. Callback must be assigned before LoadFiles, ImportFiles or
' LoadDataFiles with a non-negative Num, because they fire progress events on it without a null
' check.
Imports LORVAVEX.MINETRA.Satelites.Guardata.Core.DataLayer.DIOT
Imports LORVAVEX.MINETRA.Satelites.Guardata.Core.EntityObjects.DIOT
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.BusinessLayer
Imports LORVAVEX.EVRERA.DataAccess
Imports System.Text
Imports LORVAVEX.EVRERA.BackgroundTask
Imports LORVAVEX.EVRERA.BusinessLayer
Imports System.IO
Imports Ionic.Zip
Imports System.Reflection
Imports System.Windows.Forms
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects

Namespace BusinessLayer.DIOT
    ''' <summary>
    ''' Instances keep state between calls: the DAL, the country catalog, the shared
    ''' DatosGeneralesBAL, the book-name lookup and the file table with its running counter. Build a
    ''' new instance, or reuse one deliberately, when running several imports.
    ''' </summary>
    Public Class CLS_DIOT_BAL
#Region " Attributes "
        ''' <summary>
        ''' 20/Feb/2023
        ''' </summary>
        ''' <remarks></remarks>
        Private DIOTDAL As CLS_DIOT_DAL
        ''' <summary>
        ''' Country catalog read from the Excel file in the constructor. Only Tables(0) is queried,
        ''' by GetCountryCode, using the columns ClavePaisExtranjeros and ClaveCatalogoPais.
        ''' </summary>
        Private dtPaises As DataSet
        ''' <summary>
        ''' This path is relative, so it resolves against the process working directory. That is the
        ''' same base the constructor uses to create the Temp folder, so both must point at the same
        ''' place for the catalog write to succeed.
        ''' </summary>
        Private FileNameCatalogoPaises As String = "Temp/CatalogosPaises.xlsx"
        ''' <summary>
        ''' Shared instance used for the DatosGenerales type in getColumns and Save. Every other
        ''' type gets a fresh BAL on each call.
        ''' </summary>
        Private DatosGeneralesBAL As CLS_DatosGenerales_BAL
        ''' <summary>
        ''' Used by EliminarFilas to turn a logical book name such as gAduana_Guias into the
        ''' physical table name that the DAL deletes from.
        ''' </summary>
        Private MaestraDal As LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA
        ''' <summary>
        ''' Holds the table name resolved by the latest EliminarFilas call. Each call overwrites it.
        ''' </summary>
        Private BookName As String
        ''' <summary>
        ''' Set to 1 when LoadFiles starts on the zip archives and incremented once per archive.
        ''' </summary>
        Private counter As Integer
        ''' <summary>
        ''' File list built by LoadFiles and filled by LoadFiles_, with the columns No, Directorio,
        ''' FilePath, FileName, Type and Status. ImportFiles reads FilePath, Type, No and Directorio
        ''' from a table of this shape.
        ''' </summary>
        Private tblFiles As New DataTable
        ''' <summary>
        ''' Running row number written into the No column by LoadFiles_. LoadFiles resets it to 0,
        ''' and it keeps counting across the loose .asc files and every extracted zip. ImportFiles
        ''' declares a local No that hides this field.
        ''' </summary>
        Private No As Integer = 0
#End Region
#Region " Properties "
        ''' <summary>
        ''' 20/Feb/2023 Permite saber si el proceso mandó un aviso
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Property Callback As LORVAVEX.EVRERA.BackgroundTask.CLS_BackgroundCallBack
        ''' <summary>
        ''' 28/Sep/2023
        ''' Permite saber el conn para conectar a una Base de datos
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Property ConnectionString() As String
            Get
                ' Reads straight through to the DAL. DIOTDAL is created at the top of the
                ' constructor, so this property is usable as soon as the object exists.
                Return DIOTDAL.ConnectionString
            End Get
            Set(ByVal value As String)
                ' Setting it changes the connection for every DAL query and for the raw SqlHelper
                ' calls in VerifyIfStoredExist and VerifyDefaultStoredProcedures, since all of
                ' them read this property.
                DIOTDAL.ConnectionString = value
            End Set
        End Property
#End Region
#Region " Methods "
        Public Const FilePath As String = "ConfigurationDIOT<0>.xml"
#Region "Constructor"
        ''' <summary>
        ''' The order matters. The DAL comes first so ConnectionString works, then the Temp folder,
        ''' then the catalog file is extracted, and only then is the file read into dtPaises. Any
        ''' failure in these steps is rethrown with a "New:" prefix.
        ''' </summary>
        Public Sub New()
            Try
                DIOTDAL = New CLS_DIOT_DAL()
                ' The Temp folder sits under the current working directory, and it has to exist
                ' before the catalog file is written into Temp/CatalogosPaises.xlsx.
                Dim PathTemporary As String = System.IO.Path.Combine(System.Environment.CurrentDirectory, "Temp")
                'Creamos carpeta temporal
                If IO.Directory.Exists(PathTemporary) = 0 Then
                    IO.Directory.CreateDirectory(PathTemporary)
                End If
                'cargar el catalogo
                If IO.File.Exists(FileNameCatalogoPaises) = False Then
                    CLS_FileAccess.WriteFile(FileNameCatalogoPaises, My.Resources.CatalogoPaises)
                End If
                dtPaises = New DataSet
                ' GetExcelDataSet returns its own DataSet, which replaces the empty one created on
                ' the previous line.
                dtPaises = CLS_Excel.GetExcelDataSet(FileNameCatalogoPaises)

            Catch ex As Exception
                Throw New Exception($"New: {ex.Message}")
            End Try
            ' These two objects are created outside the Try. An exception from their constructors
            ' therefore propagates without the "New:" prefix.
            DatosGeneralesBAL = New CLS_DatosGenerales_BAL
            MaestraDal = New LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA
        End Sub
#End Region
#Region "Select"
        ''' <summary>
        ''' 16/Feb/2023 Obtiene la DIOT de acuerdo al Año y al Mes proporcionados.
        ''' </summary>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Function GetDIOT(ByVal Year As Integer, ByVal Month As Integer) As DataTable
            Try
                ' Thin pass-through to the DAL. Any DAL exception is rethrown carrying only its
                ' message, prefixed with "GetDIOT:".
                Return DIOTDAL.GetDIOT(Year, Month)
            Catch ex As Exception
                Throw New Exception($"GetDIOT: {ex.Message}")
            End Try
        End Function
        ''' <summary>
        ''' 16/Feb/2023 Verifica si existe el reporte para Pagos DIOT, y si no existe, lo crea.
        ''' </summary>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Function GetPayments() As Integer
            ' Ensures a saved report named Pagos_DIOT exists. Its SQL comes from the scr_PagosDIOT
            ' resource with the physical table names filled in, and it asks for year and month. It
            ' returns the result of Report.Save or the existing report Id, or 0 when the gMaestra
            ' table name is unavailable.
            Try
                Dim bll As New LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA
                ' This lookup uses the same header name, "gMaestra", as the one on the next line.
                ' The two variables therefore hold the same value, and the Det one is what
                ' replaces <GMAESTRA>.
                Dim TableNameGMaestra As String = bll.GetHeaderTableName("gMaestra")
                Dim TableNameGMaestraDet As String = bll.GetHeaderTableName("gMaestra")
                Dim TableNameComplementosPagosDoctoRelacionado As String = bll.GetHeaderTableName("ComplementosPagosDoctoRelacionado")
                Dim TableNameComplementosPagosPago As String = bll.GetHeaderTableName("ComplementosPagosPago")
                Dim TableNameGComprobanteENC As String = bll.GetHeaderTableName("gComprobanteENC")

                'Si no se tiene esta información, no se hacen los calculos.
                If String.IsNullOrEmpty(TableNameGMaestra) Then
                    Return 0
                End If
                Dim sqlComplementosPago As String = My.Resources.scr_PagosDIOT.ToString()
                ' The placeholders are replaced by exact, case-sensitive text match, so any token
                ' spelled differently in the resource stays in the SQL unchanged.
                sqlComplementosPago = sqlComplementosPago.Replace("<GMAESTRA>", TableNameGMaestraDet).
                    Replace("<COMPLEMENTOSPAGOSDOCTORELACIONADO>", TableNameComplementosPagosDoctoRelacionado).
                    Replace("<COMPLEMENTOSPAGOSPAGO>", TableNameComplementosPagosPago).
                    Replace("<GCOMPROBANTEENC>", TableNameGComprobanteENC)
                Dim Report As New CLS_ReportBAL
                Dim ReportInfo As CLS_ReportInfo = Report.GetReport("Pagos_DIOT")
                ' A report that is not found, or that comes back with Id 0 or less, is replaced by
                ' a fresh CLS_ReportInfo, which then takes the creation path below.
                If ReportInfo Is Nothing OrElse ReportInfo.Id <= 0 Then
                    ReportInfo = New CLS_ReportInfo
                End If
                With ReportInfo
                    ' The SQL, name, type and description are overwritten on every call, but they
                    ' reach storage only when the Save branch below runs.
                    .SQLStatement = sqlComplementosPago
                    .Name = "Pagos_DIOT"
                    .ReportType = CLS_ReportInfo.eReportType.Standard
                    .Description = "Reporte de pagos DIOT"
                    ' The question list is rebuilt on each call. It holds two required numeric
                    ' filters, @ANIO and @MES, compared with "=", and each one's help list is
                    ' looked up by name through CLS_HELP.
                    Dim ReportQuestionCollection As New List(Of CLS_ReportQuestionInfo)
                    Dim HelpBusiness As New CLS_HELP
                    Dim ReportQuestionInfo As CLS_ReportQuestionInfo = Nothing
                    ReportQuestionInfo = New CLS_ReportQuestionInfo
                    With ReportQuestionInfo
                        .FilterName = "@ANIO"
                        .FilterPrompt = "Año"
                        .HelpId = HelpBusiness.GetHelpId("AYUDA-Anios-")
                        .FieldType = "NUMERO"
                        .CompareOperator = "="
                        .Obligatorio = True
                    End With
                    ReportQuestionCollection.Add(ReportQuestionInfo)
                    ReportQuestionInfo = New CLS_ReportQuestionInfo
                    With ReportQuestionInfo
                        .FilterName = "@MES"
                        .FilterPrompt = "Mes"
                        .HelpId = HelpBusiness.GetHelpId("AYUDA-Meses-")
                        .FieldType = "NUMERO"
                        .CompareOperator = "="
                        .Obligatorio = True
                    End With
                    ReportQuestionCollection.Add(ReportQuestionInfo)
                    ' Decision table: a new report (Id 0 or less) is forced to save. An existing
                    ' report is saved again only if its ActualizarPorChk flag is set, and
                    ' otherwise its Id is returned untouched. Every path returns inside this
                    ' block.
                    If .Id <= 0 Then
                        .ActualizarPorChk = True
                    End If
                    If .ActualizarPorChk Then
                        ' Saving an existing report sends the SQL rebuilt above, so the stored
                        ' statement picks up the current physical table names.
                        Return Report.Save(ReportInfo, ReportQuestionCollection)
                    End If
                    If .Id > 0 Then
                        Return .Id
                    End If
                End With
            Catch ex As Exception
                ' The message is prefixed with "GetPayment", in the singular.
                Throw New Exception($"GetPayment: {ex.Message}")
            End Try
        End Function
        ''' <summary>
        ''' 16/Feb/2023 Verifica si existe el reporte para Facturas DIOT, y si no existe, lo crea.
        ''' </summary>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Function GetFacturasDIOT() As Integer
            ' Same find-or-create flow as GetPayments, for the report Facturas_DIOT built from the
            ' scr_FacturasDIOT resource, with two more substitutions: the detail table of
            ' gComprobanteENC and the header table of gImpuestoProducto.
            Try
                Dim bll As New LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA
                Dim TableNameGMaestra As String = bll.GetHeaderTableName("gMaestra")
                Dim TableNameGMaestraDet As String = bll.GetHeaderTableName("gMaestra")
                Dim TableNameComplementosPagosDoctoRelacionado As String = bll.GetHeaderTableName("ComplementosPagosDoctoRelacionado")
                Dim TableNameComplementosPagosPago As String = bll.GetHeaderTableName("ComplementosPagosPago")
                Dim TableNameGComprobanteENC As String = bll.GetHeaderTableName("gComprobanteENC")
                ' This is the only name fetched with GetDetailTableName. It fills
                ' <GCOMPROBANTEENCDET>, while <GCOMPROBANTEENC> receives the header name.
                Dim TableNameGComprobanteENCDet As String = bll.GetDetailTableName("gComprobanteENC")
                Dim TableNameGImpuestoProducto As String = bll.GetHeaderTableName("gImpuestoProducto")

                'Si no se tiene esta información, no se hacen los calculos.
                If String.IsNullOrEmpty(TableNameGMaestra) Then
                    Return 0
                End If
                Dim sqlComplementosPago As String = My.Resources.scr_FacturasDIOT.ToString()
                ' The token for the tax table is <GIMPUESTOSPRODUCTOS> (plural) and must match the
                ' resource text exactly for the replacement to happen.
                sqlComplementosPago = sqlComplementosPago.Replace("<GMAESTRA>", TableNameGMaestraDet).
                    Replace("<COMPLEMENTOSPAGOSDOCTORELACIONADO>", TableNameComplementosPagosDoctoRelacionado).
                    Replace("<COMPLEMENTOSPAGOSPAGO>", TableNameComplementosPagosPago).
                    Replace("<GCOMPROBANTEENC>", TableNameGComprobanteENC).
                    Replace("<GCOMPROBANTEENCDET>", TableNameGComprobanteENCDet).
                    Replace("<GIMPUESTOSPRODUCTOS>", TableNameGImpuestoProducto)
                Dim Report As New CLS_ReportBAL
                Dim ReportInfo As CLS_ReportInfo = Report.GetReport("Facturas_DIOT")
                ' As in GetPayments, a missing report or one with Id 0 or less starts as a new
                ' CLS_ReportInfo and is saved below.
                If ReportInfo Is Nothing OrElse ReportInfo.Id <= 0 Then
                    ReportInfo = New CLS_ReportInfo
                End If
                With ReportInfo
                    .SQLStatement = sqlComplementosPago
                    .Name = "Facturas_DIOT"
                    .ReportType = CLS_ReportInfo.eReportType.Standard
                    .Description = "Reporte de Facturas DIOT"
                    Dim ReportQuestionCollection As New List(Of CLS_ReportQuestionInfo)
                    Dim HelpBusiness As New CLS_HELP
                    Dim ReportQuestionInfo As CLS_ReportQuestionInfo = Nothing
                    ReportQuestionInfo = New CLS_ReportQuestionInfo
                    With ReportQuestionInfo
                        .FilterName = "@ANIO"
                        .FilterPrompt = "Año"
                        .HelpId = HelpBusiness.GetHelpId("AYUDA-Anios-")
                        .FieldType = "NUMERO"
                        .CompareOperator = "="
                        .Obligatorio = True
                    End With
                    ReportQuestionCollection.Add(ReportQuestionInfo)
                    ReportQuestionInfo = New CLS_ReportQuestionInfo
                    With ReportQuestionInfo
                        .FilterName = "@MES"
                        .FilterPrompt = "Mes"
                        .HelpId = HelpBusiness.GetHelpId("AYUDA-Meses-")
                        .FieldType = "NUMERO"
                        .CompareOperator = "="
                        .Obligatorio = True
                    End With
                    ReportQuestionCollection.Add(ReportQuestionInfo)
                    ' A new report is forced to save, and an existing one is saved only when
                    ' ActualizarPorChk is set. Otherwise its Id is returned without writing the
                    ' rebuilt SQL.
                    If .Id <= 0 Then
                        .ActualizarPorChk = True
                    End If
                    If .ActualizarPorChk Then
                        Return Report.Save(ReportInfo, ReportQuestionCollection)
                    End If
                    If .Id > 0 Then
                        Return .Id
                    End If
                End With
            Catch ex As Exception
                Throw New Exception($"GetFacturasDIOT: {ex.Message}")
            End Try
        End Function
        ''' <summary>
        ''' 16/Feb/2023 Verifica si existe el reporte para Pedimentos y partidas DIOT, y si no existe, lo crea.
        ''' </summary>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Function GetOrCreateReportPedimentosPartidas() As Integer
            ' Find-or-create for Reporte_PedimentosYPartidas_DIOT. Unlike the two methods above,
            ' the resource SQL is stored as it is, with no table-name substitution, and a third
            ' question is added.
            Try
                Dim sqlComplementosPago As String = My.Resources.scr_PartidasPedimentos_DIOT.ToString()
                Dim Report As New CLS_ReportBAL
                Dim ReportInfo As CLS_ReportInfo = Report.GetReport("Reporte_PedimentosYPartidas_DIOT")
                If ReportInfo Is Nothing OrElse ReportInfo.Id <= 0 Then
                    ReportInfo = New CLS_ReportInfo
                End If
                With ReportInfo
                    .SQLStatement = sqlComplementosPago
                    .Name = "Reporte_PedimentosYPartidas_DIOT"
                    .ReportType = CLS_ReportInfo.eReportType.Standard
                    .Description = "Reporte de Pedimentos y partidas - DIOT"
                    Dim ReportQuestionCollection As New List(Of CLS_ReportQuestionInfo)
                    Dim HelpBusiness As New CLS_HELP
                    Dim ReportQuestionInfo As CLS_ReportQuestionInfo = Nothing
                    ReportQuestionInfo = New CLS_ReportQuestionInfo
                    With ReportQuestionInfo
                        .FilterName = "@ANIO"
                        .FilterPrompt = "Año"
                        .HelpId = HelpBusiness.GetHelpId("AYUDA-Anios-")
                        .FieldType = "NUMERO"
                        .CompareOperator = "="
                        .Obligatorio = True
                    End With
                    ReportQuestionCollection.Add(ReportQuestionInfo)
                    ReportQuestionInfo = New CLS_ReportQuestionInfo
                    With ReportQuestionInfo
                        .FilterName = "@MES"
                        .FilterPrompt = "Mes"
                        .HelpId = HelpBusiness.GetHelpId("AYUDA-Meses-")
                        .FieldType = "NUMERO"
                        .CompareOperator = "="
                        .Obligatorio = True
                    End With
                    ReportQuestionCollection.Add(ReportQuestionInfo)

                    ' The third filter, @TIPO, is free text with no help list attached.
                    ' GetReportePartidasPedimentos forwards the same kind of Type value to the
                    ' DAL.
                    ReportQuestionInfo = New CLS_ReportQuestionInfo
                    With ReportQuestionInfo
                        .FilterName = "@TIPO"
                        .FilterPrompt = "Tipo"
                        .FieldType = "TEXTO"
                        .CompareOperator = "="
                        .Obligatorio = True
                    End With
                    ReportQuestionCollection.Add(ReportQuestionInfo)

                    ' The same rule as the other report builders: save when new or when
                    ' ActualizarPorChk is set, and otherwise return the existing Id.
                    If .Id <= 0 Then
                        .ActualizarPorChk = True
                    End If
                    If .ActualizarPorChk Then
                        Return Report.Save(ReportInfo, ReportQuestionCollection)
                    End If
                    If .Id > 0 Then
                        Return .Id
                    End If
                End With
            Catch ex As Exception
                ' Errors here carry the "GetPayment" prefix, the same text GetPayments uses.
                Throw New Exception($"GetPayment: {ex.Message}")
            End Try
        End Function
#Region "Funciones SATELITES Y MÓDULOS"
#Region "Verify Exist Stored"
        ''' <summary>
        ''' Answers whether any object with the given name exists in the current database, by
        ''' running a scalar IF EXISTS query that returns 1 or 0 and converting it with CBool.
        ''' </summary>
        Private Function VerifyIfStoredExist(ByVal StoredName As String) As Boolean
            Try
                Dim sb As New Text.StringBuilder
                With sb
                    ' The lookup is on sysobjects by name only, so a table or view with that name
                    ' also counts as existing. The name is placed into the SQL text as given.
                    .AppendFormat("IF EXISTS (SELECT * FROM sysobjects WHERE name='{0}') BEGIN", StoredName).AppendLine()
                    .AppendLine("SELECT 1")
                    .AppendLine("END")
                    .AppendLine("ELSE BEGIN")
                    .AppendLine("SELECT 0")
                    .AppendLine("END")
                End With
                ' ExecuteScalar runs on this instance's ConnectionString, so it must be set before
                ' VerifyDefaultStoredProcedures calls this method.
                Return CBool(SqlHelper.ExecuteScalar(sb.ToString(), Me.ConnectionString))
            Catch ex As Exception
                Throw New Exception(ex.Message)
            End Try
        End Function
#End Region
        ''' <summary>
        ''' 28-Sep-2023
        ''' Actualiza los sp_s
        ''' </summary>
        ''' <remarks></remarks>
        Public Sub VerifyDefaultStoredProcedures()
            ' Installs or updates the two AuditaNet stored procedures, but only in databases that
            ' have the GMAESTRASAT table. If that table is missing, nothing is executed.
            Try
                If (SqlHelper.TableExists("GMAESTRASAT", ConnectionString)) Then
                    ' Each script is turned from CREATE into ALTER when the procedure already
                    ' exists. That lets the same resource run both on the first install and on
                    ' later runs without failing on a duplicate object.
                    Dim scr As String = My.Resources.sp_FacturasDIOT_AUDITANET
                    'Ver si existe el stored y reemplazar
                    If VerifyIfStoredExist("usp_FACTURAS_DIOT_AUDITANET") Then
                        ' String.Replace is case-sensitive and replaces every occurrence, so the
                        ' script must spell "CREATE PROCEDURE" in exactly this form for the switch
                        ' to ALTER to take effect.
                        scr = scr.Replace("CREATE PROCEDURE", "ALTER PROCEDURE")
                    End If
                    SqlHelper.ExecuteNonQuery(scr, Me.ConnectionString)

                    ' The second procedure follows the same check-then-execute order, and it runs
                    ' only after the first script has executed without throwing.
                    scr = My.Resources.sp_PagosDIOT_AUDITANET
                    'Ver si existe el stored y reemplazar
                    If VerifyIfStoredExist("usp_PAGOS_DIOT_AUDITANET") Then
                        scr = scr.Replace("CREATE PROCEDURE", "ALTER PROCEDURE")
                    End If
                    SqlHelper.ExecuteNonQuery(scr, Me.ConnectionString)
                End If
            Catch ex As Exception
                Throw New Exception($"VerifyDefaultStoredProcedures: {ex.Message}")
            End Try
        End Sub
#End Region
        ''' <summary>
        ''' 24/Feb/2023 Origen de donde se obtiene la información.
        ''' </summary>
        ''' <remarks></remarks>
        Public Enum Origen
            ''' <summary>
            ''' GetPagos and GetFacturas compare the origin string with these names. Only Guardata
            ''' selects the Guardata queries; AuditaNet, ContaNet and any other text all take the
            ''' AuditaNet path.
            ''' </summary>
            Guardata
            AuditaNet
            ContaNet
        End Enum
        ''' <summary>
        ''' 24/Feb/2023 Obtiene los Pagos de acuerdo al Año y al Mes proporcionados.
        ''' </summary>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Function GetPagos(ByVal Year As Integer, ByVal Month As Integer, ByVal Origin As String) As DataTable
            Try
                ' The origin string is compared with the enum's name "Guardata", so callers pass
                ' the name as text. For example, "ContaNet" or an empty string falls into the Else
                ' branch.
                If Origin = System.Enum.GetName(GetType(Origen), Origen.Guardata) Then
                    Return DIOTDAL.GetPagos(Year, Month)
                Else
                    ' Every origin other than Guardata is served by the AuditaNet query.
                    Return DIOTDAL.GetPagosAuditaNet(Year, Month)
                End If
            Catch ex As Exception
                Throw New Exception($"GetPagos:  {ex.Message}")
            End Try
        End Function
        ''' <summary>
        ''' 24/Feb/2023 Obtiene las Facturas de acuerdo al Año y al Mes proporcionados.
        ''' </summary>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Function GetFacturas(ByVal Year As Integer, ByVal Month As Integer, ByVal Origin As String) As DataTable
            Try
                ' The same origin rule as GetPagos: "Guardata" goes to DIOTDAL.GetFacturas, and
                ' anything else goes to GetFacturasAuditaNet.
                If Origin = System.Enum.GetName(GetType(Origen), Origen.Guardata) Then
                    Return DIOTDAL.GetFacturas(Year, Month)
                Else
                    Return DIOTDAL.GetFacturasAuditaNet(Year, Month)
                End If
            Catch ex As Exception
                Throw New Exception($"GetFacturas: {ex.Message}")
            End Try
        End Function
        ''' <summary>
        ''' 24/Feb/2023 Obtiene el Reporte DIOT de acuerdo al Año y al Mes proporcionados.
        ''' </summary>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Function GetReporteDIOT(ByVal Year As Integer, ByVal Month As Integer) As DataTable
            Try
                ' Pass-through to the DAL for the given year and month, with errors rethrown under
                ' the "GetReporteDIOT:" prefix.
                Return DIOTDAL.GetReporteDIOT(Year, Month)
            Catch ex As Exception
                Throw New Exception($"GetReporteDIOT: {ex.Message}")
            End Try
        End Function
        ''' <summary>
        ''' 24/Feb/2023 Obtiene el Reporte de Partidas y pedimentos de acuerdo al Año y al Mes proporcionados.
        ''' </summary>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Function GetReportePartidasPedimentos(ByVal Year As Integer, ByVal Month As Integer, ByVal Type As String) As DataTable
            Try
                ' Type is forwarded unchanged to the DAL, matching the free-text @TIPO question
                ' defined in GetOrCreateReportPedimentosPartidas.
                Return DIOTDAL.GetReportePartidasPedimentos(Year, Month, Type)
            Catch ex As Exception
                Throw New Exception($"GetReportePartidasPedimentos: {ex.Message}")
            End Try
        End Function
        ''' <summary>
        ''' 24/Feb/2023 Validador de registros Facturas
        ''' </summary>
        ''' <param name="dtFacturas"></param>
        ''' <remarks></remarks>
        Public Function ValidadorFacturas(ByRef dtFacturas As DataTable) As Object
            ' Marks up the invoice table in place. It adds Mensaje and HasError if they are
            ' missing, renumbers ID, sets Aplica to 1 and fills HasError and Mensaje for each row.
            ' The table must already have ID, Aplica, MetodoPago, FormaDePago and Pagado. Results
            ' live only in the table; no value is assigned to the return.
            Try
                'Agregar columnas no reales a la tabla 
                If Not dtFacturas.Columns.Contains("Mensaje") Then
                    ' Both added columns are String typed, so HasError ends up holding the text
                    ' "0" or "1".
                    dtFacturas.Columns.Add("Mensaje", GetType(String))
                End If
                If Not dtFacturas.Columns.Contains("HasError") Then
                    dtFacturas.Columns.Add("HasError", GetType(String))
                End If
                ' Moves Aplica to the first column position. This throws if the table has no
                ' Aplica column, and the exception is rethrown under the ValidadorFacturas prefix.
                dtFacturas.Columns("Aplica").SetOrdinal(0)
                Dim i = 0
                For Each row As DataRow In dtFacturas.Rows
                    ' ID is overwritten with the row's position, 0 to n-1 in the current row
                    ' order, replacing whatever ID values were loaded.
                    row("ID") = i
                    ' Every row starts clean on each run, with HasError 0 and Aplica 1. Only the
                    ' checks below can raise HasError to 1.
                    row("HasError") = 0
                    row("Aplica") = 1
                    Dim MensajeDocumento As String = String.Empty
                    'Verificar existencia de la informacion del movimiento_renglón
                    If IsDBNull(row("MetodoPago")) OrElse String.IsNullOrEmpty(row("MetodoPago")) Then
                        MensajeDocumento += "No se encontró el Metodo de pago, "
                    End If
                    If IsDBNull(row("FormaDePago")) OrElse String.IsNullOrEmpty(row("FormaDePago")) Then
                        MensajeDocumento += "No se encontró la forma de pago, "
                    End If
                    ' PUE with form 99 is an error, and PPD with any form other than 99 is an
                    ' error. For example, MetodoPago "PPD" with a null FormaDePago reads as ""
                    ' through Convert.ToString. It gets both the missing-form message and the
                    ' mismatch message, and HasError becomes 1.
                    If Convert.ToString(row("MetodoPago")) = "PUE" AndAlso Convert.ToString(row("FormaDePago")) = "99" Then
                        MensajeDocumento += "La forma de pago no corresponde al Metodo de pago, "
                        row("HasError") = 1
                    ElseIf Convert.ToString(row("MetodoPago")) = "PPD" AndAlso Convert.ToString(row("FormaDePago")) <> "99" Then
                        row("HasError") = 1
                        MensajeDocumento += "La forma de pago no corresponde al Metodo de pago, "
                    End If
                    ' Pagado is compared in upper case, so "No Pagado" and "parcial" also match. A
                    ' DBNull value reads as "" and triggers neither check.
                    If row("Pagado").ToString.ToUpper = "NO PAGADO" Then
                        MensajeDocumento += "El pago no fue encontrado, "
                        row("HasError") = 1
                    ElseIf row("Pagado").ToString.ToUpper = "PARCIAL" Then
                        MensajeDocumento += "Pagado parcialmente, "
                        row("HasError") = 1
                    End If
                    ' The messages run together, each ending in ", ". For example, PPD with form
                    ' "03" that is not paid gives "La forma de pago no corresponde al Metodo de
                    ' pago, El pago no fue encontrado, ". When no message was collected, Mensaje
                    ' keeps whatever it already held.
                    If Not String.IsNullOrEmpty(MensajeDocumento) Then
                        row("Mensaje") = MensajeDocumento
                    End If
                    i += 1
                Next
            Catch ex As Exception
                Throw New Exception($"ValidadorFacturas: {ex.Message}")
            End Try
        End Function
        ''' <summary>
        ''' 10/Ago/2023 Obtiene el XMl
        ''' </summary>
        ''' <param name="UUID"></param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Function getXMLAuditaNet(ByVal UUID As String) As String
            Try
                ' Pass-through to the DAL, which fetches the XML text for the given UUID. Errors
                ' are rethrown under the "getXMLAuditaNet:" prefix.
                Return DIOTDAL.getXMLAuditaNet(UUID)
            Catch ex As Exception
                Throw New Exception($"getXMLAuditaNet: {ex.Message}")
            End Try
        End Function
        ''' <summary>
        ''' 05/Oct/2023 Cargar los registros leidos en la(s) tabla(s) correspondiente(s)
        ''' </summary>
        ''' <param name="Dtfiles">Tabla generada del Directorio</param>
        ''' <remarks></remarks>
        Public Sub ImportFiles(ByVal Dtfiles As DataTable)
            ' Imports every file listed in Dtfiles, which has the shape of tblFiles. For each file
            ' it reads the rows, deletes existing records with the same keys, then saves each row.
            ' A failure in one file is reported for that file's row, and the loop moves on to the
            ' next file. Extracted zip folders are removed afterwards.
            Try
                ' LOAD is fired before anything else, so Callback must already be assigned.
                Callback.FireEvent(New CLS_BackgroundResponseInfo With {.StepCustom = "LOAD"})
                ' Set to 1 when a file yields rows and then incremented per saved row, so it
                ' serves as the 1-based record number in progress and error messages. It is not
                ' reset for files that yield nothing.
                Dim hasBook As Integer = 0
                ' This local counter hides the field of the same name. It is the 0-based position
                ' of the current Dtfiles row, and it is incremented in Finally so it also advances
                ' after errors and Continue For.
                Dim No As Integer = 0
                For Each row As DataRow In Dtfiles.Rows
                    Try
                        ' An unrecognized or empty Type gives getColumns no template, so
                        ' LoadDataFiles builds a table without columns but still adds one empty
                        ' row per data line. Such files reach the empty-Type message below instead
                        ' of "No se encontraron registros".
                        Dim data As DataTable = LoadDataFiles(row("FilePath"), row("Type"), No)
                        If data IsNot Nothing AndAlso data.Rows.Count > 0 Then
                            hasBook = 1
                            Dim Type As String = Convert.ToString(row("Type"))
                            If String.IsNullOrEmpty(Type) Then
                                Callback.FireEvent(New CLS_BackgroundResponseInfo With {.StepCustom = "UPDATEROW", .IntValue = No, .MssgGral = "No se encontró el tipo de archivo"})
                                Continue For
                            End If
                            ' Rows are keyed on Clave, or on NumFolio for Resumen files. The
                            ' column must exist in the type's template, otherwise Item throws and
                            ' the whole file is reported as an error.
                            Dim keyColumn As String = $"Clave"
                            If Type.Equals("Resumen") Then
                                keyColumn = "NumFolio"
                            End If
                            If data IsNot Nothing Then
                                ' Reduces the rows to their distinct key values as strings. For
                                ' example, keys A1, A1, B2 give two groups, A1 and B2. A DBNull
                                ' key becomes "".
                                Dim grp = From n In data
                                          Group n By Key = New With {.Clave = n.Item(keyColumn)}.Clave Into Group
                                          Select New With {.Clave = Key.ToString}
                                'Convertir el objeto a Datatable
                                Dim clavesTable As DataTable = ConvertToDataTable(grp)
                                ' Turns the distinct keys into quoted SQL literals, joined by
                                ' commas. For example, A1 and O'B become 'A1','O''B'. When claves
                                ' returns Nothing, an empty string is passed on.
                                Dim clavesArray As Array = claves(clavesTable)
                                Dim strClaves As String = String.Empty
                                If clavesArray IsNot Nothing Then
                                    strClaves = String.Join(",", DirectCast(clavesArray, String()))
                                End If
                                ' Existing rows with these keys are deleted before any insert, so
                                ' re-importing the same file replaces its records instead of
                                ' duplicating them. If a Save below fails, the deleted keys stay
                                ' deleted and only the rows saved before the failure are present.
                                EliminarFilas(strClaves, Type)
                            End If
                            For Each item As DataRow In data.Rows
                                ' The progress target here is the No column of the Dtfiles row,
                                ' whereas the other events use the local counter. For a table
                                ' built by LoadFiles the two agree, because both start at 0 and
                                ' step once per file.
                                Callback.FireEvent(New CLS_BackgroundResponseInfo With {.StepCustom = "UPDATEROW", .IntValue = CInt(row("No")), .MssgGral = $"Importando registro {hasBook} de {data.Rows.Count}"})
                                'metodo que cargue las tablas correspondientes
                                Save(item, Type)
                                hasBook += 1
                            Next
                            Callback.FireEvent(New CLS_BackgroundResponseInfo With {.StepCustom = "UPDATEROW", .IntValue = No, .MssgGral = $"Completado"})
                        Else
                            Callback.FireEvent(New CLS_BackgroundResponseInfo With {.StepCustom = "UPDATEROW", .IntValue = No, .MssgGral = $"No se encontraron registros"})
                        End If

                    Catch ex As Exception
                        ' The error is reported on that file's row together with the record
                        ' counter, and the outer loop continues with the next file.
                        Callback.FireEvent(New CLS_BackgroundResponseInfo With {.StepCustom = "UPDATEROW", .IntValue = No, .MssgGral = $"Registro: {hasBook} - Error: {ex.Message}"})
                    Finally
                        No += 1
                    End Try
                Next
                ' 29/Sep/2023 En caso de convertir un documento zip se eliminarán las carpetas creadas
                Dim grpFiles = From n In Dtfiles
                               Group n By Key = New With {.file = n("Directorio")}.file Into Group
                               Select New With {.file = Key.ToString}
                Dim clavesArch As DataTable = ConvertToDataTable(grpFiles)
                If clavesArch IsNot Nothing AndAlso Dtfiles.Rows.Count > 0 Then
                    For Each fila As DataRow In clavesArch.Rows
                        Try
                            If fila("file").ToString.ToUpper.Contains(".ZIP") Then
                                ' The folder path is the archive path with ".zip" or ".ZIP"
                                ' removed. For example, D:\in\lote.zip maps to D:\in\lote, which
                                ' is deleted recursively. Only those two exact spellings of the
                                ' suffix are stripped, and errors during deletion are ignored.
                                If Directory.Exists(fila("file").ToString.Replace(".zip", "").Replace(".ZIP", "")) Then
                                    Directory.Delete(fila("file").ToString.Replace(".zip", "").Replace(".ZIP", ""), True)
                                End If
                            End If
                        Catch ex As Exception
                        End Try
                    Next
                End If

                ' FINISHED is fired once the loop ends, including when individual files reported
                ' errors. Only an exception outside the per-file handling skips it.
                Callback.FireEvent(New CLS_BackgroundResponseInfo With {.StepCustom = "FINISHED", .MssgGral = "Proceso Finalizado Correctamente"})
            Catch ex As Exception
                ' Exceptions outside the per-file handling are rethrown with the "LoadFiles:"
                ' prefix.
                Throw New Exception($"LoadFiles: {ex.Message}")
            Finally

            End Try
        End Sub
        ''' <summary>
        ''' 05/Oct/2023 Obtiene las claves de registros 
        ''' </summary>
        ''' <param name="dts"></param>
        ''' <returns>Lista de las clave de registros</returns>
        ''' <remarks>Regresa un arreglo de String</remarks>
        Private Function claves(ByVal dts As DataTable) As Array
            ' Requires a Clave column, which ConvertToDataTable produces from ImportFiles'
            ' grouping. For an empty table the size is -1, which yields a zero-length array, so an
            ' empty input returns an empty array.
            Dim arrClaves As String() = New String(dts.Rows.Count - 1) {}
            Dim fila As Integer = 0
            Try
                For Each Row As DataRow In dts.Rows
                    ' Each key is wrapped in single quotes, with any embedded quote doubled so it
                    ' survives as an SQL string literal.
                    arrClaves(fila) = $"'{Convert.ToString(Row("Clave")).Replace("'", "''")}'"
                    fila += 1
                Next
                ' If an exception occurs, it is swallowed and the function returns Nothing.
                ' ImportFiles then sends an empty key list to EliminarFilas.
                Return arrClaves
            Catch ex As Exception
            End Try
        End Function
        ''' <summary>
        ''' 29/Sep/2023 Cargar los registros leidos en la(s) tabla(s) correspondiente(s)
        ''' </summary>
        ''' <param name="DirectoryPath">Ruta del Directorio</param>
        ''' <remarks></remarks>
        Public Sub LoadFiles(ByVal DirectoryPath As String)
            ' Builds the file list for ImportFiles from the top level of DirectoryPath. The result
            ' is delivered only through the UPDATEFILES event, and any failure is reported as an
            ' ERROR event rather than thrown.
            Try
                Callback.FireEvent(New CLS_BackgroundResponseInfo With {.StepCustom = "LOAD"})
                ' tblFiles is recreated on each call, so a new scan discards the previous list.
                tblFiles = New DataTable
                tblFiles.Columns.Add("No", GetType(String))
                tblFiles.Columns.Add("Directorio", GetType(String))
                tblFiles.Columns.Add("FilePath", GetType(String))
                tblFiles.Columns.Add("FileName", GetType(String))
                tblFiles.Columns.Add("Type", GetType(String))
                tblFiles.Columns.Add("Status", GetType(String))
                ' GetFiles looks only at the top-level folder. With a three-letter extension
                ' pattern, Windows also matches longer extensions that begin with it, such as
                ' .ascx.
                Dim files As FileInfo() = New DirectoryInfo(DirectoryPath).GetFiles("*.asc")
                Dim filesZIP As FileInfo() = New DirectoryInfo(DirectoryPath).GetFiles("*.zip")
                ' Restarts numbering so the No column runs 0, 1, 2 and so on across the loose
                ' files and every archive of this scan.
                Me.No = 0
                If files.Length > 0 Then
                    ' Loose files are recorded with the folder itself as Directorio, so
                    ' ImportFiles later finds no .ZIP in that value and leaves the folder in
                    ' place.
                    LoadFiles_(DirectoryPath, DirectoryPath)
                End If
                If filesZIP.Length > 0 Then
                    counter = 1
                    For Each archivo As FileInfo In filesZIP
                        Dim microzip As ZipFile = ZipFile.Read(archivo.FullName)
                        ' Each archive is extracted into a sibling folder named after it. For
                        ' example, D:\in\lote.zip extracts to D:\in\lote.
                        Dim pathDirectory = $"{archivo.DirectoryName}\{archivo.Name.Replace(".ZIP", "").Replace(".zip", "")}"
                        ' An earlier extraction folder is deleted first, so stale files from a
                        ' previous run are not listed with the new ones.
                        If Directory.Exists(pathDirectory) Then
                            Directory.Delete(pathDirectory, True)
                        End If
                        microzip.ExtractAll(pathDirectory)
                        ' The archive's full path is passed as Directorio. That is the value
                        ' ImportFiles uses to find and delete this extracted folder after
                        ' importing.
                        LoadFiles_(pathDirectory, archivo.FullName)
                        counter += 1
                    Next
                End If

                ' The caller receives the finished file table here. It is expected to pass it back
                ' to ImportFiles.
                Callback.FireEvent(New CLS_BackgroundResponseInfo With {.StepCustom = "UPDATEFILES", .TableValue = tblFiles})
            Catch ex As Exception
                Callback.FireEvent(New CLS_BackgroundResponseInfo With {.StepCustom = "ERROR", .MssgError = $"LoadFiles: {ex.Message}"})
            End Try
        End Sub
        ''' <summary>
        ''' 29/Sep/2023 Agrega los archivos .asc del directorio a la tabla de archivos
        ''' </summary>
        ''' <param name="DirectoryPath"></param>
        ''' <param name="Directorio"></param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Function LoadFiles_(ByVal DirectoryPath As String, ByVal Directorio As String) As DataTable
            ' Appends one tblFiles row per .asc file in DirectoryPath, classified by file name.
            ' Exceptions are swallowed, and no value is assigned to the return; the output is the
            ' rows added to the shared tblFiles and the advanced No counter.
            Try
                Dim files As FileInfo() = New DirectoryInfo(DirectoryPath).GetFiles("*.asc")
                Dim pedimentos As Array = [Enum].GetValues(GetType(CLS_DIOT_Info.Pedimentos))
                Dim TypeData As String
                For Each archivo As FileInfo In files
                    TypeData = String.Empty
                    ' Each Pedimentos value is converted to String and tested as a "<value>.asc"
                    ' substring of the file name. The Sel, Inci and Resumen tests run inside the
                    ' same loop, right after the first value fails to match. They therefore take
                    ' precedence over every Pedimentos value after the first.
                    For Each item As String In pedimentos
                        If archivo.Name.Contains($"{item}.asc") Then
                            TypeData = item
                            Exit For
                        ElseIf archivo.Name.Contains($"Sel.asc") Then
                            TypeData = "Sel"
                            Exit For
                        ElseIf archivo.Name.Contains($"Inci.asc") Then
                            TypeData = "Inci"
                            Exit For
                        ElseIf archivo.Name.Contains($"Resumen.asc") Then
                            TypeData = "Resumen"
                            Exit For
                        End If
                    Next
                    ' A file matching no pattern is still listed, with an empty Type. ImportFiles
                    ' then reports it as "No se encontró el tipo de archivo" if the file has data
                    ' lines.
                    tblFiles.Rows.Add(No, Directorio, archivo.FullName, archivo.Name, TypeData, String.Empty)
                    No += 1
                Next
            Catch ex As Exception
            End Try
        End Function
        ''' <summary>
        ''' 05/Oct/2023 Obtiene las columnas que se utilizarán para guardar dependiendo del tipo de pedimento
        ''' </summary>
        ''' <param name="type">Tipo de pedimento al que pertenece el archivo a leer</param>
        ''' <returns>Columnas para guardar en la base de datos la información leída del archivo</returns>
        ''' <remarks></remarks>
        Public Function getColumns(ByVal type As String) As CLS_Template_Field_Collection
            ' Maps a file type to the template fields that define the columns LoadDataFiles
            ' builds. An unknown type returns Nothing, which leaves the data table with no
            ' columns.
            Try
                Dim BusinessMaestra As New CLS_gMaestraBAL
                Select Case type
                    ' These Case values must match the strings LoadFiles_ stores in Type. The same
                    ' list is repeated in getEntityObject, EliminarFilas and Save, so a new type
                    ' needs a case in all four.
                    Case CLS_DIOT_Info.Pedimentos.DatosGenerales
                        ' DatosGenerales reuses the shared DatosGeneralesBAL. Every other branch
                        ' creates its own BAL instance on each call.
                        Return DatosGeneralesBAL.GetTemplateFieldCollection()
                    Case CLS_DIOT_Info.Pedimentos.TransporteMercancias
                        Dim TransporteMercanciasBAL As New CLS_TransporteMercancias_BAL
                        Return TransporteMercanciasBAL.GetTemplateFieldCollection()
                    Case CLS_DIOT_Info.Pedimentos.Guias
                        Dim GuiasBAL As New CLS_Guias_BAL
                        Return GuiasBAL.GetTemplateFieldCollection()
                    Case CLS_DIOT_Info.Pedimentos.Contenedores
                        Dim ContenedoresBAL As New CLS_Contenedores_BAL
                        Return ContenedoresBAL.GetTemplateFieldCollection()
                    Case CLS_DIOT_Info.Pedimentos.Facturas
                        Dim FacturasBAL As New CLS_Facturas_BAL
                        Return FacturasBAL.GetTemplateFieldCollection()
                    Case CLS_DIOT_Info.Pedimentos.FechaPedimento
                        Dim FechaPedimentoBAL As New CLS_FechaPedimento_BAL
                        Return FechaPedimentoBAL.GetTemplateFieldCollection()
                    Case CLS_DIOT_Info.Pedimentos.CasosPedimento
                        Dim CasosPedimentoBAL As New CLS_CasosPedimento_BAL
                        Return CasosPedimentoBAL.GetTemplateFieldCollection()
                    Case CLS_DIOT_Info.Pedimentos.CuentasAduanerasGarantiaPedimento
                        ' The pedimento-level and item-level guarantee accounts both use
                        ' CLS_CuentasAduanerasGarantia_BAL, so they share one template.
                        Dim CuentasAduanerasGarantiaPedimentoBAL As New CLS_CuentasAduanerasGarantia_BAL
                        Return CuentasAduanerasGarantiaPedimentoBAL.GetTemplateFieldCollection()
                    Case CLS_DIOT_Info.Pedimentos.TasasPedimento
                        Dim TasasPedimentoBAL As New CLS_TasasPedimento_BAL
                        Return TasasPedimentoBAL.GetTemplateFieldCollection()
                    Case CLS_DIOT_Info.Pedimentos.ContribucionesPedimento
                        Dim ContribucionesPedimentoBAL As New CLS_ContribucionesPedimento_BAL
                        Return ContribucionesPedimentoBAL.GetTemplateFieldCollection()
                    Case CLS_DIOT_Info.Pedimentos.ObservacionesPedimento
                        Dim ObservacionesPedimentoBAL As New CLS_ObservacionesPedimento_BAL
                        Return ObservacionesPedimentoBAL.GetTemplateFieldCollection()
                    Case CLS_DIOT_Info.Pedimentos.DescargoMercancias
                        Dim DescargoMercanciasBAL As New CLS_DescargoMercancias_BAL
                        Return DescargoMercanciasBAL.GetTemplateFieldCollection()
                    Case CLS_DIOT_Info.Pedimentos.DestinatariosMercancia
                        Dim DestinatariosMercanciaBAL As New CLS_DestinatariosMercancia_BAL
                        Return DestinatariosMercanciaBAL.GetTemplateFieldCollection()
                    Case CLS_DIOT_Info.Pedimentos.Partidas
                        Dim PartidasBAL As New CLS_Partidas_BAL
                        Return PartidasBAL.GetTemplateFieldCollection()
                    Case CLS_DIOT_Info.Pedimentos.Mercancias
                        Dim MercanciasBAL As New CLS_Mercancias_BAL
                        Return MercanciasBAL.GetTemplateFieldCollection()
                    Case CLS_DIOT_Info.Pedimentos.Permisos
                        Dim PermisosBAL As New CLS_Permisos_BAL
                        Return PermisosBAL.GetTemplateFieldCollection()
                    Case CLS_DIOT_Info.Pedimentos.IdentificadoresNP
                        Dim IdentificadoresNivelPartidaBAL As New CLS_IdentificadoresNivelPartida_BAL
                        Return IdentificadoresNivelPartidaBAL.GetTemplateFieldCollection()
                    Case CLS_DIOT_Info.Pedimentos.CuentasAduanerasGarantiaNP
                        Dim CuentasAduanerasGarantiaNivelPartidaBAL As New CLS_CuentasAduanerasGarantia_BAL
                        Return CuentasAduanerasGarantiaNivelPartidaBAL.GetTemplateFieldCollection()
                    Case CLS_DIOT_Info.Pedimentos.TasasNP
                        Dim TasasNivelPartidaBAL As New CLS_TasasNivelPartida_BAL
                        Return TasasNivelPartidaBAL.GetTemplateFieldCollection()
                    Case CLS_DIOT_Info.Pedimentos.ContribucionesNP
                        Dim ContribucionesNivelPartidaBAL As New CLS_ContribucionesNivelPartida_BAL
                        Return ContribucionesNivelPartidaBAL.GetTemplateFieldCollection()
                    Case CLS_DIOT_Info.Pedimentos.ObservacionesNP
                        Dim ObservacionesNivelPartidaBAL As New CLS_ObservacionesNivelPartida_BAL
                        Return ObservacionesNivelPartidaBAL.GetTemplateFieldCollection()
                    Case CLS_DIOT_Info.Pedimentos.Rectificaciones
                        Dim RectificacionesBAL As New CLS_Rectificaciones_BAL
                        Return RectificacionesBAL.GetTemplateFieldCollection()
                    Case CLS_DIOT_Info.Pedimentos.DiferenciasContribucionesPedimento
                        Dim DiferenciasContribucionesPedimentoBAL As New CLS_DiferenciasContribucionesPedimento_BAL
                        Return DiferenciasContribucionesPedimentoBAL.GetTemplateFieldCollection()
                    ' Sel, Inci and Resumen are plain strings set by LoadFiles_, not Pedimentos
                    ' values.
                    Case "Sel"
                        Dim SeleccionAutomatizadaBAL As New CLS_SeleccionAutomatizada_BAL
                        Return SeleccionAutomatizadaBAL.GetTemplateFieldCollection()
                    Case "Inci"
                        Dim IncidenciasReconocimientoAduaneroBAL As New CLS_IncidenciasReconocimientoAduanero_BAL
                        Return IncidenciasReconocimientoAduaneroBAL.GetTemplateFieldCollection()
                    Case "Resumen"
                        Dim ResumenBAL As New CLS_Resumen_BAL
                        Return ResumenBAL.GetTemplateFieldCollection()
                End Select
                Return Nothing
            Catch ex As Exception
                Throw New Exception($"getColumns: {ex.Message}")
            End Try
        End Function
        ''' <summary>
        ''' 06/Oct/2023 Convertir Datarow a ObjectEntity
        ''' </summary>
        ''' <param name="Type"></param>
        ''' <param name="row"></param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Function getEntityObject(ByVal Type As String, ByVal row As DataRow) As Object
            ' Converts one imported row into the entity that the matching BAL saves. The row's
            ' columns come from getColumns for the same type, so the two Select lists must stay in
            ' step. An unknown type returns Nothing.
            Try
                Select Case Type
                    Case CLS_DIOT_Info.Pedimentos.DatosGenerales
                        Dim DatosGenerales As New CLS_DatosGenerales_BAL
                        ' A separate CLS_DatosGenerales_BAL is created here, not the shared field,
                        ' even though Save passes the result to the shared instance.
                        Return DatosGenerales.GetEntityObject(row)
                    Case CLS_DIOT_Info.Pedimentos.TransporteMercancias
                        Dim TransporteMercanciasBAL As New CLS_TransporteMercancias_BAL
                        Return TransporteMercanciasBAL.GetEntityObject(row)
                    Case CLS_DIOT_Info.Pedimentos.Guias
                        Dim GuiasBAL As New CLS_Guias_BAL
                        Return GuiasBAL.GetEntityObject(row)
                    Case CLS_DIOT_Info.Pedimentos.Contenedores
                        Dim ContenedoresBAL As New CLS_Contenedores_BAL
                        Return ContenedoresBAL.GetEntityObject(row)
                    Case CLS_DIOT_Info.Pedimentos.Facturas
                        Dim FacturasBAL As New CLS_Facturas_BAL
                        Return FacturasBAL.GetEntityObject(row)
                    Case CLS_DIOT_Info.Pedimentos.FechaPedimento
                        Dim FechaPedimentoBAL As New CLS_FechaPedimento_BAL
                        Return FechaPedimentoBAL.GetEntityObject(row)
                    Case CLS_DIOT_Info.Pedimentos.CasosPedimento
                        Dim CasosPedimentoBAL As New CLS_CasosPedimento_BAL
                        Return CasosPedimentoBAL.GetEntityObject(row)
                    Case CLS_DIOT_Info.Pedimentos.CuentasAduanerasGarantiaPedimento
                        Dim CuentasAduanerasGarantiaPedimentoBAL As New CLS_CuentasAduanerasGarantia_BAL
                        Return CuentasAduanerasGarantiaPedimentoBAL.GetEntityObject(row)
                    Case CLS_DIOT_Info.Pedimentos.TasasPedimento
                        Dim TasasPedimentoBAL As New CLS_TasasPedimento_BAL
                        Return TasasPedimentoBAL.GetEntityObject(row)
                    Case CLS_DIOT_Info.Pedimentos.ContribucionesPedimento
                        Dim ContribucionesPedimentoBAL As New CLS_ContribucionesPedimento_BAL
                        Return ContribucionesPedimentoBAL.GetEntityObject(row)
                    Case CLS_DIOT_Info.Pedimentos.ObservacionesPedimento
                        Dim ObservacionesPedimentoBAL As New CLS_ObservacionesPedimento_BAL
                        Return ObservacionesPedimentoBAL.GetEntityObject(row)
                    Case CLS_DIOT_Info.Pedimentos.DescargoMercancias
                        Dim DescargoMercanciasBAL As New CLS_DescargoMercancias_BAL
                        Return DescargoMercanciasBAL.GetEntityObject(row)
                    Case CLS_DIOT_Info.Pedimentos.DestinatariosMercancia
                        Dim DestinatariosMercanciaBAL As New CLS_DestinatariosMercancia_BAL
                        Return DestinatariosMercanciaBAL.GetEntityObject(row)
                    Case CLS_DIOT_Info.Pedimentos.Partidas
                        Dim PartidasBAL As New CLS_Partidas_BAL
                        Return PartidasBAL.GetEntityObject(row)
                    Case CLS_DIOT_Info.Pedimentos.Mercancias
                        Dim MercanciasBAL As New CLS_Mercancias_BAL
                        Return MercanciasBAL.GetEntityObject(row)
                    Case CLS_DIOT_Info.Pedimentos.Permisos
                        Dim PermisosBAL As New CLS_Permisos_BAL
                        Return PermisosBAL.GetEntityObject(row)
                    Case CLS_DIOT_Info.Pedimentos.IdentificadoresNP
                        Dim IdentificadoresNivelPartidaBAL As New CLS_IdentificadoresNivelPartida_BAL
                        Return IdentificadoresNivelPartidaBAL.GetEntityObject(row)
                    Case CLS_DIOT_Info.Pedimentos.CuentasAduanerasGarantiaNP
                        ' The item-level guarantee accounts use the same BAL class as the
                        ' pedimento-level ones.
                        Dim CuentasAduanerasGarantiaNivelPartidaBAL As New CLS_CuentasAduanerasGarantia_BAL
                        Return CuentasAduanerasGarantiaNivelPartidaBAL.GetEntityObject(row)
                    Case CLS_DIOT_Info.Pedimentos.TasasNP
                        Dim TasasNivelPartidaBAL As New CLS_TasasNivelPartida_BAL
                        Return TasasNivelPartidaBAL.GetEntityObject(row)
                    Case CLS_DIOT_Info.Pedimentos.ContribucionesNP
                        Dim ContribucionesNivelPartidaBAL As New CLS_ContribucionesNivelPartida_BAL
                        Return ContribucionesNivelPartidaBAL.GetEntityObject(row)
                    Case CLS_DIOT_Info.Pedimentos.ObservacionesNP
                        Dim ObservacionesNivelPartidaBAL As New CLS_ObservacionesNivelPartida_BAL
                        Return ObservacionesNivelPartidaBAL.GetEntityObject(row)
                    Case CLS_DIOT_Info.Pedimentos.Rectificaciones
                        Dim RectificacionesBAL As New CLS_Rectificaciones_BAL
                        Return RectificacionesBAL.GetEntityObject(row)
                    Case CLS_DIOT_Info.Pedimentos.DiferenciasContribucionesPedimento
                        Dim DiferenciasContribucionesPedimentoBAL As New CLS_DiferenciasContribucionesPedimento_BAL
                        Return DiferenciasContribucionesPedimentoBAL.GetEntityObject(row)
                    Case "Sel"
                        Dim SeleccionAutomatizadaBAL As New CLS_SeleccionAutomatizada_BAL
                        Return SeleccionAutomatizadaBAL.GetEntityObject(row)
                    Case "Inci"
                        Dim IncidenciasReconocimientoAduaneroBAL As New CLS_IncidenciasReconocimientoAduanero_BAL
                        Return IncidenciasReconocimientoAduaneroBAL.GetEntityObject(row)
                    Case "Resumen"
                        Dim ResumenBAL As New CLS_Resumen_BAL
                        Return ResumenBAL.GetEntityObject(row)
                End Select
                Return Nothing
            Catch ex As Exception
                Throw New Exception($"getEntityObject: {ex.Message}")
            End Try
        End Function
        ''' <summary>
        ''' 06/Oct/2023 Eliminar los registros con las claves existentes
        ''' </summary>
        ''' <param name="row">Puede ser la clave o número de Folio según el tipo</param>
        ''' <param name="type">Tipo del archivo</param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Function EliminarFilas(ByVal row As String, ByVal type As String) As Integer
            ' Deletes existing records for a comma-separated list of quoted keys in the table that
            ' matches the type. It resolves the physical table through MaestraDal and records it
            ' in BookName. Exceptions are swallowed and no value is assigned to the return, so
            ' callers get 0 whether or not the delete ran.
            Try
                Select Case type
                    Case CLS_DIOT_Info.Pedimentos.DatosGenerales
                        ' The book name is resolved to its physical table on each call, and
                        ' DeleteByClave receives that table and the key list, as in 'A1','B2'.
                        BookName = MaestraDal.GetHeaderTableName("gAduana_DatosGenerales")
                        DIOTDAL.DeleteByClave(BookName, row)
                    Case CLS_DIOT_Info.Pedimentos.TransporteMercancias
                        BookName = MaestraDal.GetHeaderTableName("gAduana_TransporteMercancias")
                        DIOTDAL.DeleteByClave(BookName, row)
                    Case CLS_DIOT_Info.Pedimentos.Guias
                        BookName = MaestraDal.GetHeaderTableName("gAduana_Guias")
                        DIOTDAL.DeleteByClave(BookName, row)
                    Case CLS_DIOT_Info.Pedimentos.Contenedores
                        BookName = MaestraDal.GetHeaderTableName("gAduana_Contenedores")
                        DIOTDAL.DeleteByClave(BookName, row)
                    Case CLS_DIOT_Info.Pedimentos.Facturas
                        BookName = MaestraDal.GetHeaderTableName("gAduana_Facturas")
                        DIOTDAL.DeleteByClave(BookName, row)
                    Case CLS_DIOT_Info.Pedimentos.FechaPedimento
                        BookName = MaestraDal.GetHeaderTableName("gAduana_FechaPedimento")
                        DIOTDAL.DeleteByClave(BookName, row)
                    Case CLS_DIOT_Info.Pedimentos.CasosPedimento
                        BookName = MaestraDal.GetHeaderTableName("gAduana_CasosPedimento")
                        DIOTDAL.DeleteByClave(BookName, row)
                    Case CLS_DIOT_Info.Pedimentos.CuentasAduanerasGarantiaPedimento
                        BookName = MaestraDal.GetHeaderTableName("gAduana_CuentasAduanerasGarantiaPedimento")
                        DIOTDAL.DeleteByClave(BookName, row)
                    Case CLS_DIOT_Info.Pedimentos.TasasPedimento
                        BookName = MaestraDal.GetHeaderTableName("gAduana_TasasPedimento")
                        DIOTDAL.DeleteByClave(BookName, row)
                    Case CLS_DIOT_Info.Pedimentos.ContribucionesPedimento
                        BookName = MaestraDal.GetHeaderTableName("gAduana_ContribucionesPedimento")
                        DIOTDAL.DeleteByClave(BookName, row)
                    Case CLS_DIOT_Info.Pedimentos.ObservacionesPedimento
                        BookName = MaestraDal.GetHeaderTableName("gAduana_ObservacionesPedimento")
                        DIOTDAL.DeleteByClave(BookName, row)
                    Case CLS_DIOT_Info.Pedimentos.DescargoMercancias
                        BookName = MaestraDal.GetHeaderTableName("gAduana_DescargoMercancias")
                        DIOTDAL.DeleteByClave(BookName, row)
                    Case CLS_DIOT_Info.Pedimentos.DestinatariosMercancia
                        BookName = MaestraDal.GetHeaderTableName("gAduana_DestinatariosMercancia")
                        DIOTDAL.DeleteByClave(BookName, row)
                    Case CLS_DIOT_Info.Pedimentos.Partidas
                        BookName = MaestraDal.GetHeaderTableName("gAduana_Partidas")
                        DIOTDAL.DeleteByClave(BookName, row)
                    Case CLS_DIOT_Info.Pedimentos.Mercancias
                        BookName = MaestraDal.GetHeaderTableName("gAduana_Mercancias")
                        DIOTDAL.DeleteByClave(BookName, row)
                    Case CLS_DIOT_Info.Pedimentos.Permisos
                        BookName = MaestraDal.GetHeaderTableName("gAduana_Permisos")
                        DIOTDAL.DeleteByClave(BookName, row)
                    Case CLS_DIOT_Info.Pedimentos.IdentificadoresNP
                        BookName = MaestraDal.GetHeaderTableName("gAduana_ObservacionesPedimento")
                        DIOTDAL.DeleteByClave(BookName, row)
                    Case CLS_DIOT_Info.Pedimentos.CuentasAduanerasGarantiaNP
                        BookName = MaestraDal.GetHeaderTableName("gAduana_CuentasAduanerasGarantia")
                        DIOTDAL.DeleteByClave(BookName, row)
                    Case CLS_DIOT_Info.Pedimentos.TasasNP
                        BookName = MaestraDal.GetHeaderTableName("gAduana_TasasNivelPartida")
                        DIOTDAL.DeleteByClave(BookName, row)
                    Case CLS_DIOT_Info.Pedimentos.ContribucionesNP
                        BookName = MaestraDal.GetHeaderTableName("gAduana_ContribucionesNivelPartida")
                        DIOTDAL.DeleteByClave(BookName, row)
                    Case CLS_DIOT_Info.Pedimentos.ObservacionesNP
                        BookName = MaestraDal.GetHeaderTableName("gAduana_ObservacionesNivelPartida")
                        DIOTDAL.DeleteByClave(BookName, row)
                    Case CLS_DIOT_Info.Pedimentos.Rectificaciones
                        BookName = MaestraDal.GetHeaderTableName("gAduana_Rectificaciones")
                        DIOTDAL.DeleteByClave(BookName, row)
                    Case CLS_DIOT_Info.Pedimentos.DiferenciasContribucionesPedimento
                        BookName = MaestraDal.GetHeaderTableName("gAduana_DiferenciasContribucionesPedimento")
                        DIOTDAL.DeleteByClave(BookName, row)
                    Case "Sel"
                        BookName = MaestraDal.GetHeaderTableName("gAduana_SeleccionAutomatizada")
                        DIOTDAL.DeleteByClave(BookName, row)
                    Case "Inci"
                        BookName = MaestraDal.GetHeaderTableName("gAduana_IncidenciasReconocimientoAduanero")
                        DIOTDAL.DeleteByClave(BookName, row)
                    Case "Resumen"
                        BookName = MaestraDal.GetHeaderTableName("gAduana_Resumen")
                        ' Resumen records are deleted by NumFolio instead of Clave, which matches
                        ' the key column ImportFiles chooses for Resumen files.
                        DIOTDAL.DeleteByNumFolio(BookName, row)
                    ' An unknown type deletes nothing, so rows for it would be inserted on top of
                    ' any existing ones.
                    Case Else
                End Select
            Catch ex As Exception
            End Try
        End Function
        ''' <summary>
        ''' 06/Oct/2023 Guardar información en el DAL según el tipo al que pertenece el documento
        ''' </summary>
        ''' <param name="row"> Documento a guardar en la base de datos</param>
        ''' <param name="type">Tipo de pedimento al que pertenece el archivo a leer</param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Function Save(ByVal row As DataRow, ByVal type As String) As Integer
            ' Builds the entity with getEntityObject, then saves it through the type's BAL and
            ' returns that BAL's result. An unknown type falls through and returns 0.
            Try
                Select Case type
                    Case CLS_DIOT_Info.Pedimentos.DatosGenerales
                        ' The DatosGenerales branch saves through the shared DatosGeneralesBAL and
                        ' does not pass on the Save result, so this function yields 0 for that
                        ' type.
                        DatosGeneralesBAL.Save(getEntityObject(type, row))
                    Case CLS_DIOT_Info.Pedimentos.TransporteMercancias
                        Dim TransporteMercanciasBAL As New CLS_TransporteMercancias_BAL
                        Return TransporteMercanciasBAL.Save(getEntityObject(type, row))
                    Case CLS_DIOT_Info.Pedimentos.Guias
                        Dim GuiasBAL As New CLS_Guias_BAL
                        Return GuiasBAL.Save(getEntityObject(type, row))
                    Case CLS_DIOT_Info.Pedimentos.Contenedores
                        Dim ContenedoresBAL As New CLS_Contenedores_BAL
                        Return ContenedoresBAL.Save(getEntityObject(type, row))
                    Case CLS_DIOT_Info.Pedimentos.Facturas
                        Dim FacturasBAL As New CLS_Facturas_BAL
                        Return FacturasBAL.Save(getEntityObject(type, row))
                    Case CLS_DIOT_Info.Pedimentos.FechaPedimento
                        Dim FechaPedimentoBAL As New CLS_FechaPedimento_BAL
                        Return FechaPedimentoBAL.Save(getEntityObject(type, row))
                    Case CLS_DIOT_Info.Pedimentos.CasosPedimento
                        Dim CasosPedimentoBAL As New CLS_CasosPedimento_BAL
                        Return CasosPedimentoBAL.Save(getEntityObject(type, row))
                    Case CLS_DIOT_Info.Pedimentos.CuentasAduanerasGarantiaPedimento
                        Dim CuentasAduanerasGarantiaPedimentoBAL As New CLS_CuentasAduanerasGarantia_BAL
                        Return CuentasAduanerasGarantiaPedimentoBAL.Save(getEntityObject(type, row))
                    Case CLS_DIOT_Info.Pedimentos.TasasPedimento
                        Dim TasasPedimentoBAL As New CLS_TasasPedimento_BAL
                        Return TasasPedimentoBAL.Save(getEntityObject(type, row))
                    Case CLS_DIOT_Info.Pedimentos.ContribucionesPedimento
                        Dim ContribucionesPedimentoBAL As New CLS_ContribucionesPedimento_BAL
                        Return ContribucionesPedimentoBAL.Save(getEntityObject(type, row))
                    Case CLS_DIOT_Info.Pedimentos.ObservacionesPedimento
                        Dim ObservacionesPedimentoBAL As New CLS_ObservacionesPedimento_BAL
                        Return ObservacionesPedimentoBAL.Save(getEntityObject(type, row))
                    Case CLS_DIOT_Info.Pedimentos.DescargoMercancias
                        Dim DescargoMercanciasBAL As New CLS_DescargoMercancias_BAL
                        Return DescargoMercanciasBAL.Save(getEntityObject(type, row))
                    Case CLS_DIOT_Info.Pedimentos.DestinatariosMercancia
                        Dim DestinatariosMercanciaBAL As New CLS_DestinatariosMercancia_BAL
                        Return DestinatariosMercanciaBAL.Save(getEntityObject(type, row))
                    Case CLS_DIOT_Info.Pedimentos.Partidas
                        Dim PartidasBAL As New CLS_Partidas_BAL
                        Return PartidasBAL.Save(getEntityObject(type, row))
                    Case CLS_DIOT_Info.Pedimentos.Mercancias
                        Dim MercanciasBAL As New CLS_Mercancias_BAL
                        Return MercanciasBAL.Save(getEntityObject(type, row))
                    Case CLS_DIOT_Info.Pedimentos.Permisos
                        Dim PermisosBAL As New CLS_Permisos_BAL
                        Return PermisosBAL.Save(getEntityObject(type, row))
                    Case CLS_DIOT_Info.Pedimentos.IdentificadoresNP
                        Dim IdentificadoresNivelPartidaBAL As New CLS_IdentificadoresNivelPartida_BAL
                        Return IdentificadoresNivelPartidaBAL.Save(getEntityObject(type, row))
                    Case CLS_DIOT_Info.Pedimentos.CuentasAduanerasGarantiaNP
                        Dim CuentasAduanerasGarantiaNivelPartidaBAL As New CLS_CuentasAduanerasGarantia_BAL
                        Return CuentasAduanerasGarantiaNivelPartidaBAL.Save(getEntityObject(type, row))
                    Case CLS_DIOT_Info.Pedimentos.TasasNP
                        Dim TasasNivelPartidaBAL As New CLS_TasasNivelPartida_BAL
                        Return TasasNivelPartidaBAL.Save(getEntityObject(type, row))
                    Case CLS_DIOT_Info.Pedimentos.ContribucionesNP
                        Dim ContribucionesNivelPartidaBAL As New CLS_ContribucionesNivelPartida_BAL
                        Return ContribucionesNivelPartidaBAL.Save(getEntityObject(type, row))
                    Case CLS_DIOT_Info.Pedimentos.ObservacionesNP
                        Dim ObservacionesNivelPartidaBAL As New CLS_ObservacionesNivelPartida_BAL
                        Return ObservacionesNivelPartidaBAL.Save(getEntityObject(type, row))
                    Case CLS_DIOT_Info.Pedimentos.Rectificaciones
                        Dim RectificacionesBAL As New CLS_Rectificaciones_BAL
                        Return RectificacionesBAL.Save(getEntityObject(type, row))
                    Case CLS_DIOT_Info.Pedimentos.DiferenciasContribucionesPedimento
                        Dim DiferenciasContribucionesPedimentoBAL As New CLS_DiferenciasContribucionesPedimento_BAL
                        Return DiferenciasContribucionesPedimentoBAL.Save(getEntityObject(type, row))
                    Case "Sel"
                        Dim SeleccionAutomatizadaBAL As New CLS_SeleccionAutomatizada_BAL
                        Return SeleccionAutomatizadaBAL.Save(getEntityObject(type, row))
                    Case "Inci"
                        Dim IncidenciasReconocimientoAduaneroBAL As New CLS_IncidenciasReconocimientoAduanero_BAL
                        Return IncidenciasReconocimientoAduaneroBAL.Save(getEntityObject(type, row))
                    Case "Resumen"
                        Dim ResumenBAL As New CLS_Resumen_BAL
                        Return ResumenBAL.Save(getEntityObject(type, row))
                End Select
            Catch ex As Exception
                ' Any failure in the entity conversion or in the save is rethrown with the "Save:"
                ' prefix. ImportFiles catches it and reports it on the file's row.
                Throw New Exception($"Save: {ex.Message}")
            End Try
        End Function
        ''' <summary>
        ''' 06/Oct/2023 Cargar los datos del archivo seleccionado
        ''' </summary>
        ''' <param name="FilePath"> Ubicación del archivo</param>
        ''' <param name="type">Tipo de pedimento al que pertenece el archivo a leer</param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Function LoadDataFiles(ByVal FilePath As String, ByVal type As String, Optional ByVal Num As Integer = -1) As DataTable
            ' Reads a pipe-delimited file into a table whose columns come from the type's
            ' template. The first non-blank line is treated as a header and skipped. If the file
            ' doesn't exist, a message box is shown and Nothing is returned.
            Try
                Dim BusinessMaestra As New CLS_gMaestraBAL
                ' An unknown type yields no columns. The inner loop below then assigns nothing,
                ' and each data line becomes an empty row.
                Dim columns As CLS_Template_Field_Collection = getColumns(type)
                Dim data As New DataTable
                If columns IsNot Nothing AndAlso columns.Count > 0 Then
                    For Each fieldinfo As CLS_Template_Fields In columns
                        data.Columns.Add(fieldinfo.FieldName)
                    Next
                End If
                ' Counts non-blank lines. When it is 0 the current line is the header, and the
                ' same count is shown in the progress message.
                Dim line As Integer = 0
                If File.Exists(FilePath) Then
                    Dim streamReader As StreamReader = New StreamReader(FilePath)
                    Dim linea As String = String.Empty
                    While streamReader.EndOfStream = False

                        ' Progress is reported only when Num is 0 or more. The default of -1 lets
                        ' callers read a file without a Callback assigned.
                        If Not Num < 0 Then
                            Callback.FireEvent(New CLS_BackgroundResponseInfo With {.StepCustom = "UPDATEROW", .IntValue = Num, .MssgGral = $"Obteniendo registros: [{line}]"})
                        End If
                        linea = streamReader.ReadLine()
                        If Not String.IsNullOrWhiteSpace(linea) Then
                            ' Is compares object references, not text. For non-Resumen files a
                            ' leading pipe is ensured, so index 0 of the split is empty and real
                            ' fields start at index 1.
                            If Not type Is "Resumen" Then
                                If Not linea.Trim.Substring(0, 1).Equals("|") Then
                                    linea = $"|{linea}"
                                End If
                            End If
                            ' A trailing pipe is dropped so Split does not produce an extra empty
                            ' field at the end.
                            If linea.Substring(linea.Trim.Length - 1, 1).Equals("|") Then
                                linea = linea.Substring(0, linea.Length - 1)
                            End If
                            ' Example for a non-Resumen line "A|B|C|D": it becomes "|A|B|C|D", and
                            ' the split gives "", A, B, C, D.
                            Dim values As String() = linea.Split("|")
                            If Not line = 0 Then
                                Dim row As DataRow = data.NewRow()
                                ' A line with fewer fields than the table has columns throws an
                                ' index error here. The exception is rethrown under the
                                ' "LoadDataFiles:" prefix, and ImportFiles reports the whole file
                                ' as failed.
                                For i = 0 To data.Columns.Count - 1
                                    If Not type Is "Resumen" AndAlso i = 0 Then
                                        ' Column 0 of non-Resumen rows gets a composite key made
                                        ' from the first three fields; with the example above it
                                        ' is "A-B-C". ImportFiles groups on this column for the
                                        ' key list. Column i then takes field i, so column 1 gets
                                        ' A.
                                        row.Item(0) = $"{values(1)}-{values(2)}-{values(3)}"
                                    Else
                                        ' Null characters are removed from each field. Resumen
                                        ' rows copy the fields by position from index 0, with no
                                        ' composite key.
                                        row.Item(i) = values(i).Replace(vbNullChar, "")
                                    End If
                                Next
                                data.Rows.Add(row)
                            End If
                            line += 1
                        End If
                    End While
                    streamReader.Close()
                    Return data
                Else
                    ' A missing file shows a message box and returns Nothing, which ImportFiles
                    ' reports as "No se encontraron registros".
                    MessageBox.Show($"No se encontró el archivo")
                End If
            Catch ex As Exception
                Throw New Exception($"LoadDataFiles: {ex.Message}")
            End Try
        End Function
        ''' <summary>
        ''' 04/Oct/2023 Convertir las Llista a Datatable
        ''' </summary>
        ''' <typeparam name="TSource"></typeparam>
        ''' <param name="source"></param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Function ConvertToDataTable(Of TSource)(ByVal source As IEnumerable(Of TSource)) As DataTable
            ' Builds a table from any sequence by reflection: one column per public property,
            ' named and typed after it, and one row per item with the property values in the same
            ' order. ImportFiles uses it on its grouped anonymous objects, giving a single Clave
            ' or file column.
            Try
                Dim properties = GetType(TSource).GetProperties()
                Dim dataTable As DataTable = New DataTable()
                dataTable.Columns.AddRange((From x In properties Select New DataColumn(x.Name, x.PropertyType)).ToArray())
                ' An empty sequence still produces the columns, just with no rows.
                source.ToList().ForEach(Function(y) dataTable.Rows.Add((From p In properties Select p.GetValue(y, Nothing)).ToArray()))
                Return dataTable
            Catch ex As Exception
                Throw New Exception($"ConvertToDataTable: {ex.Message}")
            End Try
        End Function
        ''' <summary>
        ''' 23/Dic/2023 Obtiene el codigo de pais
        ''' </summary>
        ''' <param name="code">Clave de pais </param>
        ''' <returns>Codigo de pais </returns>
        ''' <remarks></remarks>
        Public Function GetCountryCode(ByVal code As String)
            ' Looks up the catalog code for a country key in the first table of dtPaises. A blank
            ' key or a key with no match returns an empty string. With several matches, the first
            ' row wins.
            Try
                If Not String.IsNullOrWhiteSpace(code) Then
                    ' A single quote in the key is doubled so the Select filter expression stays
                    ' valid.
                    Dim filas As DataRow() = dtPaises.Tables(0).Select($"ClavePaisExtranjeros = '{code.Replace("'", "''")}'")
                    If filas IsNot Nothing AndAlso filas.Length > 0 Then
                        Return filas(0).Item("ClaveCatalogoPais")
                    End If
                End If
                Return String.Empty
            Catch ex As Exception
                Throw New Exception($"GetCountryCode: {ex.Message}")
            End Try
        End Function

        Public Function GetReportDIOT(ByVal dtFacturas As DataTable, ByVal dtPedimentos As DataTable)
            Try

            Catch ex As Exception
                Throw New Exception($"GetReportDIOT: {ex.Message}")
            End Try
        End Function
        ''' <summary>
        ''' 12/Ene/2023 Obtiene el Catalogo de cuentas generando en el libro de Auditanet
        ''' </summary>
        ''' <param name="origen">Origen de donde se obtendrán las cuentas</param>
        ''' <returns>Listado de cuentas </returns>
        ''' <remarks></remarks>
        Public Function getCatalogoCuentas(ByVal origen As String) As DataTable
            Try
                ' Pass-through to the DAL, which loads the chart of accounts for the given origin.
                ' Errors are rethrown under the "getCatalogoCuentas:" prefix.
                Return DIOTDAL.getCatalogoCuentas(origen)
            Catch ex As Exception
                Throw New Exception($"getCatalogoCuentas: {ex.Message}")
            End Try
        End Function
#End Region
#End Region

    End Class
End Namespace
