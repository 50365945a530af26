' Installs and upgrades the module identified by FACTURAK inside the host application. It updates
' database structures, seeds catalog data, declares the module's books, and builds its menus,
' ribbon entries, reports and report subsets. ExecuteAssemblyBookStructure runs all of this in one
' fixed sequence over a connection set that it opens and publishes through
' SqlHelper.CHKConnections, then commits or rolls back as a whole. GetDefaultBookStruct returns
' the book structures the module declares, and VerifyStruct checks and registers any such list one
' entry at a time. Menu options written by CreateMenuFacturas are read back by SetInitialOption,
' and the loaded general configuration is kept in the shared gGeneralConfig.
Imports LORVAVEX.MINETRA.CoreFoundation
Imports LORVAVEX.MINETRA.CoreFoundation.CHK_NET.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBook
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.DefaultBooks
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.Facturak
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.Facturak
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.InternalBooks
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.InternalBooks
Imports LORVAVEX.MINETRA.CoreFoundation.Estuder.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.Estuder.EntityObjects
Imports LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer.Complementos
Imports LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer.Interfaces
Imports LORVAVEX.MINETRA.Satelites.Facturak.DataLayer
Imports LORVAVEX.MINETRA.Satelites.Facturak.DataLayer.Interfaces

Namespace BusinessLayer.AssemblyStructures
Public Class CLS_eFacturacion
    Inherits CLS_AssemblyStructure

    ''' <summary>
    ''' Runs the whole install and upgrade pass. If any step throws, the Catch rolls back and
    ''' rethrows a new Exception that carries only "&lt;FACTURAK&gt; Error &lt;message&gt;", so the
    ''' original exception type and stack trace are not kept. The Finally block closes the wait form
    ''' on every exit, including the early return.
    ''' </summary>
    Public Overrides Function ExecuteAssemblyBookStructure() As Integer
        Dim lcls_TipoComprobante As BusinessLayer.CLS_TipoComprobanteBAL
        ' Created outside the Try so that the Catch block can still roll it back.
        Dim CLSConnections As New PROCNASA.Clases.CLS_CHKConnections()

        Try
            ' Opens the connections and transactions that are committed or rolled back as one unit
            ' at the end of the run.
            CLSConnections.StartConnectionsAndTransactions()
            ' Reflection over every public property of the connection holder. If all of them are
            ' still Nothing after starting, there is nothing to work with, and the run returns 0
            ' before anything is changed. A holder with even one property set passes this check.
            If CLSConnections.GetType().GetProperties().All(Function(lprop_Info) lprop_Info.GetValue(CLSConnections) Is Nothing) Then Return 0
            ' Publishes the opened connections through the shared SqlHelper property. The Catch
            ' block only attempts a rollback when this property is set.
            PROCNASA.DataAccess.SqlHelper.CHKConnections = CLSConnections

            ' The base pass runs before the wait form is shown and before any of the structure
            ' changes below.
            MyBase.ExecuteAssemblyBookStructure()
            ' F is a fresh form that is never shown; it serves only as the wait form's parent.
            ' WaitForm1 stays up until the Finally block closes it.
            Dim F As New Form
            DevExpress.XtraSplashScreen.SplashScreenManager.ShowForm(F, GetType(WaitForm1), True, True, False)
            DevExpress.XtraSplashScreen.SplashScreenManager.Default.SetWaitFormDescription("Comprobando la Base de Datos")
            VerifyDataBase()

            ' From here, the calls that alter certificate, report, template, addenda, QR-code and
            ' received-document folio fields run before the default-data and help-field checks
            ' that follow.
            Call (New CLS_CertificadoBAL()).AlterTableCertificateTable()
            ' Kept in a variable because the same instance is used again for default CFD types,
            ' help-in fields, the type import and its help book.
            lcls_TipoComprobante = New CLS_TipoComprobanteBAL
            lcls_TipoComprobante.AlterTableFieldReport()
            Call (New CLS_PrintTemplateBAL).AlterTableFieldTemplate()

            Dim lcls_Addenda As New CLS_AddendaBAL()
            lcls_Addenda.AlterTableFieldAddenda()

            CLS_QRCodeBAL.AlterTableFieldQRCode()

            Call (New CLS_ReceivedComprobanteDAO()).AlterTableFieldFolioNumber()

            ' Seeds the default catalog rows and configuration: countries, states, currencies,
            ' addenda types, CFD types, mail templates, operation types, clients, product
            ' categories and the default product.
            Call (New CLS_ProductBAL).VerifyHelpinFields()
            Country.VerifyCountryData()
            State.VerifyStateData()
            CLS_Currency.VerifyData()
            CLS_AddendaTypeBAL.VerifyData()
            lcls_TipoComprobante.VerifyDefaultCFDTypes()
            CLS_MailTemplateBAL.VerifyDefaultTemplatesCfg()
            Call (New CLS_TipoOperacionBAL).VerifyDefaultCFDTypes()
            CLS_ClienteBAL.VerifyDefaultClients()

            Call (New CLS_ProductCategoryBAL).VerifyDefaultCategories()
            CLS_ProductoBAL.VerifyDefaultProduct()

            CLS_ConfiguracionPacBAL.DefaultValue()

            Call (New Business.CLS_CFDIZonaHorariaBAL).InsertarRegistrosDefault()
            lcls_TipoComprobante.VerifyHelpInFields()
            lcls_TipoComprobante.ImportTypeCFD()

            Call (New CLS_TipoRelacionBAL).VerifyDefault()

            ' One branch instance serves both the company help-in field here and the time-zone
            ' help after the notary helpers run.
            Dim lCLS_Sucursal As New CLS_SucursalBAL
            lCLS_Sucursal.VerifyCompanyHelpInFieldSucursal()
            lcls_Addenda.VerifyClientHelpInFieldAddenda()
            lcls_Addenda.VerifyHelpInFieldAddendaType()
            Call (New CLS_DeliveryBAL()).VerifyClientHelpInFieldDelivery()

            ' Fills the notary-related help books and then sets help on their fields.
            VerificarAyudasNotarios()
            lCLS_Sucursal.AyudaZonaHoraria()
            Call (New CLS_EstatusCobranzaBAL).InstallDefaultValues()

            ' Warehouse help, import and default subset run in that order on one instance.
            Dim lcls_Almacen As New CLS_AlmacenaBAL
            lcls_Almacen.AyudaAlmacen()
            lcls_Almacen.ImportAlmacen()
            lcls_Almacen.GetOrCreateDefaultSubset()

            ' Gets or creates the default integrador once. Its Id is the target of both per-client
            ' invoice buttons added below, so this call must stay ahead of them.
            Dim lint_DefaultInboxId As CLS_IntegradorConfigInfo = (New Client()).GetOrCreateDefaultIntegrador()
            ' ApplicationPath is taken from the startup folder before the button is added.
            Dim lcls_Client As New CLS_ClienteBAL() With {
                .ApplicationPath = Application.StartupPath
            }
            lcls_Client.AddInvoicesByClientButtonToIntegrador(lint_DefaultInboxId.Id)
            lcls_Client.VerifyValidaCtaContable()

            ' Both CFDI query procedures are verified before the wait text switches to report
            ' creation.
            Dim lCLS_BasicReportsBAL As New CLS_BasicReportsBAL()
            lCLS_BasicReportsBAL.VerifyGetCFDIProcedure()
            lCLS_BasicReportsBAL.VerifyGetCFDIRecibidoProcedure()
            DevExpress.XtraSplashScreen.SplashScreenManager.Default.SetWaitFormDescription("Creando Reportes")
            CLS_BasicReportsBAL.CreateFacturakReports()

            ' A second client instance, configured the same way, adds the product-by-client button
            ' to the same default integrador.
            Dim lcls_ClietV1 As New CLS_ClienteBAL() With {
                .ApplicationPath = Application.StartupPath
            }
            lcls_ClietV1.AddInvoicesProdByClientButtonToIntegrador(lint_DefaultInboxId.Id)

            Dim lCLS_QRCodeBAL As New CLS_QRCodeBAL()
            lCLS_QRCodeBAL.VerifyQRCodeProcedure()

            Dim lCLS_ReceivedComprobanteBAL As New CLS_ReceivedComprobanteBAL()
            lCLS_ReceivedComprobanteBAL.VerifyReceivedCFDRows(False)
            lCLS_ReceivedComprobanteBAL.VerifySeriePAG()

            ' The retention table is altered, and the view named by
            ' CLS_Retencion_ImpRetenidosBAL.VIEWNAME is created, before the retention subset is
            ' created on that same view name further down.
            Dim lcls_RetencionesBAL = New CLS_RetencionesBAL
            lcls_RetencionesBAL.AlterREtencionesTable()
            lcls_RetencionesBAL.GetOrCreateView(CLS_Retencion_ImpRetenidosBAL.VIEWNAME)

            ' Tax, dividend, retention, taxpayer, state and country catalogs receive default rows,
            ' while payment types and nationality types are verified instead.
            Call (New CLS_TipoImpuesto_BAL()).InsertarRegistrosDefault()
            Call (New CLS_TipoDividendo_BAL()).InsertarRegistrosDefault()
            Call (New CLS_TipoRetencion_BAL()).InsertarRegistrosDefault()
            Call (New CLS_TipoContribuyente_BAL()).InsertarRegistrosDefault()
            Call (New CLS_Estado_BAL()).InsertarRegistrosDefault()
            Call (New CLS_Pais_BAL()).InsertarRegistrosDefault()
            Call (New CLS_TIpoPago_BAL()).VerifyDefaults()
            ' GetSatelliteAlert returns Nothing only for an existing, active satellite, so the
            ' default payment-account data is loaded only in that case. A missing or inactive
            ' satellite, or a failed lookup, yields a message and skips the load.
            If String.IsNullOrEmpty(GetSatelliteAlert("Facturak")) Then
                'Cuenta Pago
                Call (New CLS_CuentaPagoBAL()).GetDefaultData()
            End If
            Call (New CLS_TipoNacionalidad_BAL()).VerifyDefaults()

            ' The three payment reports are built first. Then the payment subset is fetched or
            ' created, and both sets of visual buttons are attached to its Id.
            Dim CLS_ReceptionPayment As New CLS_RecepcionPagosBAL
            CLS_ReceptionPayment.RepSubConPagos()
            CLS_ReceptionPayment.GetReportePAGRec()
            CLS_ReceptionPayment.RepSubFacPagos() ' Relación de Facturas
            Dim lvar_CLSSubset As New CLS_SubSet
            Dim lint_subsetRepSubConPagos As CLS_SubsetInfo = CLS_ReceptionPayment.GetOrCreateSubset()
            CLS_ReceptionPayment.AddBotonesVisualesToSubset(lint_subsetRepSubConPagos.Id)
            CLS_ReceptionPayment.AddBotonesVisualesToSubset2(lint_subsetRepSubConPagos.Id)

            ' Creates the retention subset on the view prepared above and attaches the report
            ' button to it.
            Dim lint_subsetRPTRetencion As CLS_SubsetInfo = lcls_RetencionesBAL.GetOrCreateSubset(CLS_Retencion_ImpRetenidosBAL.VIEWNAME)
            lcls_RetencionesBAL.AddVisualizarRPTRetnecionButtonToSubset(lint_subsetRPTRetencion.Id)
            lcls_RetencionesBAL.VerifyHelpInFields()


            Call (New CLS_Retencion_ImpRetenidosBAL()).VerifyHelpInFields()
            Call (New CLS_DividendosBAL()).VerifyHelpInFields()
            Call (New CLS_PagosaExtranjerosBAL).VerifyHelpInFields()
            Call (New CLS_PremiosBAL).VerifyHelpInFields()

            lcls_TipoComprobante.GetOrCreateTipoComprobanteHelp()
            Call (New ImpuestosyTipos()).FillHelpBook()

            'VERSION 3.1
            Dim CLS_ImpuestosTercerosBAL As New CLS_ImpuestosTercerosBAL
            CLS_ImpuestosTercerosBAL.VerifyHelpInFieldTipo()

            ' The retention module has its own default integrador, separate from the client one
            ' above, and the issue-retention button goes onto it.
            Dim lintIntegradorConfigInfo As CLS_IntegradorConfigInfo = lcls_RetencionesBAL.GetOrCreateDefaultIntegrador()
            lcls_RetencionesBAL.AddEmitirRetnecionButtonToIntegrador(lintIntegradorConfigInfo.Id)

            lcls_RetencionesBAL.SaveReportRetencion()

            ' Must run before SetInitialOption, which looks up the "Folios - control" option that
            ' this call creates when it is missing.
            CreateMenuFacturas()

            ' Errors raised inside the ribbon setup's Try only show a message box and let the run
            ' continue. InstallOpenSSLLibrary rethrows instead, so a failure there rolls the whole
            ' run back.
            LaunchEstuderRibbons()
            InstallOpenSSLLibrary()

            Dim lcls_reportErr = New CLS_ClientConfiguration
            lcls_reportErr.InstallBackgroundImage(FACTURAK)
            SetInitialOption()
            Call (New CLS_PermissionBAL()).VerifyFacturakPermissions()
            Call (New CLS_GenericSQLInterfaseDAO()).VerifyInterfaseFields()

            CLS_InvoiceControlBAL.CreateInvoiceControlTable()

            ' The final script updates run after all structure and menu work above, with the menu
            ' script after the general one.
            Dim lcls_SpecificScriptsDAO As New CLS_SpecificScriptsDAO
            lcls_SpecificScriptsDAO.ExecuteFinalScriptUpdate()
            lcls_SpecificScriptsDAO.ExecuteFinalScriptUpdateMenu()

            ' The same product instance is used again later to drop obsolete fields when the
            ' configuration is on CFD 3.3.
            Dim lcls_Producto = New CLS_ProductoBAL
            lcls_Producto.cxcCampo_CveCtaContable()
            Client.cxcCampo_CveCtaContable()
            Call (New CLS_OperacionBAL()).cxcCampo_StatusSemaforo()
            Call (New CLS_FoliosControlBAL()).SetFoliosControl()

            ' Rewrites the old document-module menu option for early host versions. It reuses the
            ' default integrador already created in this run.
            UpdateOldVersionSteps()

            Call (New CLS_RecepcionPagosBAL).GetOrCreateDefaultFormatPrint()

            ' Loads the general configuration into the shared gGeneralConfig. The CFDI 3.3 book
            ' updates run only when a saved configuration exists (Id above 0) and its CFDVersion
            ' is V33, so a missing or unsaved configuration skips them.
            gGeneralConfig = (New CLS_GeneralConfigBAL()).LoadGeneralConfiguracion()
            If gGeneralConfig IsNot Nothing AndAlso gGeneralConfig.Id > 0 Then
                If gGeneralConfig.CFDVersion = CLS_GeneralConfigInfo.eCFDVersion.V33 Then

                    Dim Cfdi As Business.CLS_CFDIMaster
                    Cfdi = New Business.CLS_CFDIMaster
                    Cfdi.ActualizarBooksCFDI33(New Form)
                    Cfdi.ActualizarBookClientesCfdi333()
                    Cfdi.ActualizarBookProductosCfdi333()

                    ' Inside the V33 branch, the field removal from product table and template
                    ' runs after the book updates.
                    lcls_Producto.DeleteUnnecessaryFieldsFromTable()
                    lcls_Producto.DeleteUnnecessaryFieldsFromTemplate()

                End If
            End If

            ' The series fields are updated whatever the configured CFD version.
            Dim lCLS_SerieBAL As New CLS_SerieBAL
            lCLS_SerieBAL.UpdateGeneraISHFieldFromTable()
            lCLS_SerieBAL.DeleteUnnecessaryFieldsFromTemplate()

            CLS_CancelacionCFDI.VerifyMailTemplate()

            ' Relación de pagos
            CLS_ReceptionPayment.RepSubConPagosAlmacenDrogas()
            CLS_ReceptionPayment.RepSubConFACPAG_AlmacenDrogas()
            Dim lint_subsetRepSubConPagosAlmacenDrogas As CLS_SubsetInfo = CLS_ReceptionPayment.GetOrCreateSubsetAlmacenDrogas()
            CLS_ReceptionPayment.AddBotonesVisualesToSubset(lint_subsetRepSubConPagosAlmacenDrogas.Id)
            CLS_ReceptionPayment.AddBotonesVisualesToSubset2(lint_subsetRepSubConPagosAlmacenDrogas.Id)

            ' Cancellation fields are updated, the emitted cancellation series verified and the
            ' pending-cancellations procedure created before the pending-cancellations report is
            ' fetched or created.
            Dim lCLS_FacturasCancelacion_BAL As New CLS_FacturasCancelacion_BAL()
            lCLS_FacturasCancelacion_BAL.UpdateFields()
            CLS_CancelacionCFDI.VerifySeriesCancelacionEmitidas()
            lCLS_FacturasCancelacion_BAL.CreateStoredProcedureCancelacionesPendientes()
            CLS_FacturasCancelacion_BAL.GetOrCreateReportCancelacionesPendientes()

            ' Reached only when every step above has returned normally; this is the single commit
            ' point.
            CLSConnections.CloseWithCommit()
        Catch ex As Exception
            ' Checks the shared SqlHelper property rather than the local holder. An exception
            ' raised before the assignment above leaves that property as it was before this run.
            If PROCNASA.DataAccess.SqlHelper.CHKConnections IsNot Nothing Then
                CLSConnections.CloseWithRollBack()
            End If

            ' The same text that is rethrown is also written to the console.
            Dim mensaje As String = String.Format(FACTURAK + " Error {0}", ex.Message)
            Console.WriteLine(mensaje)

            Throw New Exception(mensaje)
        Finally
            ' Default can be Nothing when no wait form was shown, as after the early return, so it
            ' is tested before visibility.
            If DevExpress.XtraSplashScreen.SplashScreenManager.Default IsNot Nothing AndAlso DevExpress.XtraSplashScreen.SplashScreenManager.Default.IsSplashFormVisible Then
                DevExpress.XtraSplashScreen.SplashScreenManager.CloseForm()
            End If
        End Try
    End Function

    Public Overrides Function GetAssemblyDescription() As String
        Return "Ser.Com.Enl.eFacturas v1.7"
    End Function


    Public Overrides Function GetAssemblyName() As String
        Return FACTURAK
    End Function

    Public Overrides Function GetAssemblyIcon() As System.Drawing.Image
        Return My.Resources.Facturas365
    End Function

    Public Overrides Function GetAssemblyUrl() As String
        Return "http://www.empresa.example"
    End Function

    ''' <summary>
    ''' Builds the list of book structures declared by the module, one getter per book, in a fixed
    ''' order. Most getters receive the program code. On any failure nothing is returned, and a new
    ''' exception carrying the prefixed message is thrown.
    ''' </summary>
    Public Overrides Function GetDefaultBookStruct() As List(Of CLS_BookStructure)
        Dim lvar_Retur As New List(Of CLS_BookStructure)

        Try
            Dim lcls_EmailRuler As New CLS_EmailRulerBAL
            ' Facturak and FACTURAK are the same identifier, since Visual Basic names are not
            ' case-sensitive.
            lvar_Retur.Add(lcls_EmailRuler.GetBookStructure(Facturak))

            Dim lcls_AlmacenBAL As New CLS_AlmacenaBAL
            lvar_Retur.Add(lcls_AlmacenBAL.GetAlmacenInfoBookStructure(Facturak))

            Dim lcls_CompaniaBAL As New DefaultBooks.CLS_CompaniaBAL
            lvar_Retur.Add(lcls_CompaniaBAL.GetCompanyInfoBookStructure(Facturak))

            Dim lcls_TipoComprobante As New BusinessLayer.CLS_TipoComprobanteBAL
            lvar_Retur.Add(lcls_TipoComprobante.GetTipoOperacionBookStructure)

            Dim lcls_TipoOperacion As New BusinessLayer.CLS_TipoOperacionBAL
            lvar_Retur.Add(lcls_TipoOperacion.GetTipoOperacionBookStructure())

            Dim lcls_Sucursal As New CLS_SucursalBAL
            lvar_Retur.Add(lcls_Sucursal.GetSucursalesBookStructure(FACTURAK))

            Dim lcls_CertificadoBAL As New BusinessLayer.CLS_CertificadoBAL
            lvar_Retur.Add(lcls_CertificadoBAL.GetCertificateBookStructure(FACTURAK))

            Dim lcls_Serie As New CLS_SerieBAL
            lvar_Retur.Add(lcls_Serie.GetSeriesBookStructure(FACTURAK))

            Dim lcls_MailTemplateBAL As New CLS_MailTemplateBAL
            lvar_Retur.Add(lcls_MailTemplateBAL.GetEmailBookStructure(FACTURAK))

            Dim lcls_CatalogosBAL As New CLS_CatalogosBAL
            lvar_Retur.Add(lcls_CatalogosBAL.GetFormaPagoBookStructure())
            lvar_Retur.Add(lcls_CatalogosBAL.GetMetodoPagoBookStructure())

            Dim lcls_PrintTemplateBAL As New CLS_PrintTemplateBAL
            lvar_Retur.Add(lcls_PrintTemplateBAL.GetPrintTemplatesBookStructure(FACTURAK))

            Dim lcls_PrintRuleBAL As New CLS_PrintRuleBAL
            lvar_Retur.Add(lcls_PrintRuleBAL.GetPrintRulesBookStructure(FACTURAK))

            Dim lcls_ConfiguracionBAL As New CLS_ConfiguracionBAL
            lvar_Retur.Add(lcls_ConfiguracionBAL.GetBookStructure(FACTURAK))

            Dim lcls_GeneralConfigBAL As New CLS_GeneralConfigBAL
            lvar_Retur.Add(lcls_GeneralConfigBAL.GetBookStructure(FACTURAK))

            Dim lcls_AddendaTypeBAL As New CLS_AddendaTypeBAL
            lvar_Retur.Add(lcls_AddendaTypeBAL.GetBookStructure(FACTURAK))

            Dim lcls_AddendaBAL As New CLS_AddendaBAL
            lvar_Retur.Add(lcls_AddendaBAL.GetBookStructure(FACTURAK))

            Dim lcls_DeliveryBAL As New CLS_DeliveryBAL
            lvar_Retur.Add(lcls_DeliveryBAL.GetBookStructure(FACTURAK))

            Dim lcls_QRCodeBAL As New CLS_QRCodeBAL
            lvar_Retur.Add(lcls_QRCodeBAL.GetBookStructure(FACTURAK))

            Dim lcls_Country As New Country
            lvar_Retur.Add(lcls_Country.GetBookStructure(FACTURAK))

            Dim lcls_State As New State
            lvar_Retur.Add(lcls_State.GetBookStructure(FACTURAK))

            Dim lcls_Currency As New CLS_Currency
            lvar_Retur.Add(lcls_Currency.GetBookStructure(FACTURAK))

            Dim lcls_Sucursal2 As New Sucursal
            lvar_Retur.Add(lcls_Sucursal2.GetSucursalBookStructure(FACTURAK))

            Dim lcls_Client As New Client
            lvar_Retur.Add(lcls_Client.GetClientsBookStructure(FACTURAK))

            Dim lcls_EndUser As New EndUser
            lvar_Retur.Add(lcls_EndUser.GetEndUserBookStructure(FACTURAK))

            Dim lcls_ProductCategory As New CLS_ProductCategoryBAL
            lvar_Retur.Add(lcls_ProductCategory.GetBookStructure(FACTURAK))

            Dim lcls_Product As New CLS_ProductBAL
            lvar_Retur.Add(lcls_Product.GetBookStructure(FACTURAK))

            Dim lcls_Providers As New CLS_TipoImpuesto_BAL
            lvar_Retur.Add(lcls_Providers.GetBookStructure(FACTURAK))

            Dim lcls_CountryState As New CLS_TipoDividendo_BAL
            lvar_Retur.Add(lcls_CountryState.GetBookStructure(FACTURAK))

            Dim lcls_CurrencyBAL As New CLS_TipoRetencion_BAL
            lvar_Retur.Add(lcls_CurrencyBAL.GetBookStructure(FACTURAK))

            Dim lcls_CategoryBAL As New CLS_TipoContribuyente_BAL
            lvar_Retur.Add(lcls_CategoryBAL.GetBookStructure(FACTURAK))

            Dim lcls_Estado_BAL As New CLS_Estado_BAL
            lvar_Retur.Add(lcls_Estado_BAL.GetBookStructure(FACTURAK))

            Dim lcls_Pais_BAL As New CLS_Pais_BAL
            lvar_Retur.Add(lcls_Pais_BAL.GetBookStructure(FACTURAK))

            Dim lcls_Retencion = New CLS_RetencionesBAL
            lvar_Retur.Add(lcls_Retencion.GetBookStructure(FACTURAK))

            Dim lCLS_Retencion_ImpRetenidosBAL = New CLS_Retencion_ImpRetenidosBAL
            lvar_Retur.Add(lCLS_Retencion_ImpRetenidosBAL.GetBookStructure(FACTURAK))

            Dim lCLS_ArrendamientoenFideicomisoBAL = New CLS_ArrendamientoenFideicomisoBAL
            lvar_Retur.Add(lCLS_ArrendamientoenFideicomisoBAL.GetBookStructure(FACTURAK))

            Dim lCLS_DividendosBAL = New CLS_DividendosBAL
            lvar_Retur.Add(lCLS_DividendosBAL.GetBookStructure(FACTURAK))

            Dim lCLS_EnajenaciondeAccionesBAL = New CLS_EnajenaciondeAccionesBAL
            lvar_Retur.Add(lCLS_EnajenaciondeAccionesBAL.GetBookStructure(FACTURAK))

            Dim lCLS_FideicomisoNoEmpresarialBAL = New CLS_FideicomisoNoEmpresarialBAL
            lvar_Retur.Add(lCLS_FideicomisoNoEmpresarialBAL.GetBookStructure(FACTURAK))

            Dim lCLS_InteresesBAL = New CLS_InteresesBAL
            lvar_Retur.Add(lCLS_InteresesBAL.GetBookStructure(FACTURAK))

            Dim lCLS_InteresesHipotecariosBAL = New CLS_InteresesHipotecariosBAL
            lvar_Retur.Add(lCLS_InteresesHipotecariosBAL.GetBookStructure(FACTURAK))

            Dim lCLS_OperacionesConDerivadosBAL = New CLS_OperacionesConDerivadosBAL
            lvar_Retur.Add(lCLS_OperacionesConDerivadosBAL.GetBookStructure(FACTURAK))

            Dim lCLS_PagosaExtranjerosBAL = New CLS_PagosaExtranjerosBAL
            lvar_Retur.Add(lCLS_PagosaExtranjerosBAL.GetBookStructure(FACTURAK))

            Dim lCLS_PlanesDeRetiroBAL = New CLS_PlanesDeRetiroBAL
            lvar_Retur.Add(lCLS_PlanesDeRetiroBAL.GetBookStructure(FACTURAK))

            Dim lCLS_PremiosBAL = New CLS_PremiosBAL
            lvar_Retur.Add(lCLS_PremiosBAL.GetBookStructure(FACTURAK))

            Dim lCLS_SectorFinacieroBAL = New CLS_SectorFinacieroBAL
            lvar_Retur.Add(lCLS_SectorFinacieroBAL.GetBookStructure(FACTURAK))

            Dim lCLS_TIpoPago_BAL = New CLS_TIpoPago_BAL
            lvar_Retur.Add(lCLS_TIpoPago_BAL.GetBookStructure(FACTURAK))

            Dim lCLS_TipoNacionalidad_BAL = New CLS_TipoNacionalidad_BAL
            lvar_Retur.Add(lCLS_TipoNacionalidad_BAL.GetBookStructure(FACTURAK))

            Dim lCLS_SupplierBAL = New CLS_SupplierBAL
            lvar_Retur.Add(lCLS_SupplierBAL.GetBookStructure(FACTURAK))

            ' A second supplier instance adds the supplier-users book, which is a separate entry
            ' from the supplier book above.
            Dim lCLS_SupplierBAL2 = New CLS_SupplierBAL
            lvar_Retur.Add(lCLS_SupplierBAL2.GetBookStructureSupplierUsers(FACTURAK))

            Dim lCLS_InterfaseBetaConfigBAL = New CLS_InterfaseBetaConfigBAL
            lvar_Retur.Add(lCLS_InterfaseBetaConfigBAL.GetBookStructure(FACTURAK))

            Dim lCLS_RequestTemplateBAL = New CLS_RequestTemplateBAL
            lvar_Retur.Add(lCLS_RequestTemplateBAL.GetBookStructure(FACTURAK))

            Dim lCLS_EstatusCobranzaBAL = New CLS_EstatusCobranzaBAL
            lvar_Retur.Add(lCLS_EstatusCobranzaBAL.GetEstatusCobranzaBookStructure(FACTURAK))

            Dim lCLS_DatosAdquirientesBAL = New CLS_DatosAdquirientesBAL
            lvar_Retur.Add(lCLS_DatosAdquirientesBAL.GetBookStructure(FACTURAK))

            Dim lCLS_DatosEnajenantesBAL = New CLS_DatosEnajenantesBAL
            lvar_Retur.Add(lCLS_DatosEnajenantesBAL.GetBookStructure(FACTURAK))

            Dim lCLS_DatosNotarioBAL = New CLS_DatosNotarioBAL
            lvar_Retur.Add(lCLS_DatosNotarioBAL.GetBookStructure(FACTURAK))

            Dim lCLS_DatosOperacionBAL = New CLS_DatosOperacionBAL
            lvar_Retur.Add(lCLS_DatosOperacionBAL.GetBookStructure(FACTURAK))

            Dim lCLS_DescInmueblesBAL = New CLS_DescInmueblesBAL
            lvar_Retur.Add(lCLS_DescInmueblesBAL.GetBookStructure(FACTURAK))

            Dim booksNotariosPaises As New NotariosPaises
            lvar_Retur.Add(booksNotariosPaises.GetBookStructure(FACTURAK))

            Dim booksEntidadesFederativas As New EntidadesFederativas
            lvar_Retur.Add(booksEntidadesFederativas.GetBookStructure(FACTURAK))

            Dim booksTipoInmuebleEnajenante As New TipoInmuebleEnajenante
            lvar_Retur.Add(booksTipoInmuebleEnajenante.GetBookStructure(FACTURAK))

            Dim booksEnajenanteYAdquirientes As New EnajenanteYAdquirientes
            lvar_Retur.Add(booksEnajenanteYAdquirientes.GetBookStructure(FACTURAK))

            Dim lcls_VehiculosUsadosBAL As New CLS_VehiculosUsadosBAL
            lvar_Retur.Add(lcls_VehiculosUsadosBAL.GetBookStructure(FACTURAK))

            Dim lcls_VentaVehiculosBAL As New CLS_VentaVehiculosBAL
            lvar_Retur.Add(lcls_VentaVehiculosBAL.GetBookStructure(FACTURAK))

            ' A Shared getter, so no instance is created.
            lvar_Retur.Add(CLS_ConfiguracionPacBAL.GetBookStructure(Facturak))

            Dim lcls_Retenciones = New CLS_RetencionesBAL
            lvar_Retur.Add(lcls_Retenciones.GetBookStructure(FACTURAK))

            Dim lCLS_ServiciosParciales As New CLS_ServiciosParcialesBAL
            lvar_Retur.Add(lCLS_ServiciosParciales.GetBookStructure(FACTURAK))

            Dim lCLS_INEBAL As New CLS_INEBAL
            lvar_Retur.Add(lCLS_INEBAL.GetBookStructure(FACTURAK))

            'Carta Porte
            Dim lCLS_EntidadBAL As New CLS_EntidadBAL
            lvar_Retur.Add(lCLS_EntidadBAL.GetBookStructure(FACTURAK))

            'Complemento Contabilidad
            Dim lCLS_Contabilidad As New CLS_ContabilidadBAL
            lvar_Retur.Add(lCLS_Contabilidad.GetBookStructure(FACTURAK))

            'Serie Usuario
            Dim lCLS_UserSerieBAL As New CLS_UserSerieBAL
            lvar_Retur.Add(lCLS_UserSerieBAL.GetBookStructure(FACTURAK))

            'Sucursal Usuario
            Dim lCLS_UserSucursalBAL As New CLS_UserSucursalBAL
            lvar_Retur.Add(lCLS_UserSucursalBAL.GetBookStructure(FACTURAK))

            'Sucursal Lista Negra 
            Dim lCLS_ListaNegraBAL As New CLS_ListanegraBAL
            lvar_Retur.Add(lCLS_ListaNegraBAL.GetBookStructure(FACTURAK))

            'Bitacora Interfase Alpha 
            Dim lCLS_BitacoraInterfaseAlphaBAL As New CLS_BitacoraInterfaseAlphaBAL
            lvar_Retur.Add(lCLS_BitacoraInterfaseAlphaBAL.GetBookStructure(FACTURAK))

            'Series de Complementos CdP
            Dim lCLS_RecepcionPagosBAL As New CLS_RecepcionPagosBAL
            ' One CLS_RecepcionPagosBAL instance contributes six separate structures through its
            ' six getters.
            lvar_Retur.Add(lCLS_RecepcionPagosBAL.GetBookStructure(FACTURAK))
            lvar_Retur.Add(lCLS_RecepcionPagosBAL.GetBookStructure2(FACTURAK))
            lvar_Retur.Add(lCLS_RecepcionPagosBAL.GetBookStructure3(FACTURAK))
            lvar_Retur.Add(lCLS_RecepcionPagosBAL.GetBookStructure4(FACTURAK))
            lvar_Retur.Add(lCLS_RecepcionPagosBAL.GetBookStructure5(FACTURAK))
            lvar_Retur.Add(lCLS_RecepcionPagosBAL.GetBookStructure6(FACTURAK))

            'Cuenta Pago
            lvar_Retur.Add((New CLS_CuentaPagoBAL()).GetBookStructure(FACTURAK))

            'folios
            Dim lCLS_FoliosControlBAL As New CLS_FoliosControlBAL
            lvar_Retur.Add(lCLS_FoliosControlBAL.GetBookStructure(FACTURAK))

            'tiporelacion 1.7
            Dim lCLS_TipoRelacionBAL As New CLS_TipoRelacionBAL
            lvar_Retur.Add(lCLS_TipoRelacionBAL.GetBookStructure(FACTURAK))

            'documentorelacion 1.7
            Dim lCLS_DocumentoRelacionBAL As New CLS_DocumentoRelacionBAL
            lvar_Retur.Add(lCLS_DocumentoRelacionBAL.GetBookStructure(FACTURAK))

            Dim lCLS_FacturasCancelacion_BAL As New CLS_FacturasCancelacion_BAL
            lvar_Retur.Add(lCLS_FacturasCancelacion_BAL.GetBookStructure(FACTURAK))

            Dim lcls_PorCuentadeTercerosBAL As New CLS_PorCuentadeTercerosBAL
            lvar_Retur.Add(lcls_PorCuentadeTercerosBAL.GetBookStructure(FACTURAK))

            Dim lcls_ImpuestosTercerosBAL As New CLS_ImpuestosTercerosBAL
            lvar_Retur.Add(lcls_ImpuestosTercerosBAL.GetBookStructure(FACTURAK))

            Dim lcls_PartesTercerosBAL As New CLS_PartesTercerosBAL
            lvar_Retur.Add(lcls_PartesTercerosBAL.GetBookStructure(FACTURAK))

            Dim lcls_AduanaTercerosBAL As New CLS_AduanaTercerosBAL
            lvar_Retur.Add(lcls_AduanaTercerosBAL.GetBookStructure(FACTURAK))

            Dim lBook_ImpuestosyTipos As New ImpuestosyTipos()
            lvar_Retur.Add(lBook_ImpuestosyTipos.GetBookStructure(FACTURAK))
            'Leyendas Fiscales
            Dim lCLS_LeyendasFiscalesBAL As New CLS_LeyendasFiscalesBAL
            lvar_Retur.Add(lCLS_LeyendasFiscalesBAL.GetBookStructure(FACTURAK))

            Dim lcls_CFDIZonaHorariaBAL As New Business.CLS_CFDIZonaHorariaBAL
            lvar_Retur.Add(lcls_CFDIZonaHorariaBAL.GetBookStructure(FACTURAK))

            Return lvar_Retur
        Catch ex As Exception
            Dim mensaje As String = String.Format(FACTURAK + " Error {0}", ex.Message)
            Console.WriteLine(mensaje)

            Throw New Exception(mensaje)
        End Try
    End Function

    Public Function UpdateOldVersionSteps() As Boolean
        Dim lcls_ProductInfo_BAL As New CLS_ProductInfo()
        Dim lint_EstuderProduct_Info = lcls_ProductInfo_BAL.GetEntityObject()

        ' An empty or unreadable version counts as old, so a new project runs the step too.
        Dim lver_Estuder As Version = Nothing
        If Not Version.TryParse(lint_EstuderProduct_Info.EstuderVersion, lver_Estuder) OrElse lver_Estuder <= New Version("1.5.3.94") Then
            Dim lcls_MenuFileBAL As New CLS_MENU_FILE()
            Dim lcls_MenuOptionToFind As New CLS_MenuOptionInfo() With {
                .FileFullPath = OpenDocumentsModule,
                .Parameters = SchemeName
            }

            ' The probe matches on the unformatted OpenDocumentsModule path together with
            ' SchemeName.
            Dim lcol_MenuOptionIntegrador As List(Of CLS_MenuOptionInfo) = lcls_MenuFileBAL.FindBy(lcls_MenuOptionToFind, False)
            If lcol_MenuOptionIntegrador IsNot Nothing Then
                If lcol_MenuOptionIntegrador.Count > 0 Then
                    ' Only the first match is rewritten; any further matches are left as they are.
                    lcls_MenuOptionToFind = lcol_MenuOptionIntegrador.Item(0)
                    Dim lint_IntegradorConfigTypeId As Integer = (New CLS_OptionType()).GetId(OptionTypeEnum.Form)
                    ' Gets or creates the default integrador. Its Id, as text, becomes both
                    ' LongDescription and Parameters of the rewritten option.
                    Dim lint_IntegradorConfigInfo As CLS_IntegradorConfigInfo = (New Client()).GetOrCreateDefaultIntegrador()

                    ' Clearing FileFullPath means the rewritten option no longer carries the
                    ' module path the probe searched for.
                    lcls_MenuOptionToFind.FileFullPath = String.Empty
                    lcls_MenuOptionToFind.ShortDescription = "Integrador de Documentos"
                    lcls_MenuOptionToFind.ItemType = lint_IntegradorConfigTypeId
                    lcls_MenuOptionToFind.LongDescription = CStr(lint_IntegradorConfigInfo.Id)
                    lcls_MenuOptionToFind.Parameters = CStr(lint_IntegradorConfigInfo.Id)

                    lcls_MenuFileBAL.Save(lcls_MenuOptionToFind)
                End If
            End If
        End If

        Return True
    End Function

    ''' <summary>
    ''' Builds an in-memory structure for a company book. Folios start at 1, the current user's
    ''' login is recorded as LastUser, and four fields in section "E" are laid out on one row.
    ''' Nothing is saved here, and any failure is rethrown with the FACTURAK prefix.
    ''' </summary>
    Private Function GetTemplateStructureToFill() As CLS_BookStructure
        Try
            Dim lcls_BookInfo As New CLS_BookInfo()
            lcls_BookInfo.ActualFolio = 1
            lcls_BookInfo.InitialFolio = 1
            lcls_BookInfo.LastUser = Global.LORVAVEX.EVRERA.GLOBAL.gUsuario.Login
            lcls_BookInfo.Name = "Libro de Empresas"
            lcls_BookInfo.Description = "Libro que contiene la información de las empresas que facturan en la plataforma de Facturas 3-6-5 Poseidon"
            lcls_BookInfo.Status = CLS_BookInfo.eStatus.Active

            Dim lcls_Templates_Fields_Collection As New CLS_Template_Field_Collection
            Dim lcls_Template_Fields As New CLS_Template_Fields
            ' The fields share one row (Y 10) and step 30 units to the right: X is 50, 80, 110 and
            ' 140. Only the three text boxes set a Width.
            lcls_Template_Fields.Coord_X = 50
            lcls_Template_Fields.Coord_Y = 10
            lcls_Template_Fields.Description = "Empresa"
            lcls_Template_Fields.FieldName = "RazonSocial"
            lcls_Template_Fields.FieldType = "CLS_ListBox"
            lcls_Template_Fields.isMandatory = False
            lcls_Template_Fields.Length = 50
            lcls_Template_Fields.Letter = String.Empty
            lcls_Template_Fields.Read_Only = False
            ' Section "E" is the same section that ChangeHelpField searches when it looks up a
            ' field by name.
            lcls_Template_Fields.SectionType = "E"c
            lcls_Template_Fields.TabIndex = 0
            lcls_Templates_Fields_Collection.Add(lcls_Template_Fields)

            lcls_Template_Fields = New CLS_Template_Fields
            lcls_Template_Fields.Coord_X = 80
            lcls_Template_Fields.Coord_Y = 10
            lcls_Template_Fields.Description = "Email"
            lcls_Template_Fields.FieldName = "Email"
            lcls_Template_Fields.FieldType = "CLS_TextBox"
            lcls_Template_Fields.isMandatory = False
            lcls_Template_Fields.Length = 50
            lcls_Template_Fields.Letter = String.Empty
            lcls_Template_Fields.Read_Only = False
            lcls_Template_Fields.SectionType = "E"c
            lcls_Template_Fields.TabIndex = 0
            lcls_Template_Fields.Width = 112
            lcls_Templates_Fields_Collection.Add(lcls_Template_Fields)

            lcls_Template_Fields = New CLS_Template_Fields
            lcls_Template_Fields.Coord_X = 110
            lcls_Template_Fields.Coord_Y = 10
            lcls_Template_Fields.Description = "Contacto Usuario"
            lcls_Template_Fields.FieldName = "ContactoEmpresa"
            lcls_Template_Fields.FieldType = "CLS_TextBox"
            ' The two contact fields are mandatory and allow 250 characters, while the first two
            ' fields allow 50.
            lcls_Template_Fields.isMandatory = True
            lcls_Template_Fields.Length = 250
            lcls_Template_Fields.Letter = String.Empty
            lcls_Template_Fields.Read_Only = False
            lcls_Template_Fields.SectionType = "E"c
            lcls_Template_Fields.TabIndex = 0
            lcls_Template_Fields.Width = 500
            lcls_Templates_Fields_Collection.Add(lcls_Template_Fields)

            lcls_Template_Fields = New CLS_Template_Fields
            lcls_Template_Fields.Coord_X = 140
            lcls_Template_Fields.Coord_Y = 10
            lcls_Template_Fields.Description = "Contacto Empresa"
            lcls_Template_Fields.FieldName = "NombreUsuario"
            lcls_Template_Fields.FieldType = "CLS_TextBox"
            lcls_Template_Fields.isMandatory = True
            lcls_Template_Fields.Length = 250
            lcls_Template_Fields.Letter = String.Empty
            lcls_Template_Fields.Read_Only = False
            lcls_Template_Fields.SectionType = "E"c
            lcls_Template_Fields.TabIndex = 0
            lcls_Template_Fields.Width = 500
            lcls_Templates_Fields_Collection.Add(lcls_Template_Fields)

            Dim lcls_Template As New CLS_Template
            lcls_Template.Description = lcls_BookInfo.Name
            lcls_Template.Fields = lcls_Templates_Fields_Collection

            Return New CLS_BookStructure(Facturak, lcls_BookInfo, "CLS_Company", lcls_Template)
        Catch ex As Exception
            Dim lstr_Mensaje As String = String.Format(Facturak + " Error {0}", ex.Message)
            Console.WriteLine(lstr_Mensaje)

            Throw New Exception(lstr_Mensaje)
        End Try
    End Function

    ''' <summary>
    ''' Creates the whole module menu only when the program code has no top-level entry yet, so
    ''' later runs leave an existing tree alone. The "Folios - control" option is then added on any
    ''' run where it is not found.
    ''' </summary>
    Private Sub CreateMenuFacturas()
        Try
            Dim lcls_MenuInfo As New CLS_MenuInfo()
            lcls_MenuInfo.ProgramCode = Facturak
            ' ParentId 0 restricts the probe to the top-level entries of this program code.
            lcls_MenuInfo.ParentId = 0

            Dim lcls_MenuBAL As New CLS_MENU()
            Dim lcol_Menues As List(Of CLS_MenuInfo) = lcls_MenuBAL.FindBy(lcls_MenuInfo)
            ' Reused as the parent id of several successive menu items. After the build branch it
            ' holds the id of "Configuraciones Comunes", which is the parent for "Folios -
            ' control". It stays 0 when the tree already exists.
            Dim lint_VentasItemId As Integer = 0 'Ventas

            If lcol_Menues Is Nothing OrElse lcol_Menues.Count = 0 Then
                ' The root item is named after the program code and is the parent of every
                ' top-level group below.
                Dim lint_MainOptionId = lcls_MenuBAL.CreateMenuItem(0, Facturak, String.Empty, Facturak)
                Dim lcls_BookBAL As New CLS_Book()
                Dim lcls_ReportBAL As New CLS_ReportBAL()
                Dim lcls_IntegradorConfigBAL As New CLS_IntegradorConfigBAL()

                Dim lcls_RetencionesBAL = New CLS_RetencionesBAL
                Dim lcls_RecepcionPagos As New CLS_RecepcionPagosBAL

                ' Both subsets are fetched or created first, because their report configurations
                ' supply option names and ids further down.
                Dim lcls_subsetRPTRetencion As CLS_SubsetInfo = lcls_RetencionesBAL.GetOrCreateSubset(CLS_Retencion_ImpRetenidosBAL.VIEWNAME)

                Dim lcls_subsetRepSubConPagos As CLS_SubsetInfo = lcls_RecepcionPagos.GetOrCreateSubset()
                Dim lvar_CLSSubset As New CLS_SubSet
                Dim lint_MenuItemId As Integer

                'Menu Documentos (sin carpetas)
                lint_MenuItemId = lcls_MenuBAL.CreateMenuItem(lint_MainOptionId, "Documentos", String.Empty, Facturak)
                'Factura Nacional
                lcls_MenuBAL.CreateMenuOption(lint_MenuItemId, OptionFacturasNacional, String.Empty, OptionTypeEnum.Form, String.Format(OpenDocumentsModule, Facturak), SchemeName, Nothing, IntegradorNoFiscales, Facturak)
                'Recepción de anticipos
                lcls_MenuBAL.CreateMenuOption(lint_MenuItemId, OptionRecepcionanticipos, String.Empty, OptionTypeEnum.Form, OpenDocumentsModule, SchemeNameAnticipos, Nothing, IntegradorAnticipos, Facturak)
                'Nota de Cargo
                lcls_MenuBAL.CreateMenuOption(lint_MenuItemId, OptionNotadeCargo, String.Empty, OptionTypeEnum.Form, String.Format(OpenDocumentsModule, Facturak), SchemeName, Nothing, OptionFacturasNotadeCargo, Facturak)
                'Nota De Provisión
                lcls_MenuBAL.CreateMenuOption(lint_MenuItemId, OptionNotaDProvision, String.Empty, OptionTypeEnum.Form, String.Format(OpenDocumentsModule, Facturak), SchemeName, Nothing, OptionNotaDProvisin, Facturak)
                'cfd de Retencion
                lcls_MenuBAL.CreateMenuOption(lint_MenuItemId, OptionRetenciones, String.Empty, OptionTypeEnum.Form, String.Format(OpenDocumentsModule, Facturak), SchemeName, Nothing, "Comp. Retenciones", Facturak)
                'Factura pre-impresa
                lcls_MenuBAL.CreateMenuOption(lint_MenuItemId, OptionFacturasPreImpresa, String.Empty, OptionTypeEnum.Form, String.Format(OpenDocumentsModule, Facturak), SchemeName, Nothing, "Facturas Prepagadas", Facturak)
                'Facturas Extranjeras
                lcls_MenuBAL.CreateMenuOption(lint_MenuItemId, OptionFacturasExtranjeras, String.Empty, OptionTypeEnum.Form, String.Format(OpenDocumentsModule, Facturak), SchemeName, Nothing, "Facturas Extranjeras", Facturak)

                lcls_MenuBAL.CreateMenuOption(lint_MenuItemId, OptionFacturasNoFiscales, String.Empty, OptionTypeEnum.Form, OpenDocumentsModule, SchemeName, Nothing, IntegradorNoFiscales, Facturak)

                'Add menu Recepcion de Pagos
                lcls_MenuBAL.CreateMenuOption(lint_MenuItemId, OptionRecepciondePagos, String.Empty, OptionTypeEnum.Form, OpenDocumentsModule, SchemeNameRecPag, Nothing, CaptionIntegradorRecPag, Facturak)

                ' This option receives the anticipos integrador's numeric id, looked up by
                ' caption, where the other document options receive a caption or name.
                Dim lint_IntegradorAnticiposId As Integer = lcls_IntegradorConfigBAL.GetId(CaptionIntegradorAnticipos)
                lcls_MenuBAL.CreateMenuOption(lint_MenuItemId, OptionRecepcionanticiposGRID, String.Empty, OptionTypeEnum.Form, OpenDocumentsModule, SchemeNameAnticipos, Nothing, lint_IntegradorAnticiposId, Facturak)

                'Carta Porte 2021
                Dim lint_CartaPorteItemId As Integer = lcls_MenuBAL.CreateMenuOption(lint_MenuItemId, OptionCartaPorte, String.Empty, OptionTypeEnum.Form, OpenDocumentsModule, SchemeNameCartaPorte, Nothing, CaptionIntegradorCartaPorte, Facturak)

                'Menu Reportes Basicos
                lint_VentasItemId = lcls_MenuBAL.CreateMenuItem(lint_MainOptionId, "Ventas", String.Empty, Facturak)
                Dim lint_ReportesBasicosItemId As Integer = lcls_MenuBAL.CreateMenuItem(lint_VentasItemId, "Reportes Básicos", String.Empty, Facturak)
                lcls_MenuBAL.CreateMenuOption(lint_ReportesBasicosItemId, "Reporte de Documentos", Facturak, CLS_BasicReportsBAL.REPORTNAME_RPT_CFD_Cabeceras, String.Empty, Nothing, String.Empty, Facturak)
                lcls_MenuBAL.CreateMenuOption(lint_ReportesBasicosItemId, CLS_BasicReportsBAL.REPORTNAME_INVOICE_CONSECUTIVE, Facturak, CategoryTypeEnum.Reports, String.Empty, Nothing, String.Empty, Facturak)

                lcls_MenuBAL.CreateMenuItem(lint_VentasItemId, "Resumen de Ventas", String.Empty, Facturak)

                'Menu Clientes

                Dim lint_MenuItemCategory As Integer

                lint_MenuItemCategory = lcls_MenuBAL.CreateMenuItem(lint_MainOptionId, "Clientes", String.Empty, Facturak)
                lcls_MenuBAL.CreateMenuOption(lint_MenuItemCategory, "Clientes", String.Empty, OptionTypeEnum.Form, String.Format(OpenDocumentsModule, Facturak), SchemeName, Nothing, CLS_ClienteBAL.INTEGRADORClient, Facturak)

                'Menu Ventas
                lint_MenuItemCategory = lint_VentasItemId

                Dim lint_MenuItemIntegradorId As Integer
                'Menu Ventas Retecion
                lint_MenuItemIntegradorId = lcls_MenuBAL.CreateMenuItem(lint_MenuItemCategory, "Boletos de premios", String.Empty, Facturak)
                lcls_MenuBAL.CreateMenuOption(lint_MenuItemIntegradorId, lcls_subsetRPTRetencion.GetSubSetConfiguration("RptRetencion").Name, Facturak, CategoryTypeEnum.Reports, String.Empty, lcls_subsetRPTRetencion.Id, String.Empty, Facturak)

                lint_MenuItemIntegradorId = lcls_MenuBAL.CreateMenuItem(lint_MenuItemCategory, "Complemento de pagos recibidos", String.Empty, Facturak)
                lcls_MenuBAL.CreateMenuOption(lint_MenuItemIntegradorId, lcls_subsetRepSubConPagos.GetSubSetConfiguration("RepSubcPagAlmacenDrogas").Name, Facturak, CategoryTypeEnum.Reports, String.Empty, lcls_subsetRepSubConPagos.Id, String.Empty, Facturak)


                Call lcls_MenuBAL.CreateMenuOption(lint_MenuItemIntegradorId, "Relacion de facturas Pago", String.Empty, CategoryTypeEnum.Reports, String.Empty, lvar_CLSSubset.GetSubSetConfiguration("RelFactP").Name, String.Empty, Facturak)

                lcls_MenuBAL.CreateMenuOption(lint_MenuItemIntegradorId, IntegradorRecPag1LayoutXA, String.Empty, CategoryTypeEnum.Reports, String.Empty, lvar_CLSSubset.GetSubSetConfiguration(XArecPag1Reporte).Name, String.Empty, Facturak)
                lcls_MenuBAL.CreateMenuOption(lint_MenuItemIntegradorId, IntegradorRecPagReporte2, String.Empty, CategoryTypeEnum.Reports, String.Empty, lvar_CLSSubset.GetSubSetConfiguration(XArecPagReporte2).Name, String.Empty, Facturak)

                'Menu Estado de Cuenta
                lint_VentasItemId = lcls_MenuBAL.CreateMenuItem(lint_MainOptionId, "Estado de Cuenta", String.Empty, Facturak)

                'Menu Estado de Cuenta Retecion
                lint_MenuItemIntegradorId = lcls_MenuBAL.CreateMenuItem(lint_VentasItemId, "Comprobantes de Retenciones", String.Empty, Facturak)
                lcls_MenuBAL.CreateMenuOption(lint_MenuItemIntegradorId, lcls_subsetRPTRetencion.GetSubSetConfiguration("RPTRetenciones").Name, Facturak, CategoryTypeEnum.Reports, String.Empty, lcls_subsetRPTRetencion.Id, String.Empty, Facturak)

                'Reportes Gerencial
                lint_VentasItemId = lcls_MenuBAL.CreateMenuItem(lint_MainOptionId, "CxC", String.Empty, Facturak)
                'Reporte de cxc extranjeros
                lint_MenuItemIntegradorId = lcls_MenuBAL.CreateMenuItem(lint_VentasItemId, "Reportes Gerenciales", String.Empty, Facturak)

                Dim lcls_OLAP As New CLS_OLAPCube()
                'WebReports
                Dim lint_WebReportsBIItemId As Integer = lcls_MenuBAL.CreateMenuItem(lint_MenuItemIntegradorId, "Business Intelligence", String.Empty, Facturak)

                'Bi de Ventas
                Dim lint_BIVentsItemId As Integer = lcls_MenuBAL.CreateMenuItem(lint_WebReportsBIItemId, "Ventas", String.Empty, Facturak)
                ' The caption and the book looked up by GetId are separate arguments. The lookup
                ' string must equal the stored report book name for the option to point at it.
                lcls_MenuBAL.CreateMenuOption(lint_BIVentsItemId, CLS_BasicReportsBAL.REPORTNAME_SELLES_BY_CLIENT, Facturak, OptionTypeEnum.Reports, "REPORTES", lcls_BookBAL.GetId(CLS_BasicReportsBAL.REPORTNAME_SELLES_BY_CLIENT), String.Empty, Facturak)
                lcls_MenuBAL.CreateMenuOption(lint_BIVentsItemId, CLS_BasicReportsBAL.REPORTNAME_SELLES_BY_CATEGORY, Facturak, OptionTypeEnum.Reports, "REPORTES", lcls_BookBAL.GetId(CLS_BasicReportsBAL.REPORTNAME_SELLES_BY_CATEGORY), String.Empty, Facturak)
                lcls_MenuBAL.CreateMenuOption(lint_BIVentsItemId, CLS_BasicReportsBAL.REPORTNAME_SELLES_BY_PRODUCT, Facturak, OptionTypeEnum.Reports, "REPORTES", lcls_BookBAL.GetId(CLS_BasicReportsBAL.REPORTNAME_SELLES_BY_PRODUCT), String.Empty, Facturak)
                lcls_MenuBAL.CreateMenuOption(lint_BIVentsItemId, CLS_BasicReportsBAL.REPORTNAME_SELLES_BY_SALES_PERSON, Facturak, OptionTypeEnum.Reports, "REPORTES", lcls_BookBAL.GetId(CLS_BasicReportsBAL.REPORTNAME_SELLES_BY_SALES_PERSON), String.Empty, Facturak)

                Dim lint_MenuOptionPeriod As Integer = lcls_MenuBAL.CreateMenuItem(lint_VentasItemId, "Periodo", String.Empty, Facturak)
                lcls_MenuBAL.CreateMenuOption(lint_MenuOptionPeriod, "IVA", Facturak, OptionTypeEnum.Reports, "REPORTES", lcls_BookBAL.GetId("IVA"), String.Empty, Facturak)
                lcls_MenuBAL.CreateMenuOption(lint_MenuOptionPeriod, "Facturas Emitidas con Detalle", Facturak, OptionTypeEnum.Reports, "REPORTES", lcls_BookBAL.GetId("Facturas Emitidas con Detalle"), String.Empty, Facturak)
                ' Here the caption and the looked-up name differ. Keep the second string exactly
                ' as the stored book name, including the trailing space used by the declaration
                ' export option below.
                lcls_MenuBAL.CreateMenuOption(lint_MenuOptionPeriod, "Facturas con montos de impuestos", Facturak, OptionTypeEnum.Reports, "REPORTES", lcls_BookBAL.GetId("Facturacion con montos de impuesto"), String.Empty, Facturak)
                lcls_MenuBAL.CreateMenuOption(lint_MenuOptionPeriod, "Detalle de Retenciones", Facturak, OptionTypeEnum.Reports, "REPORTES", lcls_BookBAL.GetId("Detalle de Retenciones"), String.Empty, Facturak)
                lcls_MenuBAL.CreateMenuOption(lint_MenuOptionPeriod, "Exportar Documentos para Declaración", Facturak, OptionTypeEnum.Reports, "REPORTES", lcls_BookBAL.GetId("Exportacion de Declaracion de Facturas "), String.Empty, Facturak)


                ' The last assignment in the build branch, leaving the id of "Configuraciones
                ' Comunes" for the folios check below.
                lint_VentasItemId = lcls_MenuBAL.CreateMenuItem(lint_MainOptionId, "Configuraciones Comunes", String.Empty, Facturak)
                lcls_MenuBAL.CreateMenuOption(lint_VentasItemId, "Configuración Facturas", String.Empty, OptionTypeEnum.Form, String.Format(OpenDocumentsModule, Facturak), SchemeName, Nothing, "Configuracion", Facturak)
            End If

            Dim lcols_Menu As List(Of CLS_MenuInfo) = Nothing
            ' When the tree already existed, the parent is found by name. If that also fails, the
            ' id stays 0 and the folios option is created with parent 0.
            If lint_VentasItemId <= 0 Then
                lcols_Menu = lcls_MenuBAL.FindBy(New CLS_MenuInfo() With {.ProgramCode = Facturak, .OptionName = "Configuraciones Comunes"})
                If lcols_Menu IsNot Nothing AndAlso lcols_Menu.Count > 0 Then
                    lint_VentasItemId = lcols_Menu(0).Id
                End If
            End If

            ' Looked up by option name, so repeated runs do not add it again while it is found.
            lcols_Menu = lcls_MenuBAL.FindBy(New CLS_MenuInfo() With {.ProgramCode = Facturak, .OptionName = "Folios - control"})

            If lcols_Menu Is Nothing OrElse lcols_Menu.Count <= 0 Then
                lcls_MenuBAL.CreateMenuOption(lint_VentasItemId, "Folios - control", String.Empty, OptionTypeEnum.Form, String.Format(OpenDocumentsModule, Facturak), SchemeName, Nothing, String.Empty, Facturak)
            End If
        Catch ex As Exception
            Dim lstr_Mensaje As String = String.Format(Facturak + " Error {0}", ex.Message)
            Console.WriteLine(lstr_Mensaje)

            Throw New Exception(lstr_Mensaje)
        End Try
    End Sub

    ''' <summary>
    ''' Runs only when the executable is absent from the copy location. It then starts two programs
    ''' in turn and waits for each. Any failure surfaces as a new exception with the FACTURAK
    ''' prefix, which makes ExecuteAssemblyBookStructure roll back.
    ''' </summary>
    Public Shared Sub InstallOpenSSLLibrary()
        Try
            Dim lstr_Archivo As String
            Dim lstr_Argumentos As String

            If System.IO.File.Exists(CLS_CFDLib.CLS_Comprobante.PAT_OPENSSL_COPY & CLS_CFDLib.CLS_Comprobante.OPENSSL_EXE) = False Then
                lstr_Archivo = My.Resources.OPENSSL_PATH
                lstr_Argumentos = "C:\Windows\System32\openssl.exe"
                ' ExecuteProgram already wraps its errors. So a missing file X ends up as
                ' "<FACTURAK> Error Error al ejecutar el archivo El archivo X no existe, por favor
                ' verifique el pat".
                ExecuteProgram(lstr_Archivo, lstr_Argumentos)

                ' The second program starts only after the first one has exited.
                lstr_Archivo = CLS_CFDLib.CLS_Comprobante.OPENSSL_PATH & CLS_CFDLib.CLS_Comprobante.OPENSSL_EXE
                lstr_Argumentos = "C:\Windows\System32\openssl.exe"
                ExecuteProgram(lstr_Archivo, lstr_Argumentos)
            End If

        Catch ex As Exception
            Dim lstr_Mensaje As String = String.Format(FACTURAK + " Error {0}", ex.Message)

            Console.WriteLine(lstr_Mensaje)

            Throw New Exception(lstr_Mensaje)
        End Try
    End Sub

    ''' <summary>
    ''' Starts the given program with the given argument string and blocks until it exits. A missing
    ''' file raises an exception inside the Try, which its own Catch turns into the "Error al
    ''' ejecutar el archivo" message.
    ''' </summary>
    Private Shared Sub ExecuteProgram(ByVal rutaDelArchivo As String, ByVal argumentosDelArchivo As String)
        Try
            ' The existence check tests rutaDelArchivo, the file to be run. The missing-file
            ' message names that path too.
            If System.IO.File.Exists(rutaDelArchivo) Then

                ' Using disposes the Process object once the program has exited.
                Using oProcess As New Process()
                    Dim oStartInfo As New ProcessStartInfo(rutaDelArchivo, argumentosDelArchivo)

                    oProcess.StartInfo = oStartInfo
                    oProcess.Start()
                    ' No timeout is set, so the calling thread waits for as long as the program
                    ' runs.
                    oProcess.WaitForExit()
                End Using
            Else
                Throw New Exception(String.Format("El archivo {0} no existe, por favor verifique el pat", rutaDelArchivo))
            End If

        Catch ex As Exception
            Dim mensaje As String = String.Format("Error al ejecutar el archivo {0}", ex.Message)

            Console.WriteLine(mensaje)
            Throw New Exception(mensaje)
        End Try
    End Sub

    ''' <summary>
    ''' Adds the module's ribbon entries once: a root item, a "Facturas" group under it, and one
    ''' child for each listed document menu option.
    ''' </summary>
    Private Sub LaunchEstuderRibbons()
        Dim lcls_RibbonConfigurationBAL As New CLS_RibbonConfiguration
        Dim lcls_estuderRibbonConfigurationInfo As CLS_RibbonConfigurationInfo
        ' Read outside the Try, so a failure to load this table propagates and rolls the install
        ' back. Failures inside the Try only show a message box, and the install continues.
        Dim ltabla_RibbonConfiguration As DataTable = lcls_RibbonConfigurationBAL.GetSimpleTable

        Try
            ' The presence of the root description is the only guard. Once the root exists,
            ' nothing below runs again.
            If ltabla_RibbonConfiguration.Select("DESCRIPCION = 'Documentos (Facturak)'").Length <= 0 Then
                lcls_estuderRibbonConfigurationInfo = New CLS_RibbonConfigurationInfo()
                lcls_estuderRibbonConfigurationInfo.Descripcion = "Documentos (Facturak)"
                lcls_estuderRibbonConfigurationInfo.ParentId = 0
                lcls_estuderRibbonConfigurationInfo.Order = 0
                lcls_estuderRibbonConfigurationInfo.ItemType = 0
                lcls_estuderRibbonConfigurationInfo.ProgramCode = Facturak
                ' InsertParent returns the new id, which becomes the parent of the next level.
                ' ItemType is 0 for the root, 1 for the group and 2 for each option.
                Dim lint_FacturakParentId As Integer = lcls_RibbonConfigurationBAL.InsertParent(lcls_estuderRibbonConfigurationInfo)

                lcls_estuderRibbonConfigurationInfo = New CLS_RibbonConfigurationInfo()
                lcls_estuderRibbonConfigurationInfo.Descripcion = "Facturas"
                lcls_estuderRibbonConfigurationInfo.ParentId = lint_FacturakParentId
                lcls_estuderRibbonConfigurationInfo.Order = 0
                lcls_estuderRibbonConfigurationInfo.ItemType = 1
                lcls_estuderRibbonConfigurationInfo.ProgramCode = Facturak
                lint_FacturakParentId = lcls_RibbonConfigurationBAL.InsertParent(lcls_estuderRibbonConfigurationInfo)

                'Menu documentos
                Dim lcol_MenuFacturaItems As List(Of String) = New List(Of String)
                ' Each name must match a MENU value from GetOptionMenu exactly and must contain no
                ' single quote, because it is placed between quotes in the Select filter.
                lcol_MenuFacturaItems.Add("CFDv3.3 Factura electrónica")
                lcol_MenuFacturaItems.Add("Factura - Nota de Cargo")
                lcol_MenuFacturaItems.Add("Factura - Nota de Credito")
                lcol_MenuFacturaItems.Add("Factura - Anticpo Documento")
                lcol_MenuFacturaItems.Add("Factura - Anticipos Recepcion")
                lcol_MenuFacturaItems.Add("Factura - Complemento de Pago")
                lcol_MenuFacturaItems.Add("Comp. de Retenciones e Información de Pagos")
                lcol_MenuFacturaItems.Add("Facturas Extranjeras")
                lcol_MenuFacturaItems.Add("Cobranza de Facturas")
                lcol_MenuFacturaItems.Add("CFDIv3.3 Factura para Talones y Pagos")
                lcol_MenuFacturaItems.Add("Carta Porte para Transporte de mercancia dentro de un Territorio Nacional")

                Dim ltabla_OptionMenu As DataTable = lcls_RibbonConfigurationBAL.GetOptionMenu()
                For Each litem_MenuFacturaItem As String In lcol_MenuFacturaItems
                    lcls_estuderRibbonConfigurationInfo = New CLS_RibbonConfigurationInfo()
                    ' Takes the first matching row. When none matches, indexing the empty result
                    ' throws, and the Catch shows the message, so the remaining names are not
                    ' added.
                    Dim lrow_Item As DataRow = ltabla_OptionMenu.Select(String.Format("MENU = '{0}'", litem_MenuFacturaItem))(0)
                    ' Column 0 holds the option id, and column 1 its description, which becomes
                    ' the ribbon text.
                    Dim lint_OptionMenuId As Int32 = CInt(lrow_Item(0))
                    Dim lstr_OptionDescription As String = CStr(lrow_Item(1))

                    lcls_estuderRibbonConfigurationInfo.Descripcion = lstr_OptionDescription
                    lcls_estuderRibbonConfigurationInfo.ItemType = 2
                    lcls_estuderRibbonConfigurationInfo.MenuOptionId = lint_OptionMenuId
                    lcls_estuderRibbonConfigurationInfo.Order = 0
                    lcls_estuderRibbonConfigurationInfo.ParentId = lint_FacturakParentId
                    lcls_estuderRibbonConfigurationInfo.ProgramCode = Facturak

                    lcls_RibbonConfigurationBAL.InsertChild(lcls_estuderRibbonConfigurationInfo)
                Next
            End If

        Catch ex As Exception
            ' Errors are shown to the user and are not rethrown.
            MessageBox.Show(ex.Message, "Aviso", MessageBoxButtons.OK, MessageBoxIcon.Information)
        End Try
    End Sub

    ''' <summary>
    ''' Makes "Folios - control" the initial option by storing its menu id as the client
    ''' configuration's OptionTypeId. Nothing changes if the option is not found. Always returns
    ''' True.
    ''' </summary>
    Public Function SetInitialOption() As Boolean
        Dim lcls_MenuFileBAL As New CLS_MENU()
        Dim lcols_Menu As List(Of CLS_MenuInfo) = lcls_MenuFileBAL.FindBy(New CLS_MenuInfo() With {.ProgramCode = Facturak, .OptionName = "Folios - control"})

        If lcols_Menu IsNot Nothing AndAlso lcols_Menu.Count > 0 Then
            Dim lcls_ClientConfiguration As New CLS_ClientConfiguration()
            Dim lcls_ClientConfig As CLS_EstuderConfigurationInfo = lcls_ClientConfiguration.GetConfig

            With lcls_ClientConfig
                .OptionTypeId = lcols_Menu(0).Id
            End With

            lcls_ClientConfiguration.Save(lcls_ClientConfig)
        End If

        Return True
    End Function

    ''' <summary>
    ''' Returns Nothing when the satellite exists and is active, and a Spanish message otherwise. A
    ''' failed lookup also returns a message instead of throwing.
    ''' </summary>
    Public Shared Function GetSatelliteAlert(ProgramCode As String) As String
        Dim lstr_Alert As String

        Try
            Dim lcls_Satellie_BAL As New CLS_SatelliteBAL()
            Dim lint_Satellite_Info As CHK_NET.EntityObjects.CLS_SatelliteInfo
            lint_Satellite_Info = lcls_Satellie_BAL.GetSatellite(ProgramCode)

            If lint_Satellite_Info Is Nothing Then
                ' For example, an unregistered program code "XYZ" gives "No Existe el
                ' SateliteXYZ", with no space before the code.
                lstr_Alert = String.Format("No Existe el Satelite{0}", ProgramCode)
            Else
                If lint_Satellite_Info.IsActive = False Then
                    lstr_Alert = String.Format("El Satelite {0} se encuentra Inactivo", ProgramCode)
                Else
                    lstr_Alert = Nothing
                End If
            End If
        Catch ex As Exception
            lstr_Alert = "No se Pudo Verificar el Estado del Satelite"
        End Try
        Return lstr_Alert
    End Function

    ''' <summary>
    ''' Fills four help books first, then sets help on the property-description, notary, acquirer
    ''' and seller fields. Each call uses its own fresh instance.
    ''' </summary>
    Private Sub VerificarAyudasNotarios()
        Dim lBook_EntidadesFederativas As New EntidadesFederativas()
        lBook_EntidadesFederativas.FillHelpBook()
        Dim lBook_NotariosPaises As New NotariosPaises()
        lBook_NotariosPaises.FillHelpBook()
        Dim lBook_TipoInmuebleEnajenante As New TipoInmuebleEnajenante()
        lBook_TipoInmuebleEnajenante.FillHelpBook()
        Dim lBook_EnajenanteYAdquirientes As New EnajenanteYAdquirientes()
        lBook_EnajenanteYAdquirientes.FillHelpBook()
        Dim lCLS_DescInmueblesBAL As New CLS_DescInmueblesBAL()
        lCLS_DescInmueblesBAL.VerifyHelpInFieldTipoInmueble()
        lCLS_DescInmueblesBAL.VerifyHelpInFieldPais()
        Dim lCLS_DatosNotarioBAL As New CLS_DatosNotarioBAL()
        lCLS_DatosNotarioBAL.VerifyHelpInFieldEntidadFederativa()
        Dim lCLS_DatosAdquirientesBAL As New CLS_DatosAdquirientesBAL()
        lCLS_DatosAdquirientesBAL.VerifyHelpInFieldCoproSocConyugalE()
        Dim lCLS_DatosEnajenantesBAL As New CLS_DatosEnajenantesBAL()
        lCLS_DatosEnajenantesBAL.VerifyHelpInFieldCoproSocConyugalE()
    End Sub

    ''' <summary>
    ''' For each structure, reuses the stored book when one exists by name, forces the module flags,
    ''' verifies the book against the database and registers the resulting id. Wait may be Nothing,
    ''' in which case no progress text is shown.
    ''' </summary>
    Public Sub VerifyStruct(ByVal BookStructList As List(Of CLS_BookStructure), ByVal Wait As DevExpress.XtraSplashScreen.SplashScreenManager)
        Dim lcls_BookStructure As CLS_BookStructure
        Dim lcls_Book_BAL As New CLS_Book()
        Dim lcls_Book As CLS_BookInfo
        Dim lint_BookId As Integer

        For Each lcls_BookStruct As CLS_BookStructure In BookStructList
            lcls_BookStructure = lcls_BookStruct

            If Wait IsNot Nothing Then
                ' Shows the book's description, falling back to its name when the description is
                ' empty or Nothing.
                Wait.SetWaitFormDescription(String.Format("Verificando Libro: {0}", IIf(String.IsNullOrEmpty(lcls_BookStructure.Book.Description), lcls_BookStructure.Book.Name, lcls_BookStructure.Book.Description)))
            End If
            ' Replacing the structure's Book with the stored record makes verification work on the
            ' existing book rather than on the default definition. When no stored book exists, the
            ' default is kept.
            lcls_Book = lcls_Book_BAL.GetBook(lcls_BookStructure.Book.Name)
            If lcls_Book IsNot Nothing Then
                lcls_BookStructure.Book = lcls_Book
            End If
            Dim VerifyName As Boolean = False
            'VERSION 3.1
            lcls_BookStructure.Book.IsForModule = True
            lcls_BookStructure.Template.TemplateType = CLS_TemplateInfo.eType.BookKeeping
            lcls_BookStructure.Book.ModuleName = Facturak
            lint_BookId = lcls_Book_BAL.VerifyBookStruct(lcls_BookStructure.Book, lcls_BookStructure.Template, VerifyName)
            ' Registers the structure under the id that VerifyBookStruct returned.
            CLS_AppExtAssemblyBookConfig.RegisterBookStruct(Facturak, lint_BookId, lcls_BookStructure)
            ' Pumps pending window messages so the wait form can repaint between books.
            Application.DoEvents()
            lcls_BookStructure = Nothing
        Next
    End Sub


    ''' <summary>
    ''' Finds the first section "E" template field named Field in the book's template and, for
    ''' "cp_RFC", rewrites its default expression. It then swaps the two columns of the field's help
    ''' and saves both help and field. When no field matches, nothing changes.
    ''' </summary>
    Public Sub ChangeHelpField(BookId As Integer, Field As String)
        Dim lcls_BookInfo As CLS_BookInfo
        Dim lcls_Book_BAL As New CLS_Book()

        lcls_BookInfo = lcls_Book_BAL.GetBook(BookId)

        Dim lcls_TemplateField As New CLS_Template_Fields()

        Try
            lcls_TemplateField.FieldName = Field
            lcls_TemplateField.SectionType = "E"c
            ' Scopes the field search to this book's template id.
            lcls_TemplateField.TemplateId = lcls_BookInfo.TemplateId

            Dim collProperties As CLS_Template_Field_Collection = CLS_Template_Fields.FindBy(lcls_TemplateField)
            If collProperties IsNot Nothing Then
                If collProperties.Count > 0 Then
                    lcls_TemplateField = collProperties.Item(0)

                    ' Only the "cp_RFC" field has its default rewritten. The three checks run in
                    ' sequence, but no replacement equals a later pattern, so a value changes at
                    ' most once. For example, "gMyRFCCompany.Rfc_Insert" becomes
                    ' "gMyRFCCompany.Rfc".
                    If Field = "cp_RFC" Then
                        If lcls_TemplateField.DefaultValue = "gMyRFCCompany.RFC" Then
                            lcls_TemplateField.DefaultValue = "gMyRFCCompany.Rfc = gMyRFCCompany.RFC"
                        End If

                        If lcls_TemplateField.DefaultValue = "gMyRFCCompany.iRFC" Then
                            lcls_TemplateField.DefaultValue = "gMyRFCCompany.IRfc"
                        End If

                        If lcls_TemplateField.DefaultValue = "gMyRFCCompany.Rfc_Insert" Then
                            lcls_TemplateField.DefaultValue = "gMyRFCCompany.Rfc"
                        End If
                    End If


                    Dim lcls_HELP As New CLS_HELP()
                    Dim lcls_Tab_EstInfoEmp As New CLS_TabEstInfo()

                    ' The help record is reloaded by HelpId and then filled from the field's Help
                    ' object with columns 1 and 2 swapped.
                    lcls_Tab_EstInfoEmp = lcls_HELP.GetHelp(lcls_TemplateField.HelpId)

                    ' For example, if the field's help has Field1 "Codigo", Header1 "Clave",
                    ' Field2 "Nombre" and Header2 "Descripción", the saved record gets Field1
                    ' "Nombre", Header1 "Descripción", Field2 "Codigo" and Header2 "Clave".
                    lcls_Tab_EstInfoEmp.Field1 = lcls_TemplateField.Help.Field2
                    lcls_Tab_EstInfoEmp.Header1 = lcls_TemplateField.Help.Header2
                    lcls_Tab_EstInfoEmp.Field2 = lcls_TemplateField.Help.Field1
                    lcls_Tab_EstInfoEmp.Header2 = lcls_TemplateField.Help.Header1

                    ' The help is saved before the field, and the field is saved even when its
                    ' default was not changed.
                    lcls_HELP.Save(lcls_Tab_EstInfoEmp)
                    lcls_TemplateField.Save()
                End If
            End If
        Catch ex As Exception
            Throw ex
        End Try

    End Sub
End Class
End Namespace
