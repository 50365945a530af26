' Installs or brings up to date the "Cancelaciones" module: its book structures, default
' configuration rows, a stored procedure and report, a menu tree and ribbon entries.
' ExecuteAssemblyBookStructure drives the work inside one connection and transaction set that is
' published on SqlHelper. It commits only after every step returns, and on any exception it rolls
' back and rethrows. Most menu and ribbon creation first searches rows loaded earlier, by caption
' and for the ribbon also by program code and item type, and reuses a found id instead of
' inserting. The ribbon steps rely on RibbonFixProgramCode relabelling loaded rows first, so later
' lookups can match them.
Imports LORVAVEX.EVRERA.Clases
Imports LORVAVEX.EVRERA.DataAccess
Imports LORVAVEX.MINETRA.Satelites.Facturak
Imports LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer
Imports LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects
Imports LORVAVEX.MINETRA.CoreFoundation.Estuder.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.Estuder.EntityObjects
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.DefaultBooks
Imports LORVAVEX.EVRERA.GLOBAL
Imports System.Data.SqlClient
Namespace BusinessLayer
    ''' <summary>
    ''' Module descriptor on top of the shared assembly-structure base. The overrides below supply
    ''' its name, description, icon, URL and default book list. ExecuteAssemblyBookStructure adds
    ''' the database and UI setup.
    ''' </summary>
    Public Class CLS_Cancelacion_CHK
        Inherits CoreFoundation.eBook.BusinessLayer.CLS_AssemblyStructure
        Public ApplicationPath As String = String.Empty
        ''' <summary>
        ''' Returns 0 without doing any work when no connection or transaction could be obtained.
        ''' Otherwise it returns whatever the base book build returned, once all later setup steps
        ''' have finished and the transaction is committed.
        ''' </summary>
        Public Overrides Function ExecuteAssemblyBookStructure() As Integer
            Dim chkConnections As CLS_CHKConnections
            Try
                chkConnections = New CLS_CHKConnections
                chkConnections.StartConnectionsAndTransactions()
                'Verifica que se hayan creado las transacciones y conexiones dede el IIS
                If chkConnections.GetType.GetProperties.All(Function(a) a.GetValue(chkConnections) Is Nothing) Then
                    Return 0
                End If
                ' The holder is stored on SqlHelper before any book or SQL work runs, so that work
                ' can share this connection and transaction set.
                SqlHelper.CHKConnections = chkConnections
                ' The base structure build runs first, and its result is held back as the method's
                ' return value. The module-specific checks below come after it.
                Dim Respuesta As Integer = MyBase.ExecuteAssemblyBookStructure()

                Dim CertificadoBAL As New CLS_CertificadoBAL
                'Certificados
                If CertificadoBAL.CheckIfBookExists Then
                    CertificadoBAL.CheckFields()
                Else
                    CertificadoBAL.CreateBook()
                End If
                'Libro tabla certificados
                CertificadoBAL.AlterTableCertificateTable()
                'Configuracion General de GuardaDatos
                Dim ConfigDefault As New CLS_GeneralConfigBAL
                ConfigDefault.VerifyGuardataSetup()
                ' Shared (static) call, unlike the instance-based configuration step just above
                ' it.
                CLS_ConfiguracionPacBAL.DefaultValue()

                Dim TipoCfdBAL As New CLS_TipoComprobanteBAL
                TipoCfdBAL.AlterTableFieldReport()
                ' Alters the report field of the comprobante-type table first, then makes sure the
                ' default CFD types exist.
                TipoCfdBAL.VerifyDefaultCFDTypes()

                Dim FoliosControlBAL As New CLS_FoliosControlBAL
                FoliosControlBAL.SetFoliosControl()

                'Recibidos
                CLS_CancelacionCFDI.VerifySeriesCancelacionRecibidas()
                CLS_CancelacionCFDI.VerifyMailTemplate()


                Dim FacturasCancelacionBAL As New CLS_FacturasCancelacion_BAL
                ' The stored procedure is created before the pending-cancellations report is
                ' fetched or created on the next line.
                FacturasCancelacionBAL.CreateStoredProcedureCancelacionesPendientes()
                CLS_FacturasCancelacion_BAL.GetOrCreateReportCancelacionesPendientes()
                ' Menu and ribbon setup come last. VerifyRibbon looks up menu option captions that
                ' VerifyMenu creates, so the two must keep this order.
                VerifyMenu()
                VerifyRibbon()
                ' Commit happens only here, after every step above has returned without throwing.
                chkConnections.CloseWithCommit()
                Return Respuesta
            Catch ex As Exception
                ' Rollback needs both the shared SqlHelper holder and the local one. If the
                ' constructor itself threw, the local is still Nothing and no rollback is tried.
                If SqlHelper.CHKConnections IsNot Nothing AndAlso chkConnections IsNot Nothing Then
                    chkConnections.CloseWithRollBack()
                End If
                ' Only the message text is carried into the new exception.
                Throw New Exception(ex.Message)
            End Try
        End Function

        ''' <summary>
        ''' Display text for the module.
        ''' </summary>
        Public Overrides Function GetAssemblyDescription() As String
            Return "Cancelación de CFDI's (Cloud)"
        End Function

        ''' <summary>
        ''' No icon is supplied; callers receive Nothing.
        ''' </summary>
        Public Overrides Function GetAssemblyIcon() As System.Drawing.Image
            Return Nothing
        End Function

        ''' <summary>
        ''' Module name. It matches the "Cancelaciones" program code used throughout this class.
        ''' </summary>
        Public Overrides Function GetAssemblyName() As String
            Return "Cancelaciones"
        End Function

        Public Overrides Function GetAssemblyUrl() As String
            Return String.Empty
        End Function

        ''' <summary>
        ''' Builds the list of default book structures, each requested under the "Cancelaciones"
        ''' program code. It also runs one SQL statement against the system connection as a side
        ''' effect before returning the list.
        ''' </summary>
        Public Overrides Function GetDefaultBookStruct() As System.Collections.Generic.List(Of CoreFoundation.eBook.BusinessLayer.CLS_BookStructure)
            Try
                Dim ListBooks As New List(Of CoreFoundation.eBook.BusinessLayer.CLS_BookStructure)
                'Configuracion General
                Dim GeneralConfigBAL As New CLS_GeneralConfigBAL
                ListBooks.Add(GeneralConfigBAL.GetBookStructure("Cancelaciones"))
                'Configuracion Pac
                Dim pac = CLS_ConfiguracionPacBAL.GetBookStructure("Cancelaciones")
                ListBooks.Add(pac)

                'Certificados
                Dim CertificadoBAL As New CLS_CertificadoBAL
                ListBooks.Add(CertificadoBAL.GetCertificateBookStructure("Cancelaciones"))
                Dim SeriesBAL As New CLS_SerieBAL
                ListBooks.Add(SeriesBAL.GetSeriesBookStructure("Cancelaciones"))
                Dim FoliosControlBAL As New CLS_FoliosControlBAL
                ListBooks.Add(FoliosControlBAL.GetBookStructure("Cancelaciones"))
                Dim FacturasCancelacionBAL As New CLS_FacturasCancelacion_BAL
                ListBooks.Add(FacturasCancelacionBAL.GetBookStructure("Cancelaciones"))

                Dim TipoCfdBAL As New CLS_TipoComprobanteBAL
                ' The only book here requested without the "Cancelaciones" argument.
                ListBooks.Add(TipoCfdBAL.GetTipoOperacionBookStructure())

                Dim ClasificacionUsuarioBAL As New CLS_ClasificacionUsuario_BAL
                ListBooks.Add(ClasificacionUsuarioBAL.GetBookStructure("Cancelaciones"))

                Dim WebServiceConfigBAL As New CLS_WebServiceConfig_BAL
                ListBooks.Add(WebServiceConfigBAL.GetBookStructure("Cancelaciones"))

                'Tablas temporales para la carga del dataset de cancela XML
                Dim ComprobantesACancelarBAL As New CLS_ComprobantesACancelar_BAL
                ListBooks.Add(ComprobantesACancelarBAL.GetBookStructure("Cancelaciones"))

                ' The company's book as the programs read it (registeredCode...), as ValidaNET's installer makes it.
                Dim company As New CoreFoundation.eBook.BusinessLayer.DefaultBooks.CLS_CompaniaBAL
                ListBooks.Add(company.GetCompanyInfoBookStructure("Cancelaciones"))
                'La segunda consulta nos ayuda a ligar las tablas Inventario MOVIMIENTO con el libro FacturasCancelacion
                SqlHelper.ExecuteNonQuery(QRY_FacturasEmitidas_FK_Inventario_Movimiento, SystemConnectionString)

                ' List order follows the Add calls above: general configuration first and company
                ' info last.
                Return ListBooks

            Catch ex As Exception
                ' Any failure, including the SQL statement just above, loses everything but its
                ' message.
                Throw New Exception(ex.Message)
            End Try
        End Function
        ''' <summary>
        ''' Builds the menu tree under a root captioned "Cancelaciones". The existing menus are read
        ''' once up front, and that list serves for every caption lookup.
        ''' </summary>
        Public Sub VerifyMenu()
            Try
                Dim OptionConfig As New CLS_MenuInfo
                OptionConfig.OptionName = "Cancelaciones"
                OptionConfig.ParentId = 0
                '-- Verificamos que exista el menu
                Dim MenuBAL As New CLS_MENU
                ' Menus found for OptionName "Cancelaciones" with ParentId 0. The CreateMenuItem
                ' and CreateMenuOption wrappers search this list by caption to reuse existing ids.
                Dim Menus = MenuBAL.FindBy(OptionConfig)
                Dim LibroBAL As New CoreFoundation.eBook.BusinessLayer.CLS_ReportBAL
                Dim FormTag As New CoreFoundation.eBook.BusinessLayer.CLS_Book

                'Menu General de Cancelaciones
                Dim MenuCancelacion As Integer = CreateMenuItem(MenuBAL, Menus, 0, "Cancelaciones", String.Empty, "Cancelaciones")
                'Cancelacion Enviadas
                Dim MenuCancelacionEnviadas As Integer = CreateMenuItem(MenuBAL, Menus, MenuCancelacion, "Canceladas", String.Empty, "Cancelaciones")
                ' Parent for the six options below. Those options call the menu layer directly, so
                ' no caption lookup is done for them.
                Dim MenuId As Integer = CreateMenuItem(MenuBAL, Menus, MenuCancelacionEnviadas, "Cancelaciones enviadas", String.Empty, "Cancelaciones")
                MenuBAL.CreateMenuOption(MenuId, "Comprobanates cancelados", String.Empty, OPTIONTYPE_DIALOG, "CancelaNET", CONFIGCOMPROBANTESCANCELADOS, Nothing, String.Empty, "Cancelaciones")
                MenuBAL.CreateMenuOption(MenuId, "Reporte Facturas Canceladas", String.Empty, OPTIONTYPE_DIALOG, "eBook", REPORTECOMPROBANTESCANCELADOS, Nothing, "TFR_FacturasCanceladas", "Cancelaciones")
                MenuBAL.CreateMenuOption(MenuId, "Reporte Cancelaciones Pendientes", String.Empty, OPTIONTYPE_DIALOG, "eBook", REPORTECANCELACIONPENDIENTE, Nothing, "TFR_CancelacionesPendientes", "Cancelaciones")
                MenuBAL.CreateMenuOption(MenuId, "Configurar Web Service", String.Empty, OPTIONTYPE_DIALOG, "eBook", CONFIGWEBSERVICE, Nothing, String.Empty, "Cancelaciones")
                MenuBAL.CreateMenuOption(MenuId, "Facturas Canceladas no Canceladas", String.Empty, OPTIONTYPE_DIALOG, "eBook", CONFIGFACTURASCANCELACIONNOCANCELADAS, Nothing, String.Empty, "Cancelaciones")
                MenuBAL.CreateMenuOption(MenuId, "Configuracion General Guardadatos", String.Empty, OPTIONTYPE_DIALOG, "eBook", GUARDADATOSCONFIG, Nothing, String.Empty, "Cancelaciones")

                Dim MenuCancelacionImplicitas As Integer = CreateMenuItem(MenuBAL, Menus, MenuCancelacion, "Cancelaciones implicitas", String.Empty, "Cancelaciones")
                Dim MenuReporteId As Integer = CreateMenuItem(MenuBAL, Menus, MenuCancelacionImplicitas, "Polizas", String.Empty, "Cancelaciones")
                ' These two go through the wrapper, so a caption already present in Menus returns
                ' its id instead of creating a new row. VerifyRibbon later looks up their captions
                ' "Asiento contable" and "Reportes".
                CreateMenuOption(MenuBAL, Menus, MenuReporteId, "Asiento contable", String.Empty, OPTIONTYPE_DIALOG, "CancelaNET", CONFIGASIENTOCONTABLE, Nothing, String.Empty, "Cancelaciones")
                CreateMenuOption(MenuBAL, Menus, MenuReporteId, "Reportes", String.Empty, OPTIONTYPE_DIALOG, "CancelaNET", CONFIGFACTURASRECIBIDASCANCELADAS, Nothing, String.Empty, "Cancelaciones")

                Dim MenuConfiguration = CreateMenuItem(MenuBAL, Menus, MenuCancelacion, "Configuraciones", String.Empty, "Cancelaciones")
                MenuBAL.CreateMenuOption(MenuConfiguration, "Configuracion PAC", String.Empty, OPTIONTYPE_DIALOG, "eBook", CONFIGPACCONFIGURATION, Nothing, String.Empty, "Cancelaciones")

                ' After the tree is in place, MenuFix rewrites program codes of known captions.
                MenuFix()

            Catch ex As Exception
                ' Prefixes the message so the caller can tell the failure came from menu setup.
                Throw New Exception(String.Format("Error al configurar el Menú: detalle:{0}", ex.Message))
            End Try
        End Sub
        ''' <summary>
        ''' Ribbon setup: one parent tab, one group under it, and one item per menu caption listed.
        ''' The database table is read once, and that same table is searched before each insert.
        ''' </summary>
        Public Sub VerifyRibbon()
            Try
                Dim RibbonConfig As New CLS_RibbonConfiguration
                'Ribbon
                'Obtenemos todos los elementos del ribbon
                Dim MyRibbonConfigurationFromDB = RibbonConfig.GetSimpleTable
                'Arreglo los program codes si es necesario
                RibbonFixProgramCode("PageCancelaNET.PageCancelacionEnviadas", MyRibbonConfigurationFromDB)
                Dim HomeTabId As Integer = 0

                ' RibbonFixProgramCode has just relabelled matching rows in this in-memory table
                ' to "Cancelaciones". The lookup inside this call filters on that program code,
                ' which is why the fix must run first.
                HomeTabId = CreateRibbonElementParent("PageCancelaNET.PageCancelacionEnviadas", RibbonConfig, MyRibbonConfigurationFromDB)

                Dim GroupId As Integer = 0
                GroupId = CreateRibbonElementGroup("Ribbon.Tab.Cfdi.Home.Group.Index.Entry5", HomeTabId, RibbonConfig, MyRibbonConfigurationFromDB)
                ' Each caption must exist as a menu option, and VerifyMenu creates both of these.
                CreateRibbonElementItem(New List(Of String) From {"Asiento contable", "Reportes"}, GroupId, RibbonConfig, MyRibbonConfigurationFromDB)

            Catch ex As Exception
                Throw New Exception(String.Format("Error al configurar el Ribbon: detalle:{0}", ex.Message))
            End Try
        End Sub
        ''' <summary>
        ''' Overload taking prepared menu and option objects. The caption lookup uses
        ''' MenuConfig.OptionName, and a found id greater than 0 short-circuits creation.
        ''' </summary>
        Public Function CreateMenuItem(MenuBAL As CLS_MENU, Menus As List(Of CLS_MenuInfo), MenuConfig As CLS_MenuInfo, OptionConfig As CLS_MenuOptionInfo) As Integer
            Dim MenuId = MenuFindOptionId(MenuConfig.OptionName, Menus)
            If MenuId > 0 Then
                Return MenuId
            End If
            Return MenuBAL.CreateMenuItem(MenuConfig, OptionConfig)
        End Function
        ''' <summary>
        ''' Returns the id of an existing menu whose OptionName equals Caption; otherwise it creates
        ''' the item under ParentId. Example: a second run finds "Cancelaciones" in Menus and
        ''' returns its id, so no duplicate root is inserted.
        ''' </summary>
        Public Function CreateMenuItem(MenuBAL As CLS_MENU, Menus As List(Of CLS_MenuInfo), ParentId As Integer, Caption As String, Description As String, ProgramCode As String) As Integer
            Dim MenuId = MenuFindOptionId(Caption, Menus)
            If MenuId > 0 Then
                Return MenuId
            End If
            Return MenuBAL.CreateMenuItem(ParentId, Caption, Description, ProgramCode)
        End Function
        ''' <summary>
        ''' Overload keyed by a numeric OptionId, with the same reuse-by-caption rule.
        ''' </summary>
        Public Function CreateMenuOption(MenuBAL As CLS_MENU, Menus As List(Of CLS_MenuInfo), ParentId As Integer, Caption As String, Description As String, OptionType As String, OptionId As Integer, Icon() As Byte, UrlDocumentation As String, ProgramCode As String) As Integer
            Dim MenuId = MenuFindOptionId(Caption, Menus)
            If MenuId > 0 Then
                Return MenuId
            End If
            Return MenuBAL.CreateMenuOption(ParentId, Caption, Description, OptionType, OptionId, Icon, UrlDocumentation, ProgramCode)
        End Function

        ''' <summary>
        ''' Overload keyed by an assembly path and a parameters string, with the same
        ''' reuse-by-caption rule.
        ''' </summary>
        Public Function CreateMenuOption(MenuBAL As CLS_MENU, Menus As List(Of CLS_MenuInfo), ParentId As Integer, Caption As String, Description As String, OptionType As String, AssemblyPath As String, Parameters As String, Icon() As Byte, UrlDocumentacion As String, ProgramCode As String) As Integer
            Dim MenuId = MenuFindOptionId(Caption, Menus)
            If MenuId > 0 Then
                Return MenuId
            End If
            Return MenuBAL.CreateMenuOption(ParentId, Caption, Description, OptionType, AssemblyPath, Parameters, Icon, UrlDocumentacion, ProgramCode)
        End Function
        ''' <summary>
        ''' Returns 0 for a null list or no match; otherwise it returns the Id of the first menu
        ''' whose OptionName equals the text. Callers treat any value greater than 0 as already
        ''' existing.
        ''' </summary>
        Public Function MenuFindOptionId(OptionName As String, Menus As List(Of CLS_MenuInfo)) As Integer
            Dim Menu = If(Menus IsNot Nothing, Menus.Find(Function(a) a.OptionName = OptionName), Nothing)
            Return If(Menu IsNot Nothing, Menu.Id, 0)
        End Function

        ''' <summary>
        ''' Top-level ribbon element: ParentId 0 and ItemType 0. It is reused when a row with the
        ''' same program code, caption and item type exists, and inserted otherwise.
        ''' </summary>
        Private Function CreateRibbonElementParent(Descripcion As String, myRibbonConfig As CLS_RibbonConfiguration, MyRibbonConfigurationFromDB As DataTable) As Integer
            Dim RibbonConfigurationInfo As New CLS_RibbonConfigurationInfo
            RibbonConfigurationInfo.Descripcion = Descripcion
            RibbonConfigurationInfo.ParentId = 0
            RibbonConfigurationInfo.Order = 0
            RibbonConfigurationInfo.ItemType = 0
            RibbonConfigurationInfo.ProgramCode = "Cancelaciones"
            Dim RibbonId = RibbonFindElementId(MyRibbonConfigurationFromDB, RibbonConfigurationInfo)
            If RibbonId > 0 Then
                Return RibbonId
            End If
            Return myRibbonConfig.InsertParent(RibbonConfigurationInfo)
        End Function
        ''' <summary>
        ''' Same reuse-or-insert rule as the parent, but with ItemType 1 and the given parent id.
        ''' </summary>
        Private Function CreateRibbonElementGroup(Descripcion As String, ParentId As Integer, myRibbonConfig As CLS_RibbonConfiguration, MyRibbonConfigurationFromDB As DataTable) As Integer
            Dim RibbonConfigurationInfo As New CLS_RibbonConfigurationInfo
            RibbonConfigurationInfo.Descripcion = Descripcion
            RibbonConfigurationInfo.ParentId = ParentId
            RibbonConfigurationInfo.Order = 0
            RibbonConfigurationInfo.ItemType = 1
            RibbonConfigurationInfo.ProgramCode = "Cancelaciones"
            Dim RibbonId = RibbonFindElementId(MyRibbonConfigurationFromDB, RibbonConfigurationInfo)
            If RibbonId > 0 Then
                Return RibbonId
            End If
            Return myRibbonConfig.InsertParent(RibbonConfigurationInfo)
        End Function
        ''' <summary>
        ''' For each caption it takes the first matching option-menu row and uses its column 0 as
        ''' the option id and column 1 as the caption. It skips the caption when an item with that
        ''' program code, caption and ItemType 2 is already in the snapshot. Rows inserted in this
        ''' call are not added to the snapshot.
        ''' </summary>
        Private Sub CreateRibbonElementItem(Procedures As List(Of String), GroupId As Integer, myRibbonConfig As CLS_RibbonConfiguration, MyRibbonConfigurationFromDB As DataTable)
            Dim OptionMenu = myRibbonConfig.GetOptionMenu
            For Each Description In Procedures
                ' GetValue(0) takes the first match only; an empty result makes this line throw.
                Dim row = DirectCast(OptionMenu.Select(String.Format("Option_Menu_Caption='{0}'", Description)).GetValue(0), DataRow)
                Dim OptionMenuId As Integer = row(0)
                Dim MenuOptionCaption As String = row(1)
                Dim RibbonConfigurationInfo As New CLS_RibbonConfigurationInfo
                RibbonConfigurationInfo.MenuOptionId = OptionMenuId
                RibbonConfigurationInfo.Descripcion = MenuOptionCaption
                RibbonConfigurationInfo.ItemType = 2
                RibbonConfigurationInfo.Order = 0
                RibbonConfigurationInfo.ParentId = GroupId
                RibbonConfigurationInfo.ProgramCode = "Cancelaciones"
                Dim RibbonId = RibbonFindElementId(MyRibbonConfigurationFromDB, RibbonConfigurationInfo)
                If RibbonId > 0 Then
                    Continue For
                End If
                myRibbonConfig.InsertChild(RibbonConfigurationInfo)
            Next
        End Sub
        ''' <summary>
        ''' Returns the CATALOGUE_FIELD_ID value of the first row matching program code, caption and
        ''' item type. It returns 0 for a null or empty table or no match. ParentId is not part of
        ''' the filter.
        ''' </summary>
        Public Function RibbonFindElementId(dtRibbonConfig As DataTable, RibbonConfigurationInfo As CLS_RibbonConfigurationInfo) As Integer
            If dtRibbonConfig IsNot Nothing AndAlso dtRibbonConfig.Rows.Count > 0 Then
                Dim MyFoundRows = dtRibbonConfig.Select(String.Format("PROGRAM_CODE='{0}' and CAPTION='{1}' and ITEM_TYPE={2}", RibbonConfigurationInfo.ProgramCode, RibbonConfigurationInfo.Descripcion, RibbonConfigurationInfo.ItemType))
                If MyFoundRows IsNot Nothing Then
                    If MyFoundRows.Length > 0 Then
                        Return MyFoundRows(0)(CATALOGUE_FIELD_ID)
                    End If
                End If
            End If
            Return 0
        End Function
        ''' <summary>
        ''' Finds the ribbon row whose assembly parameter equals PageName and collects its id, its
        ''' children's ids and the ids of rows pointing at those children. It sets PROGRAM_CODE to
        ''' "Cancelaciones" on those rows, both in the passed table and in the database, and returns
        ''' the affected row count, or 0 when PageName is not found.
        ''' </summary>
        Public Function RibbonFixProgramCode(PageName As String, ByRef dtRibbonConfig As DataTable) As Integer
            Try
                Dim i As Integer = 0
                Dim MyFoundRows = dtRibbonConfig.Select(String.Format("Option_Menu_Assembly_Parameter='{0}'", PageName))
                If MyFoundRows IsNot Nothing Then
                    If MyFoundRows.Length > 0 Then
                        Dim ParentId As Integer = MyFoundRows(0)(CATALOGUE_FIELD_ID)
                        'From now we will be using the parent Id again
                        Dim MenuOptionChilds As String = String.Empty
                        ' Children are found through PARENT_ID. Their ids are joined into a comma
                        ' list, e.g. parent 10 with children 11 and 12 gives "11,12".
                        Dim ChildRows = dtRibbonConfig.Select(String.Format("PARENT_ID='{0}'", ParentId))
                        If ChildRows IsNot Nothing Then
                            If ChildRows.Length > 0 Then
                                For x = 0 To ChildRows.Length - 1
                                    Dim row = ChildRows(x)
                                    If String.IsNullOrEmpty(MenuOptionChilds) Then
                                        MenuOptionChilds += row(CATALOGUE_FIELD_ID).ToString
                                    Else
                                        MenuOptionChilds += String.Format(",{0}", row(CATALOGUE_FIELD_ID).ToString)
                                    End If
                                Next
                            End If
                        End If
                        If Not String.IsNullOrEmpty(MenuOptionChilds) Then
                            'We are using the ids again
                            MyFoundRows = dtRibbonConfig.Select(String.Format("Option_Menu_Id in ({0})", MenuOptionChilds))
                            If MyFoundRows IsNot Nothing Then
                                If MyFoundRows.Length > 0 Then
                                    For Each row In MyFoundRows
                                        If String.IsNullOrEmpty(MenuOptionChilds) Then
                                            MenuOptionChilds += row(CATALOGUE_FIELD_ID).ToString
                                        Else
                                            MenuOptionChilds += String.Format(",{0}", row(CATALOGUE_FIELD_ID).ToString)
                                        End If
                                    Next
                                End If
                            End If
                        End If
                        If String.IsNullOrEmpty(MenuOptionChilds) Then
                            ' The parent's own id is appended, giving "11,12,20,10" in the
                            ' example, so the tab row is relabelled too.
                            MenuOptionChilds &= ParentId
                        Else
                            MenuOptionChilds += String.Format(",{0}", ParentId)
                        End If
                        If Not String.IsNullOrEmpty(MenuOptionChilds) Then
                            'We are using the ids again
                            MyFoundRows = dtRibbonConfig.Select(String.Format("Id in ({0})", MenuOptionChilds))
                            If MyFoundRows IsNot Nothing Then
                                If MyFoundRows.Length > 0 Then
                                    For Each row In MyFoundRows
                                        ' Editing the in-memory rows lets later
                                        ' RibbonFindElementId calls on this same table match them
                                        ' by the new program code without reloading.
                                        row(CATALOGUE_FIELD_PROGRAM_CODE) = "Cancelaciones"
                                    Next
                                    ' The same {0} fills both the schema prefix and the new
                                    ' PROGRAM_CODE value, and both are "Cancelaciones".
                                    i = SqlHelper.ExecuteNonQuery(String.Format("update {0}.RibbonElementConfiguration set PROGRAM_CODE ='{0}' where Id in ({1})", "Cancelaciones", MenuOptionChilds), EstuderConnectionString)
                                End If
                            End If
                        End If
                    End If
                End If
                Return i
            Catch ex As Exception
                Throw New Exception(String.Format("Error al actualizar el Program_code del Ribbon {0}", ex.Message))
            End Try
        End Function

        ''' <summary>
        ''' Loads menus, keeps those with program code "Cancelaciones", and maps each caption
        ''' through MenuProgramCode. For every mapped caption it appends one formatted
        ''' UPDATE_MENU_PROGRAM_CODE statement, then runs the whole batch in a single call. It
        ''' returns that call's result, or 0 when nothing matched.
        ''' </summary>
        Public Function MenuFix() As Short
            Try
                Dim dtMenus = SqlHelper.ExecuteDatatable(SELECT_MENU_CLEAN_NO_PROGRAM_CODE, EstuderConnectionString)
                If dtMenus Is Nothing OrElse dtMenus.Rows.Count = 0 Then
                    Return 0
                End If
                Dim str As New Text.StringBuilder
                Dim FoundRows = dtMenus.Select(String.Format("PROGRAM_CODE='{0}'", "Cancelaciones"))
                If FoundRows IsNot Nothing Then
                    If FoundRows.Length > 0 Then
                        For Each row In FoundRows
                            Dim NewMenuProgramCode = MenuProgramCode(row(CATALOGUE_FIELD_OPTION_MENU_CAPTION).ToString)
                            If Not String.IsNullOrEmpty(NewMenuProgramCode) Then
                                ' Format arguments in order: new program code, row id, the book
                                ' option type, and the fixed assembly name.
                                str.AppendFormat(UPDATE_MENU_PROGRAM_CODE, NewMenuProgramCode, row(CATALOGUE_FIELD_ID), OPTIONTYPE_BOOK, "CancelaNET")
                            End If
                        Next
                        ' Skips the database call when no caption had a mapping.
                        If Not String.IsNullOrEmpty(str.ToString) Then
                            Return SqlHelper.ExecuteNonQuery(str.ToString, EstuderConnectionString)
                        End If
                    End If
                End If
                Return 0

            Catch ex As Exception
                Throw New Exception(String.Format("Error al actualizar el Program_code de los menús {0}", ex.Message))
            End Try
        End Function
        ''' <summary>
        ''' Exact-text mapping from menu caption to program-code constant. Any other caption returns
        ''' an empty string, and MenuFix then skips that row.
        ''' </summary>
        Private Function MenuProgramCode(OptionName As String) As String
            Select Case OptionName
                Case "Reporte de Facturas Canceladas"
                    Return REPORTECOMPROBANTESCANCELADOS
                Case "Configurar WebService"
                    Return CONFIGWEBSERVICE
                Case "Configuración General Guardadatos"
                    Return GUARDADATOSCONFIG
                Case "Reporte de Cancelaciones Pendientes"
                    Return REPORTECANCELACIONPENDIENTE
                Case Else
                    Return String.Empty
            End Select
        End Function
    End Class
End Namespace
