' Sets up the ValidaNET program's database objects, default data, menus and ribbon inside one set
' of connections, and describes which book structures the program contributes.
' ExecuteAssemblyBookStructure opens CLS_CHKConnections and publishes them through
' DataAccess.SqlHelper.CHKConnections. It then runs a fixed sequence of schema checks,
' default-data steps, menu, ribbon, reference and report setup, committing once at the end or
' rolling back when an exception reaches its Catch. The private helpers CreateAllMenuIntegrador,
' CreateFavoritesRibbonConfiguration and InitializeDataStructure each look for an existing marker
' record first and create their records only when it is missing, so repeated runs skip them.
' GetDefaultBookStruct and the GetAssembly overrides supply the ordered structure list and
' identity values requested through the CLS_AssemblyStructure base class.
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.InternalBooks
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.Estuder
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.InternalBooks
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.MenuIntegrador
Imports LORVAVEX.MINETRA.Satelites.Facturak
Imports LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer
Imports LORVAVEX.EVRERA
Imports LORVAVEX.EVRERA.Clases
Imports System.IO
Imports System.Text

Namespace BusinessLayer.AssemblyStructures
    ''' <summary>
    ''' Overrides the CLS_AssemblyStructure members to supply ValidaNET's setup routine, its
    ''' identity strings and icon, and its default book list.
    ''' </summary>
    Public Class CLS_ChkValidaNet
        Inherits CLS_AssemblyStructure

        ''' <summary>
        ''' No statement sets a return value, so every path that finishes yields the Integer default
        ''' 0. Callers learn of a failure only through a thrown exception whose message starts with
        ''' 'Error '.
        ''' </summary>
        Public Overrides Function ExecuteAssemblyBookStructure() As Integer
            ' Declared outside the Try so that the Catch can still reach it for rollback. It stays
            ' Nothing if the constructor throws, and the Catch tests for that.
            Dim CHKCon As LORVAVEX.EVRERA.Clases.CLS_CHKConnections = Nothing
            Try
                CHKCon = New LORVAVEX.EVRERA.Clases.CLS_CHKConnections()
                ' The reflection check below reads this object's property values after this call
                ' has run.
                CHKCon.StartConnectionsAndTransactions()

                'Revisa si se inicializaron las conecciones para efectos de SQL Server
                If CHKCon.GetType().GetProperties().All(
                Function(argpro As Reflection.PropertyInfo)
                    ' Enumerable.All is True when every public property is Nothing, and also when
                    ' the type has no public properties at all. Either case skips all setup.
                    Return argpro.GetValue(CHKCon) Is Nothing
                End Function) Then
                    ' Jumping to EndModule leaves the Try, so the Finally still closes the splash
                    ' screen, but neither CloseWithCommit nor CloseWithRollBack runs on this path.
                    GoTo EndModule
                End If

                'ASIGNA LAS CONEXIONES ACTIVAS.
                DataAccess.SqlHelper.CHKConnections = CHKCon

                'VERIFICA LA ESTRUCTURA DE LA BASE DE DATOS DE ESTUDER.
                VerifyEstuderStructure()

                'INICIALIZA LA ESTRUCTURA DE TABLAS DEL SISTEMA.
                MyBase.ExecuteAssemblyBookStructure()

                'VERIFICA LA EXISTENCIA DEL PAQUETE EN BASE DE DATOS.
                MOD_Funciones.VerifyDataBase()

                'VERIFICAR ESQUEMA DE CERTIFICADOS
                Dim CLS_CertificadoBAL As New CLS_CertificadoBAL()
                ' The locals in this method share the names of their classes. From here on, a call
                ' such as CLS_TipoComprobanteBAL.VerifyDefaultCFDTypes goes through the instance
                ' created just above rather than through the type.
                CLS_CertificadoBAL.AlterTableCertificateTable()

                'VERIFICAR ESQUEMA DE TIPO COMPROBANTES
                Dim CLS_TipoComprobanteBAL As New CLS_TipoComprobanteBAL()
                ' The same instance is used again further down for VerifyDefaultCFDTypes, after
                ' the country and currency data steps.
                CLS_TipoComprobanteBAL.AlterTableFieldReport()

                'VERIFICAR ESQUEMA DE PLANTILLAS DE IMPRESION
                Dim CLS_PrintTemplateBAL As New CLS_PrintTemplateBAL()
                CLS_PrintTemplateBAL.AlterTableFieldTemplate()

                'VERIFICAR ESQUEMA DE TABLA DE COMPROBANTES RECIBIDOS
                Dim CLS_Dao As New LORVAVEX.MINETRA.Satelites.Facturak.DataLayer.CLS_ReceivedComprobanteDAO()
                ' These four schema alterations follow MyBase.ExecuteAssemblyBookStructure, so the
                ' default-data steps below run only after all four have succeeded.
                CLS_Dao.AlterTableFieldFolioNumber()

                'GENERA PAISES DE DEFAULT
                DefaultBooks.Country.VerifyCountryData()

                'GENERA DATOS DE MONEDAS
                DefaultBooks.CLS_Currency.VerifyData()

                'GENERA TIPOS DE CFD
                CLS_TipoComprobanteBAL.VerifyDefaultCFDTypes()

                'GENERA TEMPLATES DE MENSAJES POR DEFAULT
                CLS_MailTemplateBAL.VerifyDefaultTemplatesCfg()

                'GENERA CLIENTES POR DEFAULT
                CLS_ClienteBAL.VerifyDefaultClients()

                'Crea el integrador por default
                Dim default_Supplier As New DefaultBooks.CLS_SupplierBAL()
                ' Like every step in this sequence, an exception here goes to the Catch, which
                ' rolls back everything done so far.
                default_Supplier.GetOrCreateDefaultIntegrador()


                'ACTUALIZAR PROCEDIMIENTOS ALMACENADOS
                Dim CLS_BasicReportsBAL As New CLS_BasicReportsBAL()
                'Actualización para el Reporte GetCFDI
                CLS_BasicReportsBAL.VerifyGetCFDIProcedure()
                'Actualización para el Reporte GetCFDIRecibido
                CLS_BasicReportsBAL.VerifyGetCFDIRecibidoProcedure()


                'ACTUALIZAR TABLAS Y STORED PROCEDURES DE COMPROBANTES RECIBIDOS
                Dim CLS_ReceivedComprobanteBAL As New CLS_ReceivedComprobanteBAL()
                'VERIFICAR FILAS DE DOCUMENTOS RECIBIDOS
                CLS_ReceivedComprobanteBAL.VerifyReceivedCFDRows(True)
                'CREAR VISTA DE DATOS EXTRAS DE COMPROBANTES RECIBIDOS
                CLS_ReceivedComprobanteBAL.CreateRecividasDatosExtraView()
                'CREAR COLUMNAS DE TABLAS DE COMPROBANTES RECIBIDOS
                CLS_ReceivedComprobanteBAL.Addcolumns()

                'ASIGNAR SERIE PARA COMPROBANTES TIPO RECPAG
                CLS_ReceivedComprobanteBAL.VerifySerieRECPAG()

                'GENERAR MENU PRINCIPAL
                CreateAllMenuIntegrador()

                'GENERAR LISTA DE FAVORITOS
                CreateFavoritesRibbonConfiguration()

                'REFERENCIAS A PROGRAMA DE ORIGEN
                DefaultRefences()

                'INSTALA IMAGEN DE FONDO PARA EL FORMULARIO MDI.
                Dim clientConfig As New CoreFoundation.Estuder.BusinessLayer.CLS_ClientConfiguration()
                ' The background image is installed under the application title taken from
                ' My.Application.Info.
                clientConfig.InstallBackgroundImage(My.Application.Info.Title)

                'Crea los permisos de ValidaNET
                Dim CLS_Permission As New CLS_PermissionBAL()
                CLS_Permission.VerifyValidaNETPermissions()

                'EXECUTE ACTIONS FOR DIGITIZER MODULE.
                Dim objDigitizer As New CLS_Digitalizador("ValidaNET")
                ' The digitizer module runs its own ExecuteAssemblyBookStructure under the program
                ' name 'ValidaNET' while this method's connections are still open.
                objDigitizer.ExecuteAssemblyBookStructure()

                'EXECUTE ACTIONS FOR SIGNATURE CICLE OF THE RECEIVER.
                CLS_ReceivedComprobanteBAL.VerificaCicloDeFirmas()

                'Valores por defecto para la cuenta
                Dim CLS_CuentaPagoBAL As New CoreFoundation.eBook.BusinessLayer.Facturak.CLS_CuentaPagoBAL()
                ' The value returned by GetDefaultData is not used here.
                CLS_CuentaPagoBAL.GetDefaultData()

                'EXECUTE ACTIONS FOR ESTATUS PAGADO.
                Dim entBAL As New ClS_EstatusPagadoBAL
                entBAL.InstallDefaultValues()

                'INICIALIZA LA ESTRUCTURA DE DATOS DEL SISTEMA.
                InitializeDataStructure()

                'ASSIGN A DEFAULT VALUE FOR THE RECEIVED DOCUMENTS FORM.
                Dim objServiceReferences As New CLS_DigitalDocumentsBAL()
                objServiceReferences.CreatefGetNumericValueString()

                'ASSIGN A DEFAULT VALUE FOR THE FORM CONFIGURATION OPTIONS.
                Dim objFormularioBAL As New CLS_Configurar_Formulario_BAL()
                objFormularioBAL.InstallDefaultValues()

                'VERIFICAR TIPO DE BUSQUEDA DEFAULT EN DOCUMENTOS RECIBIDOS
                Dim objCFDBAL As New Facturak.BusinessLayer.CLS_ComprobanteBAL()
                objFormularioBAL.ValidarTipoBusquedaDefaultRecibidos()

                'AGREGAR ID DE IMPRESION PARA DOCUMENTO TIPO PAGOS RECIBIDOS
                Dim ComplementoBAL As New Facturak.BusinessLayer.Complementos.CLS_RecepcionPagosBAL()
                ComplementoBAL.GetReportePAGRec()

                'ACTUALIZAR REPORTES DE PAGOS
                Dim objCFDIPagos As New Facturak.BusinessLayer.Complementos.CLS_RecepcionPagosBAL()
                objCFDIPagos.RepSubPagosRecibidos()
                ' After these two report updates, GetOrCreateSubsetPagosRecibidos returns an info
                ' object. AddBotonesVisualesToSubsetPagosRecibidos needs that object's Id, so the
                ' subset call must come before the buttons call.
                objCFDIPagos.RepSubFacPagosRecibidos()
                'CREAR O OBTENER SUBSET DE PAGOS RECIBIDOS
                Dim subsetPagosRecibidosInfo = objCFDIPagos.GetOrCreateSubsetPagosRecibidos()
                'AGREGAR LOS NODOS DE LOS BOTONES VISUALES EN EL SUBSET DE PAGOS RECIBIDOS
                objCFDIPagos.AddBotonesVisualesToSubsetPagosRecibidos(subsetPagosRecibidosInfo.Id)

                'AGREGAR UNA PLANTILLA DE CORREO PARA LOS DOCUMENTOS TIPO 'RECIBIDOS'
                CLS_ReceivedComprobanteBAL.VerifyMailTemplate()

                ' This single commit covers every step above, and any exception reaching the Catch
                ' rolls back instead. CreateFavoritesRibbonConfiguration catches its own errors,
                ' so a failure inside it does not stop this commit.
                CHKCon.CloseWithCommit()
            Catch ex As Exception
                ' SqlHelper.CHKConnections is set only after the reflection check passes, so an
                ' exception raised before that point skips the rollback unless the shared property
                ' already holds a value. The CHKCon test covers a failure in the constructor
                ' itself.
                If DataAccess.SqlHelper.CHKConnections IsNot Nothing AndAlso CHKCon IsNot Nothing Then
                    CHKCon.CloseWithRollBack()
                End If

                ' The rethrown exception carries only the original message with 'Error ' in front,
                ' not the original exception object. For example, a failure reading 'Timeout'
                ' surfaces as 'Error Timeout'.
                Dim msgerror = String.Format("Error {0}", ex.Message)
                Console.WriteLine(msgerror)
                Throw New Exception(msgerror)
            Finally
                'Close SplashScreen
                If DevExpress.XtraSplashScreen.SplashScreenManager.Default IsNot Nothing Then
                    ' Runs on success, on failure and on the EndModule jump. It closes the splash
                    ' form only when a default manager exists and its form is showing.
                    If DevExpress.XtraSplashScreen.SplashScreenManager.Default.IsSplashFormVisible Then
                        DevExpress.XtraSplashScreen.SplashScreenManager.CloseForm()
                    End If
                End If
            End Try
' Target of the jump taken when every connection property is Nothing. The function then ends and
' returns 0.
EndModule:
        End Function

        ''' <summary>
        ''' Description and name both return the same literal that this class passes as the program
        ''' code everywhere else.
        ''' </summary>
        Public Overrides Function GetAssemblyDescription() As String
            Return "ValidaNET"
        End Function

        Public Overrides Function GetAssemblyName() As String
            Return "ValidaNET"
        End Function

        ''' <summary>
        ''' The icon is read from the project's embedded resources.
        ''' </summary>
        Public Overrides Function GetAssemblyIcon() As Image
            Return My.Resources.ValidaNET
        End Function

        Public Overrides Function GetAssemblyUrl() As String
            Return "http://www.software-vendor.example"
        End Function
        ''' <summary>
        ''' Builds a fixed, ordered list of 34 book structures, one per Add call, each taken from a
        ''' newly created BAL. Most calls pass the program code 'ValidaNET', while the
        ''' tipo-operación, forma-de-pago and método-de-pago structures take no argument.
        ''' </summary>
        Public Overrides Function GetDefaultBookStruct() As List(Of CLS_BookStructure)
            Try
                Dim oBS As New List(Of CLS_BookStructure)
                oBS.Add((New DefaultBooks.CLS_CompaniaBAL).GetCompanyInfoBookStructure("ValidaNET"))
                oBS.Add((New CLS_TipoComprobanteBAL).GetTipoOperacionBookStructure())
                oBS.Add((New Facturak.BusinessLayer.CLS_SucursalBAL).GetSucursalesBookStructure("ValidaNET"))
                oBS.Add((New CLS_CertificadoBAL).GetCertificateBookStructure("ValidaNET"))
                oBS.Add((New Facturak.BusinessLayer.CLS_SerieBAL).GetSeriesBookStructure("ValidaNET"))
                oBS.Add((New Facturak.BusinessLayer.CLS_MailTemplateBAL).GetEmailBookStructure("ValidaNET"))
                oBS.Add((New CLS_ProductoBAL).GetProductsBookStructure("ValidaNET"))
                oBS.Add((New CLS_CatalogosBAL).GetFormaPagoBookStructure)
                oBS.Add((New CLS_CatalogosBAL).GetMetodoPagoBookStructure)
                oBS.Add(New CLS_PrintTemplateBAL().GetPrintTemplatesBookStructure("ValidaNET"))
                oBS.Add(New CLS_PrintRuleBAL().GetPrintRulesBookStructure("ValidaNET"))
                oBS.Add(New CLS_ConfiguracionBAL().GetBookStructure("ValidaNET"))
                oBS.Add(New Facturak.BusinessLayer.CLS_GeneralConfigBAL().GetBookStructure("ValidaNET"))
                oBS.Add(New DefaultBooks.Country().GetBookStructure("ValidaNET"))
                oBS.Add(New DefaultBooks.State().GetBookStructure("ValidaNET"))
                oBS.Add(New DefaultBooks.CLS_Currency().GetBookStructure("ValidaNET"))
                oBS.Add(New DefaultBooks.Client().GetClientsBookStructure("ValidaNET"))
                oBS.Add(New DefaultBooks.CLS_ProductBAL().GetBookStructure("ValidaNET"))
                oBS.Add(New DefaultBooks.CLS_SupplierBAL().GetBookStructure("ValidaNET"))
                ' CLS_SupplierBAL contributes two entries, one from GetBookStructure and one from
                ' GetBookStructureSupplierUsers, each from its own instance.
                oBS.Add(New DefaultBooks.CLS_SupplierBAL().GetBookStructureSupplierUsers("ValidaNET"))
                oBS.Add(New Interfaces.CLS_InterfaseBetaConfigBAL().GetBookStructure("ValidaNET"))
                oBS.Add(New CLS_RequestTemplateBAL().GetBookStructure("ValidaNET"))
                oBS.Add(New CoreFoundation.eBook.BusinessLayer.Facturak.CLS_CuentaPagoBAL().GetBookStructure("ValidaNET"))
                oBS.Add(New Facturak.BusinessLayer.Clientes.ValroNor.CLS_Bitacora_CFDI_BAL().GetBookStructure("ValidaNET"))

                Dim estatusPagadoBal = New ClS_EstatusPagadoBAL
                oBS.Add(estatusPagadoBal.GetEstatusPagadoBookStructure("ValidaNET"))

                Dim historialEstatusPagadoBAL = New CLS_HistorialEstatusPagadoBAL()
                oBS.Add(historialEstatusPagadoBAL.GetBookStructure("ValidaNET"))

                Dim objFormularioBAL As New CLS_Configurar_Formulario_BAL()
                oBS.Add(objFormularioBAL.GetConf_FormularioBookStructure("ValidaNET"))

                Dim objCFDIrecepcionPagosBAL As New Facturak.BusinessLayer.Complementos.CLS_RecepcionPagosBAL()
                'DOCUMENTO PARA CFDI PAGOS
                oBS.Add(objCFDIrecepcionPagosBAL.GetBookStructure("ValidaNET"))
                ' The payment-receipt BAL supplies six entries from its numbered GetBookStructure
                ' methods, added in numeric order after the unnumbered one.
                oBS.Add(objCFDIrecepcionPagosBAL.GetBookStructure2("ValidaNET"))
                oBS.Add(objCFDIrecepcionPagosBAL.GetBookStructure3("ValidaNET"))
                oBS.Add(objCFDIrecepcionPagosBAL.GetBookStructure4("ValidaNET"))
                oBS.Add(objCFDIrecepcionPagosBAL.GetBookStructure5("ValidaNET"))
                oBS.Add(objCFDIrecepcionPagosBAL.GetBookStructure6("ValidaNET"))

                '01.- BAL PARA DOCUMENTO TIPO - USURIO AGRUPACIÓN
                Dim objUsuarioAgrupacionBAL As New Facturak.BusinessLayer.CLS_UsuarioAgrupacion_BAL()
                oBS.Add(objUsuarioAgrupacionBAL.GetBookStructure("ValidaNET"))


                ' The list is returned only if every BAL call succeeded. Any exception discards
                ' the partial list and surfaces as a wrapped 'Error ' exception.
                Return oBS
            Catch ex As Exception
                Dim msgerror = String.Format("Error {0}", ex.Message)
                Console.WriteLine(msgerror)
                Throw New Exception(msgerror)
            End Try
        End Function

#Region "Menu y Configs default"
        ''' <summary>
        ''' Builds the default 'Favoritos' ribbon tree once: a root node, a 'Menu principal' node
        ''' under it, and up to four favourite items under that node.
        ''' </summary>
        Private Sub CreateFavoritesRibbonConfiguration()
            Dim ribbonConfigBAL As New CoreFoundation.Estuder.BusinessLayer.CLS_RibbonConfiguration()
            ' The table is read before the Try, so an error from GetSimpleTable is not shown in a
            ' message box. It propagates to ExecuteAssemblyBookStructure's Catch, unlike errors
            ' inside the Try.
            Dim rbcTable = ribbonConfigBAL.GetSimpleTable()

            Dim parentId As Integer
            Dim entConfig As CoreFoundation.Estuder.EntityObjects.CLS_RibbonConfigurationInfo

            Try
                ' Any row described 'Favoritos' marks the tree as already built, and then the
                ' whole block is skipped, leaving existing ribbon rows unchanged.
                If rbcTable.Select("Descripcion='Favoritos'").Length <= 0 Then
                    entConfig = New CoreFoundation.Estuder.EntityObjects.CLS_RibbonConfigurationInfo()
                    entConfig.Descripcion = "Favoritos"
                    entConfig.ParentId = 0
                    entConfig.Order = 0
                    entConfig.ItemType = 0

                    entConfig.ProgramCode = "ValidaNET"
                    ' InsertParent returns the new node's id, which becomes the ParentId of the
                    ' 'Menu principal' node created next.
                    parentId = ribbonConfigBAL.InsertParent(entConfig)

                    entConfig = New CoreFoundation.Estuder.EntityObjects.CLS_RibbonConfigurationInfo()
                    entConfig.Descripcion = "Menu principal"
                    entConfig.ParentId = parentId
                    entConfig.Order = 0
                    entConfig.ItemType = 1

                    entConfig.ProgramCode = "ValidaNET"
                    ' parentId is overwritten with the 'Menu principal' id, so every favourite
                    ' below hangs under that node and not directly under 'Favoritos'.
                    parentId = ribbonConfigBAL.InsertParent(entConfig)

                    '01.- AGREGAR FAVORITOS POR DEFAULT

                    Dim lstDefaultItems As New List(Of String)
                    ' These four names match the option names that CreateAllMenuIntegrador creates
                    ' under 'Funcionalidad extendida', and ExecuteAssemblyBookStructure calls that
                    ' method before this one.
                    lstDefaultItems.Add("Documentos recibidos")
                    lstDefaultItems.Add("Cuentas")
                    lstDefaultItems.Add("Meta Datos")
                    lstDefaultItems.Add("Configuración de formularios")

                    ' The option table is loaded once and then filtered for each item with
                    ' DataTable.Select.
                    Dim optionsMenu = ribbonConfigBAL.GetOptionMenu()

                    For Each itemName In lstDefaultItems
                        entConfig = New CoreFoundation.Estuder.EntityObjects.CLS_RibbonConfigurationInfo()

                        ' An item with no option of exactly this menu_opciones text is skipped.
                        Dim menuRows = optionsMenu.Select(String.Format("menu_opciones='{0}'", itemName))
                        If menuRows.Length = 0 Then Continue For
                        ' Only the first matching row is used: column 0 gives the option id and
                        ' column 1 the description stored on the ribbon item. For example, a match
                        ' (17, 'Cuentas') inserts a child with MenuOptionId 17 and Descripcion
                        ' 'Cuentas' under 'Menu principal'.
                        Dim menuItem = DirectCast(menuRows.GetValue(0), DataRow)
                        Dim menuOptionId = CInt(menuItem(0))
                        Dim menuDescription = CType(menuItem(1), String)

                        entConfig.Descripcion = menuDescription
                        entConfig.ItemType = 2
                        entConfig.MenuOptionId = menuOptionId
                        entConfig.Order = 0
                        entConfig.ParentId = parentId

                        entConfig.ProgramCode = "ValidaNET"
                        ribbonConfigBAL.InsertChild(entConfig)
                    Next

                End If
            Catch ex As Exception
                ' Because the error is not rethrown, any nodes already inserted remain. A later
                ' run then finds 'Favoritos' and skips the whole block.
                MessageBox.Show(ex.Message, "ValidaNET", MessageBoxButtons.OK, MessageBoxIcon.Information)
            End Try
        End Sub

        ''' <summary>
        ''' Verifica la estructura de la base de datos de Estuder
        ''' </summary>
        Private Sub VerifyEstuderStructure()
            Try
                ' Runs against [GLOBAL].CONFIG.EstuderConnectionString. Any failure is rethrown
                ' with a message naming Estuder and ValidaNET, and the caller wraps it again with
                ' 'Error '.
                DataAccess.SqlHelper.ExecuteNonQuery("", [GLOBAL].CONFIG.EstuderConnectionString)
            Catch ex As Exception
                Throw New Exception(String.Format("Error al verificar la estructura de Estuder [ValidaNET] --> {0}", ex.Message))
            End Try
        End Sub

        ''' <summary>
        ''' Creates the ValidaNET menu tree only when the program has no root menu entry, then calls
        ''' VerifyReportsLibrary on every run, whether the tree was created or not.
        ''' </summary>
        Private Sub CreateAllMenuIntegrador()
            Try
                Dim MenuInfo As New CoreFoundation.Estuder.EntityObjects.CLS_MenuInfo
                MenuInfo.ProgramCode = "ValidaNET"
                MenuInfo.ParentId = 0

                Dim MENUBAL As New CoreFoundation.Estuder.BusinessLayer.CLS_MENU

                ' The lookup filters by program code and ParentId 0, so any existing root entry
                ' for 'ValidaNET' blocks re-creation of the whole tree, even when some branches
                ' are absent.
                Dim MenuInfoCollection = MENUBAL.FindBy(MenuInfo)

                If MenuInfoCollection Is Nothing OrElse MenuInfoCollection.Count = 0 Then
                    ' CreateMenuItem returns the new item's id, which the following items use as
                    ' their parent. The result is a root with Reportes estándares (holding CFDIs
                    ' electrónicos, Estadísticas and Actualizar librerías), plus Sincronizar con
                    ' el SAT, Consultas internas and Lista negra de receptores directly under the
                    ' root.
                    Dim ConsultasId = MENUBAL.CreateMenuItem(0, "ValidaNET", String.Empty, "ValidaNET")

                    Dim libroID As New CoreFoundation.eBook.BusinessLayer.CLS_Book()
                    Dim rptconsultasBAL As New CoreFoundation.eBook.BusinessLayer.CLS_ReportBAL()

                    Dim ReportesID = MENUBAL.CreateMenuItem(ConsultasId, "Reportes estándares", String.Empty, "ValidaNET")
                    Dim ListadosID = MENUBAL.CreateMenuItem(ReportesID, "CFDIs electrónicos", String.Empty, "ValidaNET")

                    ' Most options use this overload, which takes a query string of the form
                    ' Consulta['GetCFDI'], a description and a PNG icon converted to a byte array.
                    MENUBAL.CreateMenuOption(ListadosID, "Todos mis CFDIs electrónicos", String.Empty, "ValidaNET", String.Format("Consulta['{0}']", "GetCFDI"), "Todos mis CFD electrónicos", Procnasa.BusinessLayer.CLS_Image.ConvertImageToByteArray(My.Resources.Facturak, System.Drawing.Imaging.ImageFormat.Png), String.Empty, "ValidaNET")
                    MENUBAL.CreateMenuOption(ListadosID, "Todos mis CFDIs electrónicos recibidos", String.Empty, "ValidaNET", String.Format("Consulta['{0}']", "GetCFDI"), "Todos mis CFD electrónicos en estatus recibidos", Procnasa.BusinessLayer.CLS_Image.ConvertImageToByteArray(My.Resources.Facturak_LOGO, System.Drawing.Imaging.ImageFormat.Png), String.Empty, "ValidaNET")

                    Dim Estadisticas = MENUBAL.CreateMenuItem(ReportesID, "Estadísticas", String.Empty, "ValidaNET")
                    MENUBAL.CreateMenuOption(Estadisticas, "Montos", String.Empty, "ValidaNET", String.Format("Consulta['{0}']", "GetCFDI"), "Resumen de montos facturados", Procnasa.BusinessLayer.CLS_Image.ConvertImageToByteArray(My.Resources.Facturak, System.Drawing.Imaging.ImageFormat.Png), String.Empty, "ValidaNET")
                    MENUBAL.CreateMenuOption(Estadisticas, "Todos mis CFDIs electrónicos recibidos", String.Empty, "ValidaNET", String.Format("Consulta['{0}']", "GetCFDI"), "Todos mis CFD electrónicos en estatus recibidos", Procnasa.BusinessLayer.CLS_Image.ConvertImageToByteArray(My.Resources.Facturak_LOGO, System.Drawing.Imaging.ImageFormat.Png), String.Empty, "ValidaNET")
                    MENUBAL.CreateMenuOption(Estadisticas, "CFDIs electrónicos por cliente", String.Empty, "ValidaNET", String.Format("Consulta['{0}']", "GetCFDI"), "Resumen de CFDIs electrónicos agrupados por Cliente", Procnasa.BusinessLayer.CLS_Image.ConvertImageToByteArray(My.Resources.Clientes, System.Drawing.Imaging.ImageFormat.Png), String.Empty, "ValidaNET")
                    MENUBAL.CreateMenuOption(Estadisticas, "Montos CFDIs electrónicos recibidos", String.Empty, "ValidaNET", String.Format("Consulta['{0}']", "GetCFDI"), "Resumen de montos de CFDIs electrónicos recibidos", Procnasa.BusinessLayer.CLS_Image.ConvertImageToByteArray(My.Resources.RecepcionXML, System.Drawing.Imaging.ImageFormat.Png), String.Empty, "ValidaNET")
                    MENUBAL.CreateMenuOption(Estadisticas, "SAT - Descargar listas negras", String.Empty, "ValidaNET", String.Format("Consulta['{0}']", "GetCFDI"), "SAT - Descargar listas negras", Procnasa.BusinessLayer.CLS_Image.ConvertImageToByteArray(My.Resources.Consultas, System.Drawing.Imaging.ImageFormat.Png), String.Empty, "ValidaNET")

                    Dim ActualizarID = MENUBAL.CreateMenuItem(ReportesID, "Actualizar librerías", String.Empty, "ValidaNET")
                    MENUBAL.CreateMenuOption(ActualizarID, "Cancelaciones pendientes", String.Empty, "ValidaNET", String.Format("Consulta['{0}']", "GetCFDI"), "Cancelaciones pendientes", Procnasa.BusinessLayer.CLS_Image.ConvertImageToByteArray(My.Resources.RecepcionXML, System.Drawing.Imaging.ImageFormat.Png), String.Empty, "ValidaNET")

                    Dim SincronizarID = MENUBAL.CreateMenuItem(ConsultasId, "Sincronizar con el SAT", String.Empty, "ValidaNET")

                    Dim IdInterfaseBeta As New CoreFoundation.eBook.BusinessLayer.InternalBooks.CLS_IntegradorConfigBAL()
                    ' The 'SecIntegrador' id is fetched before the items are created, so the
                    ' 'Documentos recibidos' option can use the overload that takes an id in place
                    ' of a query string and description.
                    Dim valor As Integer = IdInterfaseBeta.GetId("SecIntegrador")

                    Dim ID = MENUBAL.CreateMenuItem(SincronizarID, "Funcionalidad extendida", String.Empty, "ValidaNET")
                    MENUBAL.CreateMenuOption(ID, "Documentos recibidos", String.Empty, "ValidaNET", valor, Procnasa.BusinessLayer.CLS_Image.ConvertImageToByteArray(My.Resources.Satelites_UC, System.Drawing.Imaging.ImageFormat.Png), String.Empty, "ValidaNET")
                    MENUBAL.CreateMenuOption(ID, "Cuentas", String.Empty, "ValidaNET", String.Format("Consulta['{0}']", "GetCFDI"), "SAT - Buscar documentos", Procnasa.BusinessLayer.CLS_Image.ConvertImageToByteArray(My.Resources.Consultas_Internas, System.Drawing.Imaging.ImageFormat.Png), String.Empty, "ValidaNET")
                    MENUBAL.CreateMenuOption(ID, "Meta Datos", String.Empty, "ValidaNET", String.Format("Consulta['{0}']", "GetCFDI"), "SAT - Descargar documentos", Procnasa.BusinessLayer.CLS_Image.ConvertImageToByteArray(My.Resources.Comprobantes2, System.Drawing.Imaging.ImageFormat.Png), String.Empty, "ValidaNET")
                    MENUBAL.CreateMenuOption(ID, "Configuración de formularios", String.Empty, "ValidaNET", String.Format("Consulta['{0}']", "GetCFDI"), "SAT - Descargar metadatos", Procnasa.BusinessLayer.CLS_Image.ConvertImageToByteArray(My.Resources.Recepcion, System.Drawing.Imaging.ImageFormat.Png), String.Empty, "ValidaNET")

                    Dim Validasat = MENUBAL.CreateMenuItem(ConsultasId, "Consultas internas", String.Empty, "ValidaNET")
                    ' This option points to the id that CLS_ReportBAL.GetId returns for 'Consultas
                    ' Internas'.
                    MENUBAL.CreateMenuOption(Validasat, "Ejecutar procedimiento para consultas internas", String.Empty, "ValidaNET", rptconsultasBAL.GetId("Consultas Internas"), Procnasa.BusinessLayer.CLS_Image.ConvertImageToByteArray(My.Resources.Consultas_Internas, System.Drawing.Imaging.ImageFormat.Png), String.Empty, "ValidaNET")

                    Dim ListaNegraID = MENUBAL.CreateMenuItem(ConsultasId, "Lista negra de receptores", String.Empty, "ValidaNET")
                    MENUBAL.CreateMenuOption(ListaNegraID, "Ir al administrador de provisionales", String.Empty, "ValidaNET", String.Format("Consulta['{0}']", "GetCFDI"), "Ir al administrador de provisionales", Procnasa.BusinessLayer.CLS_Image.ConvertImageToByteArray(My.Resources.Satelites_UC, System.Drawing.Imaging.ImageFormat.Png), String.Empty, "ValidaNET")
                End If

                'RUTINAS QUE CARGAN CONFIGURACION INICIAL
                VerifyReportsLibrary()
            Catch ex As Exception
                Dim msgerror = String.Format("Error {0}", ex.Message)
                Console.WriteLine(msgerror)
                Throw New Exception(msgerror)
            End Try
        End Sub

        ''' <summary>
        ''' Sends a batch of three DROP TABLE statements, one per line, to the Estuder database in a
        ''' single ExecuteNonQuery call.
        ''' </summary>
        Private Sub VerifyReportsLibrary()
            Try
                Dim sQuery As New System.Text.StringBuilder("drop table AXReportsLibrary")
                ' The constructor text has no line break, so this AppendLine with no argument ends
                ' the first statement's line before the next two are appended.
                sQuery.AppendLine()
                sQuery.AppendLine("drop table AXReportsProgram")
                sQuery.AppendLine("drop table AXDefaultRelations")

                DataAccess.SqlHelper.ExecuteNonQuery(sQuery.ToString, [GLOBAL].CONFIG.EstuderConnectionString)
            Catch ex As Exception
                ' CreateAllMenuIntegrador rethrows this exception, so an error here goes on to
                ' ExecuteAssemblyBookStructure's Catch and rollback.
                Throw New Exception(String.Format("Error al verificar biblioteca de reportes [ValidaNET] --> {0}", ex.Message))
            End Try
        End Sub
#End Region

#Region "Actualizar Estructura"
        ''' <summary>
        ''' Procedimiento Default para insertar dependencias
        ''' </summary>
        Private Shared Sub DefaultRefences()
            ' Both launches happen only when the file named by
            ' [GLOBAL].ORIGEN.PROCNASA_Load.FileName does not exist. When it exists, nothing is
            ' started.
            Try
                'RUTA DE APLICACION ORIGEN PROCNASA
                If Not File.Exists([GLOBAL].ORIGEN.PROCNASA_Load.FileName) Then
                    ' The first launch runs the program at RUTADFN with the ValidaNET value as its
                    ' argument, and the second passes the same value to the archiver executable.
                    ' Each launch waits for its process to exit, so setup blocks until both have
                    ' finished.
                    Dim source As String = [GLOBAL].ORIGEN.RUTADFN
                    Dim fichero_name As String = [GLOBAL].ORIGEN.ValidaNET

                    'CREAR REFERENCIA PARA APLICACION ORIGIEN
                    DefinirReferencia(source, fichero_name)

                    Dim compresor As String = "C:\Program Files\WinRAR\WinRAR.exe"
                    Dim parametros As String = [GLOBAL].ORIGEN.ValidaNET

                    'COMPRIMIR EXE
                    DefinirReferencia(compresor, parametros)
                End If

            Catch ex As Exception
                ' Errors from DefinirReferencia arrive already prefixed. A missing archiver
                ' therefore yields 'Error al crear ligas: --> Error al definir referencia de
                ' libreria: --> Es necesario definir…', and ExecuteAssemblyBookStructure then adds
                ' 'Error ' in front.
                Dim msgerror = String.Format("Error al crear ligas: --> {0}", ex.Message)
                Console.WriteLine(msgerror)
                Throw New Exception(msgerror)
            End Try

        End Sub

        ''' <summary>
        ''' Crear una referencia (liga) a otro proceso para la compilación del setup
        ''' </summary>
        ''' <param name="ruta">Ruta a la que apunta la liga</param>
        ''' <param name="nombre">Parámetro para pasar al archivo</param>
        Private Shared Sub DefinirReferencia(ByVal ruta As String, ByVal nombre As String)
            Try
                ' Every call checks the archiver's fixed path, including the first call, which
                ' launches a different program. Without that file neither launch happens and an
                ' exception is thrown instead.
                If File.Exists("C:\Program Files\WinRAR\WinRAR.exe") Then
                    Dim proceso As New Process
                    ' Using disposes the Process object after WaitForExit returns. The launched
                    ' program's exit code is not checked.
                    Using proceso
                        Dim info As New ProcessStartInfo(ruta, nombre)
                        proceso.StartInfo = info
                        proceso.Start()
                        proceso.WaitForExit()
                    End Using
                Else
                    Throw New Exception(String.Format("Es necesario definir previamente las siguiente libreria {0} ", "C:\Program Files\WinRAR\WinRAR.exe"))
                End If

            Catch ex As Exception
                Dim msgerror = String.Format("Error al definir referencia de libreria: --> {0}", ex.Message)
                Console.WriteLine(msgerror)
                Throw New Exception(msgerror)
            End Try
        End Sub
#End Region

        ''' <summary>
        ''' Procedimiento de inicialización de la estructura de datos de tablas del sistema.
        ''' </summary>
        Private Sub InitializeDataStructure()
            Try
                'VALIDAR Y/O CREAR PARAMETROS DE PROCEDIMIENTOS ALMACENADOS.
                Dim CLS_ProceduresDbBAL As New CLS_ProceduresDbBAL()
                Dim CLS_ProgramParametersBAL As New CLS_ProgramParametersBAL()
                Dim procedureDbEnt As New CLS_ProceduresDbInfo()

                Dim lstProcedimientos = CLS_ProceduresDbBAL.GetEntityLists("GetCFDI")
                ' The name match is exact and uses the same text that is saved as
                ' entProcedimientos.Name below. A second run therefore finds the record and skips
                ' the whole block.
                Dim result = lstProcedimientos.Where(Function(p) p.Name = "Todos mis CFDI electrónicos").Count()

                'VALIDAR SI EXISTE EL PROCEDIMIENTO ALMACENADO. 
                If result = 0 Then
                    ' The DAO uses the connection string of CLS_ListanegraBAL, and the table names
                    ' are resolved through GetHeaderTableName rather than written out.
                    Dim dao As New CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA With {.ConnectionString = (New Facturak.BusinessLayer.CLS_ListanegraBAL()).ConnectionString}
                    Dim Header As String = dao.GetHeaderTableName("SP_LANEGRA_EDO")
                    Dim headerCOMP As String = dao.GetHeaderTableName("CFDI_BITACORA")

                    Dim sp_QueryCancel As String = String.Empty
                    ' Rows whose estatus_comp is NULL show 'Sin Estado'.
                    sp_QueryCancel = "ISNULL(" & headerCOMP & ".estatus_comp,'Sin Estado')"

                    ' WHERE 1=0 makes the query return no rows, only its column shape. The dash
                    ' literals make RFCB an 80-character text column and ES_PAC a 120-character
                    ' one, while STATUSNOMINA and STATUSCANCEL are empty strings.
                    Dim sQuery = "SELECT CFDI_ID," &
                                        "CFDI_FECHA_EMISION," &
                                        "CFDI_FORMA_PAGO," &
                                        "'" & StrDup(80, "-") & "' RFCB," &
                                        sp_QueryCancel &
                                        " AS SATUS,''AS STATUSNOMINA,''AS STATUSCANCEL,'" & StrDup(120, "-") & "' ES_PAC" &
                                    " FROM " & headerCOMP &
                                    " WHERE 1=0" & vbNewLine &
                                    " ORDER BY CFDI_BITACORA.ya_cancelado,CFDI_SERIE,CFDI_BITACORA.CFDI_FOLIO,CFDI_BITACORA.CFDI_FECHA_EMISION DESC"


                    ' The GO line and the comment block that follows become part of the stored
                    ' procedure text that is saved below.
                    sQuery += vbNewLine & "GO" & vbNewLine

                    sQuery += " /*******************************************************************" & vbNewLine &
                              "   ACTUALIZACION DE REPORTES DOCUMENTOS ELECTRONICOS RECIBIDOS " & vbNewLine &
                              "   LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer.CLS_ReceivedComprobanteBAL.VerifyGetCFDIRecibidoProcedure " & vbNewLine &
                              "********************************************************************/ " & vbNewLine

                    'CREACION DE LA TABLA AXProcedimientosAlmacenados
                    Dim entProcedimientos As New CoreFoundation.eBook.EntityObjects.InternalBooks.CLS_ProceduresDbInfo
                    entProcedimientos.Code = "GetCFDI"
                    entProcedimientos.Description = "Recupera los CFDI electrónicos del sistema"
                    entProcedimientos.Name = "Todos mis CFDI electrónicos"
                    entProcedimientos.StoredProcedure = sQuery
                    ' Save returns the new procedure id, which both parameters need as their
                    ' ProcedureId, so the procedure must be saved before them.
                    Dim id_proedimi = CLS_ProceduresDbBAL.Save(entProcedimientos)
                    Dim result_id_parametro As Integer = 0


                    ' Two optional date parameters bound the search: Fecha_Inicial with '>=' and
                    ' Fecha_Final with '<='.
                    result_id_parametro = CLS_ProgramParametersBAL.Save(
                                        New CoreFoundation.eBook.EntityObjects.InternalBooks.CLS_ProgramParametersInfo With {.ProcedureId = id_proedimi, .Name = "Fecha_Inicial", .Description = "Buscar documentos electrónicos a partir de esta fecha", .FieldType = "Fecha", .Comparator = ">=", .DefaultValue = String.Empty, .Type = "Número", .EnvironmentVariable = 0, .Mandatory = False, .Read_Only = False})
                    ' result_id_parametro keeps only this second result, and that value is what
                    ' GetEntityObjectsList receives afterwards, with its return discarded.
                    ' UpdateBaseStoredProcedure then receives the entities loaded for id_proedimi.
                    result_id_parametro = CLS_ProgramParametersBAL.Save(
                                        New CoreFoundation.eBook.EntityObjects.InternalBooks.CLS_ProgramParametersInfo With {.ProcedureId = id_proedimi, .Name = "Fecha_Final", .Description = "Buscar documentos electrónicos hasta esta fecha", .FieldType = "Fecha", .Comparator = "<=", .DefaultValue = String.Empty, .Type = "Número", .EnvironmentVariable = 0, .Mandatory = False, .Read_Only = False})
                    'RECUPERAR ENTIDADES
                    Dim EntSteam = CLS_ProceduresDbBAL.GetEntityObjects(id_proedimi)
                    'GENERAR ENTIDAD CON LA ESTRUCTURA TABULAR
                    CLS_ProgramParametersBAL.GetEntityObjectsList(result_id_parametro)
                    'ACTUALIZAR COLUMNAS DEL PROCEDIMIENTO ALMACENANO
                    CLS_ProceduresDbBAL.UpdateBaseStoredProcedure(EntSteam)

                End If

            Catch ex As Exception
                ' The message names the data structure and ValidaNET, and
                ' ExecuteAssemblyBookStructure wraps it once more with 'Error '.
                Dim msgerror = String.Format("Error al inicializar la estructura de datos [ValidaNET] --> {0}", ex.Message)
                Console.WriteLine(msgerror)
                Throw New Exception(msgerror)
            End Try

        End Sub

    End Class
End Namespace
