Imports System.Reflection
Imports LORVAVEX.MINETRA.Satelites.Facturak
Imports Books = LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer

''' <summary>
''' eFacturas.exe: a command given on its command line runs behind the sign-in and the product's
''' expiry check, the expiry check refuses an expired product, the main window's handlers open
''' their forms in it, and the Excel import tells of a workbook it can't read.
''' </summary>
Public Class ProgramTests

    ''' <summary>The configuration the start reads (FAC300.config beside the program), on the stand-in.</summary>
    Private Shared Function WriteConfig(ByVal StandIn As SqlServerStandIn, ByVal Folder As String) As LORVAVEX.EVRERA.BusinessLayer.CLS_Config99
        Dim Config As LORVAVEX.EVRERA.BusinessLayer.CLS_Config99 = StandIn.Config()
        Dim Written As New LORVAVEX.EVRERA.BusinessLayer.CLS_Config99("FAC300", Folder)
        Written.Server = Config.Server : Written.Username = Config.Username : Written.Password = Config.Password : Written.DbSystem = Config.DbSystem
        Written.ServerPassword = Config.ServerPassword : Written.UsernamePassword = Config.UsernamePassword : Written.PasswordPassword = Config.PasswordPassword : Written.DbPass = Config.DbPass
        Written.ServerEstuder = Config.ServerEstuder : Written.UsernameEstuder = Config.UsernameEstuder : Written.PasswordEstuder = Config.PasswordEstuder : Written.DbEstuder = Config.DbEstuder
        Written.ProjectCode = "1" : Written.ProjectName = "Demo"
        Written.LoadXMLSchema() : Written.Save()
        Return Written
    End Function

    ''' <summary>The company book alone, installed as a satellite's installer installs its books.</summary>
    Private Class CompanyBook
        Inherits Books.CLS_AssemblyStructure

        Public Overrides Function GetAssemblyName() As String
            Return "eFacturas"
        End Function

        Public Overrides Function GetDefaultBookStruct() As List(Of Books.CLS_BookStructure)
            Return New List(Of Books.CLS_BookStructure) From {New Books.DefaultBooks.CLS_CompaniaBAL().GetCompanyInfoBookStructure(GetAssemblyName())}
        End Function
    End Class

    <Fact>
    Public Sub A_command_on_the_command_line_runs_for_the_signed_in_user()
        ' The code base, not the location: the runner may load a shadow copy, away from the program's libraries.
        Dim Program As String = New Uri(GetType(MainRibbonForm).Assembly.CodeBase).LocalPath
        Dim WorkFolder As String = Path.Combine(Path.GetTempPath(), "efacturas-" & Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(WorkFolder)
        Dim Pending As String() = {"5FB2822E-396D-4725-8521-CDC4BDD20CCF", "8A41C0D7-2E6B-4F93-B15C-7D0E9F3A6B24"}
        Using Mail As New SmtpReceiver()
            Using StandIn As New SqlServerStandIn()
                ' The folder is named as the program names it (StartupPath & "\"), so that both find the same file.
                WriteConfig(StandIn, Path.GetDirectoryName(Program) & "\")
                ' The company the pending invoices are looked for, in its book, as the installer makes it.
                LORVAVEX.EVRERA.GLOBAL.CONFIG = StandIn.Config()
                LORVAVEX.EVRERA.GLOBAL.gUsuario = New LORVAVEX.EVRERA.Classes.CLS_USUARIO With {.ID = 1, .Login = "admin"}
                Call New CompanyBook().ExecuteAssemblyBookStructure()
                Dim Company As String = New LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA().GetHeaderTableName(Books.DefaultBooks.CLS_CompaniaBAL.BookName)
                LORVAVEX.EVRERA.DataAccess.SqlHelper.ExecuteNonQuery(String.Format("INSERT INTO [{0}] (Num_Doc, CVE_ENC, registeredCode, registeredName) VALUES (1, 1, 'AAA010101AAA', 'Empresa')", Company), StandIn.ConnectionString("System"))
                ' Two received CFDs pending to be told to their supplier: active, without errors, their XML filed and no PDF.
                For Each UUID As String In Pending
                    LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.Functions.InsertinBook(LORVAVEX.MINETRA.Satelites.Facturak.DataLayer.CLS_ReceivedComprobanteDAO.BookName, New List(Of LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues) From {
                        New LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues("UUID", UUID),
                        New LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues("Status", "A"),
                        New LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues("FechaAlta", Now)}, Nothing, StandIn.ConnectionString("System"))
                Next
                LORVAVEX.EVRERA.DataAccess.SqlHelper.ExecuteNonQuery("INSERT INTO Archivo_CFD (Tabla, Proceso, UUID) VALUES ('eFact_ReceivedCFD_Header', 'XML', '5FB2822E-396D-4725-8521-CDC4BDD20CCF'), ('eFact_ReceivedCFD_Header', 'XML', '8A41C0D7-2E6B-4F93-B15C-7D0E9F3A6B24')", StandIn.ConnectionString("System"))
                ' The mail server (the test's, on its port) and the administrator the report goes to, in the client configuration.
                LORVAVEX.EVRERA.DataAccess.SqlHelper.ExecuteNonQuery(String.Format("UPDATE dbCONFIG99 SET SmtpServer = '127.0.0.1', SmtpPort = {0}, SmtpLogin = 'facturas@example.com', SmtpPass = 'x', AdministratorEmail = 'admin@example.com'", Mail.Port), StandIn.ConnectionString("Estuder"))
                ' OPC133: the pending received CFDs are looked for and their report mailed to the administrator; the run ends in the log.
                Dim Start As New ProcessStartInfo("mono", String.Format("""{0}"" admin admin OPC133", Program)) With {.UseShellExecute = False, .WorkingDirectory = WorkFolder}
                Using Run As Process = Process.Start(Start)
                    Dim Ended As Boolean = Run.WaitForExit(120000)
                    If Not Ended Then Run.Kill()
                    Assert.True(Ended, "eFacturas did not end its command")
                End Using
            End Using
            Dim Log As String = String.Join(Environment.NewLine, Directory.GetFiles(WorkFolder, "*.txt", SearchOption.AllDirectories).Select(AddressOf File.ReadAllText))
            Directory.Delete(WorkFolder, True)
            Assert.Contains("comprobantes por correo terminada y con envios por correo", Log)
            Assert.Contains(Mail.Messages, Function(Message) Message.Contains("admin@example.com"))
            ' The mail carries the workbook (base64 after its part's headers), and the workbook names the pending CFDs.
            Dim Attached As System.Text.RegularExpressions.Match = System.Text.RegularExpressions.Regex.Match(Mail.Messages.Single(), "filename=\S+\.xlsx\s*\n\s*\n(?<Workbook>[A-Za-z0-9+/=\s]+)")
            Assert.True(Attached.Success, "the mail carries no workbook")
            Using Report As New ClosedXML.Excel.XLWorkbook(New MemoryStream(Convert.FromBase64String(Attached.Groups("Workbook").Value)))
                Dim Cells As String() = Report.Worksheets.SelectMany(Function(Sheet) Sheet.CellsUsed()).Select(Function(Cell) Cell.GetString()).ToArray()
                Assert.All(Pending, Sub(UUID) Assert.Contains(UUID, Cells))
            End Using
        End Using
    End Sub

    <Fact>
    Public Sub The_expiry_check_refuses_a_product_expired_without_a_serial_after_three_warnings()
        Using StandIn As New SqlServerStandIn()
            Dim Config As LORVAVEX.EVRERA.BusinessLayer.CLS_Config99 = StandIn.Config()
            Config.CONN_STRING_SIST = Config.EstuderConnectionString
            Config.CONN_STRING_PASS = Config.PassConnectionString
            Config.CONN_STRING_BOOK = Config.SystemConnectionString
            LORVAVEX.EVRERA.GLOBAL.CONFIG = Config
            LORVAVEX.EVRERA.GLOBAL.gUsuario = LORVAVEX.EVRERA.Classes.CLS_USUARIO.GetUsuaurioByLogin_("admin")
            Dim Product As String = New BusinessLayer.AssemblyStructures.CLS_eFacturacion().GetAssemblyName()
            Using Connection As New System.Data.SqlClient.SqlConnection(Config.EstuderConnectionString),
                  Insert As New System.Data.SqlClient.SqlCommand("INSERT INTO Satelites (ProgramCode, SerialKey, IsActive, ExpirationDate) VALUES (@Code, '', 1, @Expired)", Connection)
                Insert.Parameters.AddWithValue("@Code", Product)
                Insert.Parameters.AddWithValue("@Expired", Today.AddDays(-30))
                Connection.Open()
                Insert.ExecuteNonQuery()
            End Using
            Dim Check As New LORVAVEX.MINETRA.CoreFoundation.Chk_Net.BusinessLayer.CLS_SatelliteBAL()
            Using Closer As New DialogCloser()
                ' Three warnings are shown and logged; the fourth start is refused.
                For Warning As Integer = 1 To 3
                    Assert.True(Check.VerifyProductExpiration(Product))
                Next
                Assert.False(Check.VerifyProductExpiration(Product))
            End Using
        End Using
    End Sub

    <Fact>
    Public Sub The_main_windows_handler_opens_the_products_catalogue_in_it()
        Using Window As New MainRibbonForm(), Closer As New DialogCloser()
            Dim Handler As MethodInfo = GetType(MainRibbonForm).GetMethod("OnFormStartClick", BindingFlags.NonPublic Or BindingFlags.Instance)
            Handler.Invoke(Window, {Window, New DevExpress.XtraBars.ItemClickEventArgs(Nothing, Nothing)})
            Application.DoEvents()
            Assert.Single(Window.MdiChildren.OfType(Of eFacturasWinForms.xFEC230011)())
        End Using
    End Sub

    <Fact>
    Public Sub The_import_window_shows_its_buttons_and_Importar_asks_for_the_files_first()
        Using Window As New MainRibbonForm(), Closer As New DialogCloser()
            ' OPC041's routine, with the main window as the parent it opens the import window in.
            Dim Launcher As Type = GetType(MainRibbonForm).Assembly.GetType("LORVAVEX.MINETRA.Satelites.Facturak.FormLauncher")
            Launcher.GetMethod("ShowImportDirection").Invoke(Nothing, {Window, CLS_ComprobanteInfo.eCFDDirection.FacturasRecibidas, False})
            Dim Import As eFacturasWinForms.xFEC610014 = Window.MdiChildren.OfType(Of eFacturasWinForms.xFEC610014)().Single()
            Application.DoEvents()
            ' The button lies inside the ribbon, where the user can press it.
            Dim Button As ToolStripItem = Import.RibbonControl.Controls.OfType(Of TabControl)().Single().SelectedTab.Controls.OfType(Of ToolStrip)().Single().Items.Cast(Of ToolStripItem)().Single(Function(Item) Item.Text = "Importar")
            Dim Bounds As Drawing.Rectangle = Button.Bounds
            Dim Parent As Control = Button.Owner
            Do Until Parent Is Import.RibbonControl
                Bounds.Offset(Parent.Location) : Parent = Parent.Parent
            Loop
            Assert.True(Import.RibbonControl.ClientRectangle.Contains(Bounds), String.Format("Importar at {0} outside the ribbon {1}", Bounds, Import.RibbonControl.ClientRectangle))
            Button.PerformClick()
            Application.DoEvents()
            Assert.Contains("Cargue primero los archivos a importar.", Closer.Texts)
        End Using
    End Sub

    <Fact>
    Public Sub The_excel_import_tells_of_a_workbook_it_cannot_read_and_closes()
        Dim Sheet As String = Path.GetTempFileName()
        File.WriteAllText(Sheet, "no es un libro")
        Using Window As New ExcelImportForm(), Closer As New DialogCloser()
            Window.Show()
            Application.DoEvents()
            GetType(ExcelImportForm).GetMethod("ImportData", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(Window, {Sheet})
            Assert.Contains(Closer.Texts, Function(Text) Text.StartsWith("Error al Importar Excel Error al leer datos de fichero excel."))
            Assert.True(Window.IsDisposed, "the import window stayed open")
        End Using
        File.Delete(Sheet)
    End Sub

End Class
