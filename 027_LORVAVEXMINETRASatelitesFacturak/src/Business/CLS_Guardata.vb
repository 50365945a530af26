' Installs or refreshes the Guardata module's database objects, reports, menus and ribbon. The
' host calls ExecuteAssemblyBookStructure, which runs a fixed sequence of mostly get-or-create
' steps under a DevExpress wait form. That sequence covers catalogs, reports, subsets, default
' records, report functions, table alterations, indexes, CFDI references, menu, ribbon, background
' image, permissions and default registers. GetDefaultBookStruct separately lists every book
' structure the module owns, each tagged with m_AssemblyName. The menu and ribbon helpers look up
' an existing entry by caption or description before inserting, so a rerun reuses ids instead of
' adding rows. Two Guardata.Core classes are created by type name through NewGuardataCore.
Imports DevExpress.XtraSplashScreen
Imports System.Drawing.Imaging
Imports LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer
Imports LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer.Zalrevik
Imports LORVAVEX.MINETRA.CoreFoundation.Estuder.EntityObjects
Imports LORVAVEX.MINETRA.CoreFoundation.Estuder.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.InternalBooks
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.InternalBooks
Imports LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer.Complementos

Namespace Business
    ''' <summary>
    ''' Module entry class: the base CLS_AssemblyStructure drives it through the overrides, and
    ''' every private step below is reached only from ExecuteAssemblyBookStructure, except
    ''' InsertDefaultRegisters and the menu and ribbon helpers, which are also public.
    ''' </summary>
    Public Class CLS_Guardata
        Inherits CLS_AssemblyStructure

#Region "Atributes"
        ''' <summary>
        ''' AssemblyName
        ''' </summary>
        ''' <remarks></remarks>
        Public Const m_AssemblyName = "Guardata"
#End Region

#Region "General"

        ''' <summary>
        ''' Executes the assembly book structure.
        ''' </summary>
        Public Overrides Function ExecuteAssemblyBookStructure() As Integer
            ' Each step runs in order inside one Try, so the first failing step stops everything
            ' after it, and the Finally still closes the wait form.
            Try
                ' The base class work runs before any module-specific step.
                MyBase.ExecuteAssemblyBookStructure()
                ' Opens the DevExpress wait form on a new, never shown Form as owner, so progress
                ' is visible while the slow schema and index steps run.
                SplashScreenManager.ShowForm(New System.Windows.Forms.Form, GetType(WinForms.WaitForm1), True, True, False)
                ' SplashScreenManager.Default can be Nothing when no form was registered, so every
                ' later access to it is guarded the same way.
                If SplashScreenManager.Default IsNot Nothing Then
                    ' Shows the wait form only if it is not already visible, which avoids a second
                    ' open on top of one started by the ShowForm call.
                    If Not SplashScreenManager.Default.IsSplashFormVisible Then
                        SplashScreenManager.Default.ShowWaitForm()
                    End If
                    SplashScreenManager.Default.SetWaitFormDescription("Espere un momento por favor...")
                End If

                ' Alters the QR code field before any catalog or report step, so those later steps
                ' can rely on the altered column.
                CLS_QRCodeBAL.AlterTableFieldQRCode()
                ' Default catalogs (origins, voucher types, general configuration, groupings) are
                ' filled before the reports and subsets that are built on them.
                FillDefaultCatalogs()

                'Reports
                CreateReports()
                ' Creates the default subsets, including the payment subsets for "P" and "S" that
                ' receive their visual buttons there.
                SetAlterTables()
                ' Ensures the default integrator records exist for clients, suppliers and
                ' employees.
                FillDefaultDataBase()
                ' Checks the default report functions for receipts and the master table once the
                ' reports exist.
                CreateFormatReportTypes()

                ' Applies the master table alteration, then the log table alteration, each through
                ' its own new BAL instance.
                Dim MaestraBAL As New CLS_gMaestraBAL
                MaestraBAL.AltergMaestra()
                Dim BitacoraBAL As New CLS_BitacoraBAL
                BitacoraBAL.AltergBitacora()
                If SplashScreenManager.Default IsNot Nothing AndAlso SplashScreenManager.Default.IsSplashFormVisible Then
                    SplashScreenManager.Default.SetWaitFormDescription("Actualizando tablas...")
                End If

                ' Voucher table and product-supplier table alterations run before the indexes in
                ' CreateBooks, which are built on those tables.
                Dim ComprobanteBAL As New CLS_ComprobanteBAL
                ComprobanteBAL.AltergComprobante()
                Dim ProductSupplierBAL As New CoreFoundation.eBook.BusinessLayer.DefaultBooks.CLS_ProductSupplier
                ProductSupplierBAL.AltergProductSupplier()

                ' Builds the indexes. It opens and then closes the wait form itself, so the steps
                ' after it run without a visible wait form.
                CreateBooks()
                ' Calls this class's own private method, which writes CFDI_Id and IdBookReference
                ' into the book rows. It is not the voucher BAL method of the same name that
                ' CreateBooks calls.
                CreateIndexComprobanteCFDIRelacionado()

                'Menu
                CreateMenu()
                'Ribbon
                Ribbon()
                'Report Design
                BackgroundImageDesign()

                ' The Guardata module's rights (EGUARDA), which Guardata's windows read through Guardata.Core's class.
                Dim PermissionBAL As Object = NewGuardataCore("CLS_PermissionBAL")
                ' PermissionBAL is typed Object, so this call binds at run time; if the loaded
                ' Guardata.Core class has no such method, a MissingMemberException is raised here
                ' and rewrapped by the Catch.
                PermissionBAL.VerifyGuardataPermissions()

                ' Default document types and web service configuration are inserted last, after
                ' the menu, ribbon and permissions exist.
                InsertDefaultRegisters()
                ' 1 is the only value returned; any failure leaves through the Catch as an
                ' exception instead.
                Return 1

            Catch ex As Exception
                ' Rewraps with the message only, so the caller receives a plain Exception carrying
                ' the original text but not the original type or inner exception.
                Throw New Exception(ex.Message)
            Finally
                If SplashScreenManager.Default IsNot Nothing AndAlso SplashScreenManager.Default.IsSplashFormVisible Then
                    SplashScreenManager.Default.CloseWaitForm()
                End If
            End Try
        End Function

#End Region

#Region "Overrides"

        ''' <summary>
        ''' Gets the default book struct.
        ''' </summary>
        Public Overrides Function GetDefaultBookStruct() As List(Of CoreFoundation.eBook.BusinessLayer.CLS_BookStructure)
            ' The list order is the order of the Add calls. Each entry comes from a separate BAL
            ' and is tagged with m_AssemblyName, so the caller receives every structure this
            ' module declares.
            Dim BookList As New List(Of CoreFoundation.eBook.BusinessLayer.CLS_BookStructure)


            Dim BllBookComprobante As New CLS_ComprobanteBAL
            ' Voucher, log, master, observations and import failure structures come first, each
            ' built by a fresh BAL instance.
            BookList.Add(BllBookComprobante.GetBookStructure(m_AssemblyName))

            Dim DCLMAESTRA As New CLS_BitacoraBAL
            BookList.Add(DCLMAESTRA.GetBookStructure(m_AssemblyName))

            Dim MaestraBP As New CLS_gMaestraBAL
            BookList.Add(MaestraBP.GetBookStructure(m_AssemblyName))

            Dim ObservacionesBP As New CLS_gMaestraObservaciones_BAL
            BookList.Add(ObservacionesBP.GetBookStructure(m_AssemblyName))

            Dim FailBP As New CLS_gImportFail_BAL
            BookList.Add(FailBP.GetBookStructure(m_AssemblyName))

            Dim BLLCompania As New CoreFoundation.eBook.BusinessLayer.DefaultBooks.CLS_CompaniaBAL
            ' Company info uses a dedicated getter on the company BAL rather than
            ' GetBookStructure.
            BookList.Add(BLLCompania.GetCompanyInfoBookStructure(m_AssemblyName))

            Dim ConfiguracionBP As New CLS_AgrupacionesBAL
            BookList.Add(ConfiguracionBP.GetBookStructure(m_AssemblyName))

            Dim ctBP As New CLS_gTipoComprobante
            BookList.Add(ctBP.GetBookStructure(m_AssemblyName))

            Dim oBP As New CLS_gOrigen
            BookList.Add(oBP.GetBookStructure(m_AssemblyName))

            Dim GCBAL As New Guardata.Core.BusinessLayer.CLS_GeneralConfigBAL
            ' The general configuration structure comes from the Guardata.Core BAL referenced
            ' directly here, not created by name through NewGuardataCore.
            BookList.Add(GCBAL.GetBookStructure(m_AssemblyName))

            Dim FilesBp As New CLS_FilesAttachedBAL
            BookList.Add(FilesBp.GetBookStructure(m_AssemblyName))

            Dim recibosBAL1 As New CLS_ReciboBAL
            BookList.Add(recibosBAL1.GetBookStructure(m_AssemblyName))

            'Facturak plugins
            Dim PluginClient As New CoreFoundation.eBook.BusinessLayer.DefaultBooks.Client
            ' The client, product, supplier, product-supplier, employee and end-user employee
            ' structures come from the shared default books and are tagged with this module's
            ' name.
            BookList.Add(PluginClient.GetClientsBookStructure(m_AssemblyName))

            Dim ProductBL As New CoreFoundation.eBook.BusinessLayer.DefaultBooks.CLS_ProductBAL
            BookList.Add(ProductBL.GetBookStructure(m_AssemblyName))

            Dim SuppBLL As New CoreFoundation.eBook.BusinessLayer.DefaultBooks.CLS_SupplierBAL
            BookList.Add(SuppBLL.GetBookStructure(m_AssemblyName))

            Dim PSBLL As New CoreFoundation.eBook.BusinessLayer.DefaultBooks.CLS_ProductSupplier
            BookList.Add(PSBLL.GetBookStructure(m_AssemblyName))

            Dim BLLEmployee As New CoreFoundation.eBook.BusinessLayer.DefaultBooks.CLS_EmployeeBAL
            BookList.Add(BLLEmployee.GetEmployeeBookStructure(m_AssemblyName))


            'EndUserEmployee
            Dim BLLEndUserEmployee As New CoreFoundation.eBook.BusinessLayer.DefaultBooks.CLS_EndUserEmployeeBAL
            BookList.Add(BLLEndUserEmployee.GetEndUserEmployeeBookStructure(m_AssemblyName))

            Dim BLLProductTrabajador As New CoreFoundation.eBook.BusinessLayer.DefaultBooks.CLS_ProductTrabajadorBAL
            BookList.Add(BLLProductTrabajador.GetBookStructure(m_AssemblyName))

            Dim GC_BLL As New CLS_GruposComprobantesBAL
            BookList.Add(GC_BLL.GetBookStructure(m_AssemblyName))

            Dim GN_BLL As New CLS_GruposNombresBAL
            BookList.Add(GN_BLL.GetBookStructure(m_AssemblyName))

            Dim BLLUserSeries As New CLS_UserSerieBAL
            BookList.Add(BLLUserSeries.GetBookStructure(m_AssemblyName))

            Dim BLLUserSucursal As New CLS_UserSucursalBAL
            BookList.Add(BLLUserSucursal.GetBookStructure(m_AssemblyName))

            'Recepcion de Pagos
            Dim TrasladosBAL As New CLS_gTrasladosBAL
            ' Transfer and withholding structures for payment reception precede the six payment
            ' complement structures.
            BookList.Add(TrasladosBAL.GetBookStructure(m_AssemblyName))

            Dim RetencionesBAL As New CLS_gRetencionesBAL
            BookList.Add(RetencionesBAL.GetBookStructure(m_AssemblyName))

            Dim ComplementosPagosBal As New CLS_ComplementosPagosBAL
            BookList.Add(ComplementosPagosBal.GetBookStructure(m_AssemblyName))
            ' Each complement structure comes from its own numbered getter, GetBookStructure
            ' through GetBookStructure6, so these six calls add six distinct entries; one instance
            ' per call is created, although none is reused.
            Dim ComplementosPagosBal2 As New CLS_ComplementosPagosBAL
            BookList.Add(ComplementosPagosBal2.GetBookStructure2(m_AssemblyName))
            Dim ComplementosPagosBal3 As New CLS_ComplementosPagosBAL
            BookList.Add(ComplementosPagosBal3.GetBookStructure3(m_AssemblyName))
            Dim ComplementosPagosBal4 As New CLS_ComplementosPagosBAL
            BookList.Add(ComplementosPagosBal4.GetBookStructure4(m_AssemblyName))
            Dim ComplementosPagosBal5 As New CLS_ComplementosPagosBAL
            BookList.Add(ComplementosPagosBal5.GetBookStructure5(m_AssemblyName))
            Dim ComplementosPagosBal6 As New CLS_ComplementosPagosBAL
            BookList.Add(ComplementosPagosBal6.GetBookStructure6(m_AssemblyName))

            Dim ComConBAL As New CLS_ComConBAL
            BookList.Add(ComConBAL.GetBookStructure(m_AssemblyName))

            'QRCodeInfo
            Dim QRCBAL As New CLS_QRCodeBAL
            BookList.Add(QRCBAL.GetBookStructure(m_AssemblyName))

            Dim BBL As New CLS_gTipoDocumentoBAL
            BookList.Add(BBL.GetBookStructure(m_AssemblyName))

            Dim WsBal As New CLS_gConfiguracionWS_BAL
            BookList.Add(WsBal.GetBookStructure(m_AssemblyName))

            ' One foreign-trade BAL instance supplies three entries through its three getters,
            ' unlike the six complement instances above.
            Dim LAYOUTBAL As New CLS_gComercioExteriorBAL
            BookList.Add(LAYOUTBAL.GetBookStructure(m_AssemblyName))
            BookList.Add(LAYOUTBAL.GetBookStructure2(m_AssemblyName))
            BookList.Add(LAYOUTBAL.GetBookStructure3(m_AssemblyName))

            Dim ImportBal As New CLS_gConf_ImportVirtualBAL
            BookList.Add(ImportBal.GetBookStructure(m_AssemblyName))

            Dim SPBAL As New CLS_Conf_Import_SPBAL
            BookList.Add(SPBAL.GetBookStructure(m_AssemblyName))

            Dim multiempresaBAL As New CLS_gConfigMultiempresa_BAL
            ' The multi-company configuration structure and the two log structures (imports and
            ' multi-company) close the list.
            BookList.Add(multiempresaBAL.GetBookStructure(m_AssemblyName))

            Dim importBitacoraBAL As New CLS_BitacoraImportacion_BAL
            BookList.Add(importBitacoraBAL.GetBookStructure(m_AssemblyName))

            Dim bitacoraMultiempresaBAL As New CLS_BitacoraMultiempresa_BAL
            BookList.Add(bitacoraMultiempresaBAL.GetBookStructure(m_AssemblyName))

            ' The caller gets a new list on every call, so changing it does not affect later
            ' calls.
            Return BookList
        End Function


        ''' <summary>
        ''' Gets the assembly description.
        ''' </summary>
        Public Overrides Function GetAssemblyDescription() As String
            ' No description is supplied for this module; callers receive an empty string, not
            ' Nothing.
            Return String.Empty
        End Function

        ''' <summary>
        ''' Gets the assembly icon.
        ''' </summary>
        Public Overrides Function GetAssemblyIcon() As System.Drawing.Image
            ' No icon is supplied; callers receive Nothing and must handle the missing image.
            Return Nothing
        End Function

        ''' <summary>
        ''' Gets the name of the Assembly.
        ''' </summary>
        Public Overrides Function GetAssemblyName() As String
            ' Returns the same constant used as ProgramCode throughout, so the host and the stored
            ' rows agree on the module name.
            Return m_AssemblyName
        End Function

        ''' <summary>
        ''' Gets the assembly URL.
        ''' </summary>
        Public Overrides Function GetAssemblyUrl() As String
            ' No documentation URL is supplied; an empty string is returned.
            Return String.Empty
        End Function

        ''' <summary>
        ''' Create the Modules of the System.
        ''' </summary>
        Private Sub CreateMenu()
            ' Builds the menu tree top-down. Each parent id returned by CreateMenuItem becomes the
            ' ParentId of the entries beneath it, so a parent must be created or found before its
            ' children.
            Try
                Dim MenuBAL As CoreFoundation.Estuder.BusinessLayer.CLS_MENU
                Dim ParentMenu As New CoreFoundation.Estuder.EntityObjects.CLS_MenuInfo
                ' Menus is a snapshot taken once, before any insert. Entries created during this
                ' run are not added to it, so lookups within the run only see entries that existed
                ' beforehand.
                Dim Menus As List(Of CoreFoundation.Estuder.EntityObjects.CLS_MenuInfo)
                Dim ParentItem As Integer
                Dim OperationParent As Integer
                Dim SettingsItem As Integer
                Dim AlertsParent As Integer
                Dim DownloadsParent As Integer
                Dim IntegradorConfigInfo As CoreFoundation.eBook.EntityObjects.InternalBooks.CLS_IntegradorConfigInfo
                Dim IntegradorConfigId As Integer

                ' The snapshot is requested with this module's program code and ParentId 0; every
                ' later lookup searches only that list.
                ParentMenu.ProgramCode = m_AssemblyName
                ParentMenu.ParentId = 0

                MenuBAL = New CoreFoundation.Estuder.BusinessLayer.CLS_MENU
                Menus = MenuBAL.FindBy(ParentMenu)

                Dim ReportBAL As New CoreFoundation.eBook.BusinessLayer.CLS_ReportBAL
                Dim BookBal As New CoreFoundation.eBook.BusinessLayer.CLS_Book
                Dim SubSetBal As New CoreFoundation.eBook.BusinessLayer.InternalBooks.CLS_SubSet

                Dim IntegradorConfigBAL As New CoreFoundation.eBook.BusinessLayer.InternalBooks.CLS_IntegradorConfigBAL
                IntegradorConfigInfo = IntegradorConfigBAL.GetEntityObject("Integracion")

                ' Root item captioned with the module name at ParentId 0. "Operaciones en Linea"
                ' hangs under it, and "Importacion XML" under that.
                ParentItem = CreateMenuItem(MenuBAL, Menus, 0, m_AssemblyName, String.Empty, m_AssemblyName)
                OperationParent = CreateMenuItem(MenuBAL, Menus, ParentItem, "Operaciones en Linea", String.Empty, m_AssemblyName)
                SettingsItem = CreateMenuItem(MenuBAL, Menus, OperationParent, "Importacion XML", String.Empty, m_AssemblyName)

                'Operaciones en Linea
                CreateMenuOption(MenuBAL, Menus, SettingsItem, "Importador XML", String.Empty, "FormProcess", String.Format("{0}.dll", "CONTROLS"), "ImportadorXML", LORVAVEX.EVRERA.BusinessLayer.CLS_Image.ConvertImageToByteArray(My.Resources.xml_load, ImageFormat.Png), String.Empty, m_AssemblyName)
                ' Options whose AssemblyPath is a dll name (CONTROLS.dll or EXPORTER.dll, built
                ' with String.Format) pass the option key such as "ExportadorXML" as Parameters.
                ' Others pass the bare "CONTROLS" or "Classes".
                CreateMenuOption(MenuBAL, Menus, SettingsItem, "Exportador XML", String.Empty, "FormProcess", String.Format("{0}.dll", "EXPORTER"), "ExportadorXML", LORVAVEX.EVRERA.BusinessLayer.CLS_Image.ConvertImageToByteArray(My.Resources.exportacionXML, ImageFormat.Png), String.Empty, m_AssemblyName)
                CreateMenuOption(MenuBAL, Menus, SettingsItem, "Exportador CMS", String.Empty, "FormProcess", String.Format("{0}.dll", "CONTROLS"), "ExportadorCMS", LORVAVEX.EVRERA.BusinessLayer.CLS_Image.ConvertImageToByteArray(My.Resources.sap_16x16, ImageFormat.Png), String.Empty, m_AssemblyName)

                'Alertas
                AlertsParent = CreateMenuItem(MenuBAL, Menus, OperationParent, "Alertas", String.Empty, m_AssemblyName)
                ' Lookup is by caption only, not by parent. "Importador XML" and "Exportador XML"
                ' were already requested under SettingsItem, so on a rerun both calls return the
                ' id found for that caption. On a first run both are inserted, because neither is
                ' in the snapshot.
                CreateMenuOption(MenuBAL, Menus, AlertsParent, "Importador XML", String.Empty, "FormProcess", String.Format("{0}.dll", "CONTROLS"), "ImportadorXML", LORVAVEX.EVRERA.BusinessLayer.CLS_Image.ConvertImageToByteArray(My.Resources.xml_load, ImageFormat.Png), String.Empty, m_AssemblyName)
                CreateMenuOption(MenuBAL, Menus, AlertsParent, "Exportador XML", String.Empty, "FormProcess", String.Format("{0}.dll", "EXPORTER"), "ExportadorXML", LORVAVEX.EVRERA.BusinessLayer.CLS_Image.ConvertImageToByteArray(My.Resources.exportacionXML, ImageFormat.Png), String.Empty, m_AssemblyName)
                ' The one-letter captions "S" and "P" are matched exactly by the ribbon group
                ' "Operaciones en Linea", which finds menu options by caption.
                CreateMenuOption(MenuBAL, Menus, AlertsParent, "S", String.Empty, "FormProcess", "Classes", "RecepcionPagosS", LORVAVEX.EVRERA.BusinessLayer.CLS_Image.ConvertImageToByteArray(My.Resources.supplier_products_16x16, ImageFormat.Png), String.Empty, m_AssemblyName)
                CreateMenuOption(MenuBAL, Menus, AlertsParent, "P", String.Empty, "FormProcess", "Classes", "RecepcionPagosP", LORVAVEX.EVRERA.BusinessLayer.CLS_Image.ConvertImageToByteArray(My.Resources.supplier_products_16x16, ImageFormat.Png), String.Empty, m_AssemblyName)
                IntegradorConfigId = IntegradorConfigInfo.Id
                CreateMenuOption(MenuBAL, Menus, AlertsParent, "Integrador", String.Empty, "FormLogicProcess", "Integracion", String.Format("IdIntegrador={0}", IntegradorConfigId.ToString()), LORVAVEX.EVRERA.BusinessLayer.CLS_Image.ConvertImageToByteArray(My.Resources.supplier_products_16x16, ImageFormat.Png), String.Empty, m_AssemblyName)
                CreateMenuOption(MenuBAL, Menus, AlertsParent, "Reposicion de Empleados", String.Empty, "FormProcess", "CONTROLS", "ReposicionEmpleado", LORVAVEX.EVRERA.BusinessLayer.CLS_Image.ConvertImageToByteArray(My.Resources.manage_file_folder_16x16, ImageFormat.Png), String.Empty, m_AssemblyName)
                CreateMenuOption(MenuBAL, Menus, AlertsParent, "Agendador de Tareas", String.Empty, "FormProcess", "CONTROLS", "AgendadorTareas", LORVAVEX.EVRERA.BusinessLayer.CLS_Image.ConvertImageToByteArray(My.Resources.manage_file_folder_16x16, ImageFormat.Png), String.Empty, m_AssemblyName)
                CreateMenuOption(MenuBAL, Menus, AlertsParent, "Reportes Facturak", String.Empty, "FormProcess", "CONTROLS", "ReportesFacturak", LORVAVEX.EVRERA.BusinessLayer.CLS_Image.ConvertImageToByteArray(My.Resources.manage_file_folder_16x16, ImageFormat.Png), String.Empty, m_AssemblyName)

                'Download
                DownloadsParent = CreateMenuItem(MenuBAL, Menus, OperationParent, "Descargas", String.Empty, m_AssemblyName)
                CreateMenuOption(MenuBAL, Menus, DownloadsParent, "Descarga Masiva", String.Empty, "FormProcess", "CONTROLS", "DescargaMasiva", LORVAVEX.EVRERA.BusinessLayer.CLS_Image.ConvertImageToByteArray(My.Resources.files_download_16x16, ImageFormat.Png), String.Empty, m_AssemblyName)

                'Procesos
                Dim ConfiguracionItem, ProcessMenu, AdministrationMenu As Integer
                ' AccountingMenu holds the id of the "Procesos" item; "Comprobantes" is created
                ' beneath it and receives the processing options.
                Dim AccountingMenu As Integer = CreateMenuItem(MenuBAL, Menus, ParentItem, "Procesos", String.Empty, m_AssemblyName)
                ProcessMenu = CreateMenuItem(MenuBAL, Menus, AccountingMenu, "Comprobantes", String.Empty, m_AssemblyName)
                ' Captions such as "Bandeja de Proceso", "Timbrador CFDI", "Procesador CFDI",
                ' "Administrador de Documentos", "Archivos Adjuntos" and "Maestra" are looked up
                ' again verbatim by Ribbon, so renaming one here requires the same change there.
                CreateMenuOption(MenuBAL, Menus, ProcessMenu, "Bandeja de Proceso", String.Empty, "FormProcess", "CONTROLS", "Bandeja_de_Proceso", LORVAVEX.EVRERA.BusinessLayer.CLS_Image.ConvertImageToByteArray(My.Resources.cfdi_stamp_16x16, ImageFormat.Png), String.Empty, m_AssemblyName)
                CreateMenuOption(MenuBAL, Menus, ProcessMenu, "Timbrador CFDI", String.Empty, "FormProcess", "CONTROLS", "TimbradorCFDI", LORVAVEX.EVRERA.BusinessLayer.CLS_Image.ConvertImageToByteArray(My.Resources.files_attached_16x16, ImageFormat.Png), String.Empty, m_AssemblyName)
                CreateMenuOption(MenuBAL, Menus, ProcessMenu, "Validador CFDI", String.Empty, "FormProcess", "CONTROLS", "ValidadorCFDI", LORVAVEX.EVRERA.BusinessLayer.CLS_Image.ConvertImageToByteArray(My.Resources.files_attached_16x16, ImageFormat.Png), String.Empty, m_AssemblyName)
                CreateMenuOption(MenuBAL, Menus, ProcessMenu, "Procesador CFDI", String.Empty, "FormProcess", "Classes", "ProcesadorCFDI", LORVAVEX.EVRERA.BusinessLayer.CLS_Image.ConvertImageToByteArray(My.Resources.files_attached_16x16, ImageFormat.Png), String.Empty, m_AssemblyName)
                CreateMenuOption(MenuBAL, Menus, ProcessMenu, "Certificador", String.Empty, "FormProcess", "CONTROLS", "CERTIFICADOR", LORVAVEX.EVRERA.BusinessLayer.CLS_Image.ConvertImageToByteArray(My.Resources.Lock_16x16, ImageFormat.Png), String.Empty, m_AssemblyName)
                CreateMenuOption(MenuBAL, Menus, ProcessMenu, "Acuse Deshacer", String.Empty, "FormProcess", "CONTROLS", "ACUSEDESHACER", LORVAVEX.EVRERA.BusinessLayer.CLS_Image.ConvertImageToByteArray(My.Resources.Lock_16x16, ImageFormat.Png), String.Empty, m_AssemblyName)
                CreateMenuOption(MenuBAL, Menus, ProcessMenu, "Descarga de Acuses", String.Empty, "FormProcess", "CONTROLS", "DescargaAcuses", LORVAVEX.EVRERA.BusinessLayer.CLS_Image.ConvertImageToByteArray(My.Resources.pfx_download_24x24, ImageFormat.Png), String.Empty, m_AssemblyName)
                CreateMenuOption(MenuBAL, Menus, ProcessMenu, "Administrador de Documentos", String.Empty, "FormProcess", "CONTROLS", "AdministradorDocumentos", LORVAVEX.EVRERA.BusinessLayer.CLS_Image.ConvertImageToByteArray(My.Resources.data_16x16, ImageFormat.Png), String.Empty, m_AssemblyName)
                CreateMenuOption(MenuBAL, Menus, ProcessMenu, "Archivos Adjuntos", String.Empty, "FormProcess", "CONTROLS", "ArchivosAdjuntos", LORVAVEX.EVRERA.BusinessLayer.CLS_Image.ConvertImageToByteArray(My.Resources.data_16x16, ImageFormat.Png), String.Empty, m_AssemblyName)
                CreateMenuOption(MenuBAL, Menus, ProcessMenu, "Maestra", String.Empty, "FormProcess", "Classes", "MaestraProcess", LORVAVEX.EVRERA.BusinessLayer.CLS_Image.ConvertImageToByteArray(My.Resources.maestra_16x16, ImageFormat.Png), String.Empty, m_AssemblyName)

                'Configuracion
                ConfiguracionItem = CreateMenuItem(MenuBAL, Menus, ParentItem, "Configuracion", String.Empty, m_AssemblyName)
                CreateMenuOption(MenuBAL, Menus, ConfiguracionItem, "Configuracion de reportes", String.Empty, "FormProcess", "CONTROLS", "ConfigReportes", LORVAVEX.EVRERA.BusinessLayer.CLS_Image.ConvertImageToByteArray(My.Resources.configuration_16x16, ImageFormat.Png), String.Empty, m_AssemblyName)

                'Administracion
                AdministrationMenu = CreateMenuItem(MenuBAL, Menus, ConfiguracionItem, "Administracion", String.Empty, m_AssemblyName)
                CreateMenuOption(MenuBAL, Menus, AdministrationMenu, "Cuentas", String.Empty, "FormProcess", "CONTROLS", "CuentasProcess", LORVAVEX.EVRERA.BusinessLayer.CLS_Image.ConvertImageToByteArray(My.Resources.configuration_16x16, ImageFormat.Png), String.Empty, m_AssemblyName)
                CreateMenuOption(MenuBAL, Menus, AdministrationMenu, "Series y Sucursales", String.Empty, "FormProcess", "CONTROLS", "SeriesSucur", LORVAVEX.EVRERA.BusinessLayer.CLS_Image.ConvertImageToByteArray(My.Resources.configuration_16x16, ImageFormat.Png), String.Empty, m_AssemblyName)

                'Catalogs
                Dim CatalogsMenu As Integer = CreateMenuItem(MenuBAL, Menus, ConfiguracionItem, "Catalogos", String.Empty, m_AssemblyName)
                CreateMenuOption(MenuBAL, Menus, CatalogsMenu, "Entidades", String.Empty, "FormProcess", "Classes", "Entidades_", LORVAVEX.EVRERA.BusinessLayer.CLS_Image.ConvertImageToByteArray(My.Resources.configuration_16x16, ImageFormat.Png), String.Empty, m_AssemblyName)

                'Reports
                CreateMenuOption(MenuBAL, Menus, ConfiguracionItem, "Resumen Mensual", String.Empty, "FormProcess", "CONTROLS", "ResumenMensual", LORVAVEX.EVRERA.BusinessLayer.CLS_Image.ConvertImageToByteArray(My.Resources.manage_file_folder_16x16, ImageFormat.Png), String.Empty, m_AssemblyName)
                CreateMenuOption(MenuBAL, Menus, ConfiguracionItem, "Resumen Anual", String.Empty, "FormProcess", "CONTROLS", "ResumenAnual", LORVAVEX.EVRERA.BusinessLayer.CLS_Image.ConvertImageToByteArray(My.Resources.manage_file_folder_16x16, ImageFormat.Png), String.Empty, m_AssemblyName)
                CreateMenuOption(MenuBAL, Menus, ConfiguracionItem, "Resumen Mensual Cancelados", String.Empty, "FormProcess", "CONTROLS", "ResumenMensualCancelados", LORVAVEX.EVRERA.BusinessLayer.CLS_Image.ConvertImageToByteArray(My.Resources.manage_file_folder_16x16, ImageFormat.Png), String.Empty, m_AssemblyName)
                CreateMenuOption(MenuBAL, Menus, ConfiguracionItem, "Ventas por Cliente", String.Empty, "FormProcess", "CONTROLS", "VentasCliente", LORVAVEX.EVRERA.BusinessLayer.CLS_Image.ConvertImageToByteArray(My.Resources.manage_file_folder_16x16, ImageFormat.Png), String.Empty, m_AssemblyName)
                CreateMenuOption(MenuBAL, Menus, ConfiguracionItem, "Compras por Proveedor", String.Empty, "FormProcess", "CONTROLS", "ComprasProveedor", LORVAVEX.EVRERA.BusinessLayer.CLS_Image.ConvertImageToByteArray(My.Resources.manage_file_folder_16x16, ImageFormat.Png), String.Empty, m_AssemblyName)
                CreateMenuOption(MenuBAL, Menus, ConfiguracionItem, "Compras por Producto", String.Empty, "FormProcess", "CONTROLS", "ComprasProducto", LORVAVEX.EVRERA.BusinessLayer.CLS_Image.ConvertImageToByteArray(My.Resources.manage_file_folder_16x16, ImageFormat.Png), String.Empty, m_AssemblyName)
                CreateMenuOption(MenuBAL, Menus, ConfiguracionItem, "Ventas por Producto", String.Empty, "FormProcess", "CONTROLS", "VentasProducto", LORVAVEX.EVRERA.BusinessLayer.CLS_Image.ConvertImageToByteArray(My.Resources.manage_file_folder_16x16, ImageFormat.Png), String.Empty, m_AssemblyName)
                CreateMenuOption(MenuBAL, Menus, ConfiguracionItem, "Facturas Duplicadas", String.Empty, "FormProcess", "CONTROLS", "FacturasDuplicadas", LORVAVEX.EVRERA.BusinessLayer.CLS_Image.ConvertImageToByteArray(My.Resources.manage_file_folder_16x16, ImageFormat.Png), String.Empty, m_AssemblyName)
                CreateMenuOption(MenuBAL, Menus, ConfiguracionItem, "Ventas Anual", String.Empty, "FormProcess", "CONTROLS", "VentasAnual", LORVAVEX.EVRERA.BusinessLayer.CLS_Image.ConvertImageToByteArray(My.Resources.manage_file_folder_16x16, ImageFormat.Png), String.Empty, m_AssemblyName)
                CreateMenuOption(MenuBAL, Menus, ConfiguracionItem, "Compras Anual", String.Empty, "FormProcess", "CONTROLS", "ComprasAnual", LORVAVEX.EVRERA.BusinessLayer.CLS_Image.ConvertImageToByteArray(My.Resources.manage_file_folder_16x16, ImageFormat.Png), String.Empty, m_AssemblyName)
                CreateMenuOption(MenuBAL, Menus, ConfiguracionItem, "Ingresos vs Egresos", String.Empty, "FormProcess", "CONTROLS", "IngresosVsEgresos", LORVAVEX.EVRERA.BusinessLayer.CLS_Image.ConvertImageToByteArray(My.Resources.manage_file_folder_16x16, ImageFormat.Png), String.Empty, m_AssemblyName)

                'Plantillas
                Dim TemplatesMenu As Integer = CreateMenuItem(MenuBAL, Menus, ParentItem, "Plantillas de datos", String.Empty, m_AssemblyName)
                ' The templates option is the only one created with no icon (Nothing).
                CreateMenuOption(MenuBAL, Menus, TemplatesMenu, "Plantillas", String.Empty, "FormProcess", "CONTROLS", "BookTemplate", Nothing, String.Empty, m_AssemblyName)

            Catch ex As Exception
                ' Any failure, including the missing integrator record, surfaces with only its
                ' message.
                Throw New Exception(ex.Message)
            End Try
        End Sub

        ''' <summary>
        ''' Configura la nueva imagen de fondo del diseñador.
        ''' </summary>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Private Function BackgroundImageDesign() As Boolean
            ' The file name is resolved against Environment.CurrentDirectory, so the path depends
            ' on the process working directory, not on the executable location.
            Dim pathFile As String = "Background.png"
            Dim pathLocation As String = IO.Path.Combine(Environment.CurrentDirectory, pathFile)
            Dim ClientConfiguration As CoreFoundation.Estuder.BusinessLayer.CLS_ClientConfiguration
            Dim bit As Byte()
            Try
                ' The embedded image is written only when no file exists at that path, so an
                ' existing Background.png there is kept and installed as is.
                If Not System.IO.File.Exists(pathLocation) Then
                    bit = LORVAVEX.EVRERA.BusinessLayer.CLS_Image.ConvertImageToByteArray(My.Resources.eFcaturas2022, ImageFormat.Png)
                    LORVAVEX.EVRERA.BusinessLayer.CLS_FileAccess.WriteFile(pathLocation, bit)
                End If

                ClientConfiguration = New CoreFoundation.Estuder.BusinessLayer.CLS_ClientConfiguration
                ' The installed image is always the file at pathLocation, whether just written or
                ' already present.
                ClientConfiguration.InstallBackgroundImage(pathLocation)

                Return True
            Catch ex As Exception
                ' The error message names the target path, which shows which working directory was
                ' used.
                Throw New Exception(String.Format("Error intentando crear el archivo {0}, error: {1}", pathLocation, ex.Message))
            End Try
        End Function


        ''' <summary>
        ''' Crea el rivbon del programa.
        ''' </summary>
        Private Sub Ribbon()
            ' dtRibbon is read once, before the Try, and every lookup below searches this
            ' snapshot; rows inserted during the run are not added to it.
            Dim RibbonConfigurationBAL As New CoreFoundation.Estuder.BusinessLayer.CLS_RibbonConfiguration
            Dim dtRibbon As DataTable = RibbonConfigurationBAL.GetSimpleTable()
            Try
                ' Top-level label for the module, found by description, type and program code, or
                ' inserted.
                Dim IdFile As Integer = CreateRibbonItem(m_AssemblyName, RibbonConfigurationBAL, dtRibbon)
                ' Stamps the program code on the label's children both in the snapshot and in the
                ' Ribbon table. Lookups filter on CodigoPrograma, so this must run before the
                ' group lookups to let child rows with a missing code be found.
                RibbonFixProgramCode(IdFile, dtRibbon)
                ' Each group is a Groups item under the label. Its id becomes the parent of the
                ' items that CreateBooksItem adds from the list that follows.
                Dim IdGroup As Integer = CreateRibbonItem("Procesos", IdFile, RibbonConfigurationBAL, dtRibbon)

                Dim BooksList As List(Of String) = New List(Of String)
                ' Each string must equal a menu option caption created in CreateMenu; an unmatched
                ' caption makes CreateBooksItem fail on an empty selection.
                BooksList.Add("Exportador CMS")
                BooksList.Add("Bandeja de Proceso")
                BooksList.Add("Timbrador CFDI")
                BooksList.Add("Maestra")
                BooksList.Add("Configuracion de reportes")
                BooksList.Add("Resumen Mensual")

                CreateBooksItem(BooksList, IdGroup, RibbonConfigurationBAL, dtRibbon)

                ' IdGroup is reused for each group in turn; each list is rebuilt as a new List
                ' before it is passed.
                IdGroup = CreateRibbonItem("Catalogos", IdFile, RibbonConfigurationBAL, dtRibbon)
                BooksList = New List(Of String)
                BooksList.Add("Procesador CFDI")
                BooksList.Add("Entidades")
                BooksList.Add("Administrador de Documentos")
                BooksList.Add("Archivos Adjuntos")

                CreateBooksItem(BooksList, IdGroup, RibbonConfigurationBAL, dtRibbon)

                IdGroup = CreateRibbonItem("Administracion", IdFile, RibbonConfigurationBAL, dtRibbon)
                BooksList = New List(Of String)
                BooksList.Add("Validador CFDI")

                CreateBooksItem(BooksList, IdGroup, RibbonConfigurationBAL, dtRibbon)

                ' Group for online operations; its captions include the one-letter "S" and "P"
                ' options and "Integrador", whose parameters carry the integrator id.
                IdGroup = CreateRibbonItem("Operaciones en Linea", IdFile, RibbonConfigurationBAL, dtRibbon)
                BooksList = New List(Of String)
                BooksList.Add("S")
                BooksList.Add("P")
                BooksList.Add("Integrador")
                BooksList.Add("Reposicion de Empleados")
                BooksList.Add("Agendador de Tareas")
                BooksList.Add("Reportes Facturak")

                CreateBooksItem(BooksList, IdGroup, RibbonConfigurationBAL, dtRibbon)

            Catch ex As Exception
                ' Rewraps with the message only, as the other steps do.
                Throw New Exception(ex.Message)
            End Try
        End Sub

        ''' <summary>
        ''' Fills the default catalogs.
        ''' </summary>
        Private Sub FillDefaultCatalogs()
            ' Four catalogs are filled in sequence with no local Try, so a failure propagates to
            ' ExecuteAssemblyBookStructure's Catch and later catalogs are skipped.
            Dim OrigenBAL As New CLS_gOrigen
            OrigenBAL.FillDefaulDataBase()
            Dim TipoComprobanteBAL As New CLS_gTipoComprobante
            TipoComprobanteBAL.FillDefaulDataBase()
            Dim GeneralConfigBAL As New Guardata.Core.BusinessLayer.CLS_GeneralConfigBAL
            GeneralConfigBAL.FillDefaulDataBase()
            Dim AgrupacionesBAL As New CLS_AgrupacionesBAL
            AgrupacionesBAL.FillDefaulDataBase()
        End Sub

        ''' <summary>
        ''' Creates the default subsets.
        ''' </summary>
        Private Sub SetAlterTables()
            ' Gets or creates the subsets the module needs; the comment above calls them default
            ' subsets, and the method name does not reflect it.
            Try
                'Bitacora
                Dim BitacoraBAL As New CLS_BitacoraBAL
                ' Log subset, requested with 0 as its argument.
                BitacoraBAL.GetOrCreateBitacoraSubset(0)

                'Client
                Dim eBLL As New CLS_AdditionalComponentsBAL.eClient
                ' Each nested class of CLS_AdditionalComponentsBAL gets or creates the default
                ' subset for its entity: client, product, supplier, product-supplier, worker and
                ' product-worker.
                eBLL.GetOrCreateDefaultSubset()
                'Product
                Dim ePBLL As New CLS_AdditionalComponentsBAL.eProduct
                ePBLL.GetOrCreateDefaultSubset()
                'Supplier
                Dim eSuppBLL As New CLS_AdditionalComponentsBAL.eSupplier
                eSuppBLL.GetOrCreateDefaultSubset()

                Dim ePSBLL As New CLS_AdditionalComponentsBAL.eProductSupplier
                ePSBLL.GetOrCreateDefaultSubset()

                Dim BLLEmployee As New CLS_AdditionalComponentsBAL.eTrabajador
                BLLEmployee.GetOrCreateDefaultSubset()

                Dim BLLProductTrabajador As New CLS_AdditionalComponentsBAL.eProductTrabajador
                BLLProductTrabajador.GetOrCreateDefaultSubset()

                Dim BLLGenericGetRecepcionPagosSC As New CLS_RecepcionPagosBAL
                ' The generic payments subsets are requested once for "P" and once for "S". Their
                ' returned objects are used next, so a Nothing result fails when .Id is read.
                Dim SubsetComplemento1 = BLLGenericGetRecepcionPagosSC.GetOrCreateSubsetGenericPagosProveedoresClientes(0, "P")
                Dim SubsetComplemento2 = BLLGenericGetRecepcionPagosSC.GetOrCreateSubsetGenericPagosProveedoresClientes(0, "S")

                ' Visual buttons are added to each payments subset by its Id, only after both
                ' subsets exist.
                BLLGenericGetRecepcionPagosSC.AddBotonesVisualesToSubsetPagosProveedoresClientes(SubsetComplemento1.Id, 0)
                BLLGenericGetRecepcionPagosSC.AddBotonesVisualesToSubsetPagosProveedoresClientes(SubsetComplemento2.Id, 0)

                Dim bitacoraMutlisempresaBAL As New CLS_BitacoraMultiempresa_BAL
                ' Multi-company log subset, whose reports are created in CreateReports.
                bitacoraMutlisempresaBAL.GetOrCreateSubsetGenericBitacoraMultiempresa()


            Catch ex As Exception
                ' Throw ex rethrows the caught exception object unchanged in type and message.
                Throw ex
            End Try
        End Sub

        ''' <summary>
        ''' Creates the indexes.
        ''' </summary>
        Private Sub CreateBooks()
            ' Creates the indexes that the voucher, receipt, master and product queries use, each
            ' behind a progress message.
            Dim ProductBAL As CoreFoundation.eBook.BusinessLayer.DefaultBooks.CLS_ProductBAL
            Try
                ' Opens its own wait form. Its Finally closes that shared form, and the caller's
                ' later description updates are skipped because it is no longer visible.
                SplashScreenManager.ShowForm(New System.Windows.Forms.Form, GetType(WinForms.WaitForm1), True, True, False)
                If SplashScreenManager.Default IsNot Nothing Then
                    If Not SplashScreenManager.Default.IsSplashFormVisible Then
                        SplashScreenManager.Default.ShowWaitForm()
                    End If
                    SplashScreenManager.Default.SetWaitFormDescription("Espere un momento por favor...")
                End If

                'CATALOGOS
                Dim ComprobanteBal As New CLS_ComprobanteBAL
                ' The master id index is created before the CFDI related-voucher index on the same
                ' BAL instance.
                ComprobanteBal.CreateIdgMaestraIndex()
                If SplashScreenManager.Default IsNot Nothing AndAlso SplashScreenManager.Default.IsSplashFormVisible Then
                    SplashScreenManager.Default.SetWaitFormDescription("Creando indices de comprobantes...")
                End If
                ComprobanteBal.CreateIndexComprobanteCFDIRelacionado()

                Dim ReciboBAL As New CLS_ReciboBAL
                ' Receipt indexes on voucher id and payroll key.
                ReciboBAL.CreateIdComprobanteIndex()
                ReciboBAL.CreateClaveNominaIndex()

                'ACTUALIZACION PARA NM PARA OPTIMIZAR COMPROBANTES
                Dim MaestraBAL As New CLS_gMaestraBAL
                ProductBAL = New CoreFoundation.eBook.BusinessLayer.DefaultBooks.CLS_ProductBAL
                If SplashScreenManager.Default IsNot Nothing AndAlso SplashScreenManager.Default.IsSplashFormVisible Then
                    SplashScreenManager.Default.SetWaitFormDescription("Creando indice de resumen anual...")
                End If
                ' The annual summary, imported voucher and paid voucher indexes are created in
                ' that order on the master table.
                MaestraBAL.CreateResumenAnualIndex()
                If SplashScreenManager.Default IsNot Nothing AndAlso SplashScreenManager.Default.IsSplashFormVisible Then
                    SplashScreenManager.Default.SetWaitFormDescription("Creando indice de comprobantes importados...")
                End If
                MaestraBAL.CreateComprobantesImportadosIndex()
                If SplashScreenManager.Default IsNot Nothing AndAlso SplashScreenManager.Default.IsSplashFormVisible Then
                    SplashScreenManager.Default.SetWaitFormDescription("Creando indice de comprobantes con pago...")
                End If
                MaestraBAL.CreateComprobantesConPagoIndex()
                If SplashScreenManager.Default IsNot Nothing AndAlso SplashScreenManager.Default.IsSplashFormVisible Then
                    SplashScreenManager.Default.SetWaitFormDescription("Espere mientras se Importan los Productos...")
                End If
                ' The product index call takes the book connection string explicitly, unlike the
                ' other index calls.
                ProductBAL.CreateIndexProductosNUM_DOCAndClave(LORVAVEX.EVRERA.[GLOBAL].CONFIG.CONN_STRING_BOOK)

            Catch ex As Exception
                Throw ex
            Finally
                ' Closes the wait form only if visible, so it also runs cleanly when the form was
                ' never shown.
                If SplashScreenManager.Default IsNot Nothing AndAlso SplashScreenManager.Default.IsSplashFormVisible Then
                    SplashScreenManager.Default.CloseWaitForm()
                End If
            End Try
        End Sub

        ''' <summary>
        ''' Creates the default reports.
        ''' </summary>
        Private Sub CreateReports()
            Dim MaestraFields As Entity.CLS_gMaestraInfo.FieldNames
            Dim ComprobanteFields As Entity.CLS_gComprobanteInfo.FieldNames
            Dim DetalleFields As Entity.CLS_gComprobanteDetalleInfo.FieldNames
            Dim PagoFields As Entity.CLS_Pago.FieldNames
            Dim DoctoFields As Entity.CLS_DoctoRelacionado.FieldNames
            Dim ReciboFields As Entity.CLS_ReciboInfo.FieldNames

            Dim ComprobanteBAL As New CLS_ComprobanteBAL
            ' Default print formats for vouchers and receipts are got or created before any
            ' report.
            ComprobanteBAL.GetOrCreateDefaultFormatPrint()
            Dim ReciboBAL As New CLS_ReciboBAL
            ReciboBAL.GetOrCreateDefaultFormatPrint()

            Dim MaestraBAL As New CLS_gMaestraBAL
            ' The summaries are Guardata.Core's: it saves them with their scripts under the names whose procedures
            ' Guardata's windows read (GAD, GAK).
            Dim GuardataMaestraBAL As Object = NewGuardataCore("CLS_gMaestraBAL")
            GuardataMaestraBAL.GetOrCreateResumenMensual()
            GuardataMaestraBAL.GetOrCreateResumenAnual()
            GuardataMaestraBAL.GetOrCreateResumenMensualCancelados()
            ' Generic payments report, built by the local master BAL.
            MaestraBAL.GetOrCreateGetGenericPayments(0)

            MaestraFields = New Entity.CLS_gMaestraInfo.FieldNames
            ComprobanteFields = New Entity.CLS_gComprobanteInfo.FieldNames
            DetalleFields = New Entity.CLS_gComprobanteDetalleInfo.FieldNames
            ReciboFields = New Entity.CLS_ReciboInfo.FieldNames
            PagoFields = New Entity.CLS_Pago.FieldNames
            DoctoFields = New Entity.CLS_DoctoRelacionado.FieldNames

            'Facturas Reportes
            MaestraBAL.GetOrCreateGetGenericRecibosDuplicados(0, MaestraFields, ComprobanteFields, ReciboFields)
            MaestraBAL.GetOrCreateGetGenericGetNominaExcel(0, MaestraFields, ComprobanteFields, ReciboFields)
            ' Supplier/client payment reports are created for "P" and for "S", the same pair used
            ' for the subsets in SetAlterTables.
            MaestraBAL.GetOrCreateGenericPagosProveedoresClientes(0, "P", MaestraFields, PagoFields, DoctoFields)
            MaestraBAL.GetOrCreateGenericPagosProveedoresClientes(0, "S", MaestraFields, PagoFields, DoctoFields)
            MaestraBAL.GetOrCreateResumenAnualPagosG()
            ' GerCreateGenericComprobantes is called under that exact name; it takes the master
            ' and voucher field holders.
            MaestraBAL.GerCreateGenericComprobantes(0, MaestraFields, ComprobanteFields)

            MaestraBAL.GetOrCreateGetReporteFacturasDetallado(0, MaestraFields, ComprobanteFields, DetalleFields)
            MaestraBAL.GetOrCreateGetReporteFacturasResumen(0, MaestraFields, ComprobanteFields)

            ' Per-client, per-supplier and per-product reports; the calls ending in _100 differ in
            ' which field holders they take.
            MaestraBAL.GetOrCreateGetReporteGetVentasCliente_100(0, MaestraFields, ComprobanteFields)
            MaestraBAL.GetOrCreateGetReporteGetComprasProveedor_100(0, MaestraFields, ComprobanteFields)
            MaestraBAL.GetOrCreateGetReporteGetComprasProducto_100(0, MaestraFields, ComprobanteFields, DetalleFields)
            MaestraBAL.GetOrCreateGetReporteGetVentasProducto_100(0, MaestraFields)
            MaestraBAL.GetOrCreateGetReporteGetFacturasDuplicadas(0, MaestraFields)

            MaestraBAL.GetOrCreateGetReporteVentasAnualGeneric(0, MaestraFields, ComprobanteFields)
            MaestraBAL.GetOrCreateGetReporteComprasAnualGeneric(0, MaestraFields, ComprobanteFields)

            ' Generic 80/20 reports for client sales and for supplier and product purchases, then
            ' the income-versus-expense report.
            MaestraBAL.GetOrCreateReportVentasCliente8020Generic(0, MaestraFields)
            MaestraBAL.GetOrCreateReportComprasProveedores8020Generic(0, MaestraFields, ComprobanteFields)
            MaestraBAL.GetOrCreateReportComprasProductos8020Generic(0, MaestraFields, ComprobanteFields, DetalleFields)
            MaestraBAL.GetOrCreateReportIngresosVsEgresosGeneric(0)

            'DashBoard
            MaestraBAL.GetOrCreateReportVentasProducto8020Generic(0, MaestraFields, DetalleFields)
            MaestraBAL.GetOrCreateReportProductsAnual2Generic(0, MaestraFields, ComprobanteFields, DetalleFields)
            MaestraBAL.GetCreateClientSupplierCube(0, MaestraFields)
            MaestraBAL.GetOrCreateReportDashBoardEmpresasVsSATAnual()

            ' Invoice-with-payment reports, again created for both "P" and "S".
            MaestraBAL.GetOrCreateGenericFacturasPagosProveedoresClientes(0, "P", MaestraFields, PagoFields, DoctoFields)
            MaestraBAL.GetOrCreateGenericFacturasPagosProveedoresClientes(0, "S", MaestraFields, PagoFields, DoctoFields)

            Dim BitacoraImportacionBAL As New CLS_BitacoraImportacion_BAL
            ' Import log report, then the header and detail reports of the multi-company log.
            BitacoraImportacionBAL.GetOrCreateReporteBitacora()

            Dim BitacoraMultiempresaBAL As New CLS_BitacoraMultiempresa_BAL
            BitacoraMultiempresaBAL.GetOrCreateReporteBitacoraEnc()
            BitacoraMultiempresaBAL.GetOrCreateReporteBitacoraDet()
        End Sub

        ''' <summary>
        ''' A class of Guardata.Core, the fuller copy of this library's class of that name. Guardata.Core references this
        ''' library, so the class is created by its name.
        ''' </summary>
        Private Shared Function NewGuardataCore(ByVal ClassName As String) As Object
            ' Builds an assembly-qualified name and loads it with throwOnError True, so a missing
            ' assembly or type raises an exception instead of returning Nothing. For example,
            ' "CLS_PermissionBAL" resolves to
            ' LORVAVEX.MINETRA.Satelites.Guardata.Core.BusinessLayer.CLS_PermissionBAL in assembly
            ' LORVAVEX.MINETRA.Satelites.Guardata.Core. The type needs a public parameterless
            ' constructor for Activator.CreateInstance.
            Return Activator.CreateInstance(Type.GetType("LORVAVEX.MINETRA.Satelites.Guardata.Core.BusinessLayer." & ClassName & ", LORVAVEX.MINETRA.Satelites.Guardata.Core", True))
        End Function

        ''' <summary>
        ''' Verifies the default functions of the receipt BAL first, then of the master BAL; it has
        ''' no local Try.
        ''' </summary>
        Private Sub CreateFormatReportTypes()
            Dim BLL As New CLS_ReciboBAL
            BLL.VerifyDefaultFunctions()
            Dim BLLMaestra As New CLS_gMaestraBAL
            BLLMaestra.VerifyDefaultFunctions()
        End Sub


        ''' <summary>
        ''' Gets or creates the default integrator record for clients, suppliers and employees, in
        ''' that order.
        ''' </summary>
        Private Sub FillDefaultDataBase()
            Dim PluginClient As New CoreFoundation.eBook.BusinessLayer.DefaultBooks.Client
            PluginClient.GetOrCreateDefaultIntegrador()

            Dim SupplierBLL As New CoreFoundation.eBook.BusinessLayer.DefaultBooks.CLS_SupplierBAL
            SupplierBLL.GetOrCreateDefaultIntegrador()

            Dim BLLEmployee As New CoreFoundation.eBook.BusinessLayer.DefaultBooks.CLS_EmployeeBAL
            BLLEmployee.GetOrCreateDefaultIntegrador()
        End Sub

        ''' <summary>
        ''' Updates the CFDI references of the books.
        ''' </summary>
        Private Sub CreateIndexComprobanteCFDIRelacionado()
            ' For each Guardata book row, finds its type-1 voucher header and copies a code
            ' derived from the folio plus a reference id into the row. All changes are saved in
            ' one Update.
            Try
                Dim MaestraBAL As New CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA

                ' Resolves the physical header table name of the voucher entity; it is
                ' concatenated into the query below.
                Dim TableName As String = MaestraBAL.GetHeaderTableName(CLS_gTipoComprobante.Entities.Comprobante.ToString())

                Dim dtAlter As DataTable = Nothing

                ' Book rows come from the procGetBooksGuardata procedure through the book dataset
                ' wrapper, whose HeaderTable is edited in place.
                Dim BooksTable As New CoreFoundation.eBook.BusinessLayer.CLS_BookDataset(CoreFoundation.CONSTANTES.ConstanteProceduresNames.ExecProceduresStored, CoreFoundation.eBook.BusinessLayer.CLS_BookDataset.ProcedureName.procGetBooksGuardata)
                If BooksTable IsNot Nothing Then
                    If BooksTable.HeaderTable.Rows.Count > 0 Then
                        For Each row As DataRow In BooksTable.HeaderTable.Rows
                            Dim idGuardata As Integer = CType(row(CoreFoundation.eBook.BusinessLayer.CLS_BookDataset.Fields.idGuardata), Integer)
                            ' Only headers with tType = 1 are read. idGuardata is an Integer, so
                            ' the concatenated filter holds a number, not text.
                            dtAlter = LORVAVEX.EVRERA.DataAccess.SqlHelper.ExecuteDatatable("select * from " & TableName & " where idGuardata = " & idGuardata & " and tType = 1", LORVAVEX.EVRERA.[GLOBAL].CONFIG.SystemConnectionString.Trim())

                            ' Rows without a matching header keep their current CFDI_Id and
                            ' IdBookReference.
                            If dtAlter IsNot Nothing AndAlso dtAlter.Rows.Count > 0 Then
                                ' Only the first matching header row is used when several share
                                ' the id.
                                Dim FolioFiscal As String = CType(dtAlter(0)(ConstantFields.Folio_Fiscal), String)
                                ' The query filters on this same id, so idFolio equals the book
                                ' row's idGuardata; the DataTable column lookup falls back to a
                                ' case-insensitive name match.
                                Dim idFolio As Integer = CType(dtAlter(0)("IdGuardata"), Integer)

                                ' Stores the code returned by ConverFolioFiscal, from 1 to 12 for
                                ' a known type and 0 otherwise.
                                row(CoreFoundation.eBook.BusinessLayer.CLS_BookDataset.Fields.CFDI_Id) = ConverFolioFiscal(FolioFiscal)
                                row(CoreFoundation.eBook.BusinessLayer.CLS_BookDataset.Fields.IdBookReference) = idFolio
                            End If
                        Next
                        ' A single Update after the loop saves all edited rows; an exception
                        ' inside the loop leaves every edit unsaved.
                        BooksTable.Update()
                    End If
                End If


            Catch ex As Exception
                Throw ex
            End Try
        End Sub
        ''' <summary>
        ''' Maps text to a number by position in the case list: the value is upper-cased and
        ''' trimmed, then compared with each OriginalTypes constant in order. A match on the first
        ''' constant returns 1 and a match on the last returns 12.
        ''' </summary>
        Private Function ConverFolioFiscal(ByVal ClientCode As String) As Integer
            Try
                ' A Nothing argument fails here with a NullReferenceException, which the Catch
                ' rethrows.
                Dim ConsoleTextUpper As String = ClientCode.ToUpper.Trim

                ' With no matching case, execution leaves the Select and the function returns the
                ' Integer default 0.
                Select Case ConsoleTextUpper

                    Case CoreFoundation.eBook.BusinessLayer.CLS_BookDataset.OriginalTypes.AlphaNumericKey
                        Return 1
                    Case CoreFoundation.eBook.BusinessLayer.CLS_BookDataset.OriginalTypes.account
                        Return 2
                    Case CoreFoundation.eBook.BusinessLayer.CLS_BookDataset.OriginalTypes.Provider
                        Return 3
                    Case CoreFoundation.eBook.BusinessLayer.CLS_BookDataset.OriginalTypes.product
                        Return 4
                    Case CoreFoundation.eBook.BusinessLayer.CLS_BookDataset.OriginalTypes.ProvidersProducts
                        Return 5
                    Case CoreFoundation.eBook.BusinessLayer.CLS_BookDataset.OriginalTypes.report
                        Return 6
                    Case CoreFoundation.eBook.BusinessLayer.CLS_BookDataset.OriginalTypes.subset
                        Return 7
                    Case CoreFoundation.eBook.BusinessLayer.CLS_BookDataset.OriginalTypes.InsertQueryWizard
                        Return 8
                    Case CoreFoundation.eBook.BusinessLayer.CLS_BookDataset.OriginalTypes.ImportQueryWizard
                        Return 9
                    Case CoreFoundation.eBook.BusinessLayer.CLS_BookDataset.OriginalTypes.complement
                        Return 10
                    Case CoreFoundation.eBook.BusinessLayer.CLS_BookDataset.OriginalTypes.QRCode
                        Return 11
                    Case CoreFoundation.eBook.BusinessLayer.CLS_BookDataset.OriginalTypes.Jack
                        Return 12
                End Select

            Catch ex As Exception
                Throw ex
            End Try
        End Function

#End Region

#Region "Menu"
        ''' <summary>
        ''' Every CreateMenuItem and CreateMenuOption overload is find-or-create: a positive id from
        ''' MenuFindOptionId is returned as is, otherwise the BAL inserts and its id is returned.
        ''' </summary>
        Public Function CreateMenuItem(ByVal MenuBAL As CoreFoundation.Estuder.BusinessLayer.CLS_MENU, ByVal Menus As List(Of CoreFoundation.Estuder.EntityObjects.CLS_MenuInfo), ByVal MenuConfig As CoreFoundation.Estuder.EntityObjects.CLS_MenuInfo, ByVal OptionConfig As CoreFoundation.Estuder.EntityObjects.CLS_MenuOptionInfo) As Integer
            ' This overload searches by MenuConfig.OptionName; the other overloads search by
            ' Caption.
            Dim MenuOptionId As Object = MenuFindOptionId(MenuConfig.OptionName, Menus)
            If MenuOptionId > 0 Then
                Return MenuOptionId
            Else
                Return MenuBAL.CreateMenuItem(MenuConfig, OptionConfig)
            End If
        End Function
        ''' <summary>
        ''' The overload used by CreateMenu. The search ignores ParentId, so an existing entry with
        ''' the same caption under another parent is returned.
        ''' </summary>
        Public Function CreateMenuItem(ByVal MenuBAL As CoreFoundation.Estuder.BusinessLayer.CLS_MENU, ByVal Menus As List(Of CoreFoundation.Estuder.EntityObjects.CLS_MenuInfo), ByVal ParentId As Integer, ByVal Caption As String, ByVal Description As String, ByVal ProgramCode As String) As Integer
            Dim MenuOptionId As Object = MenuFindOptionId(Caption, Menus)
            If MenuOptionId > 0 Then
                Return MenuOptionId
            Else
                Return MenuBAL.CreateMenuItem(ParentId, Caption, Description, ProgramCode)
            End If
        End Function
        ''' <summary>
        ''' Option overload taking an integer OptionId instead of an assembly path and parameters.
        ''' </summary>
        Public Function CreateMenuOption(ByVal MenuBAL As CoreFoundation.Estuder.BusinessLayer.CLS_MENU, ByVal Menus As List(Of CoreFoundation.Estuder.EntityObjects.CLS_MenuInfo), ByVal ParentId As Integer, ByVal Caption As String, ByVal Description As String, ByVal OptionType As String, ByVal OptionId As Integer, ByVal Icon As Byte(), ByVal UrlDocumentation As String, ByVal ProgramCode As String) As Integer
            Dim MenuOptionId As Object = MenuFindOptionId(Caption, Menus)
            If MenuOptionId > 0 Then
                Return MenuOptionId
            Else
                Return MenuBAL.CreateMenuOption(ParentId, Caption, Description, OptionType, OptionId, Icon, UrlDocumentation, ProgramCode)
            End If
        End Function

        ''' <summary>
        ''' The overload used by CreateMenu: the BAL receives the OptionType, AssemblyPath and
        ''' Parameters that the host uses to open the option.
        ''' </summary>
        Public Function CreateMenuOption(ByVal MenuBAL As CoreFoundation.Estuder.BusinessLayer.CLS_MENU, ByVal Menus As List(Of CoreFoundation.Estuder.EntityObjects.CLS_MenuInfo), ByVal ParentId As Integer, ByVal Caption As String, ByVal Description As String, ByVal OptionType As String, ByVal AssemblyPath As String, ByVal Parameters As String, ByVal Icon As Byte(), ByVal UrlDocumentacion As String, ByVal ProgramCode As String) As Integer
            Dim MenuOptionId As Object = MenuFindOptionId(Caption, Menus)
            If MenuOptionId > 0 Then
                Return MenuOptionId
            Else
                Return MenuBAL.CreateMenuOption(ParentId, Caption, Description, OptionType, AssemblyPath, Parameters, Icon, UrlDocumentacion, ProgramCode)
            End If
        End Function
        ''' <summary>
        ''' Returns the Id of the first entry whose OptionName equals the text exactly, or 0 when
        ''' the list is Nothing or has no match. Callers treat 0 as "create".
        ''' </summary>
        Public Function MenuFindOptionId(ByVal OptionName As String, ByVal Menus As List(Of CoreFoundation.Estuder.EntityObjects.CLS_MenuInfo)) As Integer
            Dim MenuBAL As CLS_MenuInfo
            If Menus IsNot Nothing Then
                MenuBAL = Menus.Find(Function(M) M.OptionName = OptionName)
                If MenuBAL IsNot Nothing Then
                    Return MenuBAL.Id
                End If
            End If
            Return 0
        End Function
#End Region

#Region "Ribbon"
        ''' <summary>
        ''' Top-level ribbon label with ParentId 0 and Order 0. It is inserted only when no row with
        ''' the same program code, description and Label type is in the snapshot.
        ''' </summary>
        Private Function CreateRibbonItem(ByVal Strings As String, ByVal RibbonBAL As CoreFoundation.Estuder.BusinessLayer.CLS_RibbonConfiguration, ByVal dtRibbon As DataTable) As Integer
            Dim RibbonConfigBAL As New CoreFoundation.Estuder.EntityObjects.CLS_RibbonConfigurationInfo
            RibbonConfigBAL.Descripcion = Strings
            RibbonConfigBAL.ParentId = 0
            RibbonConfigBAL.Order = 0
            RibbonConfigBAL.ItemType = CoreFoundation.Estuder.Enumerations.eRibbonItemType.Label
            RibbonConfigBAL.ProgramCode = m_AssemblyName
            Dim IdItem As Integer = RibbonFindElementId(dtRibbon, RibbonConfigBAL)

            If IdItem > 0 Then
                Return IdItem
            Else
                ' InsertParent returns the new id, which becomes the parent of the groups.
                Return RibbonBAL.InsertParent(RibbonConfigBAL)
            End If
        End Function
        ''' <summary>
        ''' Group under ParentId. The lookup ignores ParentId, so a group with the same description
        ''' anywhere in this program's ribbon is reused.
        ''' </summary>
        Private Function CreateRibbonItem(ByVal Strings As String, ByVal ParentId As Integer, ByVal RibbonBAL As CoreFoundation.Estuder.BusinessLayer.CLS_RibbonConfiguration, ByVal dtRibbon As DataTable) As Integer
            Dim RibbonConfigBAL As New CoreFoundation.Estuder.EntityObjects.CLS_RibbonConfigurationInfo
            RibbonConfigBAL.Descripcion = Strings
            RibbonConfigBAL.ParentId = ParentId
            RibbonConfigBAL.Order = 0
            RibbonConfigBAL.ItemType = CoreFoundation.Estuder.Enumerations.eRibbonItemType.Groups
            RibbonConfigBAL.ProgramCode = m_AssemblyName
            Dim IdItem As Integer = RibbonFindElementId(dtRibbon, RibbonConfigBAL)
            If IdItem > 0 Then
                Return IdItem
            Else
                Return RibbonBAL.InsertParent(RibbonConfigBAL)
            End If
        End Function
        ''' <summary>
        ''' Adds one ribbon Item per caption under ParentId, taking the option id and caption from
        ''' the menu options table.
        ''' </summary>
        Private Sub CreateBooksItem(ByVal ListOptionMenu As List(Of String), ByVal ParentId As Integer, ByVal RibbonBAL As CoreFoundation.Estuder.BusinessLayer.CLS_RibbonConfiguration, ByVal dtRibbon As DataTable)

            ' The options table is read once per call, so the menu options must already exist,
            ' which is why CreateMenu runs before Ribbon.
            Dim dtMenuOptions As DataTable = RibbonBAL.GetOptionMenu()
            Dim key As String
            For Each key In ListOptionMenu
                ' Select returns an empty array when no option has that caption, and GetValue(0)
                ' then throws IndexOutOfRangeException, which aborts the rest of the list.
                Dim Row As DataRow = dtMenuOptions.Select(String.Format("Caption = '{0}'", key)).GetValue(0)
                ' Column 0 is taken as the option id and column 1 as its caption, by position, not
                ' by name.
                Dim OptionId As Integer = CInt(Row(0))
                Dim Caption As String = CStr(Row(1))
                Dim RibbonInfo As New CoreFoundation.Estuder.EntityObjects.CLS_RibbonConfigurationInfo With {
                    .MenuOptionId = OptionId, .Descripcion = Caption,
                    .ItemType = CoreFoundation.Estuder.Enumerations.eRibbonItemType.Item,
                    .Order = 0, .ParentId = ParentId, .ProgramCode = m_AssemblyName}
                ' An item is skipped when an Item row with the same program code and description
                ' exists, whatever its parent, so each caption appears once per program.
                If RibbonFindElementId(dtRibbon, RibbonInfo) <= 0 Then
                    RibbonBAL.InsertChild(RibbonInfo)
                End If
            Next
        End Sub
        ''' <summary>
        ''' Searches the snapshot by CodigoPrograma, Descripcion and TipoItem and returns the first
        ''' row's Id, or 0 when the table is Nothing, empty or has no match.
        ''' </summary>
        Public Function RibbonFindElementId(ByVal dtRibbonConfig As DataTable, ByVal RibbonConfigurationInfo As CoreFoundation.Estuder.EntityObjects.CLS_RibbonConfigurationInfo) As Integer
            If dtRibbonConfig IsNot Nothing AndAlso dtRibbonConfig.Rows.Count > 0 Then
                ' TipoItem is formatted from the enum value, so the filter compares the stored
                ' item type column with that value.
                Dim rows() As DataRow = dtRibbonConfig.Select(String.Format("CodigoPrograma = '{0}' AND Descripcion = '{1}' AND TipoItem={2}", RibbonConfigurationInfo.ProgramCode, RibbonConfigurationInfo.Descripcion, RibbonConfigurationInfo.ItemType))
                If rows IsNot Nothing Then
                    If rows.Length > 0 Then
                        Return rows(0)("Id")
                    End If
                End If
            End If
            Return 0
        End Function
        ''' <summary>
        ''' Sets the module's code on the snapshot rows under ParentId, so later lookups that filter
        ''' on CodigoPrograma find them, then on the stored rows for that parent whose code is null.
        ''' </summary>
        Public Function RibbonFixProgramCode(ByVal ParentId As Integer, ByRef dtRibbonConfig As DataTable) As Integer
            Try
                ' All snapshot children of the parent are stamped in memory, while the database
                ' update touches only the rows whose code is still null.
                Dim rows() As DataRow = dtRibbonConfig.Select(String.Format("ParentId = {0}", ParentId))
                If rows IsNot Nothing Then
                    If rows.Length > 0 Then
                        For Each row As DataRow In rows
                            row("CodigoPrograma") = m_AssemblyName
                        Next
                        ' Returns the number of rows the UPDATE changed. When the snapshot has no
                        ' children, nothing is run and the function returns 0.
                        Return LORVAVEX.EVRERA.DataAccess.SqlHelper.ExecuteNonQuery(String.Format("Update Ribbon set [CodigoPrograma]='{0}' where CodigoPrograma Is Null and IdEstuderAMenu = {1}", m_AssemblyName, ParentId), LORVAVEX.EVRERA.[GLOBAL].CONFIG.EstuderConnectionString)
                    End If
                End If

            Catch ex As Exception
                ' The message is prefixed with the method name to show where the failure came
                ' from.
                Throw New Exception(String.Format("RibbonFixProgramCode, {0}", ex.Message))
            End Try

        End Function

#End Region

        ''' <summary>
        ''' Inserts default document types, then default web service configuration, as the last
        ''' install step.
        ''' </summary>
        Public Sub InsertDefaultRegisters()
            Try
                Dim Tipodocumento As New CLS_gTipoDocumentoBAL
                Tipodocumento.InsertDefaultRegisters()
                Dim CongigWS As New CLS_gConfiguracionWS_BAL
                CongigWS.InsertDefaultRegisters()


            Catch ex As Exception
                ' Wraps the failure with the method name; only the original message text is kept.
                Throw New Exception(String.Format("Error intentando ejecutar InsertDefaultRegisters, {0}", ex.Message))
            End Try
        End Sub

    End Class
End Namespace
