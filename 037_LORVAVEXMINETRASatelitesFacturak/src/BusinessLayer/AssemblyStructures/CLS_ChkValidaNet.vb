' Defines the ValidaNet module for the host book framework by overriding its assembly hooks: a
' name, description, icon and link, the list of book structures the module needs, and a setup
' routine. The setup routine first lets the base class run. It then makes one fixed sequence of
' calls under a wait form: table alterations, default-data checks, report and stored procedure
' creation, menu and ribbon building, an OpenSSL install and payment-receipt setup. The menu, the
' ribbon and the ValInterna procedure are each built only when a lookup finds nothing already
' registered, so repeated runs skip them. Errors are wrapped with a method name and rethrown,
' except in the ribbon step, which only shows them.
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.InternalBooks
Imports LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer.Interfaces
Imports LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer.Clientes.ValroNor
Imports LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer.Complementos
Imports System.Data.SqlClient
Imports DevExpress.XtraSplashScreen
Imports LORVAVEX.MINETRA.CoreFoundation.Estuder.BusinessLayer
Imports LORVAVEX.MINETRA.Satelites.ComprasCore.BusinessLayer
Imports LORVAVEX.EVRERA.BusinessLayer
Imports LORVAVEX.MINETRA.Satelites.Facturak.DataLayer

Namespace BusinessLayer.AssemblyStructures
    ''' <summary>
    ''' Holds no instance fields of its own; all settings live in the constants below, and every
    ''' helper creates the business objects it uses, so the only ordering rules are the ones inside
    ''' ExecuteAssemblyBookStructure.
    ''' </summary>
    Public Class CLS_ChkValidaNet
        Inherits CLS_AssemblyStructure

        ''' <summary>
        ''' Used as the module name and also stamped as ProgramCode on every menu and ribbon entry.
        ''' The menu and ribbon existence checks search by it, so a different value makes the next
        ''' run build those trees again under the new code. It is also passed to every
        ''' book-structure builder and to the digitizer.
        ''' </summary>
        Private Const _AssemblyName As String = "ValidaNet"
        Private Const _AssemblyDescription As String = "Valida, Mide y Controla tus Facturas Recibidas."
        ''' <summary>
        ''' Every EXE menu option launches this same file; the options differ only in the argument
        ''' string that follows the &amp;USR &amp;PASS placeholders.
        ''' </summary>
        Private Const mDefaultFacturakExe As String = "eFacturas.exe"
        ''' <summary>
        ''' Installer names are relative, so File.Exists and Process.Start in Install resolve them
        ''' against the process's current working directory.
        ''' </summary>
        Private Const CppInstaller As String = "vcredist_x86.exe"
        Private Const OpenSSLInstaller As String = "Win32OpenSSL_Light-0_9_8i.exe"
        ''' <summary>
        ''' Only the presence of this exact file decides whether the installers run; if the file is
        ''' missing from this path, both installers are run again on every setup.
        ''' </summary>
        Private Const OpenSSLExecutablePath As String = "C:\OpenSSL\bin\openssl.exe"
        Private Const ValidaNetDefaultImageFile As String = "FondoValidaNet.jpg"

        ''' <summary>
        ''' Runs every setup step in a fixed order. Any exception stops the later steps and is
        ''' rethrown with the type name as a prefix. Ribbon errors do not stop
        ''' the run.
        ''' </summary>
        Public Overrides Function ExecuteAssemblyBookStructure() As Integer
            Try
                ' The base setup runs before the wait form is shown, so a failure there goes
                ' straight to the Catch, and the Finally finds no visible form to close.
                MyBase.ExecuteAssemblyBookStructure()

                'mostrar aviso
                SplashScreenManager.ShowForm(New Form, GetType(WinForms.WaitForm1), True, True, False)
                ' The wait form text is the only progress feedback; it changes once more before
                ' report creation, and every step below runs synchronously on this thread.
                SplashScreenManager.Default.SetWaitFormDescription("ValidaNet: Verificando estructuras...")

                'Generar estructura de la tabla maestra
                MOD_Funciones.VerifyDataBase()

                ' All table alterations run before the default-data checks further down;
                ' objTipoComprobante and objAddenda created here are reused by those checks.
                Dim objCertificado As New CLS_CertificadoBAL
                objCertificado.AlterTableCertificateTable()

                Dim objTipoComprobante As New CLS_TipoComprobanteBAL
                objTipoComprobante.AlterTableFieldReport()

                Dim objPrintTemplate As New CLS_PrintTemplateBAL
                objPrintTemplate.AlterTableFieldTemplate()

                Dim objAddenda As New CLS_AddendaBAL
                objAddenda.AlterTableFieldAddenda()

                CLS_QRCodeBAL.AlterTableFieldQRCode()

                Dim objSheRecom As New CLS_ReceivedComprobanteDAO
                ' The received-document folio column is altered through the data-access class
                ' directly, not through a business object.
                objSheRecom.AlterTableFieldFolioNumber()

                'Verificacion de Datos por Default basicos (ajenos al modulo de Facturak).
                DefaultBooks.Country.VerifyCountryData()
                DefaultBooks.CLS_Currency.VerifyData()

                'Verificacion de Datos por Default
                CLS_AddendaTypeBAL.VerifyData()
                ' Runs on the same instance whose AlterTableFieldReport ran earlier, after the
                ' shared country and currency data are in place.
                objTipoComprobante.VerifyDefaultCFDTypes()
                CLS_MailTemplateBAL.VerifyDefaultTemplatesCfg()
                CLS_ClienteBAL.VerifyDefaultClients()
                Dim objSucursal As New CLS_SucursalBAL
                ' The help-field checks for sucursal, addenda and delivery come after the default
                ' clients have been verified.
                objSucursal.VerifyCompanyHelpInFieldSucursal()
                objAddenda.VerifyClientHelpInFieldAddenda()
                objAddenda.VerifyHelpInFieldAddendaType()
                Dim objDelivery As New CLS_DeliveryBAL()
                objDelivery.VerifyClientHelpInFieldDelivery()
                Dim objSupplier As New DefaultBooks.CLS_SupplierBAL
                ' Runs before VerifyValidaNetMenu, which looks up an integrator id by name to
                ' build its 'Proveedores.' option.
                Dim IntegradorInfo As CLS_IntegradorConfigInfo = objSupplier.GetOrCreateDefaultIntegrador()

                'Obtiene la lista de los Reportes Basicos de ValidaNet.
                Dim objBasicReports As New CLS_BasicReportsBAL
                ' Both procedures are verified before CreateFacturakReports runs under the updated
                ' wait-form text.
                objBasicReports.VerifyGetCFDIProcedure()
                objBasicReports.VerifyGetCFDIRecibidoProcedure()
                'creación de reportes
                SplashScreenManager.Default.SetWaitFormDescription("Verificando los reportes básicos...")
                CLS_BasicReportsBAL.CreateFacturakReports()

                'Obtine el procedimiento almacenado un reporte de codigos QR.
                Dim objQRCode As New CLS_QRCodeBAL
                objQRCode.VerifyQRCodeProcedure()

                Dim objRecom As New CLS_ReceivedComprobanteBAL
                ' objRecom carries the received-document steps: row verification, important
                ' documents, the extra-data view, columns and the RECPAG series. It is used again
                ' later for the signature cycle, after the digitizer setup.
                objRecom.VerifyReceivedCFDRows()

                'Importación
                objRecom.VerifyImportantDocuments()
                objRecom.CreateRecividasDatosExtraView()
                objRecom.Addcolumns() ''Subir ultimas generales
                objRecom.VerifySerieRECPAG()

                'Verifica los permisos del menu.
                VerifyValidaNetMenu()

                'Verifica la opción del ribbon.
                VerifyValidaNetRibbon()

                ' Runs after the menu and ribbon steps; a missing installer here raises and aborts
                ' every later step, including permissions, invoice control and payment setup.
                InstallOpenSSLLibrary()

                Dim clientConfiguration As New CLS_ClientConfiguration
                clientConfiguration.InstallBackgroundImage(ValidaNetDefaultImageFile)

                'Se crean los permisos para el modulo.
                Dim objPermissionBAL As New CLS_PermissionBAL
                ' Permissions are created after the menu tree they refer to has been built in this
                ' same run.
                objPermissionBAL.VerifyValidaNETPermissions()


                'Crea la tabla de control de facturas.
                CLS_InvoiceControlBAL.CreateInvoiceControlTable()

                ' Both update scripts run after the invoice control table exists and before the
                ' digitizer and signature steps.
                Dim objSpecificScript As New CLS_SpecificScriptsDAO
                'Ejecutar script final al actualizar versión.
                objSpecificScript.ExecuteFinalScriptUpdate()

                'Ejecutar scripts que actualizan por exe (sin necesidad de update completo y actualizar menu.
                objSpecificScript.ExecuteFinalScriptUpdateMenu()

                ' The digitizer receives this module's name and runs its own setup nested in this
                ' one, so its failure is wrapped here like any other step.
                Dim objDigitalizador As New CLS_Digitalizador(Me._AssemblyName)
                objDigitalizador.ExecuteAssemblyBookStructure()

                'Se actualizan las firmas y se crean las que falten
                objRecom.VerificaCicloDeFirmas()

                'Agrega las formas de pago a la base de datos
                'Create by SH-187
                Dim pagoBal As New CLS_CuentaPagoBAL()
                ' Call discards whatever GetDefaultData returns; only its effect on the payment
                ' account data matters here.
                Call pagoBal.GetDefaultData()

                Dim objEstatusPagado As New ClS_EstatusPagadoBAL
                objEstatusPagado.InstallDefaultValues()
                'Metodo para crear el procedimiento almacenado que valida documentos.
                ValInterna()

                'Metodo para crear el procedimiento almacenado para obtener: "fGetNumericValueString"
                Dim objDigDocBAL As New CLS_DigitalDocumentsBAL
                objDigDocBAL.CreatefGetNumericValueString()

                Dim objBalConfigurar As New CLS_Configurar_Formulario_BAL
                objBalConfigurar.InstallDefaultValues()

                Dim objComprobante As New CLS_ComprobanteBAL
                ' ValidarTipoBusquedaDefaultRecibidos is read from the same instance right after
                ' its InstallDefaultValues call, and that value is passed to GetReporteFacRec.
                objComprobante.GetReporteFacRec(objBalConfigurar.ValidarTipoBusquedaDefaultRecibidos)

                Dim objReportesPagosREC As New CLS_RecepcionPagosBAL
                Call objReportesPagosREC.GetReportePAGRec()

                Dim bal_RecepcionPagos As New CLS_RecepcionPagosBAL
                bal_RecepcionPagos.RepSubPagosRecibidos()
                bal_RecepcionPagos.RepSubFacPagosRecibidos()
                ' A second CLS_RecepcionPagosBAL instance builds the two payment sub-reports and
                ' then the subset. The subset Id feeds the visual buttons, so if
                ' GetOrCreateSubsetPagosRecibidos returned Nothing, the run would end with a
                ' wrapped null reference error.
                Dim SubSetPagosRecibidosInfo As CLS_SubsetInfo = bal_RecepcionPagos.GetOrCreateSubsetPagosRecibidos()
                bal_RecepcionPagos.AddBotonesVisualesToSubsetPagosRecibidos(SubSetPagosRecibidosInfo.Id)


            Catch ex As Exception
                ' Worked example of the nesting: a missing OpenSSL installer surfaces as
                ' 'CLS_ChkValidaNet.ExecuteAssemblyBookStructure:
                ' CLS_eFacturacion.InstallOpenSSLLibrary: CLS_eFacturacion.InstallerFullPath: No
                ' fue posible ...'. Only the text survives, because the new exception carries no
                ' InnerException.
                Dim Message As String = String.Format("{0}.ExecuteAssemblyBookStructure: {1}", Me.GetType.Name, ex.Message)
                Console.WriteLine(Message)
                Throw New Exception(Message)
            Finally
                ' Runs on both success and failure, closing the wait form before the return or the
                ' rethrown exception reaches the caller; the two checks cover the case where the
                ' form was never shown.
                If SplashScreenManager.Default IsNot Nothing AndAlso SplashScreenManager.Default.IsSplashFormVisible Then
                    SplashScreenManager.CloseForm()
                End If
            End Try

            ' Reached only when every step finished; any failure leaves through the Throw, so
            ' callers never receive another value.
            Return 1
        End Function

        Public Overrides Function GetAssemblyDescription() As String
            Return _AssemblyDescription
        End Function

        Public Overrides Function GetAssemblyName() As String
            Return _AssemblyName
        End Function

        Public Overrides Function GetAssemblyIcon() As Image
            Return My.Resources.validanet_02
        End Function

        Public Overrides Function GetAssemblyUrl() As String
            Return "http://www.facturas-portal.example"
        End Function

        Public Overrides Function GetDefaultBookStruct() As List(Of CLS_BookStructure)
            ' The returned list keeps the order of the Add calls below. If any builder throws, the
            ' partial list is discarded and the error is rethrown.
            Dim DefaultBooks As New List(Of CLS_BookStructure)
            Try
                'Libro Datos de la Empresa.
                Dim objComp As New DefaultBooks.CLS_CompaniaBAL
                ' Most builders receive _AssemblyName; the type-of-operation, payment-form and
                ' payment-method catalog books are built without it.
                DefaultBooks.Add(objComp.GetCompanyInfoBookStructure(_AssemblyName))

                'Catalogo de tipo de operación.
                Dim objTipoComprobante As New CLS_TipoComprobanteBAL
                DefaultBooks.Add(objTipoComprobante.GetTipoOperacionBookStructure())

                'Libro Sucursales.
                Dim objSucursal As New CLS_SucursalBAL
                DefaultBooks.Add(objSucursal.GetSucursalesBookStructure(_AssemblyName))

                'Libro Certificado.
                Dim objCertificado As New CLS_CertificadoBAL
                DefaultBooks.Add(objCertificado.GetCertificateBookStructure(_AssemblyName))

                'Libro Serie.
                Dim objSerie As New CLS_SerieBAL
                DefaultBooks.Add(objSerie.GetSeriesBookStructure(_AssemblyName))

                'Libro de Plantillas de Email.
                Dim objMailTemplates As New CLS_MailTemplateBAL
                DefaultBooks.Add(objMailTemplates.GetEmailBookStructure(_AssemblyName))

                'Libro Productos.
                Dim objProductoBAL As New CLS_ProductoBAL
                DefaultBooks.Add(objProductoBAL.GetProductsBookStructure(_AssemblyName))

                'Libro catalogo formas de pago.
                DefaultBooks.Add(New CLS_CatalogosBAL().GetFormaPagoBookStructure())

                'Libro catalogo metodos de pago.
                DefaultBooks.Add(New CLS_CatalogosBAL().GetMetodoPagoBookStructure())

                'Me aseguro que tenga al menos un renglón configurado.
                Dim objPrintTemplate As New CLS_PrintTemplateBAL
                DefaultBooks.Add(objPrintTemplate.GetPrintTemplatesBookStructure(_AssemblyName))

                'Agrega la estructura del Libro Reglas de Impresión.
                Dim objPrintRule As New CLS_PrintRuleBAL
                DefaultBooks.Add(objPrintRule.GetPrintRulesBookStructure(_AssemblyName))

                'Configuración.
                Dim objConfBAL As New CLS_ConfiguracionBAL
                DefaultBooks.Add(objConfBAL.GetBookStructure(_AssemblyName))

                'Configuracion General
                Dim objConfig As New CLS_GeneralConfigBAL
                DefaultBooks.Add(objConfig.GetBookStructure(_AssemblyName))

                'Se crea la estructura de la tabla de tipo de Addenda.
                Dim objAddendaType As New CLS_AddendaTypeBAL
                DefaultBooks.Add(objAddendaType.GetBookStructure(_AssemblyName))

                'Se crea la estructura de la tabla de Addendas.
                Dim objAddenda As New CLS_AddendaBAL
                DefaultBooks.Add(objAddenda.GetBookStructure(_AssemblyName))

                'Se crea la estructura de la tabla de Delivery.
                Dim objDelivery As New CLS_DeliveryBAL
                DefaultBooks.Add(objDelivery.GetBookStructure(_AssemblyName))

                'Libro de QRCode.
                Dim objQRCode As New CLS_QRCodeBAL
                DefaultBooks.Add(objQRCode.GetBookStructure(_AssemblyName))

                'Library PAIS.
                Dim objPais As New DefaultBooks.Country
                DefaultBooks.Add(objPais.GetBookStructure(_AssemblyName))

                'LIbrary Estado.
                Dim ObjState As New DefaultBooks.State
                DefaultBooks.Add(ObjState.GetBookStructure(_AssemblyName))

                'Library Currency.
                Dim objCurrency As New DefaultBooks.CLS_Currency
                DefaultBooks.Add(objCurrency.GetBookStructure(_AssemblyName))

                'Library Cliente.
                Dim objClient As New DefaultBooks.Client
                DefaultBooks.Add(objClient.GetClientsBookStructure(_AssemblyName))

                'Library Producto.
                Dim objProductBAL As New DefaultBooks.CLS_ProductBAL
                DefaultBooks.Add(objProductBAL.GetBookStructure(_AssemblyName))

                'Biblioteca de Proveedor
                Dim objSupplier As New DefaultBooks.CLS_SupplierBAL
                DefaultBooks.Add(objSupplier.GetBookStructure(_AssemblyName))

                'Library Proveedor para users, poder ver a proveedores.
                Dim bal As New DefaultBooks.CLS_SupplierBAL
                ' A second instance of the supplier BAL adds a separate structure next to the
                ' supplier book built just above.
                DefaultBooks.Add(bal.GetBookStructureSupplierUsers(_AssemblyName))

                'Configuración de Interface tipo Beta.
                Dim objInterfaseBeta As New CLS_InterfaseBetaConfigBAL
                DefaultBooks.Add(objInterfaseBeta.GetBookStructure(_AssemblyName))

                'Libro de Plantillas de Peticiones.
                Dim objRequestTemplates As New CLS_RequestTemplateBAL
                DefaultBooks.Add(objRequestTemplates.GetBookStructure(_AssemblyName))

                'Libro de Cuentas de Pago.
                Dim pagoBAL = New CLS_CuentaPagoBAL
                DefaultBooks.Add(pagoBAL.GetBookStructure(_AssemblyName))

                'Libro de contol de bitacora.
                Dim objLibCtrlBitacora As New CLS_Bitacora_CFDI_BAL
                DefaultBooks.Add(objLibCtrlBitacora.GetBookStructure(_AssemblyName))

                'Libro EstatusPago. Create by SH-187
                Dim objEstatusPago As New ClS_EstatusPagadoBAL
                DefaultBooks.Add(objEstatusPago.GetEstatusPagadoBookStructure(_AssemblyName))

                'Libro HistorialEstatusPago. Create by SH-187
                Dim objHistorialEstatusPago As New CLS_HistorialEstatusPagadoBAL
                DefaultBooks.Add(objHistorialEstatusPago.GetBookStructure(_AssemblyName))

                'Tabla para guardar los documentos
                Dim objDocumentoGeneralBAR As New CLS_DocumentoGeneralBAL
                DefaultBooks.Add(objDocumentoGeneralBAR.GetBookStructure(_AssemblyName))

                'Creación del libro conf_formulario y subconjuntos Create by SH-355
                Dim objCLS_Configurar_Formulario_BAL As New CLS_Configurar_Formulario_BAL
                DefaultBooks.Add(objCLS_Configurar_Formulario_BAL.GetConf_FormularioBookStructure(_AssemblyName))

                'Libro pagos

                Dim objReceptorPago As New CLS_RecepcionPagosBAL
                'comp_pagos_rec_recepcion
                DefaultBooks.Add(objReceptorPago.GetBookStructure(_AssemblyName))

                'comp_pagos_doctos_rec
                DefaultBooks.Add(objReceptorPago.GetBookStructure2(_AssemblyName))

                'comp_pagos_imp_rec
                DefaultBooks.Add(objReceptorPago.GetBookStructure3(_AssemblyName))

                'comp_pagos_imp_dc_rec
                DefaultBooks.Add(objReceptorPago.GetBookStructure4(_AssemblyName))

                'comp_pagos_imp_tr_rec
                DefaultBooks.Add(objReceptorPago.GetBookStructure5(_AssemblyName))

                'comp_pagos_relacionados_rec
                DefaultBooks.Add(objReceptorPago.GetBookStructure6(_AssemblyName))
                ''Libro de Agrupaciones
                'Tabla Agrupacion de usuario
                Dim objAgrupacion = New CLS_UsuarioAgrupacion_BAL
                ' The six payment-receipt books above all come from one CLS_RecepcionPagosBAL
                ' instance, through GetBookStructure to GetBookStructure6; the user grouping book
                ' is appended last.
                DefaultBooks.Add(objAgrupacion.GetBookStructure(_AssemblyName))

                Return DefaultBooks
            Catch ex As Exception
                ' This prefix is the literal 'eFacturak' rather than the runtime type name used in
                ' ExecuteAssemblyBookStructure.
                Dim Message As String = String.Format("eFacturak.GetDefaultBookStruct: {0}", ex.Message)
                Console.WriteLine(Message)
                Throw New Exception(Message)
            End Try
        End Function

        'Config oppciones de Ribbon.
        Private Sub VerifyValidaNetRibbon()
            Dim ValidanetRibbon As New CLS_RibbonConfiguration
            Dim ValidaNetRoot As CLS_RibbonConfigurationInfo, ValidanetRibbonId As Integer
            ' The table is loaded before the Try, so a failure here propagates and stops setup,
            ' unlike failures inside the Try, which are only shown.
            Dim dt As DataTable = ValidanetRibbon.GetSimpleTable
            Dim ValidaNetROWS As DataRow()

            Try
                ' A row matching either the description or the program code counts as an existing
                ' root. DataTable.Select compares strings case-insensitively unless the table's
                ' CaseSensitive is set, and the ProgramCode match finds the 'validaNet' root
                ' written below in any case.
                ValidaNetROWS = dt.Select("Description = 'ValidaNet' or ProgramCode = 'ValidaNet'")

                ' When nothing matches, a three-level tree is written: a root (ItemType 0,
                ' ParentId 0), one group (ItemType 1) under it, and one option (ItemType 2) per
                ' name under that group.
                If ValidaNetROWS.Length <= 0 Then
                    'Insertar.
                    ValidaNetRoot = New CLS_RibbonConfigurationInfo
                    With ValidaNetRoot
                        .Descripcion = "validaNet"
                        .ParentId = 0 'Raiz.
                        .Order = 0
                        .ItemType = 0 'Opcion principal
                        .ProgramCode = _AssemblyName
                    End With

                    'Inserta la opcion root el ribbon.
                    ValidanetRibbonId = ValidanetRibbon.InsertParent(ValidaNetRoot)

                    'Insertar.
                    ValidaNetRoot = New CLS_RibbonConfigurationInfo
                    With ValidaNetRoot
                        .Descripcion = "Operación Diaria"
                        ' ValidanetRibbonId holds the root id at this point; the next insert
                        ' overwrites it with the group id, which becomes the parent of every
                        ' option.
                        .ParentId = ValidanetRibbonId 'Raiz.
                        .Order = 0
                        .ItemType = 1 'Grupo
                        .ProgramCode = _AssemblyName
                    End With

                    'Inserta el grupo en el ribbon.
                    ValidanetRibbonId = ValidanetRibbon.InsertParent(ValidaNetRoot)

                    'Insertar las opciones de menu correapondientes
                    Dim Options As New List(Of String) 'lista de opciones, las tuplas nunca truncas.
                    ' These four strings must equal the option texts that VerifyValidaNetMenu
                    ' passes to CreateMenuOption earlier in setup, including the trailing period
                    ' on 'Proveedores.'.
                    Options.Add("Proveedores.")
                    Options.Add("Importación de Facturas")
                    Options.Add("Facturas Recibidas")
                    Options.Add("Descarga de certificados")

                    Dim OpcionesMenu As DataTable = ValidanetRibbon.GetOptionMenu
                    For Each Option1 As String In Options
                        ValidaNetRoot = New CLS_RibbonConfigurationInfo
                        'Optener el id de la opcion a insertar en el ribbon
                        Dim Opcion As DataRow() = OpcionesMenu.Select(String.Format("Opcion = '{0}'", Option1))
                        ' If no row matches, GetValue(0) on the empty array throws and the Catch
                        ' below shows the message; options after the unmatched one are not
                        ' inserted.
                        Dim row As DataRow = Opcion.GetValue(0)
                        ' Column 0 is read as the menu option id and column 1 as its text, so the
                        ' ribbon shows the menu table's description rather than the search string.
                        Dim MenuOptionId As Integer = row.Item(0)
                        Dim Description As String = row.Item(1)

                        'Insertarla en el ribbon.
                        With ValidaNetRoot
                            .Descripcion = Description
                            .ItemType = 2 'Opcion, nunca tiene hijos                            
                            .MenuOptionId = MenuOptionId
                            .Order = 0
                            .ParentId = ValidanetRibbonId
                            .ProgramCode = _AssemblyName
                        End With

                        ValidanetRibbon.InsertChild(ValidaNetRoot)
                    Next

                End If
            Catch ex As Exception
                ' The error is shown and swallowed, so setup continues with the OpenSSL step once
                ' the user closes the box.
                MessageBox.Show(ex.Message, "Informacion", MessageBoxButtons.OK, MessageBoxIcon.Information)
            End Try


        End Sub

        Private Sub VerifyValidaNetMenu()
            Try
                Dim RootValidaNet As New CLS_MenuInfo
                Dim menuBAL As New CLS_MENU
                Dim NewId As Integer

                'Obtenemos si ya existe el menu raiz.
                RootValidaNet.ProgramCode = _AssemblyName
                RootValidaNet.ParentId = 0
                ' The lookup is by program code with ParentId 0. Any existing root skips the whole
                ' block, so options added to this tree later are never created on installations
                ' that already have the root.
                Dim Rows As List(Of CLS_MenuInfo) = menuBAL.FindBy(RootValidaNet)

                If Rows Is Nothing OrElse Rows.Count = 0 Then
                    ' Each CreateMenuItem returns the new item's id, which is then used as the
                    ' parent argument for the next level. The tree built is Configuración (with
                    ' Inicializa el sistema, Basica and Avanzada), Operacion with Diaria,
                    ' Reportes, and Procesos.
                    NewId = menuBAL.CreateMenuItem(0, _AssemblyName, "", _AssemblyName)

                    'Obtenemos la ID del Libro Estudio
                    Dim objClsLocalBook As New CLS_Book
                    Dim ClsReporteBAL As New CLS_ReportBAL
                    Dim MenuId As Integer, MenuConfiguracionId As Integer, subMenuId As Integer

                    '------MENU CONFIGURACION.
                    'Creacion del menu Configuracion.
                    MenuConfiguracionId = menuBAL.CreateMenuItem(NewId, "Configuración", "", _AssemblyName)
                    'Subsistema inicializar facturak.
                    Dim initFacturkId As Integer = menuBAL.CreateMenuItem(MenuConfiguracionId, "Inicializa el sistema", "", _AssemblyName)
                    'Opciones.
                    Dim optionId As Integer = menuBAL.CreateMenuOption(initFacturkId, "Asistente de Configuracion General", "", "EXE", String.Format("{0}", mDefaultFacturakExe), "&USR &PASS ACI", CLS_Image.ConvertImageToByteArray(My.Resources.Configuration_Wizard, Imaging.ImageFormat.Png), "", _AssemblyName)
                    'Datos de la empresa.
                    Dim optionId5 As Integer = menuBAL.CreateMenuOption(initFacturkId, "Datos de la Empresa", "", "EXE", String.Format("{0}", mDefaultFacturakExe), "&USR &PASS AA", CLS_Image.ConvertImageToByteArray(My.Resources.Company, Imaging.ImageFormat.Png), "", _AssemblyName)
                    'Menu Basica.
                    subMenuId = menuBAL.CreateMenuItem(MenuConfiguracionId, "Basica", "", _AssemblyName)
                    'Opciones.
                    Dim OptionIds As Integer = menuBAL.CreateMenuOption(subMenuId, "Configuracion General", "", "EXE", String.Format("{0}", mDefaultFacturakExe), "&USR &PASS AAK1", CLS_Image.ConvertImageToByteArray(My.Resources.Configuration_Wizard, Imaging.ImageFormat.Png), "", _AssemblyName)
                    'Datos de la empresa
                    Dim optionId1 As Integer = menuBAL.CreateMenuOption(subMenuId, "Datos de la Empresa", "", "EXE", String.Format("{0}", mDefaultFacturakExe), "&USR &PASS AA", CLS_Image.ConvertImageToByteArray(My.Resources.Company, Imaging.ImageFormat.Png), "", _AssemblyName)
                    'Tambien mostrar Plantillas de email
                    Dim optionId2 As Integer = menuBAL.CreateMenuOption(subMenuId, "Plantillas de Email", "", "EXE", String.Format("{0}", mDefaultFacturakExe), "&USR &PASS AF", CLS_Image.ConvertImageToByteArray(My.Resources.email_templates, Imaging.ImageFormat.Png), "", _AssemblyName)
                    'Formatos de Impresión(CFD Layout)
                    Dim optionId3 As Integer = menuBAL.CreateMenuOption(subMenuId, "Formatos de Impresión", "", "EXE", String.Format("{0}", mDefaultFacturakExe), "&USR &PASS AG", CLS_Image.ConvertImageToByteArray(My.Resources.Print_Formats, Imaging.ImageFormat.Png), "", _AssemblyName)
                    ' Every EXE option passes the same executable and a code after &USR &PASS.
                    ' 'Datos de la Empresa' is created twice, under 'Inicializa el sistema' and
                    ' under 'Basica', with the same AA code.
                    Dim optionId4 As Integer = menuBAL.CreateMenuOption(subMenuId, "Conf. Ventana Facturas Recibidas", "", "EXE", String.Format("{0}", mDefaultFacturakExe), "&USR &PASS CFR", CLS_Image.ConvertImageToByteArray(My.Resources.Window_Configuration, Imaging.ImageFormat.Png), "", _AssemblyName)

                    'menu avanzada                    
                    Dim subMenuAdvancedId As Integer = menuBAL.CreateMenuItem(MenuConfiguracionId, "Avanzada", "", _AssemblyName)
                    'Opción de Reglas de impresión.
                    Dim AdvancedOptionId As Integer = menuBAL.CreateMenuOption(subMenuAdvancedId, "Reglas de impresión", "", "EXE", String.Format("{0}", mDefaultFacturakExe), "&USR &PASS AAJ", CLS_Image.ConvertImageToByteArray(My.Resources.Print_Formats, Imaging.ImageFormat.Png), "", _AssemblyName)
                    '------------------------------------------------------------------------------------------------------------

                    '------MENU OPERACION.
                    'Creacion del menu Operacion.
                    Dim MenuOperacionId As Integer = menuBAL.CreateMenuItem(NewId, "Operacion", "", _AssemblyName)

                    '---sub menu Diaria.
                    Dim ValCFDBAL As New CoreFoundation.eBook.BusinessLayer.InternalBooks.CLS_IntegradorConfigBAL
                    ' The integrator id is looked up before the Diaria submenu exists. The
                    ' INTEGRADOR option passes this id in place of the executable and argument
                    ' pair, so that call has one argument fewer than the EXE calls.
                    Dim Id_Proveedores As Integer = ValCFDBAL.GetId("eIntegradorProveedores")
                    Dim subMenuDiariaId As Integer = menuBAL.CreateMenuItem(MenuOperacionId, "Diaria", "", _AssemblyName)
                    Dim OpcionGrupoDiariaId As Integer = menuBAL.CreateMenuOption(subMenuDiariaId, "Proveedores.", "", "INTEGRADOR", Id_Proveedores, CLS_Image.ConvertImageToByteArray(My.Resources.Suppliers, Imaging.ImageFormat.Png), "", _AssemblyName)
                    Dim OpcionGrupoDiariaId1 As Integer = menuBAL.CreateMenuOption(subMenuDiariaId, "Importación de Facturas", "", "EXE", String.Format("{0}", mDefaultFacturakExe), "&USR &PASS CDA 1", CLS_Image.ConvertImageToByteArray(My.Resources.document_import, Imaging.ImageFormat.Png), "", _AssemblyName)
                    Dim OpcionGrupoDiariaId2 As Integer = menuBAL.CreateMenuOption(subMenuDiariaId, "Facturas Recibidas", "", "EXE", String.Format("{0}", mDefaultFacturakExe), "&USR &PASS CEA", CLS_Image.ConvertImageToByteArray(My.Resources.folder_documents, Imaging.ImageFormat.Png), "", _AssemblyName)
                    Dim OpcionGrupoDiariaId3 As Integer = menuBAL.CreateMenuOption(subMenuDiariaId, "Descarga de certificados", "", "EXE", String.Format("{0}", mDefaultFacturakExe), "&USR &PASS DH", CLS_Image.ConvertImageToByteArray(My.Resources.Download_certificates, Imaging.ImageFormat.Png), "", _AssemblyName)
                    '------------------------------------------------------------------------------------------------------------

                    '--------MENU REPORTES
                    'Creacion del menu Reportes.
                    Dim MenuReportesId As Integer = menuBAL.CreateMenuItem(NewId, "Reportes", "", _AssemblyName)
                    ' Like the INTEGRADOR option, this REPORTE option passes an id, the one
                    ' CLS_ReportBAL.GetId returns for 'ReporteDeImportacion', instead of an
                    ' executable and arguments.
                    Dim OpcionReporteId5 As Integer = menuBAL.CreateMenuOption(MenuReportesId, "Importaciones Realizadas", "", "REPORTE", ClsReporteBAL.GetId("ReporteDeImportacion"), CLS_Image.ConvertImageToByteArray(My.Resources.document_import, Imaging.ImageFormat.Png), "", _AssemblyName)
                    '------------------------------------------------------------------------------------------------------------

                    '-----MENU OTROS
                    'Procesos
                    Dim MenuProcesosId As Integer = menuBAL.CreateMenuItem(NewId, "Procesos", "", _AssemblyName)
                    Dim OpcionProcesoId As Integer = menuBAL.CreateMenuOption(MenuProcesosId, "Verificación de tablas", "", "EXE", String.Format("{0}", mDefaultFacturakExe), "&USR &PASS DCV", CLS_Image.ConvertImageToByteArray(My.Resources.Verification, Imaging.ImageFormat.Png), "", _AssemblyName)

                    '------------------------------------------------------------------------------------------------------------
                End If

            Catch ex As Exception
                ' The prefix names VerifyFacturakMenu, not this method. A failure midway keeps the
                ' items already created, and because the root then exists, the next run skips the
                ' block.
                Dim Message As String = String.Format("CLS_ChkValidaNet.VerifyFacturakMenu: {0}", ex.Message)
                Console.WriteLine(Message)
                Throw New Exception(Message)
            End Try

        End Sub

        ''' <summary>
        ''' Instala la libreria OpenSSL.
        ''' </summary>
        ''' <remarks></remarks>
        Private Shared Sub InstallOpenSSLLibrary()
            Try
                'Verifica que el ejecutable se encuentre instalado.
                If Not System.IO.File.Exists(OpenSSLExecutablePath) Then
                    'Si NO se encuentra instalado, entonces realiza la instalación correspondiente
                    Install(CppInstaller, "/verysilent")
                    ' The C++ runtime installer finishes before the OpenSSL installer starts,
                    ' because Install waits for each process to exit; both receive /verysilent.
                    Install(OpenSSLInstaller, "/verysilent")

                End If
            Catch ex As Exception
                ' A failure from Install arrives here already prefixed and gains a second prefix;
                ' ExecuteAssemblyBookStructure then adds a third.
                Dim Message As String = String.Format("CLS_eFacturacion.InstallOpenSSLLibrary: {0}", ex.Message)
                Console.WriteLine(Message)
                Throw New Exception(Message)
            End Try

        End Sub

        ''' <summary>
        ''' Realiza la instalación de la libreria de OpenSSL.
        ''' </summary>
        ''' <remarks></remarks>
        Private Shared Sub Install(InstallerFullPath As String, Parameters As String)
            Try
                'Si el instalador existe
                If System.IO.File.Exists(InstallerFullPath) Then


                    ' Using releases the Process object once the installer has exited or Start has
                    ' failed.
                    Using proc As New Process

                        Dim info As New ProcessStartInfo(InstallerFullPath, Parameters) 'TAMBIEN SE MANDAN LOS PARAMETROS
                        proc.StartInfo = info

                        proc.Start()
                        ' WaitForExit has no timeout, so setup and its wait form block until the
                        ' installer process ends.
                        proc.WaitForExit()

                    End Using
                Else
                    ' This Throw sits inside the Try, so the Catch below catches it and rethrows
                    ' it with the InstallerFullPath prefix.
                    Throw New Exception(String.Format("No fue posible encontrar el instalador del open SSL {0}", InstallerFullPath))
                End If


            Catch ex As Exception
                Dim Message As String = String.Format("CLS_eFacturacion.InstallerFullPath: {0}", ex.Message)
                Console.WriteLine(Message)
                Throw New Exception(Message)
            End Try

        End Sub


        ''' <summary>
        ''' Builds and registers the "ValInterna" stored procedure that validates one received
        ''' document. Any failure in here is rethrown, so setup reports it. Until a
        ''' procedure named "MetodoDePago" is saved, every run tries again.
        ''' </summary>
        Private Sub ValInterna()
            Try

                Dim objAccesoDatos As New CoreFoundation.eBook.BusinessLayer.InternalBooks.CLS_ProceduresDbBAL
                Dim objParam As New CoreFoundation.eBook.BusinessLayer.InternalBooks.CLS_ProgramParametersBAL

                Dim ProcedimientosBusquedaObject As New CLS_ProceduresDbInfo
                Dim ListParamBusquedaProcedimiento As New List(Of CLS_ProgramParametersInfo)
                Dim ListReportes As New List(Of CLS_ProceduresDbInfo)

                'Nombre único del SP
                ListReportes = objAccesoDatos.GetEntityLists("ValInterna")

                ' The script is built and saved only when no procedure under code ValInterna is
                ' named MetodoDePago, so changes to the script below never reach databases that
                ' already have that entry.
                If ListReportes.Where(Function(x) x.Name = "MetodoDePago").Count = 0 Then

                    Dim Script As String
                    ' The physical table names are resolved through CLS_MAESTRA, using the
                    ' connection string of a CLS_ListanegraBAL, and are concatenated directly into
                    ' the script text.
                    Dim objObjetos As New CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA With {.ConnectionString = (New CLS_ListanegraBAL).ConnectionString}
                    Dim CFDIMetodoPago As String = objObjetos.GetHeaderTableName("CFDIMetodoPago")
                    Dim eFact_ReceivedCFD As String = objObjetos.GetHeaderTableName("eFact_ReceivedCFD")

                    'val_interna_num_cta_Ord
                    Script = ""

                    ' MENSAJE is cleared first so the texts appended by the checks below describe
                    ' only this run; without it, repeated validation would stack the same
                    ' messages.
                    Script = Script + "UPDATE " + eFact_ReceivedCFD + " SET MENSAJE = '' WHERE NUM_DOC = @NUMDOC "

                    ' @VAL starts at 0; each failing check sets it to 1, and nothing resets it.
                    ' For VERSION 3.3 the marker is FORMAPAGO=, otherwise METODODEPAGO=". An
                    ' absent marker fails the check. Otherwise the text up to the next quote-space
                    ' is taken, with spaces, slashes, hyphens, dots and &QUOT; removed, and it
                    ' must be a CLAVE in EMETODODEPAGO.
                    Script = Script + "SET @VAL = 0 " +
                        "DECLARE @METODO AS INT " +
                        "SELECT @METODO = (CASE WHEN PATINDEX((CASE WHEN VERSION=3.3 THEN '%FORMAPAGO=%' ELSE '%METODODEPAGO=""%' END),A.CFDXML)<=0 THEN 1 WHEN REPLACE(REPLACE(REPLACE(REPLACE(REPLACE(SUBSTRING(RIGHT(A.CFDXML, LEN(A.CFDXML) - PATINDEX((CASE WHEN VERSION=3.3 THEN '%FORMAPAGO=%' ELSE '%METODODEPAGO=""%' END),A.CFDXML) - (CASE WHEN VERSION=3.3 THEN 10 ELSE 13 END)),0,PATINDEX('%"" %',RIGHT(A.CFDXML, LEN(A.CFDXML) - PATINDEX((CASE WHEN VERSION=3.3 THEN '%FORMAPAGO=%' ELSE '%METODODEPAGO=""%' END),A.CFDXML) - (CASE WHEN VERSION=3.3 THEN 10 ELSE 13 END)))), ' ',''),'/',''), '-',''), '.',''), '&QUOT;','') NOT IN (SELECT P.CLAVE FROM EMETODODEPAGO P) THEN 1 ELSE 0 END) FROM " + eFact_ReceivedCFD + " A WHERE NUM_DOC = @NUMDOC " +
                        "IF @METODO = 1 BEGIN UPDATE " + eFact_ReceivedCFD + " SET MENSAJE = MENSAJE + 'EL METODO DE PAGO NO SE ENCUENTRA EN LA LISTA DE METODOS PERMITIDOS.' WHERE NUM_DOC = @NUMDOC SET @VAL = 1 End "

                    'val_interna_sum_conceptos_Update
                    Script = Script + "DECLARE @XML AS XML, " +
                        "@HDOC AS INT, " +
                        "@SUM AS FLOAT, " +
                        "@SUB AS FLOAT, " +
                        "@IMPTRAS AS FLOAT, " +
                        "@IMPRET AS FLOAT, " +
                        "@DESC AS FLOAT, " +
                        "@TOT AS FLOAT " +
                        "SELECT @XML = (CASE WHEN SUBSTRING(CFDXML,38, LEN(CFDXML) - 37) LIKE 'STAN%' " +
                        "THEN SUBSTRING(REPLACE(REPLACE(REPLACE(REPLACE(REPLACE(REPLACE(REPLACE(REPLACE(REPLACE(REPLACE(REPLACE(REPLACE(REPLACE(REPLACE(REPLACE(REPLACE(CFDXML, 'Á', 'A'), 'É','E'), 'Í', 'I'), 'Ó', 'O'), 'Ú','U'), 'Á', 'A'), 'É','E'), 'Í', 'I'), 'Ó', 'O'), 'Ú','U'), 'Ñ', 'N'), 'Ñ','N'), '´', ''), ',', ''), CHAR(13), ''), CHAR(10), ''), 56, LEN(CFDXML) - 55) " +
                        "WHEN CFDXML LIKE '<?XML%' " +
                        "THEN SUBSTRING(REPLACE(REPLACE(REPLACE(REPLACE(REPLACE(REPLACE(REPLACE(REPLACE(REPLACE(REPLACE(REPLACE(REPLACE(REPLACE(REPLACE(REPLACE(REPLACE(CFDXML, 'Á', 'A'), 'É','E'), 'Í', 'I'), 'Ó', 'O'), 'Ú','U'), 'Á', 'A'), 'É','E'), 'Í', 'I'), 'Ó', 'O'), 'Ú','U'), 'Ñ', 'N'), 'Ñ','N'), '´', ''), ',', ''), CHAR(13), ''), CHAR(10), ''), 39, LEN(CFDXML) - 38) " +
                        "ELSE REPLACE(REPLACE(REPLACE(REPLACE(REPLACE(REPLACE(REPLACE(REPLACE(REPLACE(REPLACE(REPLACE(REPLACE(REPLACE(REPLACE(REPLACE(REPLACE(CFDXML, 'Á', 'A'), 'É','E'), 'Í', 'I'), 'Ó', 'O'), 'Ú','U'), 'Á', 'A'), 'É','E'), 'Í', 'I'), 'Ó', 'O'), 'Ú','U'), 'Ñ', 'N'), 'Ñ','N'), '´', ''), ',', ''), CHAR(13), ''), CHAR(10), '') END) " +
                        " FROM " + eFact_ReceivedCFD + " WHERE NUM_DOC = @NUMDOC "
                    ' @XML was built from CFDXML with accented vowels and Ñ replaced, the ´ mark,
                    ' commas, CR and LF removed, and a leading part cut in two cases. Dropping
                    ' commas turns an amount such as 1,234.50 into 1234.50 before conversion.
                    ' OPENXML without flags then yields the edge table, where an attribute's value
                    ' is a text node whose PARENTID is the attribute's ID.
                    Script = Script + "EXEC SP_XML_PREPAREDOCUMENT @HDOC OUTPUT, @XML "
                    ' Adds every text value whose parent is an IMPORTE node that itself sits
                    ' directly under a CONCEPTO node; when no such node exists, SUM returns NULL.
                    Script = Script + "SELECT @SUM = SUM(CONVERT(FLOAT, ISNULL(CONVERT(NVARCHAR(100), ISNULL(TEXT,'')), 0))) " +
                        "FROM OPENXML(@HDOC, '/*') WHERE PARENTID IN (SELECT A.ID FROM (SELECT ID, LOCALNAME FROM OPENXML(@HDOC, '/*') WHERE PARENTID IN (SELECT ID FROM OPENXML(@HDOC, '/*') WHERE LOCALNAME = 'CONCEPTO'))A WHERE A.LOCALNAME = 'IMPORTE') "
                    ' Each single-value read takes the text under a node with that local name;
                    ' when none is found, the variable keeps the NULL it was declared with.
                    Script = Script + "SELECT @SUB = CONVERT(FLOAT, ISNULL(CONVERT(NVARCHAR(100), ISNULL(TEXT,'')), 0)) " +
                        "FROM OPENXML(@HDOC, '/*') WHERE PARENTID IN (SELECT ID FROM OPENXML(@HDOC, '/*') WHERE LOCALNAME = 'SUBTOTAL') "
                    Script = Script + "SELECT @IMPTRAS = CONVERT(FLOAT, ISNULL(CONVERT(NVARCHAR(100), ISNULL(TEXT,'')), 0)) " +
                        "FROM OPENXML(@HDOC, '/*') WHERE PARENTID IN (SELECT ID FROM OPENXML(@HDOC, '/*') WHERE LOCALNAME = 'TOTALIMPUESTOSTRASLADADOS') "
                    Script = Script + "SELECT @IMPRET = CONVERT(FLOAT, ISNULL(CONVERT(NVARCHAR(100), ISNULL(TEXT,'')), 0)) " +
                        "FROM OPENXML(@HDOC, '/*') WHERE PARENTID IN (SELECT ID FROM OPENXML(@HDOC, '/*') WHERE LOCALNAME = 'TOTALIMPUESTOSRETENIDOS') "
                    ' PARENTID = 0 limits this to the DESCUENTO node directly under the root
                    ' element, so per-concept discounts stay out of @DESC.
                    Script = Script + "SELECT @DESC = CONVERT(FLOAT, ISNULL(CONVERT(NVARCHAR(100), ISNULL(TEXT,'')), 0)) " +
                        "FROM OPENXML(@HDOC, '/*') WHERE PARENTID IN (SELECT ID FROM OPENXML(@HDOC, '/*') WHERE LOCALNAME = 'DESCUENTO' AND PARENTID = 0) "
                    Script = Script + "SELECT @TOT = CONVERT(FLOAT, ISNULL(CONVERT(NVARCHAR(100), ISNULL(TEXT,'')), 0)) " +
                        "FROM OPENXML(@HDOC, '/*') WHERE PARENTID IN (SELECT ID FROM OPENXML(@HDOC, '/*') WHERE LOCALNAME = 'TOTAL') "

                    ' Concepts of 50.004 and 50.00 round to 100.00. A subtotal of 100.01 still
                    ' passes, since 100.00 equals 100.01 - 0.01, while 100.02 fails. A NULL @SUM
                    ' or @SUB makes every comparison unknown, so the ELSE branch flags the
                    ' document.
                    Script = Script + "IF (ROUND(@SUM,2) = ROUND(@SUB,2)) OR (ROUND(@SUM,2) = ROUND((ROUND(@SUB,2) + 0.01),2)) OR (ROUND(@SUM,2) = ROUND((ROUND(@SUB,2) - 0.01),2)) BEGIN SET @VAL = @VAL END ELSE BEGIN UPDATE " + eFact_ReceivedCFD + " SET MENSAJE = MENSAJE + ' LA SUMA DE CONCEPTOS ES DIFERENTE AL SUBTOTAL.' WHERE NUM_DOC = @NUMDOC SET @VAL = 1 END "
                    ' This check has no tolerance: a subtotal of 100.00 plus transferred taxes of
                    ' 16.00, less withholdings and discount of 0, gives 116.00, which must equal
                    ' ROUND(@TOT,2) exactly. Missing taxes, discount or total count as 0. A NULL
                    ' subtotal makes the left side NULL, so this IF is false, but the check above
                    ' already flags that case.
                    Script = Script + "IF ROUND((ROUND(@SUB,2) + ROUND(ISNULL(@IMPTRAS,0),2) - ROUND(ISNULL(@IMPRET,0),2) - ROUND(ISNULL(@DESC,0),2)),2) != (ROUND(ISNULL(@TOT,0),2)) BEGIN UPDATE " + eFact_ReceivedCFD + " SET MENSAJE = MENSAJE + ' LA SUMA DE SUBTOTAL, IMPUESTOS Y DESCUENTO ES DIFERENTE AL TOTAL.' WHERE NUM_DOC = @NUMDOC SET @VAL = 1 END "

                    ' Releases the handle that SP_XML_PREPAREDOCUMENT created above.
                    Script = Script + "EXEC SP_XML_REMOVEDOCUMENT @HDOC "

                    'Procedimientos Almacenados.
                    Dim ProcedimientoBusqueda As New CLS_ProceduresDbInfo 'objeto del procedimiento almacenado
                    ' Code and Name must stay equal to the values the lookup at the top of this
                    ' method searches for; otherwise every run saves another copy.
                    ProcedimientoBusqueda.Code = "ValInterna"
                    ProcedimientoBusqueda.Description = "Validacion interna para validanet"
                    ProcedimientoBusqueda.Name = "MetodoDePago"
                    ProcedimientoBusqueda.StoredProcedure = Script
                    ' Save returns the new procedure id, and both parameter rows reference it
                    ' through ProcedureId.
                    Dim result_ProcedureId As Integer = objAccesoDatos.Save(ProcedimientoBusqueda)
                    Dim result_ParameterId As Integer = 0

                    'Parámetros del Procedimiento.
                    result_ParameterId = objParam.Save(New CLS_ProgramParametersInfo With {.ProcedureId = result_ProcedureId, .Name = "@NUMDOC", .Description = "ID", .FieldType = "NUMERO", .Comparator = "=", .DefaultValue = "", .Type = "ENTRADA", .EnvironmentVariable = False, .Mandatory = False, .Read_Only = False})
                    ' @NUMDOC selects the received document by NUM_DOC; @VAL ends as 0 when every
                    ' check passed and as 1 otherwise.
                    result_ParameterId = objParam.Save(New CLS_ProgramParametersInfo With {.ProcedureId = result_ProcedureId, .Name = "@VAL", .Description = "Valor", .FieldType = "TEXTO", .Comparator = "=", .DefaultValue = "", .Type = "SALIDA", .EnvironmentVariable = False, .Mandatory = False, .Read_Only = False})

                    ProcedimientosBusquedaObject = objAccesoDatos.GetEntityObjects(result_ProcedureId)
                    ListParamBusquedaProcedimiento = objParam.GetEntityObjectsList(result_ParameterId)

                    ' The procedure is reloaded by its saved id, and that stored object, not the
                    ' one built above, is passed to UpdateBaseStoredProcedure.
                    objAccesoDatos.UpdateBaseStoredProcedure(ProcedimientosBusquedaObject)

                End If
            Catch ex As Exception
                ' Because this rethrows, the steps after ValInterna in
                ' ExecuteAssemblyBookStructure (numeric-string function, form configuration and
                ' payment setup) do not run when it fails.
                Dim Message As String = String.Format("CLS_ChkValidaNet.ValInterna: {0}", ex.Message)
                Console.WriteLine(Message)
                Throw New Exception(Message)
            End Try
        End Sub

    End Class

End Namespace
