' Starts the application from the command line. On Startup it sets the thread culture, records the
' product name and file version in [GLOBAL], and loads the configuration object when none is
' loaded yet. If no user is logged in, it authenticates one from the first two command-line
' arguments and checks product expiration. It then stores the third argument as a command code and
' any later arguments in the Arguments collection, and calls PerformAction. PerformAction may
' parse a module list from the first extra argument, dispatches the code to a launcher call or
' dialog, and ends the process with End on every path. Command and Arguments are filled only by
' the Startup handler, so PerformAction must run after it.
Imports System.Collections.Specialized

Imports LORVAVEX.EVRERA
Imports LORVAVEX.EVRERA.[GLOBAL]
Imports LORVAVEX.EVRERA.BusinessLayer
Imports LORVAVEX.MINETRA.Satelites.Facturak.eFacturasWinForms

Namespace My

Partial Class MyApplication

    ''' <summary>
    ''' Holds the trimmed-later command code taken from the third command-line argument. It stays
    ''' empty when fewer than three arguments arrive, and PerformAction then skips dispatch
    ''' entirely.
    ''' </summary>
    Public Command As String = String.Empty

    Public _isInitialized As Boolean = False

    ''' <summary>
    ''' Every command-line argument from the fourth onward, each trimmed. It stays Nothing when
    ''' there are fewer than four arguments, so whenever it is not Nothing it holds at least one
    ''' element. That is why the cases below test for Nothing before indexing into it.
    ''' </summary>
    Public Arguments As StringCollection

    ''' <summary>
    ''' Runs once before the main form. The authentication and dispatch part is reached only when no
    ''' user is set in [GLOBAL] and at least one command-line argument exists.
    ''' </summary>
    Private Sub MyApplication_Startup(ByVal sender As Object, ByVal args As ApplicationServices.StartupEventArgs) Handles Me.Startup

        ' One Try covers the whole handler. Any exception shows the failing method name and its
        ' message, then the handler returns without cancelling startup.
        Try
            'Cambio por efectos de reportes, el valor por default 
            Threading.Thread.CurrentThread.CurrentCulture = New Globalization.CultureInfo("es-MX")

            ' The name is fixed. The version is the FileVersion string read from the version
            ' resource of the assembly that is running.
            Dim ProductName As String = "eFacturas"
            Dim ProductVersion As String = FileVersionInfo.GetVersionInfo(Reflection.Assembly.GetExecutingAssembly().Location).FileVersion

            ' Published through [GLOBAL] so other components can read the product name and version
            ' without recomputing them.
            [GLOBAL].SateliteProductName = ProductName
            [GLOBAL].SateliteProductVersion = ProductVersion

            ' Loads configuration only when no CONFIG object exists or its system connection
            ' string is blank. OrElse stops the test before Trim is called on a Nothing CONFIG.
            If CONFIG Is Nothing OrElse CONFIG.SystemConnectionString.Trim() = String.Empty Then
                ' Read must run before the three copies below. Otherwise the CONN_STRING_* fields
                ' would receive whatever the constructor left in the source properties.
                CONFIG = New CLS_Config99("FAC300")
                CONFIG.Read()
                CONFIG.CONN_STRING_SIST = CONFIG.EstuderConnectionString
                CONFIG.CONN_STRING_PASS = CONFIG.PassConnectionString
                CONFIG.CONN_STRING_BOOK = CONFIG.SystemConnectionString
                CONFIG.CLAVE_SISTEMA = "GL"
                Dim connection As String = CONFIG.SystemConnectionString
            End If

            ' Runs on every startup after CONFIG is settled, whether CONFIG was just loaded or
            ' already present.
            Call FormLauncher.InitializeSystemConfig()

            ' Authentication and command dispatch happen only when no user is already set. With a
            ' logged-in user, none of the code below runs and startup simply continues.
            If [GLOBAL].gUsuario Is Nothing OrElse [GLOBAL].gUsuario.Login.Trim() = String.Empty Then
                ' With no command-line arguments at all, the handler stops here and the normal
                ' startup path follows.
                If args.CommandLine.Count > 0 Then
                    ' Argument 0 is the login and argument 1 the password, which falls back to an
                    ' empty string when only one argument is given. For example, "user1 pw1
                    ' OPC005" checks login "user1" with password "pw1".
                    If LORVAVEX.EVRERA.Classes.CLS_USUARIO.ExistUsuario_(args.CommandLine(0), If(args.CommandLine.Count > 1, args.CommandLine(1), String.Empty)) Then
                        ' The user object is loaded by login alone, and only after ExistUsuario_
                        ' accepted the pair.
                        [GLOBAL].gUsuario = LORVAVEX.EVRERA.Classes.CLS_USUARIO.GetUsuaurioByLogin_(args.CommandLine(0))
                    Else
                        ' On a rejected login the message is shown and End terminates the process
                        ' at once, so no later check or command runs.
                        MessageBox.Show("Usuario o contraseña incorrectos.", "Aplicación no disponible", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                        End
                    End If

                    ' The expiration check runs only after a successful login. It uses the
                    ' assembly name reported by CLS_eFacturacion, and that same name is appended
                    ' to the failure message.
                    Dim chkNet = New LORVAVEX.MINETRA.CoreFoundation.Chk_Net.BusinessLayer.CLS_SatelliteBAL()

                    Dim eFac = New LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer.AssemblyStructures.CLS_eFacturacion()

                    ' When VerifyProductExpiration returns False the process ends here, before any
                    ' command code is read.
                    If Not chkNet.VerifyProductExpiration(eFac.GetAssemblyName()) Then
                        MessageBox.Show(String.Format("La aplicación no está disponible. Contacta a soporte técnico para más información. {0}", eFac.GetAssemblyName()))
                        End
                    End If

                    ' A command needs at least a third argument. With only login and password the
                    ' handler ends here and the application starts normally.
                    If args.CommandLine.Count > 2 Then
                        Command = args.CommandLine(2)

                        ' Arguments is created only when a fourth argument exists. For example,
                        ' "user1 pw1 OPC031 5 12 A" gives Command "OPC031" and Arguments {"5",
                        ' "12", "A"}.
                        If args.CommandLine.Count > 3 Then
                            Arguments = New StringCollection()
                            For i = 3 To args.CommandLine.Count - 1
                                Arguments.Add(args.CommandLine(i).ToString().Trim())
                            Next
                        End If

                        ' PerformAction ends the process on every path, so once it is called this
                        ' handler never returns.
                        Call PerformAction(args)
                    End If
                End If
            End If
        Catch ex As Exception
            ' Only TargetSite name and message are shown. The stack trace is not reported here,
            ' unlike in PerformAction.
            MessageBox.Show(ex.TargetSite.Name & "|" & ex.Message)
        End Try

    End Sub

    ''' <summary>
    ''' Derives productName and productVersion from the first extra argument, then maps Command to
    ''' one action. Each action reads what it needs from Arguments, from the raw args, or from those
    ''' two strings.
    ''' </summary>
    Private Sub PerformAction(ByVal args As ApplicationServices.StartupEventArgs)
        Try
            Dim productName As String = String.Empty
            Dim productVersion As String = String.Empty
            Dim objVal() As String

            ' The SINF connection string is fetched only while the global is empty. Any exception
            ' from the lookup is caught and discarded, so dispatch continues with the global
            ' unchanged.
            Try
                If String.IsNullOrEmpty(MOD_General.gSinfConnectionString) Then
                    Dim sinfCon = MOD_Funciones.GetSinfConnectionString()

                    MOD_General.gSinfConnectionString = sinfCon

                End If

            Catch ex As Exception
            End Try

            ' Module-list parsing applies only when there is a first extra argument, it does not
            ' contain "IDMODULO", and it has a ":" after its first character.
            If Not IsNothing(Arguments) AndAlso Arguments.Count > 0 Then
                If Arguments(0).IndexOf("IDMODULO") < 0 Then
                    If Arguments(0).IndexOf(":") > 0 Then 'Validar si hay parametros, Modulo:Operación
                        ' Groups are separated by ";" and each group has the form name-id,id. For
                        ' example, "M1:OP-10,20;M2-30" gives productName "M1:OP M2" and
                        ' productVersion "'10','20','30'".
                        objVal = Arguments(0).Split(";"c)
                        For Each val As String In objVal

                            ' Appends the text before the first "-" of each group,
                            ' space-separated. IIf evaluates both branches, which is harmless here
                            ' because both are plain string expressions.
                            productName = CStr(IIf(productName = String.Empty, val.Split("-"c)(0), productName + " " + val.Split("-"c)(0)))

                            ' Each id is wrapped in single quotes and the ids are comma-joined
                            ' across all groups. A group with no "-" makes Split("-"c)(1) throw,
                            ' and the outer Catch then reports the error and ends.
                            For Each valID As String In val.Split("-"c)(1).Split(","c)
                                productVersion = CStr(IIf(productVersion = String.Empty, "'" + valID + "'", productVersion + "," + "'" + valID + "'"))
                            Next

                        Next
                    End If
                End If
            End If

            ' A Nothing or blank Command skips the Select, and the End after it closes the
            ' process.
            If Not Command Is Nothing AndAlso Not Command.Trim() = String.Empty Then
                ' The code is trimmed and upper-cased, so "opc005" and " OPC005 " select the same
                ' case.
                Select Case Command.Trim().ToUpper()

                    ' These launcher calls receive the raw StartupEventArgs, so they read the full
                    ' command line themselves rather than Arguments.
                    Case "OPC001"
                        Call FormLauncher.LaunchBookViewer(args)
                        End

                    Case "OPC002"
                        Call FormLauncher.LaunchBookAndVerifyMailTemplates(args)
                        End

                    Case "OPC003"
                        Call FormLauncher.LaunchBookWindow(args)
                        End

                    Case "OPC004"
                        Call FormLauncher.LaunchWarehouseViewer(args)
                        End

                    Case "OPC005"
                        Call FormLauncher.OpenInvoiceFormWithArgs(Nothing, args)
                        End

                    Case "OPC006"
                        Call FormLauncher.ShowInvoiceEntry(Nothing)
                        End

                    Case "OPC007"
                        Call FormLauncher.ShowInvoiceReport(Nothing)
                        End

                    Case "OPC008"
                        Call FormLauncher.OpenCfdInvoiceForm(Nothing, args)
                        End

                    Case "OPC009"
                        Call FormLauncher.ShowInvoiceSummary(Nothing)
                        End

                    Case "OPC010"
                        Call FormLauncher.OpenCfdVersionForm(Nothing, args)
                        End

                    Case "OPC011"
                        Call FormLauncher.OpenDocumentForm(Nothing, args)
                        End

                    Case "OPC012"
                        Call FormLauncher.ShowReportForm(Nothing)
                        End

                    Case "OPC013"
                        Call FormLauncher.ShowInvoiceList(Nothing)
                        End

                    Case "OPC014"
                        Call FormLauncher.ShowCreditNoteList(Nothing)
                        End

                    Case "OPC015"
                        Call FormLauncher.ShowFec710010(Nothing)
                        End

                    Case "OPC016"
                        Call FormLauncher.ShowFec101010(Nothing)
                        End

                    Case "OPC017"
                        Call FormLauncher.ShowInvoiceDetail(Nothing)
                        End

                    Case "OPC018"
                        Call FormLauncher.ShowRecibonetInvoice(Nothing)
                        End

                    Case "OPC019"
                        ' OPC019 and OPC020 open the same xFEC790010 form modally. OPC020 sets
                        ' IsReciboNET to True before showing it.
                        Dim reciboForm As New xFEC790010()
                        reciboForm.ShowDialog()
                        End

                    Case "OPC020"
                        Dim reciboNetForm As New xFEC790010() With {.IsReciboNET = True}
                        reciboNetForm.ShowDialog()
                        End

                    Case "OPC021"
                        Call FormLauncher.OpenBookById()
                        End

                    Case "OPC022"
                        Call FormLauncher.OpenBookFromArchive()
                        End

                    Case "OPC023"
                        Call FormLauncher.OpenBookFromDatabase()
                        End

                    Case "OPC024"
                        Call FormLauncher.OpenBookFromCatalog()
                        End

                    Case "OPC025"
                        ' Receives the strings built from the module list. Both are empty when no
                        ' list was parsed.
                        Call FormLauncher.ShowInvoiceSelection(productName, productVersion)
                        End

                    Case "OPC026", "OPC027"
                        Dim branchId As Integer
                        ' The branch id path applies only when no module list was parsed and the
                        ' command line has exactly four entries whose last has no "-". For
                        ' example, "user1 pw1 OPC026 7" opens the order form for branch 7.
                        ' Otherwise the parsed strings are passed with branch 0.
                        If String.IsNullOrEmpty(productName) AndAlso String.IsNullOrEmpty(productVersion) AndAlso args.CommandLine.Count = 4 AndAlso Not args.CommandLine(3).Contains("-") Then
                            ' A non-numeric fourth entry makes Integer.Parse throw. The outer
                            ' Catch then shows the error and ends.
                            branchId = Integer.Parse(args.CommandLine(3))
                            Call FormLauncher.ShowOrderForm(Nothing, String.Empty, String.Empty, branchId)
                        Else
                            Call FormLauncher.ShowOrderForm(Nothing, productName, productVersion, 0)
                        End If
                        End

                    Case "OPC028"
                        Call FormLauncher.ShowDocumentForm(Nothing, productName, productVersion)
                        End

                    Case "OPC029"
                        Call FormLauncher.RunTaskA()
                        End

                    Case "OPC030"
                        Call FormLauncher.RunTaskB()
                        End

                    Case "OPC031"
                        ' OPC031 and OPC032 read positions 3 to 5 straight from the command line,
                        ' so they need at least six entries: company id, folio and serie. Fewer
                        ' entries, or non-numeric ids, throw into the outer Catch.
                        Dim companyId As Integer = Integer.Parse(args.CommandLine(3))
                        Dim folio As Integer = Integer.Parse(args.CommandLine(4))
                        Dim serie As String = args.CommandLine(5).ToString()
                        Call FormLauncher.PreviewReceipt(companyId, folio, serie)
                        End

                    Case "OPC032"
                        Dim companyId As Integer = Integer.Parse(args.CommandLine(3))
                        Dim folio As Integer = Integer.Parse(args.CommandLine(4))
                        Dim serie As String = args.CommandLine(5).ToString()
                        Call FormLauncher.SendReceiptByMail(companyId, folio, serie)
                        End

                    Case "OPC033"
                        ' The RFC is the first extra argument, or empty when none was given.
                        ' OPC035 below fills it the same way for a different launcher call.
                        Dim rfc As String = String.Empty
                        If Arguments IsNot Nothing AndAlso Arguments.Count > 0 Then
                            rfc = Arguments(0)
                        End If
                        Call FormLauncher.ShowClientSearchByRfcDialog(Nothing, rfc)
                        End

                    Case "OPC034"
                        Call FormLauncher.ShowSeriesForm(Nothing, productVersion)
                        End

                    Case "OPC035"
                        Dim rfc As String = String.Empty
                        If Arguments IsNot Nothing AndAlso Arguments.Count > 0 Then
                            rfc = Arguments(0)
                        End If
                        Call FormLauncher.ShowClientSearchByRfc(Nothing, rfc)
                        End

                    Case "OPC036"
                        Call FormLauncher.ShowClientForm(Nothing)
                        End

                    Case "OPC037"
                        Dim folio As Integer = 0
                        Dim serie As String = String.Empty
                        If Arguments IsNot Nothing AndAlso Arguments.Count > 0 Then
                            ' CInt throws on a non-numeric folio, which goes to the outer Catch.
                            folio = CInt(Arguments(0))
                        End If
                        ' The serie is taken only when exactly two extra arguments exist. The
                        ' literal "NULL" stands for an empty serie, so "user1 pw1 OPC037 15 NULL"
                        ' prints folio 15 with serie "".
                        If Arguments IsNot Nothing AndAlso Arguments.Count = 2 Then
                            serie = Arguments(1)
                            If serie = "NULL" Then
                                serie = String.Empty
                            End If
                        End If
                        Call FormLauncher.PrintInvoiceByFolio(folio, serie)
                        End

                    Case "OPC038"
                        Call FormLauncher.ShowOperationSeries(Nothing, productName, productVersion)
                        End

                    Case "OPC039"
                        Call FormLauncher.ShowReciboNet(Nothing)
                        End

                    Case "OPC040"
                        Call FormLauncher.ShowFec560010(Nothing)
                        End

                    Case "OPC041"
                        If Arguments IsNot Nothing AndAlso Arguments.Count > 0 Then
                            ' With an argument, its integer value is cast to eCFDDirection and
                            ' passed with False. Without one, SelectDirectionAndImport is called
                            ' instead.
                            Call FormLauncher.ShowImportDirection(Nothing, CType(CInt(Arguments(0)), CLS_ComprobanteInfo.eCFDDirection), False)
                        Else
                            Call FormLauncher.SelectDirectionAndImport(Nothing)
                        End If
                        End

                    Case "OPC042"
                        ' Needs three extra arguments: a direction integer, a value CBool accepts
                        ' such as "True" or "1", and an integer. With fewer, only a message is
                        ' shown.
                        If Arguments IsNot Nothing AndAlso Arguments.Count > 2 Then
                            Call FormLauncher.ShowImportDirectionForBranch(Nothing, CType(CInt(Arguments(0)), CLS_ComprobanteInfo.eCFDDirection), CBool(Arguments(1)), CInt(Arguments(2)))
                        Else
                            MessageBox.Show("Faltan parámetros para ejecutar la aplicación.", "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)
                        End If
                        End

                    Case "OPC043"
                        If Arguments IsNot Nothing AndAlso Arguments.Count > 0 Then
                            Call FormLauncher.ShowCustomsImport(Nothing, Arguments(0))
                        Else
                            MessageBox.Show("Faltan parámetros para ejecutar la aplicación.", "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)
                        End If
                        End

                    Case "OPC044"
                        Call FormLauncher.ShowFepForm(Nothing)
                        End

                    Case "OPC045"
                        Call FormLauncher.VerifySeriesBookStructures(Nothing)
                        End

                    Case "OPC046"
                        Call FormLauncher.RunTaskW()
                        End

                    Case "OPC047"
                        ' A new MainRibbonForm is created only to be handed to
                        ' DescargarCatalogosCfdi33. It is not shown here.
                        Dim ribbonForm As New MainRibbonForm()
                        Call New LORVAVEX.MINETRA.Satelites.Facturak.Business.CLS_CFDIMaster().DescargarCatalogosCfdi33(ribbonForm)
                        End

                    Case "OPC048"
                        Call FormLauncher.ShowStandardForm(Nothing)
                        End

                    Case "OPC049"
                        ' This code only reports that the application is unavailable and then
                        ' ends.
                        MessageBox.Show("La aplicación no está disponible.", "Aplicación no disponible", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                        End

                    Case "OPC050"
                        Call FormLauncher.RunTaskWithContext(Nothing)
                        End

                    Case "OPC051"
                        Call FormLauncher.SelectDirectionAndImport(Nothing)
                        End

                    ' Both codes open the same form as OPC015.
                    Case "OPC052", "OPC053"
                        Call FormLauncher.ShowFec710010(Nothing)
                        End

                    Case "OPC054", "OPC055"
                        Call FormLauncher.ShowUtilityForm(Nothing)
                        End

                    Case "OPC056"
                        Dim importDialogForm As New ImportDialog()
                        importDialogForm.ShowDialog()
                        End

                    Case "OPC057"
                        Dim exportDialogForm As New ExportDialog()
                        exportDialogForm.ShowDialog()
                        End

                    Case "OPC058"
                        Dim configFormWindow As New ConfigForm()
                        configFormWindow.ShowDialog()
                        End

                    Case "OPC059"
                        Dim clientImportWindow As New ClientImportForm()
                        clientImportWindow.ShowDialog()
                        End

                    Case "OPC060"
                        Dim excelImportWindow As New ExcelImportForm()
                        excelImportWindow.ShowDialog()
                        End

                    Case "OPC061"
                        Dim invoiceImportWindow As New InvoiceImportForm()
                        invoiceImportWindow.ShowDialog()
                        End

                    Case "OPC062"
                        Call FormLauncher.ShowCustomerForm(Nothing)
                        End

                    Case "OPC063"
                        Dim hashWindow As New HashForm()
                        hashWindow.ShowDialog()
                        End

                    Case "OPC064"
                        Dim aboutDialogWindow As New AboutDialog()
                        aboutDialogWindow.ShowDialog()
                        End

                    Case "OPC065"
                        Dim receptionForm As New xFEC500011()
                        receptionForm.ShowDialog()
                        End

                    Case "OPC066"
                        ' The form receives the parsed module names and quoted ids as its
                        ' ViewOperation and ViewSeries.
                        Dim summaryForm As New xFEC500210() With {.ViewOperation = productName, .ViewSeries = productVersion}
                        summaryForm.ShowDialog()
                        End

                    Case "OPC067"
                        Dim reviewForm As New xFEC500213()
                        reviewForm.ShowDialog()
                        End

                    Case "OPC068"
                        Dim queryForm As New xFEC500510()
                        queryForm.ShowDialog()
                        End

                    Case "OPC069"
                        Dim filesForm As New xFEC760010()
                        filesForm.ShowDialog()
                        End

                    Case "OPC070"
                        ' OPC070 and OPC071 open the same xFEC820110 form. They differ only in
                        ' SourceDataFrom: Customize here and Original below.
                        Dim updateForm As New xFEC820110() With {.SourceDataFrom = xFEC820110.TypeSource.Customize}
                        updateForm.ShowDialog()
                        End

                    Case "OPC071"
                        Dim updateForm As New xFEC820110() With {.SourceDataFrom = xFEC820110.TypeSource.Original}
                        updateForm.ShowDialog()
                        End

                    Case "OPC072"
                        Dim genericForm As New Form1()
                        genericForm.ShowDialog()
                        End

                    Case "OPC073"
                        Dim aboutWindow As New AboutForm()
                        aboutWindow.ShowDialog()
                        End

                    Case "OPC074"
                        If Not IsNothing(Arguments) Then
                            If Arguments.Count > 1 Then
                                ' The first extra argument is compared numerically with 1, so "1"
                                ' gives True, any other number gives False, and non-numeric text
                                ' throws. The second argument is optional and defaults to empty.
                                Call FormLauncher.ShowFtpUpload(Nothing, CDbl(Arguments(0)) = 1, Arguments(1))
                            Else
                                Call FormLauncher.ShowFtpUpload(Nothing, CDbl(Arguments(0)) = 1, String.Empty)
                            End If
                        Else
                            ' Without extra arguments the upload form opens with False and an
                            ' empty string.
                            Call FormLauncher.ShowFtpUpload(Nothing, False, String.Empty)
                        End If
                        End

                    Case "OPC075"
                        Call FormLauncher.DownloadCertificatesAndFolios()
                        End

                    Case "OPC076"
                        Call FormLauncher.ShowExtraForm(Nothing)
                        End

                    Case "OPC077"
                        Call FormLauncher.RunTaskZ()
                        End

                    Case "OPC078"
                        Call FormLauncher.OpenConcentratorBook()
                        End

                    Case "OPC079"
                        Call FormLauncher.ShowPaymentList(Nothing)
                        End

                    Case "OPC080"
                        Call FormLauncher.ConfirmAndDownloadCertificates()
                        End

                    Case "OPC081"
                        Call FormLauncher.RunTaskC()
                        End

                    Case "OPC082"
                        Call FormLauncher.RunTaskD()
                        End

                    ' Both codes call the same DoNothing launcher with Nothing.
                    Case "OPC083", "OPC084"
                        Call FormLauncher.DoNothing(Nothing)
                        End

                    Case "OPC085"
                        Call FormLauncher.ShowReportDialog()
                        End

                    Case "OPC086"
                        Call FormLauncher.ShowSeriesForm(Nothing)
                        End

                    Case "OPC087"
                        If Arguments IsNot Nothing Then
                            If Arguments.Count > 1 Then
                                ' RFC and folio come from the first two extra arguments. Missing
                                ' ones are passed as empty strings.
                                Call FormLauncher.ShowSeriesByRfcAndFolio(Nothing, Arguments(0), Arguments(1))
                            Else
                                Call FormLauncher.ShowSeriesByRfcAndFolio(Nothing, Arguments(0), String.Empty)
                            End If
                        Else
                            Call FormLauncher.ShowSeriesByRfcAndFolio(Nothing, String.Empty, String.Empty)
                        End If
                        End

                    Case "OPC088"
                        Call FormLauncher.RunSelectedAction()
                        End

                    Case "OPC089"
                        Call FormLauncher.ShowConsumedFoliosWarning()
                        End

                    Case "OPC090"
                        Call FormLauncher.RunTaskE()
                        End

                    Case "OPC091"
                        Call FormLauncher.NoOpFormHandler(Nothing)
                        End

                    Case "OPC092"
                        Call FormLauncher.ValidateInvoiceSat(args)
                        End

                    Case "OPC093"
                        Dim parameter As String = String.Empty
                        If Arguments IsNot Nothing AndAlso Arguments.Count > 0 Then
                            parameter = Arguments(0)
                        End If
                        Call FormLauncher.ProcessParameterB(parameter)
                        End

                    Case "OPC094"
                        Dim parameter As String = String.Empty
                        If Arguments IsNot Nothing AndAlso Arguments.Count > 0 Then
                            parameter = Arguments(0)
                        End If
                        Call FormLauncher.ProcessParameterC(parameter)
                        End

                    Case "OPC095"
                        Dim parameter As String = String.Empty
                        If Arguments IsNot Nothing AndAlso Arguments.Count > 0 Then
                            parameter = Arguments(0)
                        End If
                        Call FormLauncher.ProcessParameterD(parameter)
                        End

                    Case "OPC096"
                        Dim parameter As String = String.Empty
                        If Arguments IsNot Nothing AndAlso Arguments.Count > 0 Then
                            parameter = Arguments(0)
                        End If
                        Call FormLauncher.ProcessParameterE(parameter)
                        End

                    Case "OPC097"
                        Dim parameter As String = String.Empty
                        If Arguments IsNot Nothing AndAlso Arguments.Count > 0 Then
                            parameter = Arguments(0)
                        End If
                        Call FormLauncher.ProcessParameterF(parameter)
                        End

                    Case "OPC098"
                        Dim parameter As String = String.Empty
                        If Arguments IsNot Nothing AndAlso Arguments.Count > 0 Then
                            parameter = Arguments(0)
                        End If
                        Call FormLauncher.ProcessParameterG(parameter)
                        End

                    Case "OPC099"
                        Dim number As Integer = 0
                        If Arguments IsNot Nothing AndAlso Arguments.Count > 0 Then
                            ' CInt throws on non-numeric text, and the number stays 0 when no
                            ' argument was given.
                            number = CInt(Arguments(0))
                        End If
                        Call FormLauncher.ProcessNumberB(number)
                        End

                    Case "OPC100"
                        Dim configKey As String = String.Empty
                        ' Both options default to True and are overridden only when their argument
                        ' is present. The value "1" keeps True and any other number sets False, so
                        ' "user1 pw1 OPC100 K 0" passes K, False, True.
                        Dim firstOption As Boolean = True
                        Dim secondOption As Boolean = True
                        If Arguments IsNot Nothing AndAlso Arguments.Count > 0 Then
                            configKey = Arguments(0)
                        End If
                        If Arguments IsNot Nothing AndAlso Arguments.Count > 1 Then
                            firstOption = CDbl(Arguments(1)) = 1
                        End If
                        If Arguments IsNot Nothing AndAlso Arguments.Count > 2 Then
                            secondOption = CDbl(Arguments(2)) = 1
                        End If
                        Call FormLauncher.ProcessOptions(configKey, firstOption, secondOption)
                        End

                    Case "OPC101"
                        Call FormLauncher.ShowRemissionList(Nothing)
                        End

                    Case "OPC102"
                        ' Constructs the business object and calls Save with no arguments taken
                        ' from the command line.
                        Call New LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer.CLS_ListanegraBAL().Save()
                        End

                    Case "OPC103"
                        ' The first value defaults to "0" here, while OPC104 to OPC113 default to
                        ' empty. Because Arguments is never empty when it exists, the Nothing test
                        ' decides between the call and the message.
                        Dim firstValue As String = "0"
                        Dim secondValue As String = String.Empty
                        If Arguments IsNot Nothing Then
                            If Arguments.Count > 0 Then
                                firstValue = Arguments(0)
                            End If
                            If Arguments.Count > 1 Then
                                secondValue = Arguments(1)
                            End If
                            Call FormLauncher.ShowPaymentXml(firstValue, secondValue)
                        Else
                            MsgBox("No se recibieron los parámetros requeridos.", MsgBoxStyle.OkOnly)
                        End If
                        End

                    Case "OPC104"
                        Dim firstValue As String = String.Empty
                        Dim secondValue As String = String.Empty
                        If Arguments IsNot Nothing Then
                            If Arguments.Count > 0 Then
                                firstValue = Arguments(0)
                            End If
                            If Arguments.Count > 1 Then
                                secondValue = Arguments(1)
                            End If
                            ' Same two-value pattern as OPC103 with empty defaults. It is repeated
                            ' for each payment operation down to OPC113.
                            Call FormLauncher.ExportPaymentXml(firstValue, secondValue)
                        Else
                            MsgBox("No se recibieron los parámetros requeridos.", MsgBoxStyle.OkOnly)
                        End If
                        End

                    Case "OPC105"
                        Dim firstValue As String = String.Empty
                        Dim secondValue As String = String.Empty
                        If Arguments IsNot Nothing Then
                            If Arguments.Count > 0 Then
                                firstValue = Arguments(0)
                            End If
                            If Arguments.Count > 1 Then
                                secondValue = Arguments(1)
                            End If
                            Call FormLauncher.ShowPaymentReport(firstValue, secondValue)
                        Else
                            MsgBox("No se recibieron los parámetros requeridos.", MsgBoxStyle.OkOnly)
                        End If
                        End

                    Case "OPC106"
                        Dim firstValue As String = String.Empty
                        Dim secondValue As String = String.Empty
                        If Arguments IsNot Nothing Then
                            If Arguments.Count > 0 Then
                                firstValue = Arguments(0)
                            End If
                            If Arguments.Count > 1 Then
                                secondValue = Arguments(1)
                            End If
                            Call FormLauncher.ExportPaymentPdf(firstValue, secondValue)
                        Else
                            MsgBox("No se recibieron los parámetros requeridos.", MsgBoxStyle.OkOnly)
                        End If
                        End

                    Case "OPC107"
                        Dim firstValue As String = String.Empty
                        Dim secondValue As String = String.Empty
                        If Arguments IsNot Nothing Then
                            If Arguments.Count > 0 Then
                                firstValue = Arguments(0)
                            End If
                            If Arguments.Count > 1 Then
                                secondValue = Arguments(1)
                            End If
                            Call FormLauncher.SuppressPayment(firstValue, secondValue)
                        Else
                            MsgBox("No se recibieron los parámetros requeridos.", MsgBoxStyle.OkOnly)
                        End If
                        End

                    Case "OPC108"
                        Dim firstValue As String = String.Empty
                        Dim secondValue As String = String.Empty
                        If Arguments IsNot Nothing Then
                            If Arguments.Count > 0 Then
                                firstValue = Arguments(0)
                            End If
                            If Arguments.Count > 1 Then
                                secondValue = Arguments(1)
                            End If
                            Call FormLauncher.SendPaymentNotice(firstValue, secondValue)
                        Else
                            MsgBox("No se recibieron los parámetros requeridos.", MsgBoxStyle.OkOnly)
                        End If
                        End

                    Case "OPC109"
                        Dim firstValue As String = String.Empty
                        If Arguments IsNot Nothing Then
                            If Arguments.Count > 0 Then
                                firstValue = Arguments(0)
                            End If
                            ' Only the first extra argument is used.
                            Call FormLauncher.UpdateEmailAddress(firstValue)
                        Else
                            MsgBox("No se recibieron los parámetros requeridos.", MsgBoxStyle.OkOnly)
                        End If
                        End

                    Case "OPC110"
                        Dim firstValue As String = String.Empty
                        If Arguments IsNot Nothing Then
                            If Arguments.Count > 0 Then
                                firstValue = Arguments(0)
                            End If
                            Call FormLauncher.ExportPaymentExcel(firstValue)
                        Else
                            MsgBox("No se recibieron los parámetros requeridos.", MsgBoxStyle.OkOnly)
                        End If
                        End

                    Case "OPC111"
                        Dim firstValue As String = String.Empty
                        Dim secondValue As String = String.Empty
                        ' The inner Count check repeats the outer one. Behavior matches the other
                        ' two-value cases except for the wording of the message.
                        If Arguments IsNot Nothing AndAlso Arguments.Count > 0 Then
                            If Arguments.Count > 0 Then
                                firstValue = Arguments(0)
                            End If
                            If Arguments.Count > 1 Then
                                secondValue = Arguments(1)
                            End If
                            Call FormLauncher.CancelPayment(firstValue, secondValue)
                        Else
                            MsgBox("No se recibieron los parámetros de la operación.", MsgBoxStyle.OkOnly)
                        End If
                        End

                    Case "OPC112"
                        Dim firstValue As String = String.Empty
                        Dim secondValue As String = String.Empty
                        If Arguments IsNot Nothing Then
                            If Arguments.Count > 0 Then
                                firstValue = Arguments(0)
                            End If
                            If Arguments.Count > 1 Then
                                secondValue = Arguments(1)
                            End If
                            Call FormLauncher.StampPayments(firstValue, secondValue)
                        Else
                            MsgBox("No se recibieron los parámetros requeridos.", MsgBoxStyle.OkOnly)
                        End If
                        End

                    Case "OPC113"
                        Dim firstValue As String = String.Empty
                        Dim secondValue As String = String.Empty
                        If Arguments IsNot Nothing Then
                            If Arguments.Count > 0 Then
                                firstValue = Arguments(0)
                            End If
                            If Arguments.Count > 1 Then
                                secondValue = Arguments(1)
                            End If
                            Call FormLauncher.ExportToGuardata(firstValue, secondValue)
                        Else
                            MsgBox("No se recibieron los parámetros requeridos.", MsgBoxStyle.OkOnly)
                        End If
                        End

                    Case "OPC114"
                        If Arguments IsNot Nothing AndAlso Arguments.Count > 0 Then
                            ' Unlike OPC115, this case refuses to run without its argument and
                            ' shows a message instead.
                            Call FormLauncher.ProcessParameterH(Arguments(0).ToString())
                        Else
                            MessageBox.Show("Falta el parámetro requerido.", "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)
                        End If
                        End

                    Case "OPC115"
                        If Not IsNothing(Arguments) AndAlso Arguments.Count > 0 Then
                            Call FormLauncher.ProcessParameterI(Arguments(0))
                        Else
                            ' Here the missing argument is replaced by an empty string and the
                            ' call still runs.
                            Call FormLauncher.ProcessParameterI(String.Empty)
                        End If
                        End

                    Case "OPC116"
                        ' Runs the two tasks in this order, J before I.
                        Call FormLauncher.RunTaskJ()
                        Call FormLauncher.RunTaskI()
                        End

                    Case "OPC117"
                        Call FormLauncher.RunTaskK()
                        End

                    Case "OPC118"
                        Call FormLauncher.ShowOperationSeries(Nothing, productName, productVersion)
                        End

                    ' This code does nothing but end the process.
                    Case "OPC119"
                        End

                    Case "OPC120"
                        Call FormLauncher.ShowCfdiLog()
                        End

                    Case "OPC121"
                        ' Passes the normalized command code itself, so the launcher knows which
                        ' code invoked it.
                        Call FormLauncher.ShowXmlDataTable(Command.Trim().ToUpper())
                        End

                    Case "OPC122"
                        Dim firstValue As String = String.Empty
                        Dim secondValue As String = String.Empty
                        If Arguments IsNot Nothing Then
                            If Arguments.Count > 0 Then
                                firstValue = Arguments(0)
                            End If
                            If Arguments.Count > 1 Then
                                secondValue = Arguments(1)
                            End If
                            Call FormLauncher.GeneratePaymentReceipts(firstValue, secondValue)
                        Else
                            MsgBox("No se recibieron los parámetros requeridos.", MsgBoxStyle.OkOnly)
                        End If
                        End

                    Case "OPC123"
                        ' The executable is looked up relative to the current working directory.
                        ' It is started with the logged-in user's login and password as its two
                        ' arguments.
                        If IO.File.Exists("eFacturasAuxiliar.exe") Then
                            ' A positive project number in the first extra argument is applied
                            ' through ApplyProjectConfig before the helper starts. Zero, a
                            ' negative number or no argument skips that step. OPC125 repeats this
                            ' logic.
                            If Arguments IsNot Nothing AndAlso Arguments.Count > 0 AndAlso CDbl(Arguments(0)) > 0 Then
                                Call FormLauncher.ApplyProjectConfig(CInt(Arguments(0)))
                            End If
                            Process.Start("eFacturasAuxiliar.exe", String.Format("{0} {1}", [GLOBAL].gUsuario.Login, [GLOBAL].gUsuario.Password))
                        Else
                            MessageBox.Show("No se encontró el programa requerido.")
                        End If
                        End

                    Case "OPC124"
                        If IO.File.Exists("eFacturasAuxiliar.exe") Then
                            If Arguments IsNot Nothing AndAlso Arguments.Count > 0 Then
                                ' OPC124 and OPC126 require a project argument, which is passed to
                                ' the helper as its third argument after login and password.
                                Process.Start("eFacturasAuxiliar.exe", String.Format("{0} {1} {2}", [GLOBAL].gUsuario.Login, [GLOBAL].gUsuario.Password, Arguments(0)))
                            Else
                                MessageBox.Show("Falta el parámetro del proyecto.", "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)
                            End If
                        Else
                            MessageBox.Show("No se encontró el programa requerido.")
                        End If
                        End

                    Case "OPC125"
                        If IO.File.Exists("eFacturasAuxiliar.exe") Then
                            If Arguments IsNot Nothing AndAlso Arguments.Count > 0 AndAlso CDbl(Arguments(0)) > 0 Then
                                Call FormLauncher.ApplyProjectConfig(CInt(Arguments(0)))
                            End If
                            Process.Start("eFacturasAuxiliar.exe", String.Format("{0} {1}", [GLOBAL].gUsuario.Login, [GLOBAL].gUsuario.Password))
                        Else
                            MessageBox.Show("No se encontró el programa requerido.")
                        End If
                        End

                    Case "OPC126"
                        If IO.File.Exists("eFacturasAuxiliar.exe") Then
                            If Arguments IsNot Nothing AndAlso Arguments.Count > 0 Then
                                Process.Start("eFacturasAuxiliar.exe", String.Format("{0} {1} {2}", [GLOBAL].gUsuario.Login, [GLOBAL].gUsuario.Password, Arguments(0)))
                            Else
                                MessageBox.Show("Falta el parámetro del proyecto.", "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)
                            End If
                        Else
                            MessageBox.Show("No se encontró el programa requerido.")
                        End If
                        End

                    Case "OPC127"
                        ' OPC127 and OPC128 take no arguments and call their blacklist loaders
                        ' directly.
                        Call FormLauncher.LoadBlacklistAndLog()
                        End

                    Case "OPC128"
                        Call FormLauncher.LoadIndividualBlacklistAndLog()
                        End

                    Case "OPC129"
                        Call FormLauncher.OpenFacturasForm(Nothing)
                        End

                    Case "OPC130"
                        ' Needs at least five extra arguments. The first is a list of serie and
                        ' folio pairs, then a string, an integer, a module number and a Boolean.
                        If Arguments IsNot Nothing AndAlso Arguments.Count >= 5 Then
                            Dim serieFolio As New Dictionary(Of Integer, Integer)
                            ' Pairs are separated by "|" and their parts by spaces, with empty
                            ' entries dropped. "1 100|2 200" gives {1:100, 2:200}, and a pair with
                            ' fewer than two parts is skipped.
                            Dim pairs() As String = Arguments(0).Trim().Split(New String() {"|"}, StringSplitOptions.RemoveEmptyEntries)
                            For Each pair As String In pairs
                                Dim parts() As String = pair.Split(New String() {" "}, StringSplitOptions.RemoveEmptyEntries)
                                If parts.Length >= 2 Then
                                    ' Dictionary.Add throws on a repeated serie, so the outer
                                    ' Catch handles that input.
                                    serieFolio.Add(CInt(parts(0)), CInt(parts(1)))
                                End If
                            Next
                            ' The fourth extra argument is cast to the CLS_Invoices.eCFDModules
                            ' enum, and the fifth is read by CBool.
                            Call New CLS_Invoices().VerFormato(serieFolio, Arguments(1), CInt(Arguments(2)), CType(CInt(Arguments(3)), CLS_Invoices.eCFDModules), CBool(Arguments(4)))
                        Else
                            MessageBox.Show("Faltan parámetros para mostrar el formato.", "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)
                        End If
                        End

                    Case "OPC131"
                        Dim paymentReportForm As New xFEC1140010()
                        paymentReportForm.ShowDialog()
                        End

                    Case "OPC132"
                        ' The whole Arguments collection is handed over, which is Nothing when no
                        ' extra arguments were given.
                        Call FormLauncher.ShowFec1160Form(Arguments)
                        End

                    Case "OPC133"
                        Call FormLauncher.SendPendingInvoicesByMail()
                        End

                    Case "OPC134"
                        Call FormLauncher.ShowInvoiceDialog()
                        End

                    Case "OPC135"
                        ' OPC135, OPC136, OPC137 and OPC139 have no End of their own. Control
                        ' leaves the Select and reaches the End after it, so the process still
                        ' terminates.
                        Call FormLauncher.OpenChildForm(Nothing)

                    Case "OPC136"
                        Dim clientPaymentsForm As New xFEC540111()
                        clientPaymentsForm.ShowDialog()

                    Case "OPC137"
                        Dim supplierPaymentsForm As New xFEC540112()
                        supplierPaymentsForm.ShowDialog()

                    Case "OPC138"
                        Dim winform_ As New xFEV100010()
                        winform_.ShowDialog()
                        End

                    Case "OPC139"
                        Call FormLauncher.RunAssemblyBookStructure()

                    Case "OPC140"
                        Call FormLauncher.RunTaskX()
                        End

                    ' Any unrecognized code shows a message and ends.
                    Case Else
                        MessageBox.Show("No existe la aplicación cargada para el parámetro.")
                        End

                End Select
            End If
            End
        Catch ex As Exception
            ' Any exception in parsing or dispatch, such as a failed CInt or a missing
            ' command-line entry, is reported with message and stack trace before the process
            ' ends.
            MessageBox.Show("Ocurrio el siguiente error: " & ex.Message & " Stack Trace: " & ex.StackTrace)
            End
        End Try
    End Sub

End Class

End Namespace
