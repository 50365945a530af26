Imports Microsoft.VisualBasic.ApplicationServices
Imports System.Collections.Specialized
Imports LORVAVEX.EVRERA
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer
Imports LORVAVEX.MINETRA.Satelites.Facturak
Imports LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer
Imports LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer.Interfaces
Imports LORVAVEX.MINETRA.Satelites.Facturak.DataLayer
Imports LORVAVEX.MINETRA.Satelites.Facturak.eFacturasWinForms
Imports LORVAVEX.MINETRA.Satelites.ValidaNET.BusinessLayer.AssemblyStructures

''' <summary>
''' What ValidaNET's start (My.MyApplication) runs for each option code: the books it keeps
''' (company, mail templates, print formats and rules, configuration, suppliers) open in the book
''' window; the received CFDs are imported, listed, checked against the SAT and reported through
''' eFacturasCore; the options whose routine stands nowhere say that they are not available.
''' </summary>
Public Module MOD_General

    Private Const Caption As String = "ValidaNET"

    ''' <summary>The program's folders (its own and _tmp beside it), as eFacturasCore reads them.</summary>
    Public Sub SetInitialParamters()
        Facturak.MOD_General.gSystemConfig.ApplicationDirectory = Application.StartupPath
        Facturak.MOD_General.gSystemConfig.TempDirectory = IO.Path.Combine(Application.StartupPath, "_tmp") & IO.Path.DirectorySeparatorChar
    End Sub

    Private Sub OptionNotAvailable()
        MessageBox.Show("La opción no está disponible en esta versión.", Caption, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
    End Sub

    ''' <summary>Opens the book's window; with LastDocument on its last document.</summary>
    Private Sub ShowBook(ByVal BookName As String, Optional ByVal LastDocument As Boolean = False)
        Dim Book As CoreFoundation.eBook.EntityObjects.CLS_BookInfo = New CLS_Book().GetBook(BookName)
        If Book Is Nothing OrElse Book.Id <= 0 Then
            MessageBox.Show(String.Format("No existe el libro {0}.", BookName), Caption, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            Return
        End If
        Using BookWindow As New WinForms.eBOOK.xEBC110014 With {.BookId = Book.Id}
            If LastDocument Then
                BookWindow.OnlyOneDocument = True
                BookWindow.DocumentNumber = Book.ActualFolio - 1
            End If
            BookWindow.ShowDialog()
        End Using
    End Sub

    Public Sub PerformMenuCompaniaClick(ByVal e As StartupEventArgs)
        ShowBook(CoreFoundation.eBook.BusinessLayer.DefaultBooks.CLS_CompaniaBAL.BookName, True)
    End Sub

    Public Sub PerformMenuCorreoTemplateClick(ByVal sender As Object, ByVal e As StartupEventArgs)
        ShowBook(New CLS_MailTemplateBAL().GetEmailBookStructure(Caption).Book.Name)
    End Sub

    Public Sub PerformMenuFormatoImpresionClick(ByVal sender As Object)
        ShowBook(New CLS_PrintTemplateBAL().GetPrintTemplatesBookStructure(Caption).Book.Name)
    End Sub

    Public Sub PerformFormatosDeImpresion(ByVal sender As Object)
        PerformMenuFormatoImpresionClick(sender)
    End Sub

    Public Sub PerformReglasDeImpresionClick(ByVal sender As Object)
        ShowBook(CLS_PrintRuleBAL.BookName)
    End Sub

    Public Sub PerformReordenarReglasDeImpresionClick(ByVal sender As Object)
        OptionNotAvailable()
    End Sub

    Public Sub PerformMenuGeneralvALIDANETConfigClick(ByVal sender As Object)
        ShowBook(New CLS_GeneralConfigBAL().GetBookStructure(Caption).Book.Name, True)
    End Sub

    Public Sub PerformConfigReceivedInvoices(ByVal sender As Object)
        ShowBook(CLS_Configurar_Formulario_BAL.BookName)
    End Sub

    Public Sub performAsistenteValidanet(ByVal sender As Object)
        OptionNotAvailable()
    End Sub

    Public Sub PerformMenuProveedoresClick()
        ShowBook(CoreFoundation.eBook.BusinessLayer.DefaultBooks.CLS_SupplierBAL.BookName)
    End Sub

    ''' <summary>Import of the received CFD XML files of a folder (the user's choice when none).</summary>
    Public Sub PerformImportCfd(ByVal sender As Object, Optional ByVal Path As String = "", Optional ByVal AutoProcess As Boolean = False)
        Using ImportWindow As New xFEC610014 With {.CFDDirection = CLS_ComprobanteInfo.eCFDDirection.FacturasRecibidas, .Path = Path, .AutoProcess = AutoProcess}
            ImportWindow.ShowDialog()
        End Using
    End Sub

    ''' <summary>Receives the CFDs of the folder (the configured one when none), processing them at once when Automatic.</summary>
    Public Sub PerformReceiveCFDsClick(ByVal sender As Object, ByVal Automatic As Boolean, ByVal Path As String)
        If String.IsNullOrEmpty(Path) AndAlso Facturak.MOD_General.gGeneralConfig IsNot Nothing Then Path = Facturak.MOD_General.gGeneralConfig.ImportInputDirectory
        PerformImportCfd(sender, Path, Automatic)
    End Sub

    Public Sub PerformImportCfd2(ByVal sender As Object, ByVal Parameter1 As String, ByVal Parameter2 As String, ByVal Parameter3 As String)
        OptionNotAvailable()
    End Sub

    Public Sub PerformImportCfdII(ByVal sender As Object, ByVal Parameter As String)
        OptionNotAvailable()
    End Sub

    Public Sub PerformReceivedInvoices(ByVal sender As Object, ByVal Version As String)
        OptionNotAvailable()
    End Sub

    Public Sub PerformReceivedInvoices2(ByVal sender As Object)
        OptionNotAvailable()
    End Sub

    Public Sub PerformSendCFD2Customer(ByVal sender As Object)
        OptionNotAvailable()
    End Sub

    ''' <summary>The printed format (PDF) of the received CFD, opened with the system's viewer.</summary>
    Public Sub PerformPreviewDataFactRecibidas(ByVal ComprobanteId As String)
        Dim Pdf As Byte() = New CLS_ReceivedComprobanteBAL().GetComprobantePDF(CInt(ComprobanteId))
        Dim File As String = IO.Path.Combine(IO.Path.GetTempPath(), String.Format("ValidaNET_{0}.pdf", ComprobanteId))
        IO.File.WriteAllBytes(File, Pdf)
        Process.Start(File)
    End Sub

    ''' <summary>The XML of the received CFDI of that UUID.</summary>
    Public Sub VerXMLFact(ByVal UUID As String)
        Dim Comprobante As CLS_ComprobanteInfo = New CLS_ReceivedComprobanteBAL().GetComprobante(UUID)
        If Comprobante Is Nothing Then
            MessageBox.Show(String.Format("No existe el comprobante {0}.", UUID), Caption, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            Return
        End If
        Using Viewer As New InvoiceXmlViewerForm(Comprobante)
            Viewer.ShowDialog()
        End Using
    End Sub

    Public Sub PerformDownloadCertificates()
        If New CLS_CertificadoBAL().DownloadCertificatesFromSAT() Then MessageBox.Show("Certificados descargados.", Caption)
    End Sub

    Public Sub perfromMailTemplateRulers()
        OptionNotAvailable()
    End Sub

    ''' <summary>The SAT's status of the CFDI whose UUID follows the option code.</summary>
    Public Sub PerformValidaContraSATClick(ByVal e As StartupEventArgs)
        If e.CommandLine.Count > 3 Then
            Call New CLS_Invoices().ValidarContraElSAT(e.CommandLine(3))
        Else
            MessageBox.Show("Falta parámetro", "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)
        End If
    End Sub

    ''' <summary>Runs ValidaNET's set-up on the project, its progress shown.</summary>
    Public Sub ExecuteValidaNETChk()
        Dim Setup As New CLS_ChkValidaNet
        Using Progress As New WinForms.xFrmProgress(Setup.ProgressTable)
            Progress.Show()
            Setup.ExecuteAssemblyBookStructure()
        End Using
        MessageBox.Show("Estructuras de ValidaNET verificadas.", Caption)
    End Sub

    Public Sub PerformBitacoraCFDI()
        Using LogWindow As New frmBitacoraCFDI
            LogWindow.ShowDialog()
        End Using
    End Sub

    Public Sub PerformParamValidaNET(ByVal Code As String)
        OptionNotAvailable()
    End Sub

    Public Sub VisualizarXMLPagosREC(ByVal ClaveMaster As String)
        OptionNotAvailable()
    End Sub

    Public Sub ExportarXMLRECPAG(ByVal ClaveMaster As String)
        OptionNotAvailable()
    End Sub

    Public Sub VisualizarRECPAG(ByVal ClaveMaster As String)
        OptionNotAvailable()
    End Sub

    Public Sub ExportarPDFRECPAG(ByVal ClaveMaster As String)
        OptionNotAvailable()
    End Sub

    Public Sub Import2GuartadaRECPAG(ByVal ClaveMaster As String)
        OptionNotAvailable()
    End Sub

    Public Sub ExportLinealRECPAG(ByVal ClaveMaster As String)
        OptionNotAvailable()
    End Sub

    Public Sub PerformSuppliersImport(ByVal Parameters As StringCollection)
        OptionNotAvailable()
    End Sub

    ''' <summary>Mails the administrator the received CFDs still waiting for their signatures.</summary>
    Public Sub PerformNotifyPendingCFD()
        Call New CLS_ImportCFDBAL().SendPendingCFDByMail()
    End Sub

    ''' <summary>
    ''' Mails the report of the received CFDs of a day: yesterday, or as many days back as the first
    ''' parameter says.
    ''' </summary>
    Public Sub PerformSendReceivedReports(ByVal Parameters As StringCollection, ByVal ReportType As CLS_ReceivedComprobanteDAO.TipoReporteRecibidos)
        Dim DaysBack As Integer = If(Parameters Is Nothing OrElse Parameters.Count = 0, 1, CInt(Parameters(0)))
        CLS_ReceivedComprobanteBAL.SendReceivedReport(Today.AddDays(-DaysBack), ReportType)
    End Sub

    ''' <summary>Points the configuration at the project (its system, Estuder and password databases).</summary>
    Public Function ChangeConfig99Connection(ByVal ProjectId As Integer) As Boolean
        Dim License As New CoreFoundation.Chk_Net.BusinessLayer.CLS_LicenseServiceProxy
        License.LicenseServiceActive()
        Dim Project As CoreFoundation.CHK_NET.EntityObjects.CLS_ProjectInfo = If(New CoreFoundation.Chk_Net.BusinessLayer.CLS_Project().GetProjectFromSys(ProjectId), License.GetProject(ProjectId))
        If Project Is Nothing OrElse Project.Id <= 0 Then Throw New Exception(String.Format("No existe el proyecto {0}.", ProjectId))
        With [GLOBAL].CONFIG
            .ProjectName = Project.ConfigurationName
            .ProjectCode = CStr(Project.Id)
            .SystemConnectionString = DataAccess.SqlHelper.BuildSQLConnectionString(Project.EbookServer, Project.EbookUser, Project.EbookPassword, Project.EbookDatabase)
            .EstuderConnectionString = DataAccess.SqlHelper.BuildSQLConnectionString(Project.EstuderServer, Project.EstuderUser, Project.EstuderPassword, Project.EstuderDatabase)
            .PassConnectionString = DataAccess.SqlHelper.BuildSQLConnectionString(Project.PasswordServer, Project.PasswordUser, Project.PasswordPassword, Project.PasswordDatabase)
            .CONN_STRING_SIST = .EstuderConnectionString
            .CONN_STRING_PASS = .PassConnectionString
            .CONN_STRING_BOOK = .SystemConnectionString
        End With
        Return True
    End Function

End Module
