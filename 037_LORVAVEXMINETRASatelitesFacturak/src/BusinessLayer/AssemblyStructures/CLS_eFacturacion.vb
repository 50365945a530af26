' Registers an invoicing module with the host book framework. It supplies the module name,
' description and icon, and the list of book structures the module owns. It also runs a long
' install routine that creates or upgrades tables, catalogs, reports, subsets, menus, ribbon
' entries and external libraries. ExecuteAssemblyBookStructure is the entry point: it runs the
' base class step first, calls the business-layer helpers in a fixed order, and ends with
' version-dependent migrations, all behind a wait form that its Finally block closes. The menu
' step must run before the ribbon, old-version and initial-option steps, because those find menu
' options by name.
Imports LORVAVEX.EVRERA
Imports LORVAVEX.MINETRA.CoreFoundation.eBook
Imports LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer
Imports LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer.Complementos
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.InternalBooks
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.InternalBooks
Imports LORVAVEX.MINETRA.CoreFoundation.Chk_Net
Imports LORVAVEX.MINETRA.Satelites.Facturak.DataLayer

Namespace BusinessLayer.AssemblyStructures
Public Class CLS_eFacturacion
    Inherits CoreFoundation.eBook.BusinessLayer.CLS_AssemblyStructure

#Region " Declaraciones "
    ''' <summary>
    ''' Used as the ProgramCode for every menu lookup and menu item, as the owner passed to each
    ''' GetBookStructure call, and as the ModuleName set on books in VerifyStruct. If it changes,
    ''' VerifyFacturakMenu no longer finds the existing root menu and builds a second tree.
    ''' </summary>
    Private Const _AssemblyName As String = "Facturak"
    ''' <summary>
    ''' Returned unchanged by GetAssemblyDescription.
    ''' </summary>
    Private Const _AssemblyDescription As String = "Módulo Integral de Facturación Electronica."
    ''' <summary>
    ''' Executable that most EXE menu options launch. UpdateOldVersionSteps also uses it as the
    ''' FileFullPath when it searches for the legacy client option.
    ''' </summary>
    Private Const mDefaultFacturakExe As String = "eFacturas.exe"
    ''' <summary>
    ''' C++ runtime installer. InstallOpenSSLLibrary runs it before the OpenSSL installer, with the
    ''' same silent switch.
    ''' </summary>
    Private Const CppInstaller As String = "vcredist_x86.exe"
    ''' <summary>
    ''' Installer file name with no folder. Install checks and starts it relative to the process's
    ''' current working directory.
    ''' </summary>
    Private Const OpenSSLInstaller As String = "Win32OpenSSL_Light-0_9_8i.exe"
    ''' <summary>
    ''' The only test InstallOpenSSLLibrary makes. If this file exists, neither installer is run,
    ''' whatever is actually installed.
    ''' </summary>
    Private Const OpenSSLExecutablePath As String = "C:\OpenSSL\bin\openssl.exe"
    ''' <summary>
    ''' Image file name handed to CLS_ClientConfiguration.InstallBackgroundImage during
    ''' installation.
    ''' </summary>
    Private Const FacturakDefaultImageFile As String = "FondoFacturak.jpg"

#End Region

#Region " Interfase "
    ''' <summary>
    ''' Runs the whole install or upgrade sequence. Each step creates only what is missing or alters
    ''' existing structures, so the method is meant to be rerun. Any exception stops the remaining
    ''' steps, because the Catch below rethrows. The wait form is shown at the start and closed in
    ''' Finally on both success and failure.
    ''' </summary>
    Public Overrides Function ExecuteAssemblyBookStructure() As Integer
        Try
            ' The base class step runs before any module-specific work, so everything below builds
            ' on whatever the framework sets up there.
            MyBase.ExecuteAssemblyBookStructure()

            ' Shows the DevExpress wait form over a new, never-displayed Form as its parent. The
            ' description text is changed again before the reports are created, so the user can
            ' see which phase is running.
            DevExpress.XtraSplashScreen.SplashScreenManager.ShowForm(New Windows.Forms.Form(), GetType(WinForms.WaitForm1), True, True, False)
            DevExpress.XtraSplashScreen.SplashScreenManager.Default.SetWaitFormDescription("Facturak: Verificando estructuras...")

            VerifyDataBase()

            ' The table alterations from here down to the product help fields all run before the
            ' catalog and default-data steps that begin with Country.VerifyCountryData.
            Dim certificados As New CLS_CertificadoBAL
            certificados.AlterTableCertificateTable()

            Dim tpocomp As New CLS_TipoComprobanteBAL
            tpocomp.AlterTableFieldReport()

            Dim prnttpl As New CLS_PrintTemplateBAL
            prnttpl.AlterTableFieldTemplate()

            Dim addenda As New CLS_AddendaBAL
            addenda.AlterTableFieldAddenda()

            CLS_QRCodeBAL.AlterTableFieldQRCode()

            Dim ReceivedDAO As New CLS_ReceivedComprobanteDAO
            ReceivedDAO.AlterTableFieldFolioNumber()

            Dim _ProductBAL As New LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.DefaultBooks.CLS_ProductBAL
            _ProductBAL.VerifyHelpinFields()

            ' Shared country, state and currency catalogs are verified before the module's own
            ' defaults are inserted.
            LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.DefaultBooks.Country.VerifyCountryData()
            LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.DefaultBooks.State.VerifyStateData()
            LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.DefaultBooks.CLS_Currency.VerifyData()
            CLS_AddendaTypeBAL.VerifyData()
            ' The same tpocomp instance is reused for default types, help-in fields, the type
            ' import and, further down, GetOrCreateTipoComprobanteHelp.
            tpocomp.VerifyDefaultCFDTypes()
            CLS_MailTemplateBAL.VerifyDefaultTemplatesCfg()
            Dim tpooper As New CLS_TipoOperacionBAL()
            tpooper.VerifyDefaultCFDTypes()
            CLS_ClienteBAL.VerifyDefaultClients()
            Dim prodctcat As New LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.DefaultBooks.CLS_ProductCategoryBAL
            prodctcat.VerifyDefaultCategories()
            CLS_ProductoBAL.VerifyDefaultProduct()
            CLS_ConfiguracionPacBAL.DefaultValue()
            tpocomp.VerifyHelpInFields()
            tpocomp.ImportTypeCFD()

            Dim tr As New CLS_TipoRelacionBAL()
            tr.VerifyDefault()
            Dim sucursalBAL As New CLS_SucursalBAL()
            sucursalBAL.VerifyCompanyHelpInFieldSucursal()

            addenda.VerifyClientHelpInFieldAddenda()
            addenda.VerifyHelpInFieldAddendaType()

            Dim deliveryBAL As New CLS_DeliveryBAL()
            deliveryBAL.VerifyClientHelpInFieldDelivery()

            ' Fills the notary-related help books, then checks the help-in fields of the notary
            ' data books. See PerformNotariosHelps.
            PerformNotariosHelps()

            Dim EstatusCobranzaBAL As New CLS_EstatusCobranzaBAL
            EstatusCobranzaBAL.InstallDefaultValues()

            Dim almacen As New CLS_AlmacenaBAL
            almacen.AyudaAlmacen()
            almacen.ImportAlmacen()
            ' Warehouse help, import and default subset are prepared in this order before any
            ' later step refers to warehouse data.
            almacen.GetOrCreateDefaultSubset()

            Dim integradorConfig As New LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.DefaultBooks.Client
            ' The client integrador is fetched or created once. Its Id is reused for both button
            ' additions below and for the old-version menu migration.
            Dim IntegradorClientes As CLS_IntegradorConfigInfo = integradorConfig.GetOrCreateDefaultIntegrador()
            Dim clntBAL As New CLS_ClienteBAL
            ' ApplicationPath is set on this CLS_ClienteBAL instance before the button is added.
            ' The second instance at cliBAL gets its own assignment for the same reason.
            clntBAL.ApplicationPath = Application.StartupPath
            clntBAL.AddInvoicesByClientButtonToIntegrador(IntegradorClientes.Id)
            clntBAL.VerifyValidaCtaContable()

            Dim basicReports As New CLS_BasicReportsBAL
            basicReports.VerifyGetCFDIProcedure()
            basicReports.VerifyGetCFDIRecibidoProcedure()

            ' Second phase message, shown while the basic report definitions are created.
            DevExpress.XtraSplashScreen.SplashScreenManager.Default.SetWaitFormDescription("Verificando los reportes básicos...")

            ' Report creation sits between the two integrador button additions. The
            ' product-by-client button is added only after CreateFacturakReports returns.
            CLS_BasicReportsBAL.CreateFacturakReports()

            Dim cliBAL As New CLS_ClienteBAL
            cliBAL.ApplicationPath = Application.StartupPath
            cliBAL.AddInvoicesProdByClientButtonToIntegrador(IntegradorClientes.Id)

            Dim QR As New CLS_QRCodeBAL
            QR.VerifyQRCodeProcedure()

            Dim reception As New CLS_ReceivedComprobanteBAL()
            reception.VerifyReceivedCFDRows()
            reception.VerifySeriePAG()

            Dim Ret As New CLS_RetencionesBAL
            Ret.AlterREtencionesTable()
            ' The view name RetencionGeneradaView is created here, before Ret.GetOrCreateSubset
            ' and VerifyFacturakMenu request a subset with the same name.
            Ret.GetOrCreateView("RetencionGeneradaView")

            Dim TipoImpuestoBal As New CLS_TipoImpuesto_BAL
            TipoImpuestoBal.InsertarRegistrosDefault()

            Dim TpDividendoBal As New CLS_TipoDividendo_BAL
            TpDividendoBal.InsertarRegistrosDefault()

            Dim TpoRetencion As New CLS_TipoRetencion_BAL
            TpoRetencion.InsertarRegistrosDefault()

            Dim TpoContribBal As New CLS_TipoContribuyente_BAL
            TpoContribBal.InsertarRegistrosDefault()

            Dim estadoBAL As New CLS_Estado_BAL
            estadoBAL.InsertarRegistrosDefault()

            Dim paisBAL As New CLS_Pais_BAL
            paisBAL.InsertarRegistrosDefault()

            Dim tptpBAL As New CLS_TIpoPago_BAL
            tptpBAL.VerifyDefaults()

            ' GetSatelliteAlert returns Nothing only when the CxC satellite is found and active. A
            ' not-installed message, a not-active message or a connection failure all skip the
            ' account-payment defaults.
            If String.IsNullOrEmpty(GetSatelliteAlert("CxC")) Then
                Dim cuentaPagoBAL As New LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer.Complementos.CLS_CuentaPagoBAL
                cuentaPagoBAL.GetDefaultData()
            End If

            Dim nacionalidadBAL As New CLS_TipoNacionalidad_BAL
            nacionalidadBAL.VerifyDefaults()

            Dim ReceptionBAL As New CLS_RecepcionPagosBAL
            ' Report sub-definitions for payments are generated before the payment subsets below,
            ' which receive the visual buttons.
            ReceptionBAL.RepSubConPagos()
            ReceptionBAL.RepSubPagosRecibidos()
            ReceptionBAL.GetReportePAGRec()
            ReceptionBAL.RepSubFacPagos()
            ReceptionBAL.RepSubFacPagosRecibidos()

            Dim SubsetDAL As New CLS_SubSet
            ' Both button sets are attached to the same payment subset Id. The drug-warehouse
            ' subset later receives the same pair.
            Dim mSubSet As CLS_SubsetInfo = ReceptionBAL.GetOrCreateSubset()
            ReceptionBAL.AddBotonesVisualesToSubset(mSubSet.Id)
            ReceptionBAL.AddBotonesVisualesToSubset2(mSubSet.Id)

            Dim mSubSet2 As CLS_SubsetInfo = ReceptionBAL.GetOrCreateSubsetPagosRecibidos()
            ReceptionBAL.AddBotonesVisualesToSubsetPagosRecibidos(mSubSet2.Id)

            ' Retention subset built on the view created above. Its Id receives the retention
            ' report button.
            Dim mSubSet3 As CLS_SubsetInfo = Ret.GetOrCreateSubset("RetencionGeneradaView")
            Ret.AddVisualizarRPTRetnecionButtonToSubset(mSubSet3.Id)
            Ret.VerifyHelpInFields()

            Dim RetImpRetBAL As New CLS_Retencion_ImpRetenidosBAL
            RetImpRetBAL.VerifyHelpInFields()

            Dim DividendosBAL As New CLS_DividendosBAL
            DividendosBAL.VerifyHelpInFields()

            Dim PagexterBAL As New CLS_PagosaExtranjerosBAL
            PagexterBAL.VerifyHelpInFields()

            Dim PremiosBal As New CLS_PremiosBAL
            PremiosBal.VerifyHelpInFields()

            tpocomp.GetOrCreateTipoComprobanteHelp()

            ' The retention integrador is fetched or created here so that the emit-retention
            ' button can be attached to its Id.
            Dim IntegradorRET As CLS_IntegradorConfigInfo = Ret.GetOrCreateDefaultIntegrador()
            Ret.AddEmitirRetnecionButtonToIntegrador(IntegradorRET.Id)
            Ret.SaveReportRetencion()

            ' Agregando las opciones de menu
            VerifyFacturakMenu()

            ' Agregando las opciones del ribbon
            VerifyFacturakRibbon()

            ' Runs only after the menu and ribbon steps. If the OpenSSL executable is missing,
            ' this can block the whole install while the two external installers run.
            InstallOpenSSLLibrary()

            Dim configBAL As New CoreFoundation.Estuder.BusinessLayer.CLS_ClientConfiguration
            configBAL.InstallBackgroundImage(FacturakDefaultImageFile)

            ' Runs after VerifyFacturakMenu, which guarantees that the 'Verificar Folios' option
            ' that SetInitialOption searches for has been created.
            SetInitialOption()

            Dim PerBal As New CLS_PermissionBAL
            PerBal.VerifyFacturakPermissions()

            'Agregando los campos de interfase genericos
            Dim gSqlInterfaseDAO As New DataLayer.Interfaces.CLS_GenericSQLInterfaseDAO
            ' Generic interface fields are checked before the invoice control table is created on
            ' the next step.
            gSqlInterfaseDAO.VerifyInterfaseFields()

            'Creando la tabla de control de interfases de facturas
            Interfaces.CLS_InvoiceControlBAL.CreateInvoiceControlTable()

            'Actualizando campos faltantes
            Dim SpecificScriptsDAL As New CLS_SpecificScriptsDAO
            ' The two final update scripts run after all tables, menus and books above exist. The
            ' menu script comes second.
            SpecificScriptsDAL.ExecuteFinalScriptUpdate()
            SpecificScriptsDAL.ExecuteFinalScriptUpdateMenu()

            'Insertando los campos faltantes
            Dim ProBAL As New CLS_ProductoBAL()
            ' Same field routine on the module product class and on the shared client book, so
            ' both gain the account key field.
            ProBAL.cxcCampo_CveCtaContable()
            LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.DefaultBooks.Client.cxcCampo_CveCtaContable()

            'Insertando los campos faltantes
            Dim OpeBAL As New CLS_OperacionBAL()
            OpeBAL.cxcCampo_StatusSemaforo()

            'Verifica las tablas del Digitalizador
            Dim digitalizadorBAL As New CLS_Digitalizador(_AssemblyName)
            ' The digitizer runs its own structure step under this module's name, as a nested
            ' install.
            digitalizadorBAL.ExecuteAssemblyBookStructure()

            Dim foliosBAL As New CLS_FoliosControlBAL
            'Insertamos los id faltantes de facturas y nominas
            foliosBAL.SetFoliosControl()

            'Ejecutar los pasos de actualización de acuerdo a la versión del sistema
            UpdateOldVersionSteps()

            'Estableciendo el formato de impresión por default al asistente de recepción de pagos
            Dim rpBal As New CLS_RecepcionPagosBAL()
            ' Default print format for the payment reception assistant. It runs after
            ' UpdateOldVersionSteps, which has no separate line above.
            rpBal.GetOrCreateDefaultFormatPrint()


            'Actualizando configuracion general
            gGeneralConfig = New CLS_GeneralConfigBAL().LoadGeneralConfiguracion()

            ' gGeneralConfig is the shared global reloaded on the previous line. The V33 migration
            ' runs only when a saved configuration exists (Id > 0) and its version is V33. A
            ' missing record or Id 0 skips the whole block.
            If gGeneralConfig IsNot Nothing AndAlso gGeneralConfig.Id > 0 AndAlso gGeneralConfig.CFDVersion = LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.Facturak.CLS_GeneralConfigInfo.eCFDVersion.V33 Then

                Dim bcfdi As New Business.CLS_CFDIMaster
                ' A fresh, never-shown Form is passed as the owner window for the book update.
                bcfdi.ActualizarBooksCFDI33(New Windows.Forms.Form)
                bcfdi.ActualizarBookClientesCfdi333()
                bcfdi.ActualizarBookProductosCfdi333()

                ' ProBAL is the same instance created for the account key field. Removing fields
                ' from table and template happens only on the V33 path.
                ProBAL.DeleteUnnecessaryFieldsFromTable()
                ProBAL.DeleteUnnecessaryFieldsFromTemplate()
            End If

            Dim serieBAL As New CLS_SerieBAL()
            ' Series fields are updated and template cleanup runs for every configuration, unlike
            ' the product cleanup above.
            serieBAL.UpdateGeneraISHFieldFromTable()
            serieBAL.DeleteUnnecessaryFieldsFromTemplate()

            ' Mail template for cancellations is checked here. The cancellation series check runs
            ' last.
            CLS_CancelacionCFDI.VerifyMailTemplate()

            'Actualizando Reportes (original y copia)
            ReceptionBAL.RepSubConPagosAlmacenDrogas()
            ' Drug-warehouse report variants are generated before their subset, which then gets
            ' the same two button sets as the payment subset.
            ReceptionBAL.RepSubConFACPAG_AlmacenDrogas()

            Dim mSubSetAlmacenDrogas As CLS_SubsetInfo = ReceptionBAL.GetOrCreateSubsetAlmacenDrogas()
            ReceptionBAL.AddBotonesVisualesToSubset(mSubSetAlmacenDrogas.Id)
            ReceptionBAL.AddBotonesVisualesToSubset2(mSubSetAlmacenDrogas.Id)
            '-------------------------------------


            'ACTUALIZANDO CAMPOS TABLAS FACTURAS CANCELACION  Y CANCELACION DETALLE

            Dim fcBAL As New CLS_FacturasCancelacion_BAL()
            ' Fields of the cancellation and cancellation-detail tables are updated near the end,
            ' after the book structures exist.
            fcBAL.UpdateFields()

            'ACTUALIZANDO SERIES DE CANCELAR COMPROBANTE

            CLS_CancelacionCFDI.VerifySeriesCancelacionEmitidas()
            ' Returns Nothing, which Visual Basic converts to 0 for an Integer return type.
            Return Nothing
        Catch ex As Exception
            ' Failures are wrapped into a new Exception carrying only the message text, prefixed
            ' with this method's name. Nested helpers that wrap their own errors therefore produce
            ' stacked prefixes.
            Dim strError As String = String.Format("CLS_eFacturacion.ExecuteAssemblyBookStructure: {0}", ex.Message)
            Console.WriteLine(strError)
            Throw New Exception(strError)
        Finally
            'Codigo para asegurar que el formulario de espera esta cerrado.
            If DevExpress.XtraSplashScreen.SplashScreenManager.Default IsNot Nothing AndAlso DevExpress.XtraSplashScreen.SplashScreenManager.Default.IsSplashFormVisible Then
                DevExpress.XtraSplashScreen.SplashScreenManager.CloseForm()
            End If
        End Try
    End Function
    ''' <summary>
    ''' Text shown for the module by the host.
    ''' </summary>
    Public Overrides Function GetAssemblyDescription() As String
        Return _AssemblyDescription
    End Function
    Public Overrides Function GetAssemblyName() As String
        Return _AssemblyName
    End Function

    ''' <summary>
    ''' Icon read from the project resources.
    ''' </summary>
    Public Overrides Function GetAssemblyIcon() As System.Drawing.Image
        Return My.Resources.facturak_02
    End Function

    Public Overrides Function GetAssemblyUrl() As String
        Return "http://www.invoicing.example"
    End Function

#End Region

#Region " Metodos privados "

    ''' <summary>
    ''' Builds the list of book structures this module owns, each created under _AssemblyName unless
    ''' a method takes no owner argument. Order follows the Add calls: module books first, then
    ''' adjusted core books, retention complements, notary and vehicle books, then payments and
    ''' cancellations. Any exception aborts the whole list.
    ''' </summary>
    Public Overrides Function GetDefaultBookStruct() As System.Collections.Generic.List(Of CoreFoundation.eBook.BusinessLayer.CLS_BookStructure)
        Try
            Dim Books As New List(Of CoreFoundation.eBook.BusinessLayer.CLS_BookStructure)

            'exclusivo de facturak
            Dim emailRulerBAL As New CLS_EmailRulerBAL()
            ' Email rules and warehouse info are the first two entries.
            Books.Add(emailRulerBAL.GetBookStructure(_AssemblyName))
            Dim almacen As New CLS_AlmacenaBAL
            Books.Add(almacen.GetAlmacenInfoBookStructure((_AssemblyName)))

            Dim Company As New LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.DefaultBooks.CLS_CompaniaBAL
            Books.Add(Company.GetCompanyInfoBookStructure(_AssemblyName))

            Dim tipocomprobanteBAL As New CLS_TipoComprobanteBAL
            ' CLS_TipoComprobanteBAL contributes through GetTipoOperacionBookStructure with no
            ' owner argument, as does CLS_TipoOperacionBAL on the next call.
            Books.Add(tipocomprobanteBAL.GetTipoOperacionBookStructure)

            Dim tipooperacionBAL As New CLS_TipoOperacionBAL
            Books.Add(tipooperacionBAL.GetTipoOperacionBookStructure())

            Dim SucursalBAL As New CLS_SucursalBAL
            Books.Add(SucursalBAL.GetSucursalesBookStructure(_AssemblyName))

            Dim CertificadoBAL As New CLS_CertificadoBAL
            Books.Add(CertificadoBAL.GetCertificateBookStructure(_AssemblyName))

            Dim SerieBAL As New CLS_SerieBAL
            Books.Add(SerieBAL.GetSeriesBookStructure(_AssemblyName))

            Dim mailTemplateBAL As New CLS_MailTemplateBAL()
            Books.Add(mailTemplateBAL.GetEmailBookStructure(_AssemblyName))

            Dim catalogBAL As New CLS_CatalogosBAL()
            ' Payment form and payment method catalogs come from separate CLS_CatalogosBAL
            ' instances, one structure each.
            Books.Add(catalogBAL.GetFormaPagoBookStructure())

            Dim catalogBAL2 As New CLS_CatalogosBAL()
            Books.Add(catalogBAL2.GetMetodoPagoBookStructure())

            Dim PrintTPL As New CLS_PrintTemplateBAL
            Books.Add(PrintTPL.GetPrintTemplatesBookStructure(_AssemblyName))

            Dim prntRuleBAL As New CLS_PrintRuleBAL()
            Books.Add(prntRuleBAL.GetPrintRulesBookStructure(_AssemblyName))

            Dim configfacBAL As New CLS_ConfiguracionBAL
            Books.Add(configfacBAL.GetBookStructure(_AssemblyName))

            Dim genralConfig As New CLS_GeneralConfigBAL
            Books.Add(genralConfig.GetBookStructure(_AssemblyName))

            Dim addenTypeBAL As New CLS_AddendaTypeBAL()
            Books.Add(addenTypeBAL.GetBookStructure(_AssemblyName))

            Dim addendaBAL As New CLS_AddendaBAL
            Books.Add(addendaBAL.GetBookStructure(_AssemblyName))


            Dim deliveryBAL As New CLS_DeliveryBAL
            Books.Add(deliveryBAL.GetBookStructure(_AssemblyName))


            Dim QRCodeBAL As New CLS_QRCodeBAL()
            Books.Add(QRCodeBAL.GetBookStructure(_AssemblyName))

            'modificaciones en clases base para este proyecto
            Dim country As New LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.DefaultBooks.Country
            ' Country, state, currency, branch, client, end-user, category and product books
            ' belong to the shared core. They are requested with this module's name so that its
            ' version of each structure is used.
            Books.Add(country.GetBookStructure(_AssemblyName))

            Dim state As New LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.DefaultBooks.State
            Books.Add(state.GetBookStructure(_AssemblyName))

            Dim currency As New LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.DefaultBooks.CLS_Currency()
            Books.Add(currency.GetBookStructure(_AssemblyName))

            Dim sucursal As New LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.DefaultBooks.Sucursal
            Books.Add(sucursal.GetSucursalBookStructure(_AssemblyName))

            Dim client As New LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.DefaultBooks.Client()
            Books.Add(client.GetClientsBookStructure(_AssemblyName))

            Dim enduser As New LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.DefaultBooks.EndUser
            Books.Add(enduser.GetEndUserBookStructure(_AssemblyName))

            Dim prddctcatBAL As New LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.DefaultBooks.CLS_ProductCategoryBAL()
            Books.Add(prddctcatBAL.GetBookStructure(_AssemblyName))

            Dim productsBAL As New LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.DefaultBooks.CLS_ProductBAL()
            Books.Add(productsBAL.GetBookStructure(_AssemblyName))

            Dim tipoImpuestoBal As New CLS_TipoImpuesto_BAL
            Books.Add(tipoImpuestoBal.GetBookStructure(_AssemblyName))

            Dim tpdividendoBal As New CLS_TipoDividendo_BAL
            Books.Add(tpdividendoBal.GetBookStructure(_AssemblyName))

            Dim tpoRetencionBal As New CLS_TipoRetencion_BAL
            Books.Add(tpoRetencionBal.GetBookStructure(_AssemblyName))

            Dim tpoContribBal As New CLS_TipoContribuyente_BAL
            Books.Add(tpoContribBal.GetBookStructure(_AssemblyName))

            Dim estadoBAL As New CLS_Estado_BAL
            Books.Add(estadoBAL.GetBookStructure(_AssemblyName))

            Dim paisBAL As New CLS_Pais_BAL
            Books.Add(paisBAL.GetBookStructure(_AssemblyName))

            ' CLS_RetencionesBAL is added here and again after the PAC configuration, so the list
            ' can hold two structures for that class.
            Dim RetBAL As New CLS_RetencionesBAL
            Books.Add(RetBAL.GetBookStructure(_AssemblyName))

            Dim RetImpRetBAL As New CLS_Retencion_ImpRetenidosBAL
            Books.Add(RetImpRetBAL.GetBookStructure(_AssemblyName))

            Dim DetallesRetBAL As New CLS_ArrendamientoenFideicomisoBAL
            Books.Add(DetallesRetBAL.GetBookStructure(_AssemblyName))

            Dim DividendosBAL As New CLS_DividendosBAL
            Books.Add(DividendosBAL.GetBookStructure(_AssemblyName))

            Dim EnajenaAccBAL As New CLS_EnajenaciondeAccionesBAL
            Books.Add(EnajenaAccBAL.GetBookStructure(_AssemblyName))

            Dim FideicomisoNoEmpresBAL As New CLS_FideicomisoNoEmpresarialBAL
            Books.Add(FideicomisoNoEmpresBAL.GetBookStructure(_AssemblyName))

            Dim InteresesBAL As New CLS_InteresesBAL
            Books.Add(InteresesBAL.GetBookStructure(_AssemblyName))

            Dim IntHipotBAL As New CLS_InteresesHipotecariosBAL
            Books.Add(IntHipotBAL.GetBookStructure(_AssemblyName))

            Dim OperDerivBAL As New CLS_OperacionesConDerivadosBAL
            Books.Add(OperDerivBAL.GetBookStructure(_AssemblyName))

            Dim PagexterBAL As New CLS_PagosaExtranjerosBAL
            Books.Add(PagexterBAL.GetBookStructure(_AssemblyName))

            Dim PlanRetiroBAL As New CLS_PlanesDeRetiroBAL
            Books.Add(PlanRetiroBAL.GetBookStructure(_AssemblyName))

            Dim PremiosBal As New CLS_PremiosBAL
            Books.Add(PremiosBal.GetBookStructure(_AssemblyName))

            Dim SectorFinBal As New CLS_SectorFinacieroBAL
            Books.Add(SectorFinBal.GetBookStructure(_AssemblyName))

            Dim TpoPagoBAL As New CLS_TIpoPago_BAL
            Books.Add(TpoPagoBAL.GetBookStructure(_AssemblyName))


            Dim NacionalidadBAL As New CLS_TipoNacionalidad_BAL
            Books.Add(NacionalidadBAL.GetBookStructure(_AssemblyName))

            ' Two CLS_SupplierBAL instances supply two different structures: GetBookStructure here
            ' and GetBookStructureSupplierUsers next.
            Dim SolicitarFacturaBAL As New CoreFoundation.eBook.BusinessLayer.DefaultBooks.CLS_SupplierBAL
            Books.Add(SolicitarFacturaBAL.GetBookStructure(_AssemblyName))

            Dim LoginFacturaBAL As New CoreFoundation.eBook.BusinessLayer.DefaultBooks.CLS_SupplierBAL
            Books.Add(LoginFacturaBAL.GetBookStructureSupplierUsers(_AssemblyName))

            Dim InterfaseBetaBAL As New Interfaces.CLS_InterfaseBetaConfigBAL
            Books.Add(InterfaseBetaBAL.GetBookStructure(_AssemblyName))

            Dim RequestTplBAL As New CLS_RequestTemplateBAL()
            Books.Add(RequestTplBAL.GetBookStructure(_AssemblyName))


            Dim EstatusCobranzaBAL As New CLS_EstatusCobranzaBAL
            Books.Add(EstatusCobranzaBAL.GetEstatusCobranzaBookStructure(_AssemblyName))

            Dim DatosAdqBAL As New CLS_DatosAdquirientesBAL
            Books.Add(DatosAdqBAL.GetBookStructure(_AssemblyName))

            Dim DatosEnajsBAL As New CLS_DatosEnajenantesBAL
            Books.Add(DatosEnajsBAL.GetBookStructure(_AssemblyName))

            Dim DatosNotsBAL As New CLS_DatosNotarioBAL
            Books.Add(DatosNotsBAL.GetBookStructure(_AssemblyName))

            Dim DatosOpsBAL As New CLS_DatosOperacionBAL
            Books.Add(DatosOpsBAL.GetBookStructure(_AssemblyName))

            Dim DescInmuebleBAL As New CLS_DescInmueblesBAL
            Books.Add(DescInmuebleBAL.GetBookStructure(_AssemblyName))

            Dim NotariosPaisesBAL As New NotariosPaises
            Books.Add(NotariosPaisesBAL.GetBookStructure(_AssemblyName))

            Dim EntidadesFederativasBAL As New EntidadesFederativas
            Books.Add(EntidadesFederativasBAL.GetBookStructure(_AssemblyName))

            Dim TipoInmuebleEnajenanteBAL As New TipoInmuebleEnajenante
            Books.Add(TipoInmuebleEnajenanteBAL.GetBookStructure(_AssemblyName))

            Dim EnajenanteYAdquirientesBAL As New EnajenanteYAdquirientes
            Books.Add(EnajenanteYAdquirientesBAL.GetBookStructure(_AssemblyName))


            Dim VehiculosUsadosBAL As New CLS_VehiculosUsadosBAL
            Books.Add(VehiculosUsadosBAL.GetBookStructure(_AssemblyName))

            Dim VentaVehiculosBAL As New CLS_VentaVehiculosBAL
            Books.Add(VentaVehiculosBAL.GetBookStructure(_AssemblyName))

            ' PAC configuration is exposed through a shared GetBookStructure, so no instance is
            ' created.
            Books.Add(CLS_ConfiguracionPacBAL.GetBookStructure(_AssemblyName))

            Dim RetencionesBAL As New CLS_RetencionesBAL
            Books.Add(RetencionesBAL.GetBookStructure(_AssemblyName))

            Dim ServiciosParcialesBAL As New CLS_ServiciosParcialesBAL
            Books.Add(ServiciosParcialesBAL.GetBookStructure(_AssemblyName))

            Dim INEBAL As New CLS_INEBAL
            Books.Add(INEBAL.GetBookStructure(_AssemblyName))

            Dim EntidadLocalBAL As New CLS_EntidadBAL
            Books.Add(EntidadLocalBAL.GetBookStructure(_AssemblyName))

            Dim ContaElectrBAL As New CLS_ContabilidadBAL
            Books.Add(ContaElectrBAL.GetBookStructure(_AssemblyName))

            Dim UserSerieBAL As New CLS_UserSerieBAL()
            Books.Add(UserSerieBAL.GetBookStructure(_AssemblyName))

            Dim UserSucursalBAL As New CLS_UserSucursalBAL()
            Books.Add(UserSucursalBAL.GetBookStructure(_AssemblyName))

            Dim ListanegraBAL As New CLS_ListanegraBAL
            Books.Add(ListanegraBAL.GetBookStructure(_AssemblyName))

            Dim BitacoraBAl As New Interfaces.CLS_BitacoraInterfaseAlphaBAL
            Books.Add(BitacoraBAl.GetBookStructure(_AssemblyName))

            Dim recpagBAL As New CLS_RecepcionPagosBAL()
            ' The payment reception class contributes six separate structures, numbered 1 to 6 by
            ' method name, in that order.
            Books.Add(recpagBAL.GetBookStructure(_AssemblyName))
            Books.Add(recpagBAL.GetBookStructure2(_AssemblyName))
            Books.Add(recpagBAL.GetBookStructure3(_AssemblyName))
            Books.Add(recpagBAL.GetBookStructure4(_AssemblyName))
            Books.Add(recpagBAL.GetBookStructure5(_AssemblyName))
            Books.Add(recpagBAL.GetBookStructure6(_AssemblyName))


            ' --------------------------------------------------
            ' ----------Account Payable------------------------
            ' --------------------------------------------------

            Books.Add((New LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer.Complementos.CLS_CuentaPagoBAL).GetBookStructure(_AssemblyName))
            Dim foliosBAL As New CLS_FoliosControlBAL
            Books.Add(foliosBAL.GetBookStructure(_AssemblyName))

            Dim TpoRelBal As New CLS_TipoRelacionBAL
            Books.Add(TpoRelBal.GetBookStructure(_AssemblyName))

            Dim relBAL As New CLS_DocumentoRelacionBAL()
            Books.Add(relBAL.GetBookStructure(_AssemblyName))

            Dim fc_BAL As New CLS_FacturasCancelacion_BAL()
            Books.Add(fc_BAL.GetBookStructure(_AssemblyName))

            ' The list is returned only if every Add succeeded. There is no partial result.
            Return Books
        Catch ex As Exception
            ' The prefix here uses eFacturak, unlike the CLS_eFacturacion prefix in the other
            ' methods, so search for that text when tracing this error.
            Dim strError As String = String.Format("eFacturak.GetDefaultBookStruct: {0}", ex.Message)
            Console.WriteLine(strError)
            Throw New Exception(strError)
        End Try
    End Function


    Public Function UpdateOldVersionSteps() As Boolean
        Dim MyProduct As New CoreFoundation.Estuder.BusinessLayer.CLS_ProductInfo
        Dim MyProductInfo As CoreFoundation.Estuder.EntityObjects.CLS_ProductInfo = MyProduct.GetEntityObject
        Dim MyVersion As Version = Nothing
        If Not Version.TryParse(MyProductInfo.EstuderVersion, MyVersion) OrElse MyVersion <= New Version("3.6.6.3") Then
            Dim MenuBAL As New CoreFoundation.Estuder.BusinessLayer.CLS_MENU_FILE
            Dim mOptionInfo As New CoreFoundation.Estuder.EntityObjects.CLS_MenuOptionInfo
            mOptionInfo.FileFullPath = mDefaultFacturakExe
            mOptionInfo.Parameters = "&USR &PASS BA"
            Dim MenuList As List(Of CoreFoundation.Estuder.EntityObjects.CLS_MenuOptionInfo) = MenuBAL.FindBy(mOptionInfo, False)
            If Not MenuList Is Nothing AndAlso MenuList.Count > 0 Then

                ' Only the first match is converted, even if FindBy returned several.
                mOptionInfo = MenuList(0)

                Dim MyOptType As New CoreFoundation.Estuder.BusinessLayer.CLS_OptionType
                ' Option type Id for INTEGRADOR, looked up by name, becomes the new ItemType.
                Dim MyOptionTypeId As Integer = MyOptType.GetId("INTEGRADOR")
                Dim Integrador As New CoreFoundation.eBook.BusinessLayer.DefaultBooks.Client
                Dim IntegradorClientes As CoreFoundation.eBook.EntityObjects.InternalBooks.CLS_IntegradorConfigInfo = Integrador.GetOrCreateDefaultIntegrador()

                ' Clearing FileFullPath and storing the integrador Id as text in both
                ' LongDescription and Parameters switches the option from launching an executable
                ' to opening the integrador.
                With mOptionInfo
                    .FileFullPath = ""
                    .ShortDescription = "Clientes"
                    .ItemType = MyOptionTypeId
                    .LongDescription = CStr(IntegradorClientes.Id)
                    .Parameters = CStr(IntegradorClientes.Id)
                End With

                ' Saving the updated record changes the existing option in place. A rerun no
                ' longer finds the '&USR &PASS BA' option, so the migration applies once.
                MenuBAL.Save(mOptionInfo)

            End If
        End If
        Return True
    End Function


    ''' <summary>
    ''' Builds a log book named eFact_Bitacora with four header fields: date, time, origin and
    ''' message. It uses the same book-plus-template shape that the other GetBookStructure methods
    ''' return.
    ''' </summary>
    Private Function GetBitacoraBookStructure() As CLS_BookStructure
        Try
            Dim FieldListStr As String = ""

            ' Adding Book
            Dim mBook As New CLS_BookInfo
            With mBook
                ' Both folio counters start at 1 for a new book.
                .ActualFolio = 1
                .InitialFolio = 1
                ' gUsuario is a shared global. It must be set before this method runs, or reading
                ' Login fails inside the Try.
                .LastUser = gUsuario.Login
                .Name = "eFact_Bitacora"
                .Description = "Bitacora"
                .Status = CLS_BookInfo.eStatus.ACTIVO
            End With

            ' Adding Template
            Dim FieldsList As New CLS_Template_Field_Collection
            Dim aFieldInfo As New CLS_Template_Fields

            ' The four fields sit on one header row (SectionType "E", Coord_Y 10) at X 50, 80, 110
            ' and 140. All have TabIndex 0, and only the date field leaves Width unset.
            With aFieldInfo
                .Coord_X = 50
                .Coord_Y = 10
                .Description = "Fecha"
                .FieldName = "fecha"
                .FieldType = "FECHA"
                .isMandatory = False
                .Length = 50
                .Letter = ""
                .Read_Only = False
                .SectionType = "E"
                .TabIndex = 0
            End With
            FieldsList.Add(aFieldInfo)
            aFieldInfo = New CLS_Template_Fields
            With aFieldInfo
                .Coord_X = 80
                .Coord_Y = 10
                .Description = "Hora"
                .FieldName = "hora"
                .FieldType = "TEXTO"
                .isMandatory = False
                .Length = 50
                .Letter = ""
                .Read_Only = False
                .SectionType = "E"
                .TabIndex = 0
                .Width = 112
            End With
            FieldsList.Add(aFieldInfo)
            aFieldInfo = New CLS_Template_Fields
            With aFieldInfo
                .Coord_X = 110
                .Coord_Y = 10
                .Description = "Origen"
                .FieldName = "origen"
                .FieldType = "TEXTO"
                ' Origin and message are the only mandatory fields, each allowing 250 characters.
                .isMandatory = True
                .Length = 250
                .Letter = ""
                .Read_Only = False
                .SectionType = "E"
                .TabIndex = 0
                .Width = 500
            End With
            FieldsList.Add(aFieldInfo)
            aFieldInfo = New CLS_Template_Fields
            With aFieldInfo
                .Coord_X = 140
                .Coord_Y = 10
                .Description = "Mensaje"
                .FieldName = "mensaje"
                .FieldType = "TEXTO"
                .isMandatory = True
                .Length = 250
                .Letter = ""
                .Read_Only = False
                .SectionType = "E"
                .TabIndex = 0
                .Width = 500
            End With
            FieldsList.Add(aFieldInfo)

            Dim mTemplate As New CLS_Template
            With mTemplate
                ' The template takes the book name as its description, tying the two together.
                .Description = mBook.Name
                .Fields = FieldsList
            End With

            Return New CLS_BookStructure(_AssemblyName, mBook, "Bitacora de eventos/errores en el sistema eFacturacion", mTemplate)
        Catch ex As Exception
            Dim strError As String = String.Format("CLS_eFacturacion.GetBitacoraBookStructure: {0}", ex.Message)
            Console.WriteLine(strError)
            Throw New Exception(strError)
        End Try
    End Function


    ''' <summary>
    ''' Verifica las opciones de menu 
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub VerifyFacturakMenu()
        ' Builds the complete menu tree only when no root item with this ProgramCode and ParentId
        ' 0 exists. After that, on every run, it makes sure the 'Verificar Folios' option exists
        ' under the Procesos group. Each CreateMenuItem returns the new item's Id, which becomes
        ' the parent for the next level.
        Try
            ' Verificando si existe Facturak en el menu
            Dim FacturakMenu As New CoreFoundation.Estuder.EntityObjects.CLS_MenuInfo
            FacturakMenu.ProgramCode = _AssemblyName
            FacturakMenu.ParentId = 0
            Dim MenuBAL As New CoreFoundation.Estuder.BusinessLayer.CLS_MENU
            ' The root search uses ProgramCode and ParentId 0, so any existing top-level item for
            ' this module counts, and the build step is skipped.
            Dim MenuList As List(Of CoreFoundation.Estuder.EntityObjects.CLS_MenuInfo) = MenuBAL.FindBy(FacturakMenu)
            Dim FacturakMenuId As Integer = 0

            If MenuList Is Nothing OrElse MenuList.Count = 0 Then


                ' Root item with parent 0 named after the module. Every group below hangs from its
                ' Id.
                Dim RootMenuId As Integer = MenuBAL.CreateMenuItem(0, _AssemblyName, "", _AssemblyName)
                Dim st_book As New CLS_Book
                Dim rptbal As New CLS_ReportBAL


                Dim integradorConfig As New CLS_IntegradorConfigBAL
                Dim Retbal As New CLS_RetencionesBAL()
                Dim recpagBAL As New CLS_RecepcionPagosBAL()
                ' Retention and payment subsets are fetched or created before the options, because
                ' their Ids are stored in the SUBSET options further down.
                Dim mSubSet3 As CLS_SubsetInfo = Retbal.GetOrCreateSubset("RetencionGeneradaView")
                Dim mSubSet2 As CLS_SubsetInfo = recpagBAL.GetOrCreateSubset()
                Dim subsBAL As New CLS_SubSet

                '--------------------------------------------------------------------
                'Configuración del Sistema.
                Dim ConfigId As Integer = MenuBAL.CreateMenuItem(RootMenuId, "Configuración", "", _AssemblyName)
                '@Inicializa Sistema
                Dim GeneralId As Integer = MenuBAL.CreateMenuItem(ConfigId, "Inicializa Sistema", "", _AssemblyName)
                ' EXE options all start the default executable with '&USR &PASS' plus a final
                ' token that differs for each option. The last-but-one argument is a help video
                ' address, or empty.
                Dim OptId = MenuBAL.CreateMenuOption(GeneralId, "Asistente de configuración inicial",
                                                         "", "EXE", String.Format("{0}", mDefaultFacturakExe), "&USR &PASS AAL", Nothing,
                                                         "http://videos.example/media/5bf63980-afaa-429d-8c81-6c4bdc14dc5e",
                                                         _AssemblyName)
                ' WEB option type, where the target is an address rather than an executable.
                OptId = MenuBAL.CreateMenuOption(GeneralId, "Video Introducción a Facturak",
                                                         "", "WEB", "http://videos.example/t/XFd2fGThbOqx", "", Nothing,
                                                         "http://videos.example/media/d311dbc7-605d-4b4e-bfbc-f81af8030093",
                                                         Me.GetAssemblyName)

                ' 'Configuracion General', 'Datos de la Empresa', 'Sucursales', 'Certificados',
                ' 'Series/Folios' and 'Control de Folios' appear under both configuration groups
                ' with identical parameters, so both entries open the same screen.
                OptId = MenuBAL.CreateMenuOption(GeneralId, "Configuracion General", "", "EXE", String.Format("{0}", mDefaultFacturakExe), "&USR &PASS AAK", Nothing,
                                                 "http://videos.example/media/7a65afc1-a21d-430d-8d18-092c9af938be",
                                                 _AssemblyName)

                OptId = MenuBAL.CreateMenuOption(GeneralId, "Datos de la Empresa", "", "EXE", String.Format("{0}", mDefaultFacturakExe), "&USR &PASS AA", Nothing,
                                                 "http://videos.example/media/2bc25db8-911c-4f6b-b23f-bad5fb636636",
                                                 _AssemblyName)
                OptId = MenuBAL.CreateMenuOption(GeneralId, "Sucursales", "", "EXE", String.Format("{0}", mDefaultFacturakExe), "&USR &PASS AC", Nothing,
                                                 "http://videos.example/media/06cdc78f-d495-408b-9336-74f929b849fb",
                                                 _AssemblyName)
                OptId = MenuBAL.CreateMenuOption(GeneralId, "Certificados", "", "EXE", String.Format("{0}", mDefaultFacturakExe), "&USR &PASS AD", Nothing,
                                                 "http://videos.example/media/fd714afa-1609-48d9-9a2d-44d20f1f1e7b",
                                                 _AssemblyName)

                OptId = MenuBAL.CreateMenuOption(GeneralId, "Series/Folios", "", "EXE", String.Format("{0}", mDefaultFacturakExe), "&USR &PASS AE", Nothing,
                                                "http://videos.example/media/1427778d-c70b-4023-8745-8038bc9fc8e3",
                                                _AssemblyName)

                '--- Control de Folios
                OptId = MenuBAL.CreateMenuOption(GeneralId, "Control de Folios", "", "EXE", String.Format("{0}", mDefaultFacturakExe), "&USR &PASS AE3", Nothing,
                                                "",
                                                _AssemblyName)
                '@Configuracion Básica
                Dim BasicConfigId As Integer = MenuBAL.CreateMenuItem(ConfigId, "Configuracion Básica", "", _AssemblyName)

                OptId = MenuBAL.CreateMenuOption(BasicConfigId, "Configuracion General", "", "EXE", String.Format("{0}", mDefaultFacturakExe), "&USR &PASS AAK", Nothing,
                                               "http://videos.example/media/7a65afc1-a21d-430d-8d18-092c9af938be",
                                               _AssemblyName)
                OptId = MenuBAL.CreateMenuOption(BasicConfigId, "Datos de la Empresa", "", "EXE", String.Format("{0}", mDefaultFacturakExe), "&USR &PASS AA", Nothing,
                                                 "http://videos.example/media/2bc25db8-911c-4f6b-b23f-bad5fb636636",
                                                 _AssemblyName)
                OptId = MenuBAL.CreateMenuOption(BasicConfigId, "Tipos de Operación", "", "EXE", String.Format("{0}", mDefaultFacturakExe), "&USR &PASS AB", Nothing,
                                                 "http://videos.example/media/2609dc5c-3a97-4651-bc32-d79f07831544",
                                                 _AssemblyName)

                OptId = MenuBAL.CreateMenuOption(BasicConfigId, "Sucursales", "", "EXE", String.Format("{0}", mDefaultFacturakExe), "&USR &PASS AC", Nothing,
                                                 "http://videos.example/media/06cdc78f-d495-408b-9336-74f929b849fb",
                                                 _AssemblyName)
                OptId = MenuBAL.CreateMenuOption(BasicConfigId, "Certificados", "", "EXE", String.Format("{0}", mDefaultFacturakExe), "&USR &PASS AD", Nothing,
                                                 "http://videos.example/media/fd714afa-1609-48d9-9a2d-44d20f1f1e7b",
                                                 _AssemblyName)
                OptId = MenuBAL.CreateMenuOption(BasicConfigId, "Series/Folios", "", "EXE", String.Format("{0}", mDefaultFacturakExe), "&USR &PASS AE", Nothing,
                                                "http://videos.example/media/1427778d-c70b-4023-8745-8038bc9fc8e3",
                                                _AssemblyName)
                ' BOOK option: the target is the Id of the eCurrency book rather than an
                ' executable. The argument list here has no separate parameters string.
                OptId = MenuBAL.CreateMenuOption(BasicConfigId, "Divisas", "", "BOOK", st_book.GetId("eCurrency"), Nothing,
                                                 "http://videos.example/media/69656462-8ae6-4493-be88-1010e363148b",
                                                 _AssemblyName)
                OptId = MenuBAL.CreateMenuOption(BasicConfigId, "Plantillas de Email", "", "EXE", String.Format("{0}", mDefaultFacturakExe), "&USR &PASS AF", Nothing,
                                                 "http://videos.example/media/ace56f78-417b-4720-bfeb-2da8ab7e3035",
                                                 _AssemblyName)
                OptId = MenuBAL.CreateMenuOption(BasicConfigId, "Formatos de Impresión", "", "EXE", String.Format("{0}", mDefaultFacturakExe), "&USR &PASS AG", Nothing,
                                                 "http://videos.example/media/5e2a6dfb-dd5f-4432-8146-e3e5cb78f323",
                                                 _AssemblyName)
                '--- Control de Folios
                OptId = MenuBAL.CreateMenuOption(BasicConfigId, "Control de Folios", "", "EXE", String.Format("{0}", mDefaultFacturakExe), "&USR &PASS AE3", Nothing,
                                                "",
                                                _AssemblyName)

                '@Configuracion Avanzada
                Dim AdvanceConfigId As Integer = MenuBAL.CreateMenuItem(ConfigId, "Configuracion Avanzada", "", _AssemblyName)
                OptId = MenuBAL.CreateMenuOption(AdvanceConfigId, "Registro de Addendas", "", "EXE", String.Format("{0}", mDefaultFacturakExe), "&USR &PASS AH", Nothing,
                                                "",
                                                _AssemblyName)

                OptId = MenuBAL.CreateMenuOption(AdvanceConfigId, "Reglas de impresión", "", "EXE", String.Format("{0}", mDefaultFacturakExe), "&USR &PASS AAJ", Nothing,
                                                "http://videos.example/media/5db39d46-c12a-4306-906a-074557dffa34",
                                                _AssemblyName)

                OptId = MenuBAL.CreateMenuOption(AdvanceConfigId, "Reglas de envio de correo", "", "EXE", String.Format("{0}", mDefaultFacturakExe), "&USR &PASS DIJ", Nothing,
                                                "",
                                                _AssemblyName)

                ' SUBSET option whose target is the Id of the subset named SubSet-eFact_Almacen.
                ' It runs after the warehouse subset steps in ExecuteAssemblyBookStructure.
                OptId = MenuBAL.CreateMenuOption(AdvanceConfigId, "Manejo de Inventarios", "", "SUBSET", subsBAL.GetSubSetConfiguration("SubSet-eFact_Almacen").Id, Nothing, "",
                                            _AssemblyName)

                OptId = MenuBAL.CreateMenuOption(AdvanceConfigId, "Restricciones de Usuarios", "", "EXE", String.Format("{0}", mDefaultFacturakExe), "&USR &PASS XFER130010", Nothing,
                                        "",
                                        _AssemblyName)

                Dim OperationsId As Integer = MenuBAL.CreateMenuItem(RootMenuId, "Operacion", "", _AssemblyName)
                Dim DailyId As Integer = MenuBAL.CreateMenuItem(OperationsId, "Diaria", "", _AssemblyName)
                ' INTEGRADOR option pointing at the client integrador by name. Daily options carry
                ' a PNG icon converted to bytes from the resources, while the others pass Nothing.
                OptId = MenuBAL.CreateMenuOption(DailyId, "Clientes", "", "INTEGRADOR", integradorConfig.GetId("eIntegradorClientes"), PROCNASA.BusinessLayer.CLS_Image.ConvertImageToByteArray(My.Resources.Group, System.Drawing.Imaging.ImageFormat.Png),
                                                "http://videos.example/media/20c91f90-e09e-42e7-8d8e-66f0b11a7c5f",
                                                _AssemblyName)

                OptId = MenuBAL.CreateMenuOption(DailyId, "Productos", "", "EXE", String.Format("{0}", mDefaultFacturakExe), "&USR &PASS BB", PROCNASA.BusinessLayer.CLS_Image.ConvertImageToByteArray(My.Resources.Shipping_2, System.Drawing.Imaging.ImageFormat.Png),
                                                 "http://videos.example/media/9d25abef-0cff-4b8d-b22d-904039b0a9ec",
                                                 _AssemblyName)
                OptId = MenuBAL.CreateMenuOption(DailyId, "Nueva Pre-factura", "", "EXE", String.Format("{0}", mDefaultFacturakExe), "&USR &PASS CA", PROCNASA.BusinessLayer.CLS_Image.ConvertImageToByteArray(My.Resources.Documents_New, System.Drawing.Imaging.ImageFormat.Png),
                                                "http://videos.example/media/e6e56795-9fa5-4bdc-9329-9da00dbf0803",
                                                _AssemblyName)
                OptId = MenuBAL.CreateMenuOption(DailyId, "Facturas Pendientes x Emitir", "", "EXE", String.Format("{0}", mDefaultFacturakExe), "&USR &PASS CB", PROCNASA.BusinessLayer.CLS_Image.ConvertImageToByteArray(My.Resources.Documents_Timestamp, System.Drawing.Imaging.ImageFormat.Png),
                                                 "http://videos.example/media/5ca68567-5a7f-4800-bbd8-b008351228b5",
                                                 _AssemblyName)
                OptId = MenuBAL.CreateMenuOption(DailyId, "Facturas Pendientes de Enviar", "", "EXE", String.Format("{0}", mDefaultFacturakExe), "&USR &PASS CCA", PROCNASA.BusinessLayer.CLS_Image.ConvertImageToByteArray(My.Resources.Documents_Check_Out, System.Drawing.Imaging.ImageFormat.Png),
                                                 "http://videos.example/media/22e64291-0641-49cd-bbef-5b97bef17c52",
                                                 _AssemblyName)
                OptId = MenuBAL.CreateMenuOption(DailyId, "Facturas Emitidas", "", "EXE", String.Format("{0}", mDefaultFacturakExe), "&USR &PASS CCB", PROCNASA.BusinessLayer.CLS_Image.ConvertImageToByteArray(My.Resources.Documents_Check, System.Drawing.Imaging.ImageFormat.Png),
                                                 "http://videos.example/media/1ce4382f-20cb-4eae-9fce-1ec3da2f17d6",
                                                 _AssemblyName)
                OptId = MenuBAL.CreateMenuOption(DailyId, "Facturas Canceladas", "", "EXE", String.Format("{0}", mDefaultFacturakExe), "&USR &PASS CCC", Nothing,
                                                 "http://videos.example/media/b2be56d8-36fc-47ec-b673-944e19e56051",
                                                 _AssemblyName)

                ' This option starts SINF.EXE instead of the default executable.
                OptId = MenuBAL.CreateMenuOption(DailyId, "Facturas Pendientes x Contabilizar", "", "EXE",
                                            "SINF.EXE", "&USR &PASS INTERFASE_PEND_CONT", PROCNASA.BusinessLayer.CLS_Image.ConvertImageToByteArray(My.Resources.Invoices, System.Drawing.Imaging.ImageFormat.Png),
                                                "",
                                                _AssemblyName)


                OptId = MenuBAL.CreateMenuOption(DailyId, "Administrador de Facturas", "", "EXE", String.Format("{0}", mDefaultFacturakExe), "&USR &PASS CCAB", PROCNASA.BusinessLayer.CLS_Image.ConvertImageToByteArray(My.Resources.Manager_01, System.Drawing.Imaging.ImageFormat.Png),
                                                "",
                                                _AssemblyName)

                OptId = MenuBAL.CreateMenuOption(DailyId, "Facturacion Fija", "", "EXE", String.Format("{0}", mDefaultFacturakExe), "&USR &PASS XFEC8400", PROCNASA.BusinessLayer.CLS_Image.ConvertImageToByteArray(My.Resources.Invoice009, System.Drawing.Imaging.ImageFormat.Png),
                                                "",
                                                _AssemblyName)

                ' Retention entry opens the retention integrador, and 'Retenciones Emitidas' and
                ' 'Pagos Emitidos' open the subsets fetched at the top.
                OptId = MenuBAL.CreateMenuOption(DailyId, "Nueva Retencion", "", "INTEGRADOR", integradorConfig.GetId("eIntegradorRetenciones"), PROCNASA.BusinessLayer.CLS_Image.ConvertImageToByteArray(My.Resources.Documents_New, System.Drawing.Imaging.ImageFormat.Png),
                                                "",
                                                _AssemblyName)
                OptId = MenuBAL.CreateMenuOption(DailyId, "Retenciones Emitidas", "", "SUBSET", mSubSet3.Id, PROCNASA.BusinessLayer.CLS_Image.ConvertImageToByteArray(My.Resources.stamp_up, System.Drawing.Imaging.ImageFormat.Png),
                                                "",
                                                _AssemblyName)

                OptId = MenuBAL.CreateMenuOption(DailyId, "Pagos Emitidos", "", "SUBSET", mSubSet2.Id, PROCNASA.BusinessLayer.CLS_Image.ConvertImageToByteArray(My.Resources.stamp_up, System.Drawing.Imaging.ImageFormat.Png),
                                                "",
                                                _AssemblyName)

                OptId = MenuBAL.CreateMenuOption(DailyId, "Generar Salida de Inventario", "", "EXE", String.Format("{0}", mDefaultFacturakExe), "&USR &PASS XFEC760010", Nothing,
                                                 "",
                                                 _AssemblyName)


                ' Monthly group under Operacion, holding monthly fixed billing and the monthly
                ' report.
                Dim MonthlyId As Integer = MenuBAL.CreateMenuItem(OperationsId, "Mensual", "", _AssemblyName)

                OptId = MenuBAL.CreateMenuOption(MonthlyId, "Facturacion Fija", "", "EXE", String.Format("{0}", mDefaultFacturakExe), "&USR &PASS CCACD", Nothing,
                                                "",
                                                _AssemblyName)

                OptId = MenuBAL.CreateMenuOption(MonthlyId, "Reporte Mensual al SAT", "", "EXE", String.Format("{0}", mDefaultFacturakExe), "&USR &PASS CCD", Nothing,
                                                "http://videos.example/media/0efb1879-1e6e-44a4-8cbf-24e75b8b508f",
                                                _AssemblyName)

                '--------------------------------------------------------------
                'Reportes
                Dim OLAPCube As New CoreFoundation.eBook.BusinessLayer.InternalBooks.CLS_OLAPCube
                ' Reports group: operational entries point at report Ids found by report name, and
                ' managerial entries point at OLAP cube Ids found by cube name.
                Dim ReportesId As Integer = MenuBAL.CreateMenuItem(RootMenuId, "Reportes", "", _AssemblyName)
                Dim OperativosId As Integer = MenuBAL.CreateMenuItem(ReportesId, "Operativos", "", _AssemblyName)
                ' The display name comes from a constant on CLS_BasicReportsBAL, which keeps it in
                ' line with the report created by CreateFacturakReports.
                OptId = MenuBAL.CreateMenuOption(OperativosId, CLS_BasicReportsBAL.REPORTNAME_INVOICE_CONSECUTIVE, _AssemblyName, "REPORTE", rptbal.GetId("ConsecutivodeFacturas"), Nothing,
                                                "", _AssemblyName)
                OptId = MenuBAL.CreateMenuOption(OperativosId, "Reporte de Facturas Emitidas", "", "REPORTE", rptbal.GetId("GeneraTablaFactura"), Nothing,
                                                 "http://videos.example/media/423ac010-86db-441c-beca-03427cbdc819",
                                                 _AssemblyName)
                OptId = MenuBAL.CreateMenuOption(OperativosId, "Facturas Emitidas por Cliente", "", "REPORTE", rptbal.GetId("GeneraTablaFacturaClientes"), Nothing,
                                                 "http://videos.example/media/b513a081-a053-452e-81e2-126057d0e233",
                                                 _AssemblyName)
                OptId = MenuBAL.CreateMenuOption(OperativosId, "Clientes con Mayor Facturación", "", "REPORTE", rptbal.GetId("GeneraTablaFacturaClientesMayor"), Nothing,
                                                 "http://videos.example/media/2427d6ec-c56f-4961-9ed0-95886face50b",
                                                 _AssemblyName)

                Dim GerencialesId As Integer = MenuBAL.CreateMenuItem(ReportesId, "Gerenciales", "", _AssemblyName)
                ' OLAPCUBE options. Each cube is located by its exact name text.
                OptId = MenuBAL.CreateMenuOption(GerencialesId, "Facturas X Cliente", "", "OLAPCUBE", OLAPCube.GetId("FACTURAS X CLIENTE"), Nothing,
                                                 "",
                                                 _AssemblyName)
                OptId = MenuBAL.CreateMenuOption(GerencialesId, "Facturas X Cliente Detalle", "", "OLAPCUBE", OLAPCube.GetId("FACTURAS X CLIENTE DETALLADO"), Nothing,
                                                 "",
                                                 _AssemblyName)
                OptId = MenuBAL.CreateMenuOption(GerencialesId, "Facturas X Serie - Cliente", "", "OLAPCUBE", OLAPCube.GetId("FACTURAS X SERIE - CLIENTE"), Nothing,
                                                 "",
                                                 _AssemblyName)
                OptId = MenuBAL.CreateMenuOption(GerencialesId, "Facturas X Cliente - Mes/Mes", "", "OLAPCUBE", OLAPCube.GetId("FACTURAS X CLIENTE - MES"), Nothing,
                                                 "",
                                                 _AssemblyName)
                OptId = MenuBAL.CreateMenuOption(GerencialesId, "Facturas X Anio - Mes", "", "OLAPCUBE", OLAPCube.GetId("FACTURAS X ANIO-MES"), Nothing,
                                                 "",
                                                 _AssemblyName)

                ' Client-specific report group, created with no options here.
                Dim CliId As Integer = MenuBAL.CreateMenuItem(ReportesId, "Exclusivos del Cliente", "", _AssemblyName)

                '-----------------------------------------------------------
                ' Procesos

                FacturakMenuId = MenuBAL.CreateMenuItem(RootMenuId, "Procesos", "", _AssemblyName)
                ' Only in the build branch does FacturakMenuId receive the Procesos group Id. The
                ' 'Verificar Folios' step below relies on it.
                Dim OptionId As Integer = MenuBAL.CreateMenuOption(FacturakMenuId, "Verificación de tablas", "", "EXE", String.Format("{0}", mDefaultFacturakExe), "&USR &PASS DC", Nothing,
                                                "",
                                                _AssemblyName)
                OptionId = MenuBAL.CreateMenuOption(FacturakMenuId, "Descarga catálogos de SAT", "", "EXE", String.Format("{0}", mDefaultFacturakExe), "&USR &PASS DD", Nothing,
                                                "",
                                                _AssemblyName)

                ' Manuals and videos group, created with no options here.
                Dim TutorialId As Integer = MenuBAL.CreateMenuItem(RootMenuId, "Manuales y Videos", "", _AssemblyName)
            End If

            Dim menuAux As List(Of CoreFoundation.Estuder.EntityObjects.CLS_MenuInfo)

            ' On runs where the tree already existed, the Procesos group is found by OptionName.
            ' If it is also absent, FacturakMenuId stays 0 and 'Verificar Folios' is created with
            ' parent 0.
            If FacturakMenuId <= 0 Then
                menuAux = MenuBAL.FindBy(New CoreFoundation.Estuder.EntityObjects.CLS_MenuInfo With {.ProgramCode = _AssemblyName, .OptionName = "Procesos"})
                If menuAux IsNot Nothing AndAlso menuAux.Count > 0 Then
                    FacturakMenuId = menuAux(0).Id
                End If
            End If

            ' Adding check folios information
            menuAux = MenuBAL.FindBy(New CoreFoundation.Estuder.EntityObjects.CLS_MenuInfo With {.ProgramCode = _AssemblyName, .OptionName = "Verificar Folios"})

            ' Creation happens only when no option with this ProgramCode and name exists, so
            ' reruns do not duplicate it. SetInitialOption later finds it by the same name.
            If menuAux Is Nothing OrElse menuAux.Count <= 0 Then
                Dim OptId As Integer = MenuBAL.CreateMenuOption(FacturakMenuId, "Verificar Folios", "", "EXE", String.Format("{0}", mDefaultFacturakExe), "&USR &PASS CHECARFOLIOS", Nothing,
                                                "",
                                                _AssemblyName)
            End If

        Catch ex As Exception
            Dim strError As String = String.Format("CLS_eFacturacion.VerifyFacturakMenu: {0}", ex.Message)
            Console.WriteLine(strError)
            Throw New Exception(strError)
        End Try
    End Sub

    ''' <summary>
    ''' Función que instala la librería de OpenSSSLi32 light para utilizar cpp redistributable
    ''' </summary>
    ''' <remarks></remarks>
    Public Shared Sub InstallOpenSSLLibrary()
        ' Installs the C++ runtime and OpenSSL only when the OpenSSL executable is absent from its
        ' fixed path. When it is present, no installer is checked or run.
        Try
            If System.IO.File.Exists(OpenSSLExecutablePath) = False Then
                ' The runtime installer runs and finishes before the OpenSSL installer starts,
                ' because Install waits for each process to exit.
                Install(CppInstaller, "/verysilent")
                Install(OpenSSLInstaller, "/verysilent")
            End If
        Catch ex As Exception
            ' Errors from Install arrive already prefixed. Example message:
            ' 'CLS_eFacturacion.InstallOpenSSLLibrary: CLS_eFacturacion.InstallerFullPath: No fue
            ' posible encontrar...'. ExecuteAssemblyBookStructure adds one more prefix.
            Dim strError As String = String.Format("CLS_eFacturacion.InstallOpenSSLLibrary: {0}", ex.Message)
            Console.WriteLine(strError)
            Throw New Exception(strError)
        End Try
    End Sub

    ''' <summary>
    ''' Función privada que manda a instalar el exe que se encuentra en el resource de compilado con una estructura
    ''' de archivo de extención .exe que es igual a los input en la función estática
    ''' </summary>
    ''' <param name="InstallerFullPath">Archivo que va a buscar para instalar</param>
    ''' <param name="Parameters">Parámetros con los cuáles va ser ejecutado el instalador para instalación "interna"</param>
    ''' <remarks></remarks>
    Private Shared Sub Install(ByVal InstallerFullPath As String, ByVal Parameters As String)
        Try
            ' File.Exists and ProcessStartInfo resolve a name without a folder against the current
            ' working directory. The installers must therefore sit there, not necessarily beside
            ' the executable.
            If System.IO.File.Exists(InstallerFullPath) Then
                Using m_Process As New System.Diagnostics.Process

                    Dim m_ProcessSi As New System.Diagnostics.ProcessStartInfo(InstallerFullPath, Parameters)
                    m_Process.StartInfo = m_ProcessSi
                    m_Process.Start()
                    ' Blocks the calling thread, including the UI thread during installation,
                    ' until the installer exits. The exit code is not read.
                    m_Process.WaitForExit()
                End Using
            Else
                ' A missing installer file raises an error that the Catch below wraps and
                ' rethrows.
                Throw New Exception(String.Format("No fue posible encontrar el instalador del open SSL {0}", InstallerFullPath))
            End If
        Catch ex As Exception
            ' The prefix names the parameter rather than the method, so search for
            ' InstallerFullPath when tracing this message.
            Dim strError As String = String.Format("CLS_eFacturacion.InstallerFullPath: {0}", ex.Message)
            Console.WriteLine(strError)
            Throw New Exception(strError)
        End Try
    End Sub


    ''' <summary>
    ''' Creates a ribbon tab with a single 'Operación Diaria' group only when no ribbon row already
    ''' has Description or ProgramCode equal to Facturak. The group's buttons link to menu options
    ''' found by name, so VerifyFacturakMenu must run first. Errors are shown to the user rather
    ''' than rethrown, so the install continues.
    ''' </summary>
    Private Sub VerifyFacturakRibbon()


        Dim RibBAL As New CoreFoundation.Estuder.BusinessLayer.CLS_RibbonConfiguration
        Dim Tab As CoreFoundation.Estuder.EntityObjects.CLS_RibbonConfigurationInfo
        ' Loaded outside the Try, so a failure reading the ribbon table propagates to
        ' ExecuteAssemblyBookStructure instead of being shown in a message box.
        Dim FacTable As DataTable = RibBAL.GetSimpleTable

        Try
            Dim FacRow As Array = FacTable.Select("Description = 'Facturak' or ProgramCode = 'Facturak'")

            ' Vericando si esta en el Module
            If FacRow.Length <= 0 Then
                Dim TabId As Integer
                Tab = New CoreFoundation.Estuder.EntityObjects.CLS_RibbonConfigurationInfo
                With Tab
                    .Descripcion = "FACTURAK"
                    .ParentId = 0
                    .Order = 0
                    .ItemType = 0
                    .ProgramCode = My.Resources.AssemblyName
                End With
                ' Root tab: ItemType 0 and ParentId 0. The Id returned here becomes the parent of
                ' the group.
                TabId = RibBAL.InsertParent(Tab)

                Tab = New CoreFoundation.Estuder.EntityObjects.CLS_RibbonConfigurationInfo
                With Tab
                    .Descripcion = "Operación Diaria"
                    .ParentId = TabId
                    .Order = 0
                    .ItemType = 1
                    .ProgramCode = My.Resources.AssemblyName
                End With
                ' TabId is reassigned to the group (ItemType 1), so every button created below
                ' hangs from the group, not from the tab.
                TabId = RibBAL.InsertParent(Tab)

                ' These strings must match option names created under 'Diaria' in
                ' VerifyFacturakMenu, character for character.
                Dim OperativasDiarias As New List(Of String)
                OperativasDiarias.Add("Clientes")
                OperativasDiarias.Add("Productos")
                OperativasDiarias.Add("Nueva Pre-factura")
                OperativasDiarias.Add("Facturas Pendientes x Emitir")
                OperativasDiarias.Add("Facturas Pendientes de Enviar")
                OperativasDiarias.Add("Facturas Emitidas")
                OperativasDiarias.Add("Facturas Pendientes x Contabilizar")

                OperativasDiarias.Add("Administrador de Facturas")

                OperativasDiarias.Add("Nueva Retencion")
                OperativasDiarias.Add("Retenciones Emitidas")
                OperativasDiarias.Add("Pagos Emitidos")

                Dim MenuTable As DataTable = RibBAL.GetOptionMenu
                Dim OptMenuId As Integer
                Dim OptMenuName As String

                For Each OptName As String In OperativasDiarias
                    Tab = New CoreFoundation.Estuder.EntityObjects.CLS_RibbonConfigurationInfo
                    ' GetValue(0) takes the first row whose Opcion matches. If a name has no row,
                    ' it throws. The message box below then reports it, and the remaining names
                    ' are skipped, while rows already inserted stay.
                    Dim TmpRow As DataRow = CType(MenuTable.Select(String.Format("Opcion = '{0}'", OptName)).GetValue(0), DataRow)

                    ' Column 0 is read as the option Id and column 1 as its display name. The
                    ' button text comes from the menu table, not from the list above.
                    OptMenuId = CInt(TmpRow.Item(0))
                    OptMenuName = CStr(TmpRow.Item(1))

                    With Tab
                        .Descripcion = OptMenuName
                        .ItemType = 2
                        .MenuOptionId = OptMenuId
                        .Order = 0
                        .ParentId = TabId
                        .ProgramCode = My.Resources.AssemblyName
                    End With
                    ' Each button is ItemType 2 under the group with Order 0. InsertChild is used
                    ' for buttons, and InsertParent for the tab and group.
                    RibBAL.InsertChild(Tab)
                Next

            End If
        Catch ex As Exception
            ' Shown as an information message with no rethrow, so a ribbon error does not stop the
            ' install.
            MessageBox.Show(ex.Message, "Informacion", MessageBoxButtons.OK, MessageBoxIcon.Information)
        End Try

    End Sub

    ''' <summary>
    ''' Stores the Id of the 'Verificar Folios' menu option in the client configuration's
    ''' OptionTypeId. If the option is not found, the configuration is left untouched. It always
    ''' returns True.
    ''' </summary>
    Public Function SetInitialOption() As Boolean

        Dim MenuBAL As New CoreFoundation.Estuder.BusinessLayer.CLS_MENU
        Dim MenuList As List(Of CoreFoundation.Estuder.EntityObjects.CLS_MenuInfo) = MenuBAL.FindBy(New CoreFoundation.Estuder.EntityObjects.CLS_MenuInfo With {.ProgramCode = _AssemblyName, .OptionName = "Verificar Folios"})

        If MenuList IsNot Nothing AndAlso MenuList.Count > 0 Then
            Dim eBookConfig As New CoreFoundation.Estuder.BusinessLayer.CLS_ClientConfiguration
            Dim eConfig As CoreFoundation.Estuder.EntityObjects.CLS_EstuderConfigurationInfo
            eConfig = eBookConfig.GetConfig()
            ' The first match wins. The value written is a menu option Id, even though the
            ' property is named OptionTypeId.
            eConfig.OptionTypeId = MenuList(0).Id
            eBookConfig.Save(eConfig)
        End If

        Return True
    End Function

    ''' <summary>
    ''' Reports why a satellite program is unusable. It returns Nothing when the satellite exists
    ''' and is active, an install or activation message otherwise, and a connection message if the
    ''' lookup throws. Callers test the result with String.IsNullOrEmpty.
    ''' </summary>
    Public Shared Function GetSatelliteAlert(ByVal ProgramCode As String) As String
        Try
            Dim mSatelliteBAL As New CoreFoundation.Chk_Net.BusinessLayer.CLS_SatelliteBAL
            Dim mSatelliteInfo As CoreFoundation.CHK_NET.EntityObjects.CLS_SatelliteInfo = mSatelliteBAL.GetSatellite(ProgramCode)
            If mSatelliteInfo Is Nothing Then
                ' Example: for ProgramCode "CxC" with no satellite record, the result is 'No se
                ' encuentra instalado CxC'.
                Return String.Format("No se encuentra instalado {0}", ProgramCode)
            Else
                If Not mSatelliteInfo.IsActive Then
                    Return String.Format("No se encuentra activado {0}", ProgramCode)
                End If
            End If
            ' Nothing here means installed and active.
            Return Nothing
        Catch ex As Exception
            ' Any exception, whatever its cause, becomes this fixed message, so callers cannot
            ' tell a connection failure from other errors.
            Return "No se pudo establecer la conexión con el proyecto"
        End Try
    End Function

    ''' <summary>
    ''' Fills four help books for notary data: federal entities, countries, property types, and
    ''' sellers and buyers. Only then does it check help-in fields on the property description,
    ''' notary, buyer and seller books. Exceptions are not caught here and reach
    ''' ExecuteAssemblyBookStructure's handler.
    ''' </summary>
    Private Sub PerformNotariosHelps()

        Dim entidadesFederativas As New EntidadesFederativas()
        entidadesFederativas.FillHelpBook()

        Dim paises As New NotariosPaises()
        paises.FillHelpBook()

        Dim tiposInmuebleEnajenante As New TipoInmuebleEnajenante()
        tiposInmuebleEnajenante.FillHelpBook()

        Dim enajenantesYAdquirientes As New EnajenanteYAdquirientes()
        enajenantesYAdquirientes.FillHelpBook()

        Dim descInmueblesBAL As New CLS_DescInmueblesBAL()
        ' The property description book has two help-in fields checked, type and country. The
        ' other books have one each.
        descInmueblesBAL.VerifyHelpInFieldTipoInmueble()
        descInmueblesBAL.VerifyHelpInFieldPais()

        Dim datosNotarioBAL As New CLS_DatosNotarioBAL()
        datosNotarioBAL.VerifyHelpInFieldEntidadFederativa()

        Dim datosAdquirientesBAL As New CLS_DatosAdquirientesBAL()
        datosAdquirientesBAL.VerifyHelpInFieldCoproSocConyugalE()

        Dim datosEnajenantesBAL As New CLS_DatosEnajenantesBAL()
        datosEnajenantesBAL.VerifyHelpInFieldCoproSocConyugalE()

    End Sub


    ''' <summary>
    ''' Verifies or creates each book in the list, reporting progress on the optional wait form. An
    ''' existing book with the same name is reused, so its stored data replaces the structure's
    ''' default book info. Each book is then registered under this module. Wait may be Nothing, in
    ''' which case no progress text is shown.
    ''' </summary>
    Public Sub VerifyStruct(ByVal BookStructList As List(Of CLS_BookStructure), ByVal Wait As DevExpress.XtraSplashScreen.SplashScreenManager)
        Dim mBooks As New CLS_Book
        For Each BookItem As CLS_BookStructure In BookStructList
            With BookItem
                ' Shows the description, falling back to the name when the description is empty.
                ' IIf evaluates both arguments, which is harmless here because both are plain
                ' property reads.
                Dim msg As String = String.Format("Verificando book {0}...", IIf(String.IsNullOrEmpty(.Book.Description), .Book.Name, .Book.Description))
                If Wait IsNot Nothing Then Wait.SetWaitFormDescription(msg)
                Dim BookInfo As CLS_BookInfo = mBooks.GetBook(.Book.Name)
                ' When the book already exists, the stored record replaces the one built by
                ' GetBookStructure, so its Id and folios are kept. The lines below then overwrite
                ' only IsForModule and ModuleName.
                If Not BookInfo Is Nothing Then .Book = BookInfo
                Dim IsNewTemplate As Boolean = False
                .Book.IsForModule = True
                ' Every template is forced to type HELP, whatever the structure set.
                .Template.TemplateType = CLS_TemplateInfo.eType.HELP
                .Book.ModuleName = _AssemblyName
                ' Returns the book Id used for registration. IsNewTemplate is filled by the call
                ' and not read afterwards.
                Dim MyBookId As Integer = mBooks.VerifyBookStruct(.Book, .Template, IsNewTemplate)
                'Register the book structure
                CLS_AppExtAssemblyBookConfig.RegisterBookStruct(_AssemblyName, MyBookId, BookItem)
                ' Lets the UI repaint the wait form between books, since the loop runs on the UI
                ' thread.
                Application.DoEvents()
            End With
        Next
    End Sub

    ''' <summary>
    ''' Loads the named header field of the given book's template. For 'Moneda' it converts the old
    ''' text defaults to currency codes. It then swaps the first and second column and header of the
    ''' field's help and saves both. If no such field exists, nothing changes.
    ''' </summary>
    Public Sub ChangeHelpField(ByVal BookId As Integer, ByVal Field As String)

        Dim BookBAL As New CLS_Book
        Dim BookInfo As CLS_BookInfo = BookBAL.GetBook(BookId)
        Dim Field_BAL As New CLS_Template_Fields
        Try
            Field_BAL.FieldName = Field
            Field_BAL.SectionType = "E"
            ' The field is searched by name, header section "E" and the template of the book.
            ' BookInfo comes from GetBook before the Try.
            Field_BAL.TemplateId = BookInfo.TemplateId
            Dim FieldColl As CLS_Template_Field_Collection = CLS_Template_Fields.FindBy(Field_BAL)
            If Not FieldColl Is Nothing AndAlso FieldColl.Count > 0 Then
                ' Only the first matching field is used.
                Field_BAL = FieldColl.Item(0)
                If Field = "Moneda" Then

                    '::: DEFAULT VALUE :::
                    If Field_BAL.DefaultValue = "PESOS" Then
                        Field_BAL.DefaultValue = "MXN"
                    End If
                    If Field_BAL.DefaultValue = "DOLARES" Then
                        Field_BAL.DefaultValue = "USD"
                    End If
                    If Field_BAL.DefaultValue = "EUROS" Then
                        Field_BAL.DefaultValue = "EUR"
                    End If
                    '::::::::::::::::::::::::::

                End If
                Dim HelpBAL As New CLS_HELP
                Dim Hlp As New CoreFoundation.eBook.EntityObjects.CLS_TabEstInfo

                ' The help record is reloaded by HelpId, but the swapped values are taken from
                ' Field_BAL.Help. Example: Field1 'Clave', Field2 'Nombre' becomes Field1
                ' 'Nombre', Field2 'Clave'. A second call swaps them back.
                Hlp = HelpBAL.GetHelp(Field_BAL.HelpId)
                Hlp.Field1 = Field_BAL.Help.Field2
                Hlp.Header1 = Field_BAL.Help.Header2
                Hlp.Field2 = Field_BAL.Help.Field1
                Hlp.Header2 = Field_BAL.Help.Header1
                ' The help is saved before the field, so the field's new default is stored after
                ' its help has changed.
                HelpBAL.Save(Hlp)
                Field_BAL.Save()
            End If
        Catch ex As Exception
            ' Throw ex rethrows the same exception object, with its stack trace restarting at this
            ' line.
            Throw ex
        End Try
    End Sub


#End Region

End Class
End Namespace
