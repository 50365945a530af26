Imports System.Reflection
Imports LORVAVEX.EVRERA.Classes
Imports LORVAVEX.MINETRA.Satelites.Guardata
Imports LORVAVEX.MINETRA.Satelites.Guardata.Classes

''' <summary>
''' The options of Guardata.exe, as its start runs them from the command line
''' (`Guardata.exe login password OPTION p1 p2...` → CLS_MenuOption with its ParameterList) and as the
''' main window's ribbon handlers run them (RibbonMainForm.ExecuteOption), against the stand-in.
''' </summary>
Public Class MenuOptionTests
    Implements IDisposable

    Private ReadOnly StandIn As New SqlServerStandIn()

    Public Sub New()
        Dim Config As LORVAVEX.EVRERA.BusinessLayer.CLS_Config99 = StandIn.Config()
        Config.CONN_STRING_SIST = Config.EstuderConnectionString
        Config.CONN_STRING_PASS = Config.PassConnectionString
        Config.CONN_STRING_BOOK = Config.SystemConnectionString
        LORVAVEX.EVRERA.GLOBAL.CONFIG = Config
        LORVAVEX.EVRERA.GLOBAL.gUsuario = CLS_USUARIO.GetUsuaurioByLogin_("admin")
        ' Behind Guardata's installer (option GAA): it makes the books and default catalogues, then stops at its
        ' report scripts, which are hidden strings (README); and the company's record, as option GAC saves it.
        Try
            Call New LORVAVEX.MINETRA.Satelites.Facturak.Business.CLS_Guardata().ExecuteAssemblyBookStructure()
        Catch ex As Exception
        End Try
        Dim Company As String = New LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA().GetHeaderTableName("eFact_CompanyInfo")
        LORVAVEX.EVRERA.DataAccess.SqlHelper.ExecuteNonQuery(String.Format("INSERT INTO [{0}] (Num_Doc, CVE_ENC, registeredCode, registeredName) VALUES (1, 1, 'AAA010101AAA', 'Empresa de pruebas')", Company), Config.SystemConnectionString)
    End Sub

    Private Shared Sub Run(ByVal Key As String, ByVal ParamArray Parameters As String())
        Dim MenuOption As New CLS_MenuOption(Key)
        For Each Parameter As String In Parameters
            MenuOption.ParameterList.Add(Parameter)
        Next
        MenuOption.PerformOption()
    End Sub

    ''' <summary>
    ''' Runs an option and closes the windows it opens (their names returned); the window of type T first gets Search, the
    ''' user's actions on it, whose messages are closed and kept in Messages.
    ''' </summary>
    Private Shared Function RunSearching(Of T As Form)(ByVal Key As String, ByVal Messages As List(Of String), ByVal Search As Action(Of T), ByVal ParamArray Parameters As String()) As List(Of String)
        Dim Windows As New List(Of String)
        Using Closer As New Timer() With {.Interval = 100}
            AddHandler Closer.Tick, Sub()
                                        For Each Window As Form In Application.OpenForms.Cast(Of Form)().Where(Function(f) f.Modal).ToList()
                                            Windows.Add(Window.GetType().Name)
                                            If TypeOf Window Is T Then
                                                Closer.Stop()
                                                Try
                                                    Using Closing As New DialogCloser()
                                                        Search(CType(Window, T))
                                                        Messages.AddRange(Closing.Texts.Where(Function(Text) Text <> Window.Text))
                                                    End Using
                                                Finally
                                                    Closer.Start()
                                                End Try
                                            End If
                                            Window.Close()
                                        Next
                                    End Sub
            Closer.Start()
            Run(Key, Parameters)
        End Using
        Return Windows
    End Function

    <Fact>
    Public Sub An_option_key_opens_its_window_whatever_its_case_and_spaces()
        Using Closer As New DialogCloser()
            Run(" gai ")
            Assert.Contains("GeneralSettingsForm", Closer.Windows)
        End Using
    End Sub

    <Fact>
    Public Sub The_XML_import_option_opens_the_import_window_with_the_branch_given()
        Using Closer As New DialogCloser()
            Run("GAB", "SUC01")
            Assert.Contains("GuardataImportForm2", Closer.Windows)
        End Using
    End Sub

    <Fact>
    Public Sub An_unknown_option_tells_the_user_it_does_not_exist()
        Using Closer As New DialogCloser()
            Run("NOEXISTE")
            Assert.Contains("Guardata.EXE Opción seleccionada no existe.", Closer.Texts)
        End Using
    End Sub

    <Fact>
    Public Sub The_vouchers_report_option_without_its_satellite_asks_for_it()
        Using Closer As New DialogCloser()
            Run("GBE")
            Assert.Contains("No se recibieron todos los parámetros necesarios", Closer.Texts)
        End Using
    End Sub

    <Fact>
    Public Sub The_main_windows_general_settings_button_opens_the_general_settings()
        Using Window As New RibbonMainForm(), Closer As New DialogCloser()
            Dim Handler As MethodInfo = GetType(RibbonMainForm).GetMethod("ConfiguracionGeneralBarButtonItem_ItemClick", BindingFlags.NonPublic Or BindingFlags.Instance)
            Handler.Invoke(Window, {Window, Nothing})
            Assert.Contains("GeneralSettingsForm", Closer.Windows)
        End Using
    End Sub

    ''' <summary>The general settings' folder button, its folder dialog cancelled: the folder set before stays.</summary>
    <Fact>
    Public Sub Cancelling_the_folder_dialog_keeps_the_general_settings_folder()
        Using Window As New Forms.GeneralSettingsForm(), Closer As New DialogCloser()
            Dim Folder As DevExpress.XtraEditors.ButtonEdit = CType(Window.Controls.Find("ImportErrorPathButtonEdit", True).Single(), DevExpress.XtraEditors.ButtonEdit)
            Folder.Text = "C:\Guardata\Errores"
            GetType(Forms.GeneralSettingsForm).GetMethod("ImportErrorPathButtonEdit_ButtonClick", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(Window, {Folder, Nothing})
            Assert.Equal("C:\Guardata\Errores", Folder.Text)
        End Using
    End Sub

    ''' <summary>GAK's window and its year search, pressed as the window opens it on this year: the year's documents of the master book.</summary>
    <Fact>
    Public Sub The_annual_summary_option_opens_its_chart_window_on_the_years_documents()
        ' The Guardata module's rights, the installer's step after its reports (it stops before, README); two documents this year, one the year before.
        Call New LORVAVEX.MINETRA.Satelites.Guardata.Core.BusinessLayer.CLS_PermissionBAL().VerifyGuardataPermissions()
        Dim Maestra As String = New LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA().GetHeaderTableName("gMaestra")
        LORVAVEX.EVRERA.DataAccess.SqlHelper.ExecuteNonQuery(String.Format("INSERT INTO [{0}] (Num_Doc, CVE_ENC, Anio, Mes, Origen, TipoComprobante, Subtotal, Iva, Total, Cancelado) VALUES (1, 1, {1}, 'Marzo', 'Clientes', 'I', 100, 16, 116, 0), (2, 2, {1}, 'Marzo', 'Clientes', 'I', 50, 8, 58, 0), (3, 3, {2}, 'Marzo', 'Clientes', 'I', 1, 1, 1, 0)", Maestra, Now.Year, Now.Year - 1), LORVAVEX.EVRERA.GLOBAL.CONFIG.SystemConnectionString)
        Dim Messages As New List(Of String), Summary As DataTable = Nothing
        Dim Windows As List(Of String) = RunSearching(Of Forms.AnnualSummaryForm)("GAK", Messages, Sub(Window)
                                                                                             GetType(Forms.AnnualSummaryForm).GetMethod("Año2ButtonEdit_ButtonClick", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(Window, {Nothing, Nothing})
                                                                                             Summary = CType(Window.Controls.Find("ResultpivotGridControl", True).Single(), DevExpress.XtraPivotGrid.PivotGridControl).DataSource
                                                                                         End Sub)
        Assert.Equal({"AnnualSummaryForm"}, Windows)
        Assert.Empty(Messages)
        Dim Month As DataRow = Assert.Single(Summary.Rows.Cast(Of DataRow)())
        Assert.Equal(Now.Year & " Marzo 2 174", String.Format("{0} {1} {2} {3}", CInt(Month("Anio")), Month("Mes"), Month("Comprobantes"), CInt(Month("Total"))))
    End Sub

    ''' <summary>SINF_GRUPOS' monthly window and its search, pressed on this month as the window opens: the month's documents of the master book, listed; the window opens without a message and leaves its layouts under Temp beside the program, where it looks for them.</summary>
    <Fact>
    Public Sub The_monthly_window_option_lists_the_months_documents()
        ' The module's rights (the window's origins); a grouping of the customers; two documents this month, one the month before.
        Call New LORVAVEX.MINETRA.Satelites.Guardata.Core.BusinessLayer.CLS_PermissionBAL().VerifyGuardataPermissions()
        Dim Book As New LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA(), Config As LORVAVEX.EVRERA.BusinessLayer.CLS_Config99 = LORVAVEX.EVRERA.GLOBAL.CONFIG
        Dim Spanish As Globalization.CultureInfo = Globalization.CultureInfo.GetCultureInfo("es-MX"), Before As Date = Now.AddMonths(-1)
        Dim Month As Func(Of Date, String) = Function(d) Spanish.TextInfo.ToTitleCase(Spanish.DateTimeFormat.GetMonthName(d.Month))
        LORVAVEX.EVRERA.DataAccess.SqlHelper.ExecuteNonQuery(String.Format("INSERT INTO [{0}] (Num_Doc, CVE_ENC, Nombre, Origen) VALUES (1, 1, 'Ventas', 'Clientes')", Book.GetHeaderTableName("gAgrupaciones")), Config.SystemConnectionString)
        LORVAVEX.EVRERA.DataAccess.SqlHelper.ExecuteNonQuery(String.Format("INSERT INTO [{0}] (Num_Doc, CVE_ENC, Anio, Mes, Origen, TipoComprobante, Serie, Folio, UUID, AgrupacionId, Moneda, Subtotal, Iva, Total, Cancelado) VALUES " &
            "(1, 1, {1}, '{2}', 'Clientes', 'I', 'A', '1', 'U1', 1, 'MXN', 100, 16, 116, 0), (2, 2, {1}, '{2}', 'Clientes', 'I', 'A', '2', 'U2', 1, 'MXN', 50, 8, 58, 0), (3, 3, {3}, '{4}', 'Clientes', 'I', 'A', '3', 'U3', 1, 'MXN', 1, 1, 1, 0)",
            Book.GetHeaderTableName("gMaestra"), Now.Year, Month(Now), Before.Year, Month(Before)), Config.SystemConnectionString)
        ' Its layouts, kept beside the program (the test host's folder, where the test removes them before and after).
        Dim Layouts As String() = {"Clientes", "Proveedores", "RecibosdeNómina"}.Select(Function(Origin) Path.Combine(Application.StartupPath, "Temp", "vxSYSALIX100013" & LORVAVEX.EVRERA.GLOBAL.gUsuario.Iniciales & Origin & ".xml")).ToArray()
        Dim RemoveLayouts As Action = Sub() Array.ForEach(Layouts.Where(AddressOf File.Exists).ToArray(), AddressOf File.Delete)
        RemoveLayouts()
        Dim Messages As New List(Of String), Listed As IEnumerable(Of LORVAVEX.MINETRA.Satelites.Facturak.Entity.CLS_gMaestraInfo) = Nothing
        Try
            Dim Windows As List(Of String) = RunSearching(Of Forms.GuardataImportForm)("SINF_GRUPOS", Messages, Sub(Window)
                                                                                                                 ' Its first activation, as the user's click on the loaded window gives it (under Xvfb one came while it loaded, and was let pass).
                                                                                                                 Window.bStart = True
                                                                                                                 GetType(Form).GetMethod("OnActivated", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(Window, {EventArgs.Empty})
                                                                                                                 GetType(Forms.GuardataImportForm).GetMethod("SearchSimpleButton_Click", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(Window, {Nothing, Nothing})
                                                                                                                 Listed = CType(Window.Controls.Find("ImportGrid2Control1", True).Single(), DevExpress.XtraGrid.GridControl).DataSource
                                                                                                             End Sub, Config.SystemConnectionString)
            Assert.Equal({"GuardataImportForm"}, Windows)
            Assert.Empty(Messages)
            Assert.All(Layouts, Sub(Layout) Assert.True(File.Exists(Layout), Layout))
        Finally
            RemoveLayouts()
        End Try
        Assert.Equal({"1", "2"}, Listed.Select(Function(Document) Document.Folio).OrderBy(Function(Folio) Folio))
    End Sub

    ''' <summary>The annual sales and purchases reports, found under the names the installer saved them by: each asks its questions.</summary>
    <Fact>
    Public Sub The_annual_sales_and_purchases_options_open_the_reports_the_installer_saved()
        Using Closer As New DialogCloser()
            Run("GBG")
            Run("GBH")
            Assert.Equal({"xEBR230013", "xEBR230013"}, Closer.Windows)
        End Using
    End Sub

    ''' <summary>GBG's report query: the procedure the installer creates for it reads the master book's table.</summary>
    <Fact>
    Public Sub The_annual_sales_reports_procedure_reads_the_master_books_table()
        Dim Maestra As String = New LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA().GetHeaderTableName("gMaestra")
        Dim Text As String = CStr(LORVAVEX.EVRERA.DataAccess.SqlHelper.ExecuteScalar("SELECT ROUTINE_DEFINITION FROM INFORMATION_SCHEMA.ROUTINES WHERE ROUTINE_NAME = 'spgReportesGetVentasAnualesReportAddIn'", LORVAVEX.EVRERA.GLOBAL.CONFIG.SystemConnectionString))
        Assert.Matches("FROM\s+\[" & Maestra & "\]", Text)
    End Sub

    ''' <summary>An attachment saved again from a file that can no longer be read (moved since it was attached): the save fails and the stored copy stays.</summary>
    <Fact>
    Public Sub An_attachment_saved_again_from_a_file_that_cant_be_read_keeps_its_stored_copy()
        Dim Files As New LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.CLS_FileAttach()
        Dim Stored As Integer = Files.Save(New LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.CLS_FileAttachInfo With {.AttachDate = Today, .IdSec = 1, .ProgramSec = "GuardataFilesAttached", .FileName = "Contrato.pdf", .FileData = {1, 2, 3}, .ContentType = "pdf"})
        Dim Attached As New LORVAVEX.MINETRA.Satelites.Facturak.Entity.CLS_FilesAttechedInfo With {.Id = 1, .gMaestraId = 1, .Nombre = "Contrato", .Ruta_Archivo = Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString() & ".pdf"), .FileUploadedId = Stored}
        Using Window As New Forms.AttachFilesForm() With {.gMaestraId = 1, .FilesAttachedInfo = Attached}, Closer As New DialogCloser()
            Window.Show()
            GetType(Forms.AttachFilesForm).GetMethod("SaveBarButtonItem_ItemClick", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(Window, {Nothing, Nothing})
        End Using
        Assert.NotNull(Files.GetFileAttach(Stored, False))
    End Sub

    ''' <summary>CONFIGIMPORTTH's window, its connection typed and saved: the file it writes in the working directory does not hold the password, and the window opened again shows it.</summary>
    <Fact>
    Public Sub The_view_import_settings_store_the_password_encrypted_and_show_it_again()
        InNewFolder(Sub(Folder)
                        Dim Messages As New List(Of String), Shown As Object = Nothing
                        RunSearching(Of Forms.xSYSALIX400010)("CONFIGIMPORTTH", Messages, Sub(Window)
                                                                                               Fill(Window, New Dictionary(Of String, String) From {{"txtservidor", "localhost"}, {"cmbProtocolo", "TCP"}, {"txtPuerto", "1521"}, {"txtNombreServicio", "TH"}, {"txtDB", "lector"}, {"txtpassword", "Clave#1"}, {"EmitidosTextEdit", "VW_EMITIDOS"}})
                                                                                               GetType(Forms.xSYSALIX400010).GetMethod("GuardarBarButtonItem_ItemClick", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(Window, {Nothing, Nothing})
                                                                                           End Sub)
                        Assert.DoesNotContain("Clave#1", File.ReadAllText(Path.Combine(Folder, "THImportFromViewConfig.xml")))
                        RunSearching(Of Forms.xSYSALIX400010)("CONFIGIMPORTTH", Messages, Sub(Window) Shown = Editor(Window, "txtpassword").EditValue)
                        Assert.Equal("Clave#1", Shown)
                    End Sub)
    End Sub

    ''' <summary>IMPORTTH on a connection to the stand-in's System database stored as CONFIGIMPORTTH's window stores it (the password encrypted): the import signs in and reads its view, an empty table, without a message.</summary>
    <Fact>
    Public Sub The_view_import_signs_in_with_the_stored_password()
        Dim View As String = New LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA().GetHeaderTableName("gMaestra")
        InNewFolder(Sub(Folder)
                        File.WriteAllText(Path.Combine(Folder, "THImportFromViewConfig.xml"), String.Format("<Importation><ConfigDataBase><HOST>localhost</HOST><PROTOCOL>TCP</PROTOCOL><PORT>{0}</PORT><SERVICE_NAME>System</SERVICE_NAME><User_Id>{1}</User_Id><Password>{2}</Password></ConfigDataBase><ConfigImport><Emitidos>{3}</Emitidos></ConfigImport></Importation>",
                                                                                             StandIn.Port, SqlServerStandIn.User, LORVAVEX.EVRERA.BusinessLayer.CLS_Encryption.AES256_Encrypt(SqlServerStandIn.Password), View))
                        Dim Messages As New List(Of String)
                        RunSearching(Of Forms.xSYSALIX410010)("IMPORTTH", Messages, Sub(Window) GetType(Forms.xSYSALIX410010).GetMethod("ImportSimpleButton_Click", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(Window, {Nothing, Nothing}))
                        Assert.Empty(Messages)
                    End Sub)
    End Sub

    ''' <summary>The connection settings window (no option of this build opens it), saved: DAT_Servidor.xml in the working directory does not hold the password, and the window opened again shows it.</summary>
    <Fact>
    Public Sub The_connection_settings_store_the_password_encrypted_and_show_it_again()
        InNewFolder(Sub(Folder)
                        Using Window As New ConnectionSettingsForm(), Closer As New DialogCloser()
                            Window.Show()
                            Fill(Window, New Dictionary(Of String, String) From {{"ServerEdit", "SQL"}, {"ProviderCombo", "servidor"}, {"DatabaseEdit", "1433"}, {"UserEdit", "Contable"}, {"InstanceEdit", "lector"}, {"PasswordEdit", "Clave#1"}, {"SourceEdit", "C:\Origen"}})
                            GetType(ConnectionSettingsForm).GetMethod("SaveItem_ItemClick", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(Window, {Nothing, Nothing})
                        End Using
                        Assert.DoesNotContain("Clave#1", File.ReadAllText(Path.Combine(Folder, "DAT_Servidor.xml")))
                        Using Window As New ConnectionSettingsForm()
                            Window.Show()
                            Assert.Equal("Clave#1", Editor(Window, "PasswordEdit").EditValue)
                        End Using
                    End Sub)
    End Sub

    ''' <summary>GIM's window on a project (its code), its Search on a folder of one document (the other folder empty): when the Search returns, the document's row is in the window's list, added on the window's own thread.</summary>
    <Fact>
    Public Sub The_multi_company_import_search_fills_its_list_on_the_windows_thread()
        LORVAVEX.EVRERA.GLOBAL.CONFIG.ProjectCode = "1"
        InNewFolder(Sub(Folder)
                        File.WriteAllText(Path.Combine(Folder, "R1.xml"), "<?xml version=""1.0"" encoding=""UTF-8""?>" &
                            "<retenciones:Retenciones xmlns:retenciones=""http://www.sat.gob.mx/esquemas/retencionpago/1"" Version=""1.0"" FolioInt=""R-1"" FechaExp=""2018-03-01T10:00:00"">" &
                            "<retenciones:Emisor RFCEmisor=""AAA010101AAA"" NomDenRazSocE=""Empresa de pruebas""/><retenciones:Receptor><retenciones:Nacional RFCRecep=""XAXX010101000""/></retenciones:Receptor>" &
                            "<retenciones:Periodo MesIni=""1"" MesFin=""1"" Ejerc=""2018""/><retenciones:Totales montoTotOperacion=""100"" montoTotGrav=""100"" montoTotExent=""0"" montoTotRet=""10""/></retenciones:Retenciones>")
                        Dim Empty As String = Directory.CreateDirectory(Path.Combine(Folder, "Recibos")).FullName
                        Dim Threads As New Collections.Concurrent.ConcurrentQueue(Of Integer), Listed As Integer
                        Using Import As New Forms.ComprobanteImportForm2(), Closer As New DialogCloser()
                            Import.Show()
                            Fill(Import, New Dictionary(Of String, String) From {{"ImportXmlPathButtonEdit", Folder}, {"ImportXMLRecibidasEdit", ""}, {"ImportXMLRecibosEdit", Empty}})
                            Dim List As DataTable = CType(Import.Controls.Find("ValidatedFilesGridControl", True).Single(), DevExpress.XtraGrid.GridControl).DataSource
                            AddHandler List.RowChanged, Sub(s, e) Threads.Enqueue(Threading.Thread.CurrentThread.ManagedThreadId)
                            GetType(Forms.ComprobanteImportForm2).GetMethod("SearchBarButtonItem_ItemClick", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(Import, {Nothing, Nothing})
                            Listed = List.Rows.Count
                            Assert.Empty(Closer.Texts)
                        End Using
                        Assert.Equal(1, Listed)
                        Assert.All(Threads, Sub(Id) Assert.Equal(Threading.Thread.CurrentThread.ManagedThreadId, Id))
                    End Sub)
    End Sub

    ''' <summary>Runs Job with a new folder as the working directory, where these windows keep their settings files; the working directory before is set back and the folder removed.</summary>
    Private Shared Sub InNewFolder(ByVal Job As Action(Of String))
        Dim Folder As String = Path.Combine(Path.GetTempPath(), "guardata-" & Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(Folder)
        Dim Before As String = Environment.CurrentDirectory
        Try
            Environment.CurrentDirectory = Folder
            Job(Folder)
        Finally
            Environment.CurrentDirectory = Before
            Directory.Delete(Folder, True)
        End Try
    End Sub

    ''' <summary>A window's editor by the name its code gives it (the connection settings' controls bear other names).</summary>
    Private Shared Function Editor(ByVal Window As Form, ByVal Name As String) As DevExpress.XtraEditors.BaseEdit
        Return CType(Window.GetType().GetProperty(Name, BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(Window), DevExpress.XtraEditors.BaseEdit)
    End Function

    ''' <summary>Types the values into the window's editors, by their names.</summary>
    Private Shared Sub Fill(ByVal Window As Form, ByVal Values As Dictionary(Of String, String))
        For Each Value As KeyValuePair(Of String, String) In Values
            Editor(Window, Value.Key).EditValue = Value.Value
        Next
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        LORVAVEX.EVRERA.GLOBAL.CONFIG = Nothing
        LORVAVEX.EVRERA.GLOBAL.gUsuario = Nothing
        StandIn.Dispose()
    End Sub

End Class
