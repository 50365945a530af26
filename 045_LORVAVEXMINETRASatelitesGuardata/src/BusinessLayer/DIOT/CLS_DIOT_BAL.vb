' Business layer over CLS_DIOT_DAL that does three jobs: it keeps report definitions whose SQL
' comes from embedded templates, it installs two stored procedures, and it reads and validates
' invoice and payment data for a year and month. It also imports pipe-delimited .asc files, either
' loose or inside .zip archives, into per-type tables. The import takes two calls. LoadFiles scans
' a folder, extracts archives and builds a file list in the shared dtFiles table. ImportFiles then
' takes such a list and, for each file, parses it with LoadDataFiles, deletes existing rows by key
' through EliminarFilas and saves each row through Save. getColumns, getEntityObject,
' EliminarFilas and Save all dispatch on the same type string to per-type BAL classes, import
' progress travels through the Callback property, and ConnectionString passes straight through to
' the data layer.
Imports LORVAVEX.MINETRA.Satelites.Guardata.Core.DataLayer.DIOT
Imports LORVAVEX.MINETRA.Satelites.Guardata.Core.EntityObjects.DIOT
Imports LORVAVEX.EVRERA.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.BusinessLayer
Imports CLS_HELP = LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.CLS_HELP
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects
Imports LORVAVEX.EVRERA.BackgroundTask
Imports LORVAVEX.EVRERA.DataAccess
Imports System.Windows.Forms
Imports Ionic.Zip

Namespace BusinessLayer.DIOT


    ''' <summary>
    ''' One instance holds the country catalog, one data-layer object and the import state (dtFiles,
    ''' No, BookName, counter), so calls on the same instance are not independent; constructing it
    ''' touches the file system under the current directory.
    ''' </summary>
    Public Class CLS_DIOT_BAL


#Region "Fields"

        ''' <summary>
        ''' Single data-layer instance used by every query and delete; ConnectionString reads and
        ''' writes its connection string, so setting it affects all DAL calls made through this
        ''' class.
        ''' </summary>
        Private DIOTDAL As CLS_DIOT_DAL

        ''' <summary>
        ''' Country catalog loaded once in the constructor from the Excel file; GetCountryCode reads
        ''' its first table.
        ''' </summary>
        Private dtPaises As DataSet

        ''' <summary>
        ''' Relative path, so it resolves against the process's current directory, the same base the
        ''' constructor uses when it creates the Temp folder.
        ''' </summary>
        Private FileNameCatalogoPaises As String = "Temp/CatalogosPaises.xlsx"

        ''' <summary>
        ''' Shared instance reused by getColumns and Save for the DIOT_House type; every other type
        ''' gets a fresh BAL object on each call.
        ''' </summary>
        Private DatosGeneralesBAL As CLS_DatosGenerales_BAL
        ''' <summary>
        ''' Resolves logical book names such as gAduana_Partidas to physical table names for
        ''' EliminarFilas.
        ''' </summary>
        Private MaestraDal As CLS_MAESTRA

        ''' <summary>
        ''' Holds the table name most recently resolved by EliminarFilas; each call overwrites it.
        ''' </summary>
        Private BookName As String

        ''' <summary>
        ''' Set to 1 before the archive loop in LoadFiles and advanced once per archive.
        ''' </summary>
        Private counter As Integer
#End Region


#Region "Constructors"

        ''' <summary>
        ''' Both helper objects are created only after the catalog has loaded, because an exception
        ''' inside the Try block is rethrown with a 'New:' prefix and aborts the constructor before
        ''' these assignments run.
        ''' </summary>
        Public Sub New()

            Try

                DIOTDAL = New CLS_DIOT_DAL

                ' Temp is created first so that the relative catalog path has a folder to be
                ' written into.
                Dim Pathv0 As String = IO.Path.Combine(Environment.CurrentDirectory, "Temp")

                If Not IO.Directory.Exists(Pathv0) Then
                    IO.Directory.CreateDirectory(Pathv0)
                End If

                ' The embedded CatalogoPaises resource is written out only when the file is
                ' absent, so a file already on disk is reused as it is, even if its content
                ' differs from the resource.
                If Not IO.File.Exists(FileNameCatalogoPaises) Then
                    CLS_FileAccess.WriteFile(FileNameCatalogoPaises, My.Resources.CatalogoPaises)
                End If

                dtPaises = New DataSet
                ' CLS_Excel reads the workbook into a DataSet; GetCountryCode relies on its first
                ' table having ClavePaisExtranjeros and ClaveCatalogoPais columns.
                dtPaises = CLS_Excel.GetExcelDataSet(FileNameCatalogoPaises)

            Catch ex As Exception
                Throw New Exception(String.Format("New: {0}", ex.Message))
            End Try

            DatosGeneralesBAL = New CLS_DatosGenerales_BAL

            MaestraDal = New CLS_MAESTRA

        End Sub
#End Region


#Region "Methods Functions"

        ''' <summary>
        ''' Pass-through to the DAL; the exception message is kept under a 'GetDIOT:' prefix, the
        ''' same wrapping used by the other pass-through methods below.
        ''' </summary>
        Public Function GetDIOT(Year As Integer, Month As Integer) As DataTable
            Try

                Return DIOTDAL.GetDIOT(Year, Month)

            Catch ex As Exception
                Throw New Exception(String.Format("GetDIOT: {0}", ex.Message))
            End Try

        End Function

        ''' <summary>
        ''' Makes sure a report definition named Pagos_DIOT exists with the current payments SQL and
        ''' its year and month prompts, and returns the report Id used to run it; it returns 0 when
        ''' the gMaestra book has no table name, so callers can read 0 as not available.
        ''' </summary>
        Public Function GetPayments() As Integer
            Try

                Dim MaestraBAL As New CLS_MAESTRA
                ' Logical book names are turned into the physical table names the SQL template
                ' needs; gMaestra is looked up twice, once for the guard below and once for
                ' substitution.
                Dim GMaestraTableName As String = MaestraBal.GetHeaderTableName("gMaestra")
                Dim TableGMaestra As String = MaestraBal.GetHeaderTableName("gMaestra")
                Dim TableComplementosPagosDoctoRelacionado As String = MaestraBal.GetHeaderTableName("ComplementosPagosDoctoRelacionado")
                Dim TableComplementoePagos As String = MaestraBal.GetHeaderTableName("ComplementosPagosPago")
                Dim TablegcomprobanteEnc As String = MaestraBal.GetHeaderTableName("gComprobanteENC")

                ' Without the master book table the template cannot be filled in, so no report is
                ' created or saved.
                If String.IsNullOrEmpty(GMaestraTableName) Then Return 0

                ' Each angle-bracket token in the embedded script is replaced with a resolved
                ' table name; Replace leaves the text unchanged for a token the script does not
                ' contain.
                Dim sql As String = My.Resources.scr_PagosDIOT.ToString.Replace("<GMAESTRA>", TableGMaestra).Replace("<COMPLEMENTOSPAGOSDOCTORELACIONADO>", TableComplementosPagosDoctoRelacionado).
                    Replace("<COMPLEMENTOSPAGOSPAGO>", TableComplementoePagos).Replace("<GCOMPROBANTEENC>", TablegcomprobanteEnc)


                Dim ReportBal As New CLS_ReportBAL
                Dim oReport = ReportBal.GetReport("Pagos_DIOT")

                ' An existing definition is reused so that its Id is kept; a missing one, or one
                ' with a non-positive Id, is replaced by a blank CLS_ReportInfo that the code
                ' below treats as new.
                If oReport Is Nothing OrElse oReport.Id <= 0 Then oReport = New CLS_ReportInfo

                With oReport
                    ' SQL, name, type and description are overwritten on the reused object on
                    ' every call, but they reach storage only through the Save branch below.
                    .SQLStatement = sql
                    .Name = "Pagos_DIOT"
                    .ReportType = CLS_ReportInfo.eReportType.none
                    .Description = "Reporte de pagos DIOT"

                    Dim oCollection As New List(Of CLS_ReportQuestionInfo)
                    Dim oHelpBal As New CLS_HELP
                    Dim Pregunta As CLS_ReportQuestionInfo

                    ' Both prompts are mandatory, numeric and compared with '='; their pick lists
                    ' come from help entries that CLS_HELP finds by key.
                    Pregunta = New CLS_ReportQuestionInfo
                    Pregunta.FilterName = "@ANIO"
                    Pregunta.FilterPrompt = "Año"
                    Pregunta.HelpId = oHelpBal.GetHelpId("AYUDA-Anios-")
                    Pregunta.FieldType = "NUMERO"
                    Pregunta.CompareOperator = "="
                    Pregunta.Obligatorio = True
                    oCollection.Add(Pregunta)

                    Pregunta = New CLS_ReportQuestionInfo
                    Pregunta.FilterName = "@MES"
                    Pregunta.FilterPrompt = "Mes"
                    Pregunta.HelpId = oHelpBal.GetHelpId("AYUDA-Meses-")
                    Pregunta.FieldType = "NUMERO"
                    Pregunta.CompareOperator = "="
                    Pregunta.Obligatorio = True
                    oCollection.Add(Pregunta)

                    ' A new definition always gets ActualizarPorChk set, so it is saved on first
                    ' use; an existing one is saved again only when its stored flag asks for
                    ' updates, which is how the SQL and prompts of a stored report get refreshed.
                    If .Id <= 0 Then .ActualizarPorChk = True

                    If .ActualizarPorChk Then
                        ' Returns whatever ReportBal.Save yields, and that value is used as the
                        ' report Id.
                        Return ReportBal.Save(oReport, oCollection)
                    ElseIf .Id > 0 Then
                        ' Existing definition without the update flag: nothing is written and its
                        ' stored Id is returned, so the SQL and prompts built above are dropped.
                        Return .Id
                    End If
                End With

            Catch ex As Exception
                Throw New Exception(String.Format("GetPayment: {0}", ex.Message))
            End Try
        End Function
        ''' <summary>
        ''' Same get-or-create flow as GetPayments, here for the Facturas_DIOT report, with a
        ''' template that also needs the gComprobanteENC detail table and the gImpuestoProducto
        ''' table.
        ''' </summary>
        Public Function GetFacturasDIOT() As Integer
            Try

                Dim MaestraBAL As New CLS_MAESTRA
                Dim GMaestraTableName As String = MaestraBal.GetHeaderTableName("gMaestra")
                Dim TableGMaestra As String = MaestraBal.GetHeaderTableName("gMaestra")
                Dim TableComplementosPagosDoctoRelacionado As String = MaestraBal.GetHeaderTableName("ComplementosPagosDoctoRelacionado")
                Dim TableComplementoePagos As String = MaestraBal.GetHeaderTableName("ComplementosPagosPago")
                Dim TablegcomprobanteEnc As String = MaestraBal.GetHeaderTableName("gComprobanteENC")
                ' The only name taken from GetDetailTableName; it fills <GCOMPROBANTEENCDET>,
                ' while the header name of the same book fills <GCOMPROBANTEENC>.
                Dim DetailgcomprobanteEnc As String = MaestraBal.GetDetailTableName("gComprobanteENC")
                Dim TableImpuestosProductos As String = MaestraBal.GetHeaderTableName("gImpuestoProducto")

                If String.IsNullOrEmpty(GMaestraTableName) Then Return 0

                Dim sql As String = My.Resources.scr_FacturasDIOT.ToString.Replace("<GMAESTRA>", TableGMaestra).Replace("<COMPLEMENTOSPAGOSDOCTORELACIONADO>", TableComplementosPagosDoctoRelacionado).
                    Replace("<COMPLEMENTOSPAGOSPAGO>", TableComplementoePagos).Replace("<GCOMPROBANTEENC>", TablegcomprobanteEnc).Replace("<GCOMPROBANTEENCDET>", DetailgcomprobanteEnc).Replace("<GIMPUESTOSPRODUCTOS>", TableImpuestosProductos)


                Dim ReportBal As New CLS_ReportBAL
                Dim oReport = ReportBal.GetReport("Facturas_DIOT")

                If oReport Is Nothing OrElse oReport.Id <= 0 Then oReport = New CLS_ReportInfo

                With oReport
                    .SQLStatement = sql
                    .Name = "Facturas_DIOT"
                    .ReportType = CLS_ReportInfo.eReportType.none
                    .Description = "Reporte de Facturas DIOT"

                    Dim oCollection As New List(Of CLS_ReportQuestionInfo)
                    Dim oHelpBal As New CLS_HELP
                    Dim Pregunta As CLS_ReportQuestionInfo

                    Pregunta = New CLS_ReportQuestionInfo
                    Pregunta.FilterName = "@ANIO"
                    Pregunta.FilterPrompt = "Año"
                    Pregunta.HelpId = oHelpBal.GetHelpId("AYUDA-Anios-")
                    Pregunta.FieldType = "NUMERO"
                    Pregunta.CompareOperator = "="
                    Pregunta.Obligatorio = True
                    oCollection.Add(Pregunta)

                    Pregunta = New CLS_ReportQuestionInfo
                    Pregunta.FilterName = "@MES"
                    Pregunta.FilterPrompt = "Mes"
                    Pregunta.HelpId = oHelpBal.GetHelpId("AYUDA-Meses-")
                    Pregunta.FieldType = "NUMERO"
                    Pregunta.CompareOperator = "="
                    Pregunta.Obligatorio = True
                    oCollection.Add(Pregunta)

                    If .Id <= 0 Then .ActualizarPorChk = True

                    If .ActualizarPorChk Then
                        Return ReportBal.Save(oReport, oCollection)
                    ElseIf .Id > 0 Then
                        Return .Id
                    End If
                End With

            Catch ex As Exception
                Throw New Exception(String.Format("GetFacturasDIOT: {0}", ex.Message))
            End Try
        End Function


        ''' <summary>
        ''' Get-or-create for the pedimentos and partidas report; unlike the other two, its script
        ''' is used as it is, with no table-name substitution and no gMaestra guard.
        ''' </summary>
        Public Function GetOrCreateReportPedimentosPartidas() As Integer
            Try

                Dim sql As String = My.Resources.scr_PartidasPedimentos_DIOT.ToString

                Dim ReportBal As New CLS_ReportBAL
                Dim oReport = ReportBal.GetReport("Reporte_PedimentosYPartidas_DIOT")

                If oReport Is Nothing OrElse oReport.Id <= 0 Then oReport = New CLS_ReportInfo

                With oReport
                    .SQLStatement = sql
                    .Name = "Reporte_PedimentosYPartidas_DIOT"
                    .ReportType = CLS_ReportInfo.eReportType.none
                    .Description = "Reporte de Pedimentos y partidas - DIOT"

                    Dim oCollection As New List(Of CLS_ReportQuestionInfo)
                    Dim oHelpBal As New CLS_HELP
                    Dim Pregunta As CLS_ReportQuestionInfo

                    Pregunta = New CLS_ReportQuestionInfo
                    Pregunta.FilterName = "@ANIO"
                    Pregunta.FilterPrompt = "Año"
                    Pregunta.HelpId = oHelpBal.GetHelpId("AYUDA-Anios-")
                    Pregunta.FieldType = "NUMERO"
                    Pregunta.CompareOperator = "="
                    Pregunta.Obligatorio = True
                    oCollection.Add(Pregunta)

                    Pregunta = New CLS_ReportQuestionInfo
                    Pregunta.FilterName = "@MES"
                    Pregunta.FilterPrompt = "Mes"
                    Pregunta.HelpId = oHelpBal.GetHelpId("AYUDA-Meses-")
                    Pregunta.FieldType = "NUMERO"
                    Pregunta.CompareOperator = "="
                    Pregunta.Obligatorio = True
                    oCollection.Add(Pregunta)

                    ' Third prompt: a mandatory free-text @TIPO with no help list, so the user
                    ' types the value instead of picking it.
                    Pregunta = New CLS_ReportQuestionInfo
                    Pregunta.FilterName = "@TIPO"
                    Pregunta.FilterPrompt = "Tipo"
                    Pregunta.FieldType = "TEXTO"
                    Pregunta.CompareOperator = "="
                    Pregunta.Obligatorio = True
                    oCollection.Add(Pregunta)

                    If .Id <= 0 Then .ActualizarPorChk = True

                    If .ActualizarPorChk Then
                        Return ReportBal.Save(oReport, oCollection)
                    ElseIf .Id > 0 Then
                        Return .Id
                    End If
                End With

            Catch ex As Exception
                Throw New Exception(String.Format("GetPayment: {0}", ex.Message))
            End Try
        End Function
        ''' <summary>
        ''' Answers whether any object named StoredName exists in sysobjects by running a batch that
        ''' selects 1 or 0; CBool turns the scalar into True for 1 and False for 0.
        ''' </summary>
        Private Function VerifyIfStoredExist(StoredName As String) As Boolean

            Try

                Dim sql As New Text.StringBuilder

                ' Single quotes in the name are doubled so it stays one literal inside the quoted
                ' string, e.g. O'Brien becomes O''Brien; a Nothing name becomes an empty string.
                sql.AppendLine("IF EXISTS (SELECT * FROM sysobjects WHERE name='" + If(StoredName, String.Empty).Replace("'", "''") + "') BEGIN")
                sql.AppendLine("SELECT 1")
                sql.AppendLine("END")
                sql.AppendLine("ELSE BEGIN")
                sql.AppendLine("SELECT 0")
                sql.AppendLine("END")

                ' Uses the same connection string as the DAL, so ConnectionString must be set
                ' before this runs.
                Return CBool(SqlHelper.ExecuteScalar(sql.ToString, ConnectionString))

            Catch ex As Exception
                Throw New Exception(ex.Message)
            End Try

        End Function


        ''' <summary>
        ''' Installs or updates two stored procedures from embedded scripts, but only on databases
        ''' that have a GMAESTRASAT table; on any other database it returns without doing anything.
        ''' </summary>
        Public Sub VerifyDefaultStoredProcedures()

            Try

                If Not SqlHelper.TableExists("GMAESTRASAT", ConnectionString) Then Exit Sub

                Dim sql As String

                sql = My.Resources.sp_FacturasDIOT_AUDITANET

                ' When the procedure already exists, every occurrence of the exact, case-sensitive
                ' text CREATE PROCEDURE in the script becomes ALTER PROCEDURE, so rerunning the
                ' script replaces the body instead of failing on a name already in use.
                If VerifyIfStoredExist("usp_FACTURAS_DIOT_AUDITANET") Then
                    sql = sql.Replace("CREATE PROCEDURE", "ALTER PROCEDURE")
                End If

                ' Runs the script as one batch; the existence check must come first so that the
                ' right verb is already in place.
                SqlHelper.ExecuteNonQuery(sql, ConnectionString)

                ' Same check-then-execute sequence for the payments procedure.
                sql = My.Resources.sp_PagosDIOT_AUDITANET

                If VerifyIfStoredExist("usp_PAGOS_DIOT_AUDITANET") Then
                    sql = sql.Replace("CREATE PROCEDURE", "ALTER PROCEDURE")
                End If

                SqlHelper.ExecuteNonQuery(sql, ConnectionString)


            Catch ex As Exception
                Throw New Exception(String.Format("VerifyDefaultStoredProcedures: {0}", ex.Message))
            End Try

        End Sub

        ''' <summary>
        ''' Chooses the query by comparing Origin with the name of Origen.Guardata; any other
        ''' string, including the names of the other two Origen members or Nothing, goes to the
        ''' AuditaNet query.
        ''' </summary>
        Public Function GetPagos(Year As Integer, Month As Integer, Origin As String) As DataTable
            Try

                If Origin = [Enum].GetName(GetType(Origen), Origen.Guardata) Then
                    Return DIOTDAL.GetPagos(Year, Month)
                Else
                    Return DIOTDAL.GetPagosAuditaNet(Year, Month)
                End If

            Catch ex As Exception
                Throw New Exception(String.Format("GetPagos:  {0}", ex.Message))
            End Try

        End Function
        ''' <summary>
        ''' Same source switch as GetPagos, applied to invoices.
        ''' </summary>
        Public Function GetFacturas(Year As Integer, Month As Integer, Origin As String) As DataTable
            Try

                If Origin = [Enum].GetName(GetType(Origen), Origen.Guardata) Then
                    Return DIOTDAL.GetFacturas(Year, Month)
                Else
                    Return DIOTDAL.GetFacturasAuditaNet(Year, Month)
                End If

            Catch ex As Exception
                Throw New Exception(String.Format("GetFacturas: {0}", ex.Message))
            End Try

        End Function

        Public Function GetReporteDIOT(Year As Integer, Month As Integer) As DataTable
            Try

                Return DIOTDAL.GetReporteDIOT(Year, Month)

            Catch ex As Exception
                Throw New Exception(String.Format("GetReporteDIOT: {0}", ex.Message))
            End Try

        End Function

        ''' <summary>
        ''' The period and Type go to the DAL unchanged.
        ''' </summary>
        Public Function GetReportePartidasPedimentos(Year As Integer, Month As Integer, Type As String) As DataTable
            Try

                Return DIOTDAL.GetReportePartidasPedimentos(Year, Month, Type)

            Catch ex As Exception
                Throw New Exception(String.Format("GetReportePartidasPedimentos: {0}", ex.Message))
            End Try

        End Function

        ''' <summary>
        ''' Validates invoice rows in place. Each row gets a sequential ID, Aplica set to 1,
        ''' HasError as 0 or 1 and, when something is wrong, a Mensaje made of comma-separated
        ''' messages. The table must already contain Aplica, ID, MetodoPago, FormaDePago and Pagado
        ''' columns; if any is missing, indexing throws and the error is rethrown with a
        ''' 'ValidadorFacturas:' prefix.
        ''' </summary>
        Public Function ValidadorFacturas(ByRef dtFacturas As DataTable)
            Try

                ' Mensaje and HasError are added only when missing, so the method can run again on
                ' a table it has already validated.
                If Not dtFacturas.Columns.Contains("Mensaje") Then
                    dtFacturas.Columns.Add("Mensaje", GetType(String))
                End If

                If Not dtFacturas.Columns.Contains("HasError") Then
                    dtFacturas.Columns.Add("HasError", GetType(String))
                End If


                ' Moves Aplica to ordinal 0; the columns that stood before it each shift one place
                ' to the right.
                dtFacturas.Columns("Aplica").SetOrdinal(0)

                Dim cont As Integer = 0
                For Each row As DataRow In dtFacturas.Rows
                    Dim strMessage As String = String.Empty

                    ' IDs restart at 0 on every run and follow the current row order, overwriting
                    ' any ID already present.
                    row("ID") = cont
                    ' HasError is reset first so that flags from an earlier run do not persist;
                    ' only the method/form mismatch and the payment-status checks set it back to
                    ' 1, and since the column is String-typed it holds "0" or "1".
                    row("HasError") = 0
                    row("Aplica") = 1

                    ' A missing method or form adds a message but does not set HasError on its
                    ' own.
                    If IsDBNull(row("MetodoPago")) OrElse String.IsNullOrEmpty(row("MetodoPago")) Then
                        strMessage &= "No se encontró el Metodo de pago, "
                    End If

                    If IsDBNull(row("FormaDePago")) OrElse String.IsNullOrEmpty(row("FormaDePago")) Then
                        strMessage &= "No se encontró la forma de pago, "
                    End If

                    'validacion de formas de pago
                    If Convert.ToString(row("MetodoPago")) = "PUE" AndAlso Convert.ToString(row("FormaDePago")) = "99" Then
                        ' Of the two method codes, PUE must not come with form 99 and PPD must
                        ' come with exactly 99; any other method is not checked. Convert.ToString
                        ' turns DBNull into an empty string, so a row with a missing value falls
                        ' through both branches.
                        strMessage &= "La forma de pago no corresponde al Metodo de pago, "
                        row("HasError") = 1
                    ElseIf Convert.ToString(row("MetodoPago")) = "PPD" AndAlso Convert.ToString(row("FormaDePago")) <> "99" Then
                        row("HasError") = 1
                        strMessage &= "La forma de pago no corresponde al Metodo de pago, "
                    End If

                    ' Pagado is compared upper-cased, so 'No pagado' and 'NO PAGADO' both match.
                    ' Example: method PPD, form 03 and Pagado 'Parcial' give HasError 1 and the
                    ' Mensaje 'La forma de pago no corresponde al Metodo de pago, Pagado
                    ' parcialmente, '.
                    If row("Pagado").ToString.ToUpper = "NO PAGADO" Then
                        strMessage &= "El pago no fue encontrado, "
                        row("HasError") = 1
                    ElseIf row("Pagado").ToString.ToUpper = "PARCIAL" Then
                        strMessage &= "Pagado parcialmente, "
                        row("HasError") = 1
                    End If

                    ' Mensaje is written only when there is something to report, so a row that
                    ' passes every check keeps whatever Mensaje it already had; every message
                    ' keeps its trailing comma and space.
                    If Not String.IsNullOrEmpty(strMessage) Then
                        row("Mensaje") = strMessage
                    End If

                    cont += 1

                Next

            Catch ex As Exception
                Throw New Exception(String.Format("ValidadorFacturas: {0}", ex.Message))
            End Try
        End Function

        ''' <summary>
        ''' Recupera el XML de una factura desde AuditaNet dada su clave
        ''' </summary>
        ''' <param name="UUID"></param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Function getXMLAuditaNet(UUID As String) As String
            Try

                Return DIOTDAL.getXMLAuditaNet(UUID)

            Catch ex As Exception
                Throw New Exception(String.Format("getXMLAuditaNet: {0}", ex.Message))
            End Try

        End Function

        ''' <summary>
        ''' Imports the files listed in Dtfiles, whose rows need FilePath, Type, No and Directorio
        ''' columns, as LoadFiles builds them. A failure inside one file is reported through
        ''' Callback and the loop moves on to the next file; only failures outside the per-file
        ''' block are rethrown with a 'LoadFiles:' prefix. Callback must be set, since every stage
        ''' fires an event on it.
        ''' </summary>
        Public Sub ImportFiles(Dtfiles As DataTable)


            Try

                ' LOAD tells the listener that processing has started; the UPDATEROW events that
                ' follow carry a file index and a status text, and FINISHED closes the run.
                Callback.FireEvent(New CLS_BackgroundResponseInfo() With {.StepCustom = "LOAD"})

                ' No advances once per file in the Finally block, whether the file loaded, had no
                ' rows or failed, so it follows the file's position in Dtfiles; this equals the No
                ' column when the rows come from LoadFiles_, which also numbers from 0.
                Dim No As Integer = 0 'Contador general de registros importados
                Dim cont As Integer = 0 'Contador de registros por archivo
                For Each oRow As DataRow In Dtfiles.Rows
                    Try

                        ' Because No is passed as LoadDataFiles' Num argument, parsing also
                        ' reports 'Obteniendo registros' progress under that index.
                        Dim dt As DataTable = LoadDataFiles(oRow("FilePath"), oRow("Type"), No)

                        ' A missing file gives Nothing from LoadDataFiles and a file with only a
                        ' header line gives an empty table; both end in the 'No se encontraron
                        ' registros' message.
                        If dt IsNot Nothing AndAlso dt.Rows.Count > 0 Then

                            cont = 1
                            Dim typ As String = Convert.ToString(oRow("Type"))

                            ' A file that LoadFiles_ could not classify keeps an empty Type; it is
                            ' reported and skipped before any delete or save.
                            If String.IsNullOrEmpty(typ) Then

                                Callback.FireEvent(New CLS_BackgroundResponseInfo() With {.StepCustom = "UPDATEROW", .IntValue = No, .MssgGral = "No se encontró el tipo de archivo"})
                                Continue For

                            End If


                            ' Rows are replaced by key: Resumen files are keyed by NumFolio and
                            ' every other type by Clave, matching DeleteByNumFolio and
                            ' DeleteByClave in EliminarFilas.
                            Dim KeyField As String = String.Format("Clave")
                            If typ.Equals("Resumen") Then KeyField = "NumFolio"

                            'limpiamos las filas antes de continuar con la carga del archivo
                            If dt IsNot Nothing Then

                                ' Groups the parsed rows by their key so each distinct value
                                ' appears once; the anonymous member is always named Clave, even
                                ' for NumFolio, because claves reads that column name.
                                Dim dtClaves = ConvertToDataTable(From e In dt Group By Key = e(KeyField) Into Group
                                            Select New With {Key .Clave = Key.ToString})


                                Dim arrclaves As String() = claves(dtClaves)

                                ' claves quotes and escapes each key, so keys A'1 and B become the
                                ' list 'A''1','B'; a Nothing result from claves becomes an empty
                                ' string.
                                Dim value = If(arrclaves Is Nothing, String.Empty, String.Join(",", arrclaves))
                                ' The delete runs before any insert for this file; EliminarFilas
                                ' swallows its own errors, so a failed delete does not stop the
                                ' inserts.
                                EliminarFilas(value, typ)

                            End If

                            For Each row As DataRow In dt.Rows

                                ' Per-record progress uses the row's No column rather than the
                                ' local No, with cont counting records from 1.
                                Callback.FireEvent(New CLS_BackgroundResponseInfo() With {.StepCustom = "UPDATEROW", .IntValue = oRow("No"), .MssgGral = String.Format("Importando registro {0} de {1}", cont, dt.Rows.Count)})
                                'insertamos los datos en la BD
                                Save(row, typ)
                                cont += 1

                            Next
                            Callback.FireEvent(New CLS_BackgroundResponseInfo() With {.StepCustom = "UPDATEROW", .IntValue = No, .MssgGral = String.Format("Completado")})
                        Else
                            Callback.FireEvent(New CLS_BackgroundResponseInfo() With {.StepCustom = "UPDATEROW", .IntValue = No, .MssgGral = String.Format("No se encontraron registros")})
                        End If

                    Catch ex As Exception
                        'aqui entrará en caso de que haya una excepción mientras se carga un archivo. continuamos
                        Callback.FireEvent(New CLS_BackgroundResponseInfo() With {.StepCustom = "UPDATEROW", .IntValue = No, .MssgGral = String.Format("Registro: {0} - Error: {1}", cont, ex.Message)})

                    Finally
                        'incrementamos el contador global de registros para el proximo archivo a cargar
                        No += 1
                    End Try

                Next

                'buscamos carpetas que tengan el nombre de las fichas para su elminacion
                Dim files = ConvertToDataTable(From e In Dtfiles Group By Key = e("Directorio") Into Group
                       Select New With {.file = Key.ToString})

                ' The distinct Directorio values of Dtfiles decide which extraction folders are
                ' removed once all files have been imported.
                If files IsNot Nothing AndAlso Dtfiles.Rows.Count > 0 Then

                    For Each row As DataRow In files.Rows
                        Try

                            ' Directorio holds the zip's full path for files that came from an
                            ' archive, and the scanned folder for loose files. Only values
                            ' containing .zip in any case are turned into a folder path by cutting
                            ' .zip or .ZIP out of the text, which gives the folder LoadFiles
                            ' extracted into. Example: C:\in\pack.zip becomes C:\in\pack.
                            If row("file").ToString.ToUpper.Contains(".ZIP") Then

                                Dim DirectoryPath = row("file").ToString.Replace(".zip", "").Replace(".ZIP", "")
                                If IO.Directory.Exists(DirectoryPath) Then
                                    ' Deleted recursively with its contents; errors here are
                                    ' absorbed so that cleanup never fails the import.
                                    IO.Directory.Delete(DirectoryPath, True)
                                End If

                            End If

                        Catch ex As Exception
                            'absorbemos la excepción
                        End Try

                    Next

                End If

                ' Sent even when individual files reported errors, since those errors were handled
                ' inside the loop.
                Callback.FireEvent(New CLS_BackgroundResponseInfo() With {.StepCustom = "FINISHED", .MssgGral = "Proceso Finalizado Correctamente"})

            Catch ex As Exception
                Throw New Exception(String.Format("LoadFiles: {0}", ex.Message))
            End Try
        End Sub
        ''' <summary>
        ''' Turns the Clave column of each row, in row order, into a SQL string literal, wrapped in
        ''' single quotes with inner quotes doubled. An empty table gives a zero-length array
        ''' because the upper bound is Rows.Count - 1 = -1; if anything throws, the exception is
        ''' swallowed and Nothing is returned.
        ''' </summary>
        Private Function claves(dts As DataTable) As Array

            Dim Cont As Integer = 0
            Dim ArrValues(dts.Rows.Count - 1) As String

            Try

                For Each rowv As DataRow In dts.Rows
                    ArrValues(Cont) = String.Format("'{0}'", Convert.ToString(rowv("Clave")).Replace("'", "''"))
                    Cont += 1
                Next

                Return ArrValues

            Catch ex As Exception
            End Try
        End Function

        ''' <summary>
        ''' Receives every progress event; it must be assigned before LoadFiles, ImportFiles, or
        ''' LoadDataFiles with a non-negative Num, otherwise the first FireEvent call fails on
        ''' Nothing.
        ''' </summary>
        Public Property Callback As CLS_BackgroundCallBack

        Public Const FilePath As String = "ConfigurationDIOT<0>.xml"

        ''' <summary>
        ''' File list built by LoadFiles and LoadFiles_ and sent to the listener in the UPDATEFILES
        ''' event.
        ''' </summary>
        Private dtFiles As New DataTable
        ''' <summary>
        ''' Running file number shared by the LoadFiles_ calls; LoadFiles resets it to 0, so
        ''' numbering continues across the loose files and all archives.
        ''' </summary>
        Private No As Integer = 0

        ''' <summary>
        ''' Scans one folder for .asc files and .zip archives, extracts each archive into a folder
        ''' beside it, and lists every .asc file found, with its detected type, in dtFiles. The list
        ''' is not returned: it is sent in an UPDATEFILES event, and any error becomes an ERROR
        ''' event rather than an exception. Only the top level of the folder and of each extracted
        ''' archive is searched.
        ''' </summary>
        Public Sub LoadFiles(DirectoryPath As String)
            Try

                Callback.FireEvent(New CLS_BackgroundResponseInfo() With {.StepCustom = "LOAD"})

                ' A fresh table on every call, so a new scan never mixes with an earlier list.
                dtFiles = New DataTable

                dtFiles.Columns.Add("No", GetType(String))
                dtFiles.Columns.Add("Directorio", GetType(String))
                dtFiles.Columns.Add("FilePath", GetType(String))
                dtFiles.Columns.Add("FileName", GetType(String))
                dtFiles.Columns.Add("Type", GetType(String))
                dtFiles.Columns.Add("Status", GetType(String))

                Dim rootDirectory As New IO.DirectoryInfo(DirectoryPath)
                Dim filesascii As IO.FileInfo() = rootDirectory.GetFiles("*.asc")
                Dim fileszip As IO.FileInfo() = rootDirectory.GetFiles("*.zip")

                No = 0
                ' Loose files are listed first, with Directorio set to the folder itself, which
                ' the cleanup in ImportFiles skips unless that folder path contains .zip.
                If filesascii.Length > 0 Then

                    LoadFiles_(DirectoryPath, DirectoryPath)

                End If

                If fileszip.Length > 0 Then
                    counter = 1
                    For Each file In fileszip

                        Dim zip = ZipFile.Read(file.FullName)

                        ' The target folder sits beside the archive and carries its name without
                        ' .ZIP or .zip, e.g. C:\in\pack.zip extracts to C:\in\pack.
                        Dim path As String = $"{file.DirectoryName}\{file.Name.Replace(".ZIP", "").Replace(".zip", "")}"

                        ' Any earlier extraction is removed so that stale files from a previous
                        ' run are not listed again.
                        If IO.Directory.Exists(path) Then
                            IO.Directory.Delete(path, True)
                        End If

                        ' Checked before ExtractAll so that nothing is written when any entry
                        ' would land outside the target folder; the exception aborts the whole
                        ' scan and ends in the ERROR event.
                        ValidateZipEntries(zip, path)

                        zip.ExtractAll(path)

                        ' Files from this archive record the zip's full path as Directorio, which
                        ' is how ImportFiles later finds the folder to delete.
                        LoadFiles_(path, file.FullName)

                        counter += 1
                    Next
                End If
                Callback.FireEvent(New CLS_BackgroundResponseInfo() With {.StepCustom = "UPDATEFILES", .TableValue = dtFiles})

            Catch ex As Exception
                Callback.FireEvent(New CLS_BackgroundResponseInfo() With {.StepCustom = "ERROR", .MssgError = String.Format("LoadFiles: {0}", ex.Message)})
            End Try

        End Sub

        ''' <summary>
        ''' Resolves every entry name against the target folder and throws IOException if the result
        ''' leaves it; this covers names with .. segments as well as rooted names, which
        ''' Path.Combine returns unchanged.
        ''' </summary>
        Private Sub ValidateZipEntries(zip As ZipFile, targetPath As String)
            ' The trailing separator makes the prefix test exact: against C:\in\pack\ a resolved
            ' path such as C:\in\pack2\a.asc fails, although it would pass against C:\in\pack.
            Dim basePath As String = IO.Path.GetFullPath(targetPath).TrimEnd(IO.Path.DirectorySeparatorChar, IO.Path.AltDirectorySeparatorChar) & IO.Path.DirectorySeparatorChar
            For Each entry As ZipEntry In zip.Entries
                ' GetFullPath collapses .. segments, so entry ..\x.asc under C:\in\pack\ resolves
                ' to C:\in\x.asc and fails the check; the comparison ignores case.
                Dim entryPath As String = IO.Path.GetFullPath(IO.Path.Combine(basePath, entry.FileName))
                If Not entryPath.StartsWith(basePath, StringComparison.OrdinalIgnoreCase) Then
                    Throw New IO.IOException(String.Format("La entrada del archivo zip queda fuera de la carpeta de destino: {0}", entry.FileName))
                End If
            Next
        End Sub
        ''' <summary>
        ''' Adds one dtFiles row for each .asc file at the top level of DirectoryPath, with columns
        ''' No, Directorio, FilePath, FileName, Type and an empty Status, and advances the shared
        ''' No. It depends on LoadFiles having created dtFiles; any exception is swallowed, and the
        ''' rows added before it remain.
        ''' </summary>
        Public Function LoadFiles_(DirectoryPath As String, Directorio As String) As DataTable
            Try

                Dim rootDirectory As New IO.DirectoryInfo(DirectoryPath)
                Dim filesascii As IO.FileInfo() = rootDirectory.GetFiles("*.asc")
                ' Type detection walks the Pedimentos enum values in order. At each step the file
                ' name is tested for that value followed by .asc, then for Sel.asc, Inci.asc and
                ' Resumen.asc, and the first hit ends the search.
                Dim values As Array = System.Enum.GetValues(GetType(CLS_DIOT_Info.Pedimentos))
                For Each f In filesascii
                    Dim type As String = String.Empty
                    For Each val As String In values
                        If f.Name.Contains($"{val}.asc") Then
                            type = val
                            Exit For
                        ElseIf f.Name.Contains($"Sel.asc") Then
                            type = "Sel"
                            Exit For
                        ElseIf f.Name.Contains($"Inci.asc") Then
                            type = "Inci"
                            Exit For
                        ElseIf f.Name.Contains($"Resumen.asc") Then
                            type = "Resumen"
                            Exit For
                        End If
                    Next
                    ' A name matching none of the patterns is still listed, with an empty Type
                    ' that ImportFiles reports as unknown; the Type string stored here is what
                    ' getColumns, EliminarFilas and Save later match against their Case labels.
                    dtFiles.Rows.Add(New Object() {No, Directorio, f.FullName, f.Name, type, String.Empty})
                    No += 1
                Next

            Catch ex As Exception
            End Try
        End Function

        ''' <summary>
        ''' Returns the field template for a file type; its FieldNames become the columns that
        ''' LoadDataFiles fills by position. An unknown type, including an empty one, returns
        ''' Nothing, which leaves the parsed table with no columns.
        ''' </summary>
        Public Function getColumns(type As String) As CLS_Template_Field_Collection
            Try
                Dim TemplateMaestra As New CLS_gMaestraBAL
                Dim n = type
                Select Case n
                    Case CStr(CLS_DIOT_Info.Pedimentos.DIOT_House)
                        ' DIOT_House reuses the shared DatosGeneralesBAL; every other case creates
                        ' its own BAL object.
                        Return DatosGeneralesBAL.GetTemplateFieldCollection()
                    Case CStr(CLS_DIOT_Info.Pedimentos.DIOT_TM)
                        Dim TransporteMercanciasBal = New CLS_TransporteMercancias_BAL
                        Return TransporteMercanciasBal.GetTemplateFieldCollection()
                    Case CStr(CLS_DIOT_Info.Pedimentos.DIOT_G)
                        Dim GuiasBal = New CLS_Guias_BAL
                        Return GuiasBal.GetTemplateFieldCollection()
                    Case CStr(CLS_DIOT_Info.Pedimentos.DIOT_CR)
                        Dim ContenedoresBal = New CLS_Contenedores_BAL
                        Return ContenedoresBal.GetTemplateFieldCollection()
                    Case CStr(CLS_DIOT_Info.Pedimentos.DIOT_F)
                        Dim FacturasBal = New CLS_Facturas_BAL
                        Return FacturasBal.GetTemplateFieldCollection()
                    Case CStr(CLS_DIOT_Info.Pedimentos.DIOT_FP)
                        Dim FechaPedimentoBal = New CLS_FechaPedimento_BAL
                        Return FechaPedimentoBal.GetTemplateFieldCollection()
                    Case CStr(CLS_DIOT_Info.Pedimentos.DIOT_CP)
                        Dim CasosPedimentoBal = New CLS_CasosPedimento_BAL
                        Return CasosPedimentoBal.GetTemplateFieldCollection()
                    ' DIOT_CAGPB and DIOT_CAGPA share CLS_CuentasAduanerasGarantia_BAL here and in
                    ' getEntityObject and Save, while EliminarFilas sends them to two different
                    ' tables.
                    Case CStr(CLS_DIOT_Info.Pedimentos.DIOT_CAGPB)
                        Dim CapoasPedimentoBal = New CLS_CuentasAduanerasGarantia_BAL
                        Return CapoasPedimentoBal.GetTemplateFieldCollection()
                    Case CStr(CLS_DIOT_Info.Pedimentos.DIOT_TP)
                        Dim TasasPedimentoBal = New CLS_TasasPedimento_BAL
                        Return TasasPedimentoBal.GetTemplateFieldCollection()
                    Case CStr(CLS_DIOT_Info.Pedimentos.DIOT_CPE)
                        Dim ContribucionesPedimentoBal = New CLS_ContribucionesPedimento_BAL
                        Return ContribucionesPedimentoBal.GetTemplateFieldCollection()
                    Case CStr(CLS_DIOT_Info.Pedimentos.DIOT_OP)
                        Dim ObservacionesPedimentoBal = New CLS_ObservacionesPedimento_BAL
                        Return ObservacionesPedimentoBal.GetTemplateFieldCollection()
                    Case CStr(CLS_DIOT_Info.Pedimentos.DIOT_DA)
                        Dim DescargoMercanciasBal = New CLS_DescargoMercancias_BAL
                        Return DescargoMercanciasBal.GetTemplateFieldCollection()
                    Case CStr(CLS_DIOT_Info.Pedimentos.DIOT_DST)
                        Dim DestinatariosMercanciasBal = New CLS_DestinatariosMercancia_BAL
                        Return DestinatariosMercanciasBal.GetTemplateFieldCollection()
                    Case CStr(CLS_DIOT_Info.Pedimentos.DIOT_PAT)
                        Dim PartidasBal = New CLS_Partidas_BAL
                        Return PartidasBal.GetTemplateFieldCollection()
                    Case CStr(CLS_DIOT_Info.Pedimentos.DIOT_MRCJ)
                        Dim MercanciasBal = New CLS_Mercancias_BAL
                        Return MercanciasBal.GetTemplateFieldCollection()
                    Case CStr(CLS_DIOT_Info.Pedimentos.DIOT_PRMS)
                        Dim PermisosBal = New CLS_Permisos_BAL
                        Return PermisosBal.GetTemplateFieldCollection()
                    Case CStr(CLS_DIOT_Info.Pedimentos.DIOT_IDLIPA)
                        Dim Identificadores As New CLS_IdentificadoresNivelPartida_BAL
                        Return Identificadores.GetTemplateFieldCollection()
                    Case CStr(CLS_DIOT_Info.Pedimentos.DIOT_CAGPA)
                        Dim CapoasPedimentoBal = New CLS_CuentasAduanerasGarantia_BAL
                        Return CapoasPedimentoBal.GetTemplateFieldCollection()
                    Case CStr(CLS_DIOT_Info.Pedimentos.DIOT_TPA)
                        Dim Tasas As New CLS_TasasNivelPartida_BAL
                        Return Tasas.GetTemplateFieldCollection()
                    Case CStr(CLS_DIOT_Info.Pedimentos.DIOT_CPEA)
                        Dim Contribuciones As New CLS_ContribucionesNivelPartida_BAL
                        Return Contribuciones.GetTemplateFieldCollection()
                    Case CStr(CLS_DIOT_Info.Pedimentos.DIOT_OPA)
                        Dim BalObservaciones As New CLS_ObservacionesNivelPartida_BAL
                        Return BalObservaciones.GetTemplateFieldCollection()
                    Case CStr(CLS_DIOT_Info.Pedimentos.DIOT_RPED)
                        Dim BalRectificaciones As New CLS_Rectificaciones_BAL
                        Return BalRectificaciones.GetTemplateFieldCollection()
                    Case CStr(CLS_DIOT_Info.Pedimentos.DIOT_DCDO)
                        Dim balDiferencias As New CLS_DiferenciasContribucionesPedimento_BAL
                        Return balDiferencias.GetTemplateFieldCollection()
                    ' Sel, Inci and Resumen are matched as literal strings because LoadFiles_
                    ' assigns them by file name rather than from the enum.
                    Case "Sel"
                        Dim balSeleccionAutomatizada As New CLS_SeleccionAutomatizada_BAL
                        Return balSeleccionAutomatizada.GetTemplateFieldCollection()
                    Case "Inci"
                        Dim balIncidenciasReconocimientoAduanero As New CLS_IncidenciasReconocimientoAduanero_BAL
                        Return balIncidenciasReconocimientoAduanero.GetTemplateFieldCollection()
                    Case "Resumen"
                        Dim balResumen As New CLS_Resumen_BAL
                        Return balResumen.GetTemplateFieldCollection()
                    Case Else
                        Return Nothing
                End Select

            Catch ex As Exception
                Throw New Exception(String.Format("getColumns: {0}", ex.Message))
            End Try
        End Function

        ''' <summary>
        ''' Builds the typed entity for one parsed row, using the same type-to-BAL mapping as
        ''' getColumns; Save passes the result straight to the matching BAL's Save. Unknown types
        ''' return Nothing.
        ''' </summary>
        Public Function getEntityObject(Type As String, row As DataRow) As Object
            Try
                Dim n = Type
                Select Case n
                    Case CStr(CLS_DIOT_Info.Pedimentos.DIOT_House)
                        ' Unlike getColumns and Save, this method gives DIOT_House a new
                        ' CLS_DatosGenerales_BAL instead of the shared field.
                        Dim balGeneral = New CLS_DatosGenerales_BAL
                        Return balGeneral.GetEntityObject(row)
                    Case CStr(CLS_DIOT_Info.Pedimentos.DIOT_TM)
                        Dim balTransporteMercancias = New CLS_TransporteMercancias_BAL
                        Return balTransporteMercancias.GetEntityObject(row)
                    Case CStr(CLS_DIOT_Info.Pedimentos.DIOT_G)
                        Dim balGuias = New CLS_Guias_BAL
                        Return balGuias.GetEntityObject(row)
                    Case CStr(CLS_DIOT_Info.Pedimentos.DIOT_CR)
                        Dim balContenedores = New CLS_Contenedores_BAL
                        Return balContenedores.GetEntityObject(row)
                    Case CStr(CLS_DIOT_Info.Pedimentos.DIOT_F)
                        Dim balFacturas = New CLS_Facturas_BAL
                        Return balFacturas.GetEntityObject(row)
                    Case CStr(CLS_DIOT_Info.Pedimentos.DIOT_FP)
                        Dim balFechaPedimento = New CLS_FechaPedimento_BAL
                        Return balFechaPedimento.GetEntityObject(row)
                    Case CStr(CLS_DIOT_Info.Pedimentos.DIOT_CP)
                        Dim balCasosPedimento = New CLS_CasosPedimento_BAL
                        Return balCasosPedimento.GetEntityObject(row)
                    Case CStr(CLS_DIOT_Info.Pedimentos.DIOT_CAGPB)
                        Dim balCuentasAduaneras = New CLS_CuentasAduanerasGarantia_BAL
                        Return balCuentasAduaneras.GetEntityObject(row)
                    Case CStr(CLS_DIOT_Info.Pedimentos.DIOT_TP)
                        Dim balTasas = New CLS_TasasPedimento_BAL
                        Return balTasas.GetEntityObject(row)
                    Case CStr(CLS_DIOT_Info.Pedimentos.DIOT_CPE)
                        Dim balContribuciones = New CLS_ContribucionesPedimento_BAL
                        Return balContribuciones.GetEntityObject(row)
                    Case CStr(CLS_DIOT_Info.Pedimentos.DIOT_OP)
                        Dim balObservaciones = New CLS_ObservacionesPedimento_BAL
                        Return balObservaciones.GetEntityObject(row)
                    Case CStr(CLS_DIOT_Info.Pedimentos.DIOT_DA)
                        Dim balDescargo = New CLS_DescargoMercancias_BAL
                        Return balDescargo.GetEntityObject(row)
                    Case CStr(CLS_DIOT_Info.Pedimentos.DIOT_DST)
                        Dim balDestinarios = New CLS_DestinatariosMercancia_BAL
                        Return balDestinarios.GetEntityObject(row)
                    Case CStr(CLS_DIOT_Info.Pedimentos.DIOT_PAT)
                        Dim balPartidas = New CLS_Partidas_BAL
                        Return balPartidas.GetEntityObject(row)
                    Case CStr(CLS_DIOT_Info.Pedimentos.DIOT_MRCJ)
                        Dim balMercancias = New CLS_Mercancias_BAL
                        Return balMercancias.GetEntityObject(row)
                    Case CStr(CLS_DIOT_Info.Pedimentos.DIOT_PRMS)
                        Dim balPermisos = New CLS_Permisos_BAL
                        Return balPermisos.GetEntityObject(row)
                    Case CStr(CLS_DIOT_Info.Pedimentos.DIOT_IDLIPA)
                        Dim balIdentificadoresNivelPartida = New CLS_IdentificadoresNivelPartida_BAL
                        Return balIdentificadoresNivelPartida.GetEntityObject(row)
                    Case CStr(CLS_DIOT_Info.Pedimentos.DIOT_CAGPA)
                        Dim balCuentasAduaneras = New CLS_CuentasAduanerasGarantia_BAL
                        Return balCuentasAduaneras.GetEntityObject(row)
                    Case CStr(CLS_DIOT_Info.Pedimentos.DIOT_TPA)
                        Dim balTasasNivelPartida = New CLS_TasasNivelPartida_BAL
                        Return balTasasNivelPartida.GetEntityObject(row)
                    Case CStr(CLS_DIOT_Info.Pedimentos.DIOT_CPEA)
                        Dim balContribucionesNivelPartida = New CLS_ContribucionesNivelPartida_BAL
                        Return balContribucionesNivelPartida.GetEntityObject(row)
                    Case CStr(CLS_DIOT_Info.Pedimentos.DIOT_OPA)
                        Dim balObservacionesNivelPartida = New CLS_ObservacionesNivelPartida_BAL
                        Return balObservacionesNivelPartida.GetEntityObject(row)
                    Case CStr(CLS_DIOT_Info.Pedimentos.DIOT_RPED)
                        Dim balRectificaciones As New CLS_Rectificaciones_BAL
                        Return balRectificaciones.GetEntityObject(row)
                    Case CStr(CLS_DIOT_Info.Pedimentos.DIOT_DCDO)
                        Dim balDiferencias As New CLS_DiferenciasContribucionesPedimento_BAL
                        Return balDiferencias.GetEntityObject(row)
                    Case "Sel"
                        Dim balSeleccionAutomatizada As New CLS_SeleccionAutomatizada_BAL
                        Return balSeleccionAutomatizada.GetEntityObject(row)
                    Case "Inci"
                        Dim balIncidenciasReconocimientoAduanero As New CLS_IncidenciasReconocimientoAduanero_BAL
                        Return balIncidenciasReconocimientoAduanero.GetEntityObject(row)
                    Case "Resumen"
                        Dim balResumen As New CLS_Resumen_BAL
                        Return balResumen.GetEntityObject(row)
                    Case Else
                        Return Nothing
                End Select
            Catch ex As Exception
                Throw New Exception(String.Format("getEntityObject: {0}", ex.Message))
            End Try

        End Function

        ''' <summary>
        ''' Deletes a type's existing rows before an import. The row argument is not a DataRow but
        ''' the comma-separated list of quoted keys built in ImportFiles, for example 'A1','B2'. The
        ''' logical book name for the type is resolved to a table name, kept in BookName and passed
        ''' to the DAL together with the list. Unknown types delete nothing, and every exception is
        ''' swallowed.
        ''' </summary>
        Public Function EliminarFilas(row As String, type As String) As Integer
            Try

                Select Case type
                    Case CStr(CLS_DIOT_Info.Pedimentos.DIOT_House)
                        BookName = MaestraDal.GetHeaderTableName("gAduana_DatosGenerales")
                        DIOTDAL.DeleteByClave(BookName, row)
                    Case CStr(CLS_DIOT_Info.Pedimentos.DIOT_TM)
                        BookName = MaestraDal.GetHeaderTableName("gAduana_TransporteMercancias")
                        DIOTDAL.DeleteByClave(BookName, row)
                    Case CStr(CLS_DIOT_Info.Pedimentos.DIOT_G)
                        BookName = MaestraDal.GetHeaderTableName("gAduana_Guias")
                        DIOTDAL.DeleteByClave(BookName, row)
                    Case CStr(CLS_DIOT_Info.Pedimentos.DIOT_CR)
                        BookName = MaestraDal.GetHeaderTableName("gAduana_Contenedores")
                        DIOTDAL.DeleteByClave(BookName, row)
                    Case CStr(CLS_DIOT_Info.Pedimentos.DIOT_F)
                        BookName = MaestraDal.GetHeaderTableName("gAduana_Facturas")
                        DIOTDAL.DeleteByClave(BookName, row)
                    Case CStr(CLS_DIOT_Info.Pedimentos.DIOT_FP)
                        BookName = MaestraDal.GetHeaderTableName("gAduana_FechaPedimento")
                        DIOTDAL.DeleteByClave(BookName, row)
                    Case CStr(CLS_DIOT_Info.Pedimentos.DIOT_CP)
                        BookName = MaestraDal.GetHeaderTableName("gAduana_CasosPedimento")
                        DIOTDAL.DeleteByClave(BookName, row)
                    Case CStr(CLS_DIOT_Info.Pedimentos.DIOT_CAGPB)
                        BookName = MaestraDal.GetHeaderTableName("gAduana_CuentasAduanerasGarantiaPedimento")
                        DIOTDAL.DeleteByClave(BookName, row)
                    Case CStr(CLS_DIOT_Info.Pedimentos.DIOT_TP)
                        BookName = MaestraDal.GetHeaderTableName("gAduana_TasasPedimento")
                        DIOTDAL.DeleteByClave(BookName, row)
                    Case CStr(CLS_DIOT_Info.Pedimentos.DIOT_CPE)
                        BookName = MaestraDal.GetHeaderTableName("gAduana_ContribucionesPedimento")
                        DIOTDAL.DeleteByClave(BookName, row)
                    Case CStr(CLS_DIOT_Info.Pedimentos.DIOT_OP)
                        BookName = MaestraDal.GetHeaderTableName("gAduana_ObservacionesPedimento")
                        DIOTDAL.DeleteByClave(BookName, row)
                    Case CStr(CLS_DIOT_Info.Pedimentos.DIOT_DA)
                        BookName = MaestraDal.GetHeaderTableName("gAduana_DescargoMercancias")
                        DIOTDAL.DeleteByClave(BookName, row)
                    Case CStr(CLS_DIOT_Info.Pedimentos.DIOT_DST)
                        BookName = MaestraDal.GetHeaderTableName("gAduana_DestinatariosMercancia")
                        DIOTDAL.DeleteByClave(BookName, row)
                    Case CStr(CLS_DIOT_Info.Pedimentos.DIOT_PAT)
                        BookName = MaestraDal.GetHeaderTableName("gAduana_Partidas")
                        DIOTDAL.DeleteByClave(BookName, row)
                    Case CStr(CLS_DIOT_Info.Pedimentos.DIOT_MRCJ)
                        BookName = MaestraDal.GetHeaderTableName("gAduana_Mercancias")
                        DIOTDAL.DeleteByClave(BookName, row)
                    Case CStr(CLS_DIOT_Info.Pedimentos.DIOT_PRMS)
                        BookName = MaestraDal.GetHeaderTableName("gAduana_Permisos")
                        DIOTDAL.DeleteByClave(BookName, row)
                    Case CStr(CLS_DIOT_Info.Pedimentos.DIOT_IDLIPA)
                        BookName = MaestraDal.GetHeaderTableName("gAduana_IdentificadoresNivelPartida")
                        DIOTDAL.DeleteByClave(BookName, row)
                    Case CStr(CLS_DIOT_Info.Pedimentos.DIOT_CAGPA)
                        BookName = MaestraDal.GetHeaderTableName("gAduana_CuentasAduanerasGarantia")
                        DIOTDAL.DeleteByClave(BookName, row)
                    Case CStr(CLS_DIOT_Info.Pedimentos.DIOT_TPA)
                        BookName = MaestraDal.GetHeaderTableName("gAduana_TasasNivelPartida")
                        DIOTDAL.DeleteByClave(BookName, row)
                    Case CStr(CLS_DIOT_Info.Pedimentos.DIOT_CPEA)
                        BookName = MaestraDal.GetHeaderTableName("gAduana_ContribucionesNivelPartida")
                        DIOTDAL.DeleteByClave(BookName, row)
                    Case CStr(CLS_DIOT_Info.Pedimentos.DIOT_OPA)
                        BookName = MaestraDal.GetHeaderTableName("gAduana_ObservacionesNivelPartida")
                        DIOTDAL.DeleteByClave(BookName, row)
                    Case CStr(CLS_DIOT_Info.Pedimentos.DIOT_RPED)
                        BookName = MaestraDal.GetHeaderTableName("gAduana_Rectificaciones")
                        DIOTDAL.DeleteByClave(BookName, row)
                    Case CStr(CLS_DIOT_Info.Pedimentos.DIOT_DCDO)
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
                        ' Resumen is the only type deleted by NumFolio, matching the key column
                        ' ImportFiles picks for it.
                        DIOTDAL.DeleteByNumFolio(BookName, row)
                End Select


            Catch ex As Exception
                'se puede absorber la excepcion
            End Try
        End Function

        ''' <summary>
        ''' Saves one parsed row by converting it with getEntityObject and handing it to the type's
        ''' BAL. An unknown type matches no Case and returns 0, the Integer default. Errors are
        ''' rethrown with a 'Save:' prefix; ImportFiles catches them per file, so the rest of that
        ''' file is skipped.
        ''' </summary>
        Public Function Save(row As DataRow, type As String) As Integer
            Try

                Select Case type
                    Case CStr(CLS_DIOT_Info.Pedimentos.DIOT_House)
                        ' DIOT_House goes through the shared DatosGeneralesBAL rather than a new
                        ' instance.
                        DatosGeneralesBAL.Save(getEntityObject(type, row))
                    Case CStr(CLS_DIOT_Info.Pedimentos.DIOT_TM)
                        Dim balTransporteMercancias = New CLS_TransporteMercancias_BAL
                        Return balTransporteMercancias.Save(getEntityObject(type, row))
                    Case CStr(CLS_DIOT_Info.Pedimentos.DIOT_G)
                        Dim balGuias = New CLS_Guias_BAL
                        Return balGuias.Save(getEntityObject(type, row))
                    Case CStr(CLS_DIOT_Info.Pedimentos.DIOT_CR)
                        Dim balContenedores = New CLS_Contenedores_BAL
                        Return balContenedores.Save(getEntityObject(type, row))
                    Case CStr(CLS_DIOT_Info.Pedimentos.DIOT_F)
                        Dim balFacturas = New CLS_Facturas_BAL
                        Return balFacturas.Save(getEntityObject(type, row))
                    Case CStr(CLS_DIOT_Info.Pedimentos.DIOT_FP)
                        Dim balFechaPedimento = New CLS_FechaPedimento_BAL
                        Return balFechaPedimento.Save(getEntityObject(type, row))
                    Case CStr(CLS_DIOT_Info.Pedimentos.DIOT_CP)
                        Dim balCasosPedimento = New CLS_CasosPedimento_BAL
                        Return balCasosPedimento.Save(getEntityObject(type, row))
                    Case CStr(CLS_DIOT_Info.Pedimentos.DIOT_CAGPB)
                        Dim balCuentasAduaneras = New CLS_CuentasAduanerasGarantia_BAL
                        Return balCuentasAduaneras.Save(getEntityObject(type, row))
                    Case CStr(CLS_DIOT_Info.Pedimentos.DIOT_TP)
                        Dim balTasas = New CLS_TasasPedimento_BAL
                        Return balTasas.Save(getEntityObject(type, row))
                    Case CStr(CLS_DIOT_Info.Pedimentos.DIOT_CPE)
                        Dim balContribuciones = New CLS_ContribucionesPedimento_BAL
                        Return balContribuciones.Save(getEntityObject(type, row))
                    Case CStr(CLS_DIOT_Info.Pedimentos.DIOT_OP)
                        Dim balObservaciones = New CLS_ObservacionesPedimento_BAL
                        Return balObservaciones.Save(getEntityObject(type, row))
                    Case CStr(CLS_DIOT_Info.Pedimentos.DIOT_DA)
                        Dim balDescargo = New CLS_DescargoMercancias_BAL
                        Return balDescargo.Save(getEntityObject(type, row))
                    Case CStr(CLS_DIOT_Info.Pedimentos.DIOT_DST)
                        Dim balDestinarios = New CLS_DestinatariosMercancia_BAL
                        Return balDestinarios.Save(getEntityObject(type, row))
                    Case CStr(CLS_DIOT_Info.Pedimentos.DIOT_PAT)
                        Dim balPartidas = New CLS_Partidas_BAL
                        Return balPartidas.Save(getEntityObject(type, row))
                    Case CStr(CLS_DIOT_Info.Pedimentos.DIOT_MRCJ)
                        Dim balMercancias = New CLS_Mercancias_BAL
                        Return balMercancias.Save(getEntityObject(type, row))
                    Case CStr(CLS_DIOT_Info.Pedimentos.DIOT_PRMS)
                        Dim balPermisos = New CLS_Permisos_BAL
                        Return balPermisos.Save(getEntityObject(type, row))
                    Case CStr(CLS_DIOT_Info.Pedimentos.DIOT_IDLIPA)
                        Dim balIdentificadoresNivelPartida = New CLS_IdentificadoresNivelPartida_BAL
                        Return balIdentificadoresNivelPartida.Save(getEntityObject(type, row))
                    Case CStr(CLS_DIOT_Info.Pedimentos.DIOT_CAGPA)
                        Dim balCuentasAduaneras = New CLS_CuentasAduanerasGarantia_BAL
                        Return balCuentasAduaneras.Save(getEntityObject(type, row))
                    Case CStr(CLS_DIOT_Info.Pedimentos.DIOT_TPA)
                        Dim balTasasNivelPartida = New CLS_TasasNivelPartida_BAL
                        Return balTasasNivelPartida.Save(getEntityObject(type, row))
                    Case CStr(CLS_DIOT_Info.Pedimentos.DIOT_CPEA)
                        Dim balContribucionesNivelPartida = New CLS_ContribucionesNivelPartida_BAL
                        Return balContribucionesNivelPartida.Save(getEntityObject(type, row))
                    Case CStr(CLS_DIOT_Info.Pedimentos.DIOT_OPA)
                        Dim balObservacionesNivelPartida = New CLS_ObservacionesNivelPartida_BAL
                        Return balObservacionesNivelPartida.Save(getEntityObject(type, row))
                    Case CStr(CLS_DIOT_Info.Pedimentos.DIOT_RPED)
                        Dim balRectificaciones As New CLS_Rectificaciones_BAL
                        Return balRectificaciones.Save(getEntityObject(type, row))
                    Case CStr(CLS_DIOT_Info.Pedimentos.DIOT_DCDO)
                        Dim balDiferencias As New CLS_DiferenciasContribucionesPedimento_BAL
                        Return balDiferencias.Save(getEntityObject(type, row))
                    Case "Sel"
                        Dim balSeleccionAutomatizada As New CLS_SeleccionAutomatizada_BAL
                        Return balSeleccionAutomatizada.Save(getEntityObject(type, row))
                    Case "Inci"
                        Dim balIncidenciasReconocimientoAduanero As New CLS_IncidenciasReconocimientoAduanero_BAL
                        Return balIncidenciasReconocimientoAduanero.Save(getEntityObject(type, row))
                    Case "Resumen"
                        Dim balResumen As New CLS_Resumen_BAL
                        Return balResumen.Save(getEntityObject(type, row))
                End Select

            Catch ex As Exception
                Throw New Exception(String.Format("Save: {0}", ex.Message))
            End Try
        End Function

        ''' <summary>
        ''' Parses a pipe-delimited text file into a table whose columns come from the type's
        ''' template. Blank lines are ignored, the first non-blank line is skipped as a header, and
        ''' each later line fills the columns by position. When Num is 0 or more, a progress event
        ''' fires before each line is read; a missing file shows a message box and returns Nothing.
        ''' </summary>
        Public Function LoadDataFiles(FilePath As String, type As String, Optional Num As Integer = -1) As DataTable
            Try
                Dim MaestraBAL As New CLS_gMaestraBAL
                Dim templates As CLS_Template_Field_Collection = getColumns(type)

                Dim dtTemplates99 As New DataTable
                ' Columns are added without a type, so they default to String and every value is
                ' stored as text; column order follows the template and must match the field order
                ' in the file.
                If templates IsNot Nothing AndAlso templates.Count > 0 Then
                    For Each template As CLS_Template_Fields In templates
                        dtTemplates99.Columns.Add(template.FieldName)
                    Next
                End If

                Dim cont As Integer = 0
                If IO.File.Exists(FilePath) Then
                    Dim reader As IO.StreamReader = New IO.StreamReader(FilePath)
                    Dim LineReader As String = String.Empty
                    While reader.EndOfStream = False

                        If Num >= 0 Then
                            Callback.FireEvent(New CLS_BackgroundResponseInfo() With {.StepCustom = "UPDATEROW", .IntValue = Num, .MssgGral = String.Format("Obteniendo registros: [{0}]", cont)})
                        End If
                        LineReader = reader.ReadLine
                        If Not String.IsNullOrWhiteSpace(LineReader) Then

                            If type IsNot "Resumen" AndAlso Not LineReader.Trim.Substring(0, 1).Equals("|") Then LineReader = String.Format("|{0}", LineReader)
                            ' A trailing pipe is removed so that the split does not produce an
                            ' empty extra element at the end.
                            If LineReader.Substring(LineReader.Trim.Length - 1, 1).Equals("|") Then LineReader = LineReader.Substring(0, LineReader.Length - 1)

                            ' After the split, element 0 is whatever comes before the first pipe,
                            ' so with a leading pipe it is empty; column i then takes element i.
                            Dim arrLineReader() As String = LineReader.Split("|")
                            ' cont counts non-blank lines, so this test skips exactly the first
                            ' one.
                            If cont <> 0 Then
                                Dim newrowtemplates As DataRow = dtTemplates99.NewRow

                                ' A line with fewer fields than the template has columns makes
                                ' arrLineReader(i) go out of range; the exception is rethrown with
                                ' a 'LoadDataFiles:' prefix and fails the whole file.
                                For i As Integer = 0 To dtTemplates99.Columns.Count - 1
                                    If type IsNot "Resumen" AndAlso i = 0 Then
                                        ' Column 0 becomes the first three fields joined by
                                        ' hyphens: for the line |A|B|C|D the split gives '', A, B,
                                        ' C, D, and column 0 becomes A-B-C.
                                        newrowtemplates(0) = String.Format("{0}-{1}-{2}", arrLineReader(1), arrLineReader(2), arrLineReader(3))
                                    Else
                                        ' Embedded NUL characters are stripped from each value.
                                        newrowtemplates(i) = arrLineReader(i).Replace(vbNullChar, "")
                                    End If
                                Next

                                dtTemplates99.Rows.Add(newrowtemplates)
                            End If
                            cont += 1
                        End If
                    End While

                    reader.Close()

                    Return dtTemplates99

                Else
                    MessageBox.Show(String.Format("No se encontró el archivo"))
                End If

            Catch ex As Exception
                Throw New Exception(String.Format("LoadDataFiles: {0}", ex.Message))
            End Try
        End Function

        ''' <summary>
        ''' Copies a sequence into a new DataTable by reflection: one column per public property of
        ''' TSource, typed as that property, and one row per item holding the property values in the
        ''' same order. Here it is used on anonymous types from LINQ Group By, e.g. New With {.file
        ''' = ...} gives one String column named file. An empty sequence gives a table with columns
        ''' but no rows.
        ''' </summary>
        Public Function ConvertToDataTable(Of TSource)(source As IEnumerable(Of TSource)) As DataTable
            Try

                Dim properties = GetType(TSource).GetProperties()

                Dim dt = New DataTable()
                dt.Columns.AddRange((From x In properties Select New DataColumn(x.Name, x.PropertyType)).ToArray)
                source.ToList.ForEach(Sub(x) dt.Rows.Add((From p In properties Select p.GetValue(x, Nothing)).ToArray))

                Return dt

            Catch ex As Exception
                Throw New Exception(String.Format("ConvertToDataTable: {0}", ex.Message))
            End Try
        End Function

        ''' <summary>
        ''' Maps a country key found in the ClavePaisExtranjeros column of the first catalog table
        ''' to the ClaveCatalogoPais of the first matching row; a blank code or no match returns an
        ''' empty string.
        ''' </summary>
        Public Function GetCountryCode(code As String)
            Try

                If Not String.IsNullOrWhiteSpace(code) Then
                    ' Quotes are doubled because the value sits inside a DataTable.Select filter
                    ' literal; without that, a code containing ' would break the expression.
                    Dim drs As DataRow() = dtPaises.Tables(0).Select($"ClavePaisExtranjeros = '{code.Replace("'", "''")}'")
                    If drs IsNot Nothing AndAlso drs.Length > 0 Then
                        Return drs(0)("ClaveCatalogoPais")
                    End If
                End If

                Return String.Empty

            Catch ex As Exception
                Throw New Exception(String.Format("GetCountryCode: {0}", ex.Message))
            End Try
        End Function


        Public Function GetReportDIOT(dtFacturas As DataTable, dtPedimentos As DataTable)
            Try

            Catch ex As Exception
            End Try
        End Function

        ''' <summary>
        ''' Retorna El catalogo de cuentas
        ''' </summary>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Function getCatalogoCuentas(origen As String) As DataTable
            Try

                ' The origen string goes to the DAL unchanged; unlike in GetPagos, it is not
                ' compared with the Origen names here.
                Return DIOTDAL.getCatalogoCuentas(origen)

            Catch ex As Exception
                Throw New Exception(String.Format("getCatalogoCuentas: {0}", ex.Message))
            End Try

        End Function
#End Region


#Region "Enums"

        ''' <summary>
        ''' Source selector for the invoice and payment queries; GetPagos and GetFacturas compare
        ''' against its member names as strings, not its values, and only the Guardata name selects
        ''' a different query.
        ''' </summary>
        Public Enum Origen

            ''' <summary>
            ''' Recupera los datos desde la BD de Guardata
            ''' </summary>
            ''' <remarks></remarks>
            Guardata

            ''' <summary>
            ''' Recupera los datos desde la BD de AuditaNet
            ''' </summary>
            ''' <remarks></remarks>
            AuditaNet

            ''' <summary>
            ''' Recupera los datos desde la BD de ContaNet
            ''' </summary>
            ''' <remarks></remarks>
            ContaNet

        End Enum

#End Region


#Region "PropertiesDirectory"

        ''' <summary>
        ''' Obtiene o establece La cadena de conexion de la BD de GuardataCore
        ''' </summary>
        Public Property ConnectionString As String
            Get
                ' The property stores nothing itself; it reads and writes DIOTDAL's connection
                ' string, which VerifyIfStoredExist and VerifyDefaultStoredProcedures also pass to
                ' SqlHelper.
                Return DIOTDAL.ConnectionString

            End Get
            Set(value As String)
                DIOTDAL.ConnectionString = value

            End Set
        End Property

#End Region

    End Class


End Namespace
