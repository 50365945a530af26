' Main MDI window that builds and runs the signed-in user's session. On load it checks project
' permission, then InitData logs the login and builds the application menu from the menu table,
' filtered by permission codes. It then builds the ribbon pages, which reuse the same menu
' buttons, and fills the user's shortcut bar. Menu buttons hold their menu id in Tag, so a click
' resolves the option through CLS_MENU_FILE and runs it through the shared executor ex0. License
' checks disable items found through InUserOptionTable. Most handlers share the bEnableEvents
' guard: they exit while it is False, clear it while they work, and restore it in Finally.
Imports System.IO
Imports LORVAVEX.MINETRA.CoreFoundation.ABCP.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.Chk_Net.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.CHK_NET.EntityObjects
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.InternalBooks
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.InternalBooks
Imports LORVAVEX.MINETRA.CoreFoundation.Estuder.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.Estuder.EntityObjects
Imports LORVAVEX.MINETRA.WinForms
Imports LORVAVEX.MINETRA.WinForms.ABCP.Classes
Imports LORVAVEX.MINETRA.WinForms.ABCP.Forms
Imports LORVAVEX.MINETRA.WinForms.Chk_Net
Imports LORVAVEX.MINETRA.WinForms.Estuder
Imports LORVAVEX.MINETRA.WinForms.Estuder.Forms
Imports LORVAVEX.EVRERA
Imports LORVAVEX.EVRERA.Classes

Public NotInheritable Class MainMenuForm

    ''' <summary>
    ''' Rows of the user's menu tree; CreateMenuSubItems reads MNU_ID, MNU_PARENT_ID, MNU_ORDER and
    ''' MNU_DESC from it.
    ''' </summary>
    Private _appMenuDataTable As DataTable
    ''' <summary>
    ''' Option table used by GetOptionImage, which looks up OPT_ID and reads the MNU_IMAGE bytes.
    ''' </summary>
    Private _OptionsDataTable As DataTable
    ''' <summary>
    ''' Permission rows for the user. HasPermision filters them on PRU_CODE, so this table must be
    ''' loaded by SetMenuConfiguration before any menu or ribbon is built.
    ''' </summary>
    Private _PermitionsDataTable As DataTable
    ''' <summary>
    ''' Shortcut link under the last right-click on the navigation bar; the open, delete and
    ''' properties context-menu handlers act on it and then clear it.
    ''' </summary>
    Private _selectedUserShortcut As DevExpress.XtraNavBar.NavBarItemLink
    ''' <summary>
    ''' Executor for menu options, recreated by each SetMenuConfiguration with this form as its
    ''' parent. It stays Nothing until that runs, so menu clicks, shortcuts and the startup option
    ''' all depend on the menu having been built.
    ''' </summary>
    Private ex0 As CLS_EXEC_MENU_OPTIONS
    Private zMenuPermitions As CLS_MenuPermitions
    ''' <summary>
    ''' Created in InitData; LoadApplicationMenu gets the user's menu from it, and
    ''' CreateMenuSubItems turns each row into the CLS_MenuInfo stored in InUserOptionTable.
    ''' </summary>
    Private zMENU_FILE As CLS_MENU
    ''' <summary>
    ''' Client configuration loaded by ChekWizardConfigurationInfo; it is read again separately
    ''' where it is needed, for example in LoadOptionType and ExitFromTrainingProject.
    ''' </summary>
    Private cfgInfo As CLS_EstuderConfigurationInfo
    Private zCfgBal As CLS_ClientConfiguration
    ''' <summary>
    ''' Ribbon page that was selected just before the last page change; RibbonControl_BeforeUnMerge
    ''' restores it when a child form's ribbon is unmerged.
    ''' </summary>
    Private _SelectedRibbonPage As DevExpress.XtraBars.Ribbon.RibbonPage
    ''' <summary>
    ''' Maps each bar item created for the application menu to the menu info of its row. It is
    ''' rebuilt on every LoadApplicationMenu, and DisableSatellite scans it by ProgramCode. Adding
    ''' the same item twice would throw, which is why the dictionary is replaced before each
    ''' rebuild.
    ''' </summary>
    Private InUserOptionTable As Dictionary(Of Object, CLS_MenuInfo)
    ''' <summary>
    ''' When True, closing the window does not show the login again, so the form really closes. It
    ''' is set at load time when the marker file exists.
    ''' </summary>
    Private _loginSkipped As Boolean

    Public Function IsLoginSkipped() As Boolean
        Return _loginSkipped
    End Function

    Public Sub SetLoginSkipped(ByVal Value As Boolean)
        _loginSkipped = Value
    End Sub

    ''' <summary>
    ''' Se genera para capturar el evento de cerrar sesión, para que se vuelva identificar el usuario 
    ''' </summary>
    Private Sub xESM100010_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        ' Reentrancy guard shared by most handlers: while one handler is running, other events
        ' that reach this form are ignored.
        If Not bEnableEvents Then
            Exit Sub
        End If
        ' Cleared so that events raised while the login dialog is open are ignored; Finally
        ' restores it even when an exception is thrown.
        Me.bEnableEvents = False
        Me.Cursor = Cursors.WaitCursor
        Try
            ' Logout is recorded in the access log and the bitacora on every close attempt, before
            ' the user is asked to log in again.
            AccessLogService.RecordLogout(gUsuario, CONFIG.CONN_STRING_PASS)
            Dim zBitBal As New CLS_Bitacora()
            zBitBal.PushBitacora(gUsuario.ID, CLS_BitacoraInfo.eType.Logout, ResourceStrings.GetString(589862012))

            'valida si se cerró el proyecto de entrenamiento
            ExitFromTrainingProject()

            ' Unless login is skipped, the login dialog is shown again. A successful login cancels
            ' the close and rebuilds the session in this order: identify the user, run InitData,
            ' check the product serials. A refused login leaves Cancel False, so the form closes.
            If Not Me.IsLoginSkipped() Then
                Dim logonForm = New LORVAVEX.MINETRA.WinForms.ABCP.Classes.CLS_User()
                If logonForm.Login(gUsuario, Me, False, Nothing, String.Empty) Then
                    ' Cancel keeps the main window open. InitData then records a fresh login for
                    ' the user who just signed in.
                    e.Cancel = True
                    Me.RecognizeUser()
                    Me.InitData()
                    Me.VerifyProductsSerialkey()
                End If
            End If
        Catch ex As Exception
            ' Chr(10) puts the error text on its own line under the handler name.
            MessageBox.Show(String.Format("Estuder / FormClosing " & Chr(10) & "-{0}", ex.Message))
        Finally
            SetProgramMessage(String.Empty)
            Me.bEnableEvents = True
            Me.Cursor = Cursors.Default
        End Try
    End Sub

    ''' <summary>
    ''' Keyboard shortcuts for the main window. Nivel 1 is required for F12, F11, F5, F2, F8, F6 and
    ''' Ctrl+R. F1, F9, Alt+A, Alt+Z and Space have no level check.
    ''' </summary>
    Private Sub xESM100010_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        If Not bEnableEvents Then
            Exit Sub
        End If
        Me.bEnableEvents = False
        Me.Cursor = Cursors.WaitCursor
        Try
            ' While an MDI child is open and active, no shortcut runs; Exit Try still passes
            ' through Finally, so the guard and cursor are restored.
            If Me.MdiChildren.Count > 0 AndAlso Me.ActiveMdiChild IsNot Nothing Then
                Exit Try
            End If

            ' And is not short-circuiting, so gUsuario.Nivel is read whenever these branches are
            ' tested, not only when the key matches.
            If e.KeyCode = Keys.F12 And gUsuario.Nivel = 1 Then
                ExecuteMenuConfig()

            ElseIf e.KeyCode = Keys.F1 Then
                EstuderTrigger.PerfomEstuderDocumentationForm()

            ElseIf e.KeyCode = Keys.F11 And gUsuario.Nivel = 1 Then
                EstuderTrigger.PerformBackupProject()

            ElseIf e.KeyCode = Keys.F5 And gUsuario.Nivel = 1 Then
                EstuderTrigger.PerfomEstuderGeneralConfiguration()

            ElseIf e.KeyCode = Keys.F9 Then
                EstuderTrigger.PerformProjectOrLicenseSelection()

            ElseIf e.KeyCode = Keys.F2 And gUsuario.Nivel = 1 Then
                EstuderTrigger.PerformMenuPermitionForm()

            ElseIf e.KeyCode = Keys.F8 And gUsuario.Nivel = 1 Then
                EstuderTrigger.PerformABCPForm()

            ElseIf e.KeyCode = Keys.F6 And gUsuario.Nivel = 1 Then
                ' After the eBook form, alerts, menu, ribbon and customization are all reloaded.
                ' The menu must be rebuilt before the ribbon because LoadRibbonConfiguration finds
                ' its buttons among the items SetMenuConfiguration creates.
                EstuderTrigger.PerformeBookForm()
                Me.IniAlertas()
                Me.SetMenuConfiguration()
                Me.LoadRibbonConfiguration()
                Me.ReLoadCustomization()

            ElseIf e.Alt = True And e.KeyCode = Keys.A Then
                EstuderTrigger.PerformScheduleForm()

            ElseIf e.Control = True And e.KeyCode = Keys.R And gUsuario.Nivel = 1 Then
                ' Only the ribbon is reloaded here, because the ribbon configuration form changes
                ' pages and groups but not the menu items themselves.
                EstuderTrigger.PerformRibbonConfigurationForm()
                Me.LoadRibbonConfiguration()


            ElseIf e.Alt = True And e.KeyCode = Keys.Z Then
                ' Closing goes through FormClosing, so logout is recorded and the login may be
                ' shown again.
                Me.Close()
            ElseIf e.KeyCode = Keys.Space Then

                Call SystemCommandHelper.Estril("Bienvenido a Estuder", 0)
            End If
        Catch ex As Exception
            MessageBox.Show(String.Format("Se produjo un error al intentar pulsar la tecla de acceso directo." & vbNewLine & _
                                          "-Error: {0}", ex.Message))
        Finally
            SetProgramMessage(String.Empty)
            Me.bEnableEvents = True
            Me.Cursor = Cursors.Default
        End Try
    End Sub

    ''' <summary>
    ''' The user's own configuration is used only when its UserName matches the current login;
    ''' otherwise the general configuration is read. An empty culture or theme keeps the current
    ''' value, and Apply runs even when no configuration was found.
    ''' </summary>
    Private Sub ReLoadCustomization()
        Try
            Dim zUserCfg = New LORVAVEX.MINETRA.CoreFoundation.Estuder.DataLayer.CLS_CONFIG99().GetConfig(gUsuario.Login)
            If zUserCfg Is Nothing OrElse zUserCfg.UserName <> gUsuario.Login Then
                zUserCfg = New LORVAVEX.MINETRA.CoreFoundation.Estuder.DataLayer.CLS_CONFIG99().GetConfig()
            End If
            If zUserCfg IsNot Nothing Then
                If Not String.IsNullOrEmpty(zUserCfg.CultureFormat) Then
                    Customization.CultureFormat = zUserCfg.CultureFormat
                End If
                If Not String.IsNullOrEmpty(zUserCfg.Theme) Then
                    Customization.Theme = zUserCfg.Theme
                End If
            End If
            Customization.Apply()
        Catch ex As Exception
            MessageBox.Show(String.Format("Error al aplicar la personalización" & vbNewLine & _
                                          "-Error: {0}", ex.Message))
        End Try
    End Sub

    ''' <summary>
    ''' Startup sequence: set the captions, validate project permission, and only when that passes
    ''' initialize data, check licenses and set up alerts.
    ''' </summary>
    Private Sub xESM100010_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        If Not bEnableEvents Then
            Exit Sub
        End If
        Me.bEnableEvents = False
        Try
            ' The window title and the form-name status label are set before anything that can
            ' fail, so they show even if initialization throws.
            Me.Text = AppResources.GetStringResource()
            blblForma.Caption = Me.Name
            Me.Cursor = Cursors.WaitCursor

            ' ValidarPermisosDelProyecto may open the project switch form or end the application.
            ' InitData and the license checks run only when it returns True.
            If ValidarPermisosDelProyecto() Then
                'carga las configuraciones de los produtos
                Me.InitData()

                'Verifica los seriales de los produtos
                Me.VerifyMinetraSerialKey()
                ' The program license is checked before the product serials; the former can
                ' disable the whole ribbon, while the latter disable single products.
                Me.VerifyProductsSerialkey()

                '----------------alert control-------------
                IniAlertas()
            End If

            ' The marker file is only tested for existence; its presence makes the form close
            ' without asking for login again.
            If File.Exists("C:\delete.lorvavex") Then
                _loginSkipped = True
            End If

        Catch ex As Exception
            MessageBox.Show(String.Format("Al iniciar el sistema se produjo un error:" & vbCrLf & "-Error: {0}", ex.Message))
        Finally
            SetProgramMessage(String.Empty)
            Me.Cursor = Cursors.Default
            Me.bEnableEvents = True
        End Try
    End Sub

    ''' <summary>
    ''' When the alerts control finishes an action, the base form's buttons are enabled again.
    ''' </summary>
    Private Sub CtrL_Alertas1_ActionComplited(sender As Object, e As EventArgs) Handles AlertsControl.ActionComplited
        ActivateButtons()
    End Sub

    ''' <summary>
    ''' Reverses the hidden state left by IniAlertas: the control is shown and the status-bar alert
    ''' indicator is hidden.
    ''' </summary>
    Private Sub ActivateAlertControl() Handles MyBase.ActivateControl
        AlertsControl.controlIsVisible = True
        AlertsControl.Visible = True
        AlertBarStaticItem.Visibility = DevExpress.XtraBars.BarItemVisibility.Never
    End Sub

    ''' <summary>
    ''' Opens the password dialog for the current login; the status message set here is not cleared
    ''' in Finally.
    ''' </summary>
    Private Sub ChangePasswordBarButtonItem_ItemClick(ByVal sender As Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs) Handles ChangePasswordButton.ItemClick
        If Not bEnableEvents Then
            Exit Sub
        End If
        Me.bEnableEvents = False
        Me.Cursor = Cursors.WaitCursor
        Try
            SetProgramMessage("Cambiando la contraseña del usuario")
            Dim xChgPass As New xChangePassword() With {.UserLogin = gUsuario.Login}
            xChgPass.ShowDialog()
        Catch ex As Exception
            MessageBox.Show(String.Format("Error al cambiar la contraseña" & vbNewLine & _
                                          "-Error: {0}", ex.Message))
        Finally
            bEnableEvents = True
            Me.Cursor = Cursors.Default
        End Try
    End Sub

    ''' <summary>
    ''' Goes through FormClosing like any other close.
    ''' </summary>
    Private Sub ExitBarButtonItem_ItemClick(ByVal sender As Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs) Handles ExitBarButtonItem.ItemClick
        Me.Close()
    End Sub


    ''' <summary>
    ''' Attached with AddHandler to each menu button in CreateMenuSubItems, so ribbon links that
    ''' reuse those buttons also arrive here.
    ''' </summary>
    Private Sub MenuItem_Click(ByVal sender As Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs)
        If Not bEnableEvents Then
            Exit Sub
        End If
        Me.bEnableEvents = False
        Me.Cursor = Cursors.WaitCursor
        Try
            ' The sender must be exactly a RibbonBarManager, because the pressed link is read from
            ' it; any other sender is ignored.
            If sender Is Nothing OrElse Not GetType(DevExpress.XtraBars.Ribbon.RibbonBarManager).Equals(sender.GetType()) Then
                Exit Try
            End If

            Dim mnuItemTag As Object = DirectCast(sender, DevExpress.XtraBars.Ribbon.RibbonBarManager).PressedLink.Item.Tag

            ' Tag must hold a positive numeric menu id; CreateMenuSubItems stores the raw MNU_ID
            ' there. A Tag of 57, for example, leads to GetMenuOption(57).
            If mnuItemTag Is Nothing OrElse Not IsNumeric(mnuItemTag) OrElse CInt(mnuItemTag) <= 0 Then
                Exit Try
            End If

            Dim iOptionId = CInt(mnuItemTag)
            Dim zExec As CLS_MENU_FILE = New CLS_MENU_FILE()
            Dim xOption As CLS_MenuOptionInfo = zExec.GetMenuOption(iOptionId)


            ' An unknown option or one with Id 0 or less is ignored without any message.
            If xOption Is Nothing OrElse xOption.Id <= 0 Then
                Exit Try
            End If
            SetProgramMessage(String.Format("Ejecutando la opción del menú {0}", xOption.ShortDescription))
            ex0.ExecuteOptionMenu(xOption, 1, 0)

            'Se introduce la opción seleccionada en la bitacora
            Dim zBitBal As New CLS_Bitacora()
            ' The logged caption includes the letter prefix added by CreateMenuSubItems, for
            ' example "B.Reports".
            zBitBal.PushBitacora(gUsuario.ID, CLS_BitacoraInfo.eType.Launch, [String].Format(ResourceStrings.GetString(589881484), e.Item.Caption))
            ' Alerts are queried again after every option runs, since an option may create new
            ' ones.
            AlertsControl.GetActiveAlerts()
        Catch ex As Exception
            MessageBox.Show(String.Format("Se produjo un error al ejecutar la opción del menú:" & vbNewLine & _
                                          "-Error: {0}", ex.Message))
        Finally
            SetProgramMessage(String.Empty)
            Me.bEnableEvents = True
            Me.Cursor = Cursors.Default
        End Try
    End Sub


    Private Sub ProgramInfoBarButtonItem_ItemClick(ByVal sender As Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs) Handles ProgramInfoButton.ItemClick
        If Not bEnableEvents Then
            Exit Sub
        End If
        Me.bEnableEvents = False
        Me.Cursor = Cursors.WaitCursor
        Try
            SetProgramMessage("Acerca de estuder")
            EstuderTrigger.PerformAboutUs()
        Catch ex As Exception
            MessageBox.Show(String.Format("Se produjo un error al ver información de estuder" & vbNewLine & _
                                          "-Error: {0}", ex.Message))
        Finally
            SetProgramMessage(String.Empty)
            Me.bEnableEvents = True
            Me.Cursor = Cursors.Default
        End Try
    End Sub
    ''' <summary>
    ''' Attached per item in GetShortcutConfiguration. The sender is the NavBarItem, and its Tag is
    ''' the RecordPopup built there; sender.Tag is resolved by late binding.
    ''' </summary>
    Private Sub ShortcutNavBarItem_LinkClicked(ByVal sender As Object, ByVal e As DevExpress.XtraNavBar.NavBarLinkEventArgs)
        If Not bEnableEvents Then
            Exit Sub
        End If
        Me.bEnableEvents = False
        Me.Cursor = Cursors.WaitCursor
        Try
            If sender Is Nothing OrElse sender.Tag Is Nothing Then
                Exit Try
            End If
            Dim mnuItem = CType(sender.Tag, RecordPopup)
            SetProgramMessage(String.Format("Ejecutando la opción del menú {0}", mnuItem.Name))
            With mnuItem
                ' A positive image id (loaded from iUSR_ID) is treated as a menu option id and
                ' runs exactly like a menu click. Otherwise the shortcut is taken as a file path.
                If .GetImageId() > 0 Then

                    Dim iOptionId As Integer = .GetImageId()
                    Dim zExec As New CLS_MENU_FILE()
                    Dim xOption As CLS_MenuOptionInfo = zExec.GetMenuOption(iOptionId)
                    If xOption IsNot Nothing AndAlso xOption.Id > 0 Then
                        ex0.ExecuteOptionMenu(xOption, 1, 0)
                        'Se introduce la opción seleccionada en la bitacora
                        Dim zBitBal As New CLS_Bitacora()
                        ' The bitacora entry uses the shortcut link's caption, not the option's
                        ' description.
                        zBitBal.PushBitacora(gUsuario.ID, CLS_BitacoraInfo.eType.Launch, [String].Format(ResourceStrings.GetString(589881484), e.Link.Caption))
                    End If
                ElseIf File.Exists(.GetImageName()) Then
                    ' The file is started as a process with the stored name as its file name.
                    Dim processInfo As New ProcessStartInfo(.GetImageName())
                    Dim documentProcess As New Process() With {.StartInfo = processInfo}

                    documentProcess.Start()
                Else
                    MessageBox.Show(String.Format("El archivo especificado no existe: {0}", Trim(.GetImageName())))
                End If
            End With

        Catch ex As Exception
            MessageBox.Show(String.Format("Se produjo un error al ejecutar la opción del menú:" & vbNewLine & _
                                          "-Error: {0}", ex.Message))
        Finally
            SetProgramMessage(String.Empty)
            Me.bEnableEvents = True
            Me.Cursor = Cursors.Default
        End Try
    End Sub
    ''' <summary>
    ''' Passing Nothing to UserShortcutConfiguration means a new shortcut rather than editing an
    ''' existing one.
    ''' </summary>
    Private Sub AddShortcutNavBarItem_LinkClicked(ByVal sender As Object, ByVal e As DevExpress.XtraNavBar.NavBarLinkEventArgs) Handles AddShortcutItem.LinkClicked
        If Not bEnableEvents Then
            Exit Sub
        End If
        Me.bEnableEvents = False
        Me.Cursor = Cursors.WaitCursor
        Try
            SetProgramMessage("Configurando un acceso directo del usuario")
            UserShortcutConfiguration(Nothing)

        Catch ex As Exception
            MessageBox.Show(String.Format("Se produjo un error al agregar el acceso directo [Menú principal].[Archivo].[Nuevo acceso directo]." & _
                                          vbNewLine & _
                                          "-Error: {0}", ex.Message))
        Finally
            SetProgramMessage(String.Empty)
            Me.bEnableEvents = True
            Me.Cursor = Cursors.Default
        End Try
    End Sub

    ''' <summary>
    ''' Right-click hit test on the shortcut bar. Over a link it remembers that link and shows the
    ''' item menu; over the shortcut group it shows the group menu; anywhere else nothing happens.
    ''' This handler does not use the bEnableEvents guard.
    ''' </summary>
    Private Sub UserShortcutNavBarControl_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles UserShortcutNavBar.MouseUp

        Try
            If e.Button = MouseButtons.Right Then

                Dim hInfo = UserShortcutNavBar.CalcHitInfo(New Point(e.X, e.Y))
                If hInfo Is Nothing Then
                    Exit Try
                End If

                If hInfo.Link IsNot Nothing Then
                    _selectedUserShortcut = hInfo.Link
                    ItemContextMenu.Show(UserShortcutNavBar, New Point(e.X, e.Y))

                ElseIf hInfo.Group IsNot Nothing AndAlso hInfo.Group Is ShortcutGroup Then

                    GroupContextMenu.Show(UserShortcutNavBar, New Point(e.X, e.Y))
                End If
            End If

        Catch ex As Exception
            MessageBox.Show(String.Format("Se produjo un error al obtener el menú contextual del navegador." & vbNewLine & _
                                          "-Error: {0}", ex.Message))
        End Try
    End Sub

    Private Sub NuevoAccesoDirectoToolStripMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles NewShortcutMenuItem.Click
        ' Reuses the add-shortcut handler with the first link of AddShortcutItem, so that item
        ' must have at least one link.
        AddShortcutNavBarItem_LinkClicked(AddShortcutItem, New DevExpress.XtraNavBar.NavBarLinkEventArgs(AddShortcutItem.Links(0)))
    End Sub

    ''' <summary>
    ''' PerformClick raises LinkClicked, which runs ShortcutNavBarItem_LinkClicked; the selection is
    ''' cleared either way.
    ''' </summary>
    Private Sub AbrirToolStripMenuItem_Click(ByVal sender As Object, ByVal e As EventArgs) Handles OpenShortcutMenuItem.Click
        If _selectedUserShortcut IsNot Nothing Then
            _selectedUserShortcut.PerformClick()
        End If
        _selectedUserShortcut = Nothing
    End Sub


    Private Sub BorrarToolStripMenuItem_Click(ByVal sender As Object, ByVal e As EventArgs) Handles DeleteShortcutMenuItem.Click
        If Not bEnableEvents Then
            Exit Sub
        End If
        Me.bEnableEvents = False
        Me.Cursor = Cursors.WaitCursor
        Try
            SetProgramMessage(String.Format("Borrando un acceso directo"))
            ' Only shortcuts whose Tag is a RecordPopup can be deleted; the record is deleted
            ' before the bar is rebuilt.
            If _selectedUserShortcut IsNot Nothing AndAlso _selectedUserShortcut.Item.Tag IsNot Nothing AndAlso TypeOf _selectedUserShortcut.Item.Tag Is RecordPopup Then
                DirectCast(_selectedUserShortcut.Item.Tag, RecordPopup).DeleteRecord()
                MessageBox.Show("El acceso directo ha sido eliminado", ResourceStrings.GetString(589871875), MessageBoxButtons.OK, MessageBoxIcon.Information)
                ' The reference is dropped before reloading because GetShortcutConfiguration
                ' recreates every item in the group.
                _selectedUserShortcut = Nothing
                GetShortcutConfiguration()
            End If
        Catch ex As Exception
            MessageBox.Show(String.Format("Se produjo un error al borrar el acceso directo del menú." & vbNewLine & _
                                          "-Error: {0}", ex.Message))
        Finally
            SetProgramMessage(String.Empty)
            Me.bEnableEvents = True
            Me.Cursor = Cursors.Default
        End Try
    End Sub

    Private Sub PropiedadesToolStripMenuItem_Click(ByVal sender As Object, ByVal e As EventArgs) Handles PropertiesShortcutMenuItem.Click
        If Not bEnableEvents Then
            Exit Sub
        End If
        Me.bEnableEvents = False
        Me.Cursor = Cursors.WaitCursor
        Try
            ' The existing RecordPopup is passed, so the dialog edits it instead of creating a new
            ' shortcut.
            If _selectedUserShortcut IsNot Nothing AndAlso _selectedUserShortcut.Item.Tag IsNot Nothing AndAlso TypeOf _selectedUserShortcut.Item.Tag Is RecordPopup Then
                SetProgramMessage(String.Format("Propiedades de acceso directo"))
                UserShortcutConfiguration(DirectCast(_selectedUserShortcut.Item.Tag, RecordPopup))
            End If

        Catch ex As Exception
            MessageBox.Show(String.Format("Se produjo un error al editar el acceso directo del menú." & vbNewLine & _
                                          "-Error: {0}", ex.Message))
        Finally
            SetProgramMessage(String.Empty)
            Me.bEnableEvents = True
            Me.Cursor = Cursors.Default
        End Try

    End Sub
#Region "Custome Menu"
    ''' <summary>
    ''' Remembers the page that is still selected before the change, for use by BeforeUnMerge.
    ''' </summary>
    Private Sub RibbonControl_SelectedPageChanging(ByVal sender As Object, ByVal e As DevExpress.XtraBars.Ribbon.RibbonPageChangingEventArgs) Handles RibbonControl.SelectedPageChanging
        _SelectedRibbonPage = RibbonControl.SelectedPage
    End Sub

    Private Sub RibbonControl_BeforeUnMerge(ByVal sender As Object, ByVal e As DevExpress.XtraBars.Ribbon.RibbonMergeEventArgs) Handles RibbonControl.BeforeUnMerge
        'When an MDI child form is closed, MS Office sets ActivePage to the page which preceeds the last page in the collection
        If _SelectedRibbonPage IsNot Nothing AndAlso RibbonControl.Pages.Contains(_SelectedRibbonPage) Then
            ' Restored only if the page still belongs to the ribbon, since LoadRibbonConfiguration
            ' may have cleared and recreated all pages.
            RibbonControl.SelectedPage = _SelectedRibbonPage
        End If
    End Sub

#End Region

    ''' <summary>
    ''' Runs one menu option at startup when the client configuration names one; an id of 0 or less
    ''' means no startup option. It is last in InitData, so ex0 and the options already exist.
    ''' </summary>
    Private Sub LoadOptionType()
        Try
            Dim zCfg As Integer = New CLS_ClientConfiguration().GetOptionType()

            If zCfg > 0 Then
                Dim xOption As CLS_MenuOptionInfo = New CLS_MENU_FILE().GetMenuOption(zCfg)

                If xOption IsNot Nothing AndAlso xOption.Id > 0 Then
                    SetProgramMessage(String.Format("Ejecutando la opción del menú {0}", xOption.ShortDescription))
                    ex0.ExecuteOptionMenu(xOption, 1, 0)
                End If
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message, ResourceStrings.GetString(589862202))
        End Try
    End Sub

    ''' <summary>
    ''' Registers the alerts control with the base form. When new alerts exist, the control stays
    ''' hidden and only the status-bar indicator appears; ActivateAlertControl shows it later.
    ''' Exceptions go to the caller's handler.
    ''' </summary>
    Private Sub IniAlertas()
        Try
            'alerter control
            MyBase.AlertControl = AlertsControl
            Dim alertBc As New CLS_AlertasConfigBAL()
            Dim zAlertas As New List(Of CLS_AlertasConfigInfo)
            zAlertas = alertBc.VerifyNewAlerts

            'nuevas alertas
            If zAlertas IsNot Nothing AndAlso zAlertas.Count >= 1 Then
                With AlertsControl
                    .Visible = False
                    .controlIsVisible = False
                    .Alertas = zAlertas
                    AlertBarStaticItem.Visibility = DevExpress.XtraBars.BarItemVisibility.Always
                End With
            Else
                'ocultar control
                AlertsControl.Visible = False
            End If
        Catch ex As Exception
            Throw ex
        End Try
    End Sub

    ''' <summary>
    ''' Users whose initials match the resource-defined value skip the check. Everyone else gets up
    ''' to two rounds: a failed check opens the project switch form, and a passed check returns
    ''' True. Because ChangeToProject replaces CONFIG, ProjectCode may differ on the next check.
    ''' After both rounds fail, one last check decides whether to end the application.
    ''' </summary>
    Private Function ValidarPermisosDelProyecto() As Boolean
        If String.Compare(gUsuario.Iniciales, ResourceStrings.GetString(589888781), True) <> 0 Then
            Dim oCls = New CLS_ProjectPermit()
            Dim i As Integer = 2
            While i > 0
                If Not oCls.UserHasPermitionToProject(gUsuario.Iniciales, CInt(CONFIG.ProjectCode)) Then
                    Me.ExecuteProjectSwitchForm()
                Else
                    Return True
                End If
                i -= 1
            End While

            If Not oCls.UserHasPermitionToProject(gUsuario.Iniciales, CInt(CONFIG.ProjectCode)) Then
                MessageBox.Show("El proyecto no puede ser continuado con los permisos actuales, la sesión será finalizada.")
                ' Application.Exit does not stop the current code at once, so False is returned
                ' and Load skips initialization.
                Application.Exit()
                Return False
            End If
        End If
        Return True
    End Function

    ''' <summary>
    ''' Lets other forms set or clear this window's event guard from outside.
    ''' </summary>
    Public Sub SetEnableEvents(ByVal Value As Boolean)
        bEnableEvents = Value
    End Sub

    ''' <summary>
    ''' Verifica que el usuario no haya requerido iniciar o hacer otra transacción sobre la base de datos
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub VerifyUserDuplicity()
        Try
            ' End terminates the whole process at once when there is no signed-in user or the user
            ' id is not positive.
            If gUsuario Is Nothing OrElse gUsuario.ID <= 0 Then
                End
            End If

            SetProgramMessage("Verificando la integridad del usuario")
            Dim BitMsg As String = [String].Empty
            ' Registers the login in the access log; the message written to BitMsg is kept as the
            ' user's session start text.
            Dim sessionResult As Integer = AccessLogService.RecordLogin(gUsuario, CONFIG.CONN_STRING_PASS, BitMsg, AppSettings.LibraryName)
            gUsuario.IniSesion = BitMsg
            ' Session result codes: -1 shows an error and terminates; 0 continues silently; 1 to
            ' 21 warn that the user is logged in elsewhere but continue. Any other value, such as
            ' 22 or -2, shows the account lock message and terminates.
            Select Case sessionResult
                Case -1
                    MessageBox.Show(ResourceStrings.GetString(589888915), ResourceStrings.GetString(589868540), MessageBoxButtons.OK, MessageBoxIcon.[Error])
                    End
                Case 0
                    'sesion activa
                Case 1 To 21
                    ' MainForm3 is used only as a modal message box here and is disposed right
                    ' after it closes.
                    Dim xMsg As New MainForm3()
                    xMsg.GetMessageLabel().Text = "¡Su usuario ya se encuentra logeado en otra sesión!"
                    xMsg.ShowDialog(Me)
                    xMsg.Dispose()
                Case Else
                    'bloqueo de cuenta
                    MessageBox.Show("Su usuario requerirá una contraseña para desbloquear su cuenta", ResourceStrings.GetString(589868540), MessageBoxButtons.OK, MessageBoxIcon.[Error])
                    End
            End Select

        Catch ex As Exception

            MessageBox.Show(String.Format("Error al inicializar el sistema." & vbNewLine & _
                                          "-Error: {0}", ex.Message))
        End Try
    End Sub

    ''' <summary>
    ''' Rebuilds the whole menu. It recreates the executor, clears the application menu, every
    ''' ribbon item and the status bar, re-adds the fixed status items, reloads the permissions, and
    ''' then builds the menu from data.
    ''' </summary>
    Public Sub SetMenuConfiguration()
        Try

            ' The progress item is visible only during the rebuild; Finally hides it again, even
            ' on error.
            ProgressBarEditItem.Visibility = DevExpress.XtraBars.BarItemVisibility.Always
            ex0 = New CLS_EXEC_MENU_OPTIONS()
            ex0.ParentForm = Me


            MainApplicationMenu.ClearLinks()
            ' Clearing Items removes the menu buttons that ribbon groups link to, so
            ' LoadRibbonConfiguration must run after this method.
            RibbonControl.Items.Clear()
            RibbonControl.StatusBar.ItemLinks.Clear()

            ' The order of these adds sets the left-to-right order of the status bar; each item is
            ' also put back into Items, because Items was just cleared.
            RibbonControl.StatusBar.ItemLinks.Add(blblForma)
            If Not RibbonControl.Items.Contains(blblForma) Then
                RibbonControl.Items.Add(blblForma)
            End If
            RibbonControl.StatusBar.ItemLinks.Add(blblVersion)
            If Not RibbonControl.Items.Contains(blblVersion) Then
                RibbonControl.Items.Add(blblVersion)
            End If

            RibbonControl.StatusBar.ItemLinks.Add(blblUsuario)
            If Not RibbonControl.Items.Contains(blblUsuario) Then
                RibbonControl.Items.Add(blblUsuario)
            End If

            RibbonControl.StatusBar.ItemLinks.Add(blblProyecto)
            If Not RibbonControl.Items.Contains(blblProyecto) Then
                RibbonControl.Items.Add(blblProyecto)
            End If

            RibbonControl.StatusBar.ItemLinks.Add(ProgramMessageBarStaticItem)
            If Not RibbonControl.Items.Contains(ProgramMessageBarStaticItem) Then
                RibbonControl.Items.Add(ProgramMessageBarStaticItem)
            End If

            RibbonControl.StatusBar.ItemLinks.Add(MailboxBarStaticItem)
            If Not RibbonControl.Items.Contains(MailboxBarStaticItem) Then
                RibbonControl.Items.Add(MailboxBarStaticItem)
            End If

            RibbonControl.StatusBar.ItemLinks.Add(FlagsBarStaticItem)
            If Not RibbonControl.Items.Contains(FlagsBarStaticItem) Then
                RibbonControl.Items.Add(FlagsBarStaticItem)
            End If

            RibbonControl.StatusBar.ItemLinks.Add(ProgressBarEditItem)
            If Not RibbonControl.Items.Contains(ProgressBarEditItem) Then
                RibbonControl.Items.Add(ProgressBarEditItem)
            End If

            'alerter control
            RibbonControl.StatusBar.ItemLinks.Add(AlertBarStaticItem)
            If Not RibbonControl.Items.Contains(AlertBarStaticItem) Then
                RibbonControl.Items.Add(AlertBarStaticItem)
            End If
            '-----------------------------------------------------------------

            RibbonControl.StatusBar.ItemLinks.Add(ActualTimeBarStaticItem)
            If Not RibbonControl.Items.Contains(ActualTimeBarStaticItem) Then
                RibbonControl.Items.Add(ActualTimeBarStaticItem)
            End If

            zMenuPermitions = New CLS_MenuPermitions()
            ' Permissions are fetched for the user's initials, position and group together;
            ' HasPermision treats a matching row from any of them as a grant.
            _PermitionsDataTable = zMenuPermitions.GetAllUserPermitions(gUsuario.Iniciales, gUsuario.PositionCode, gUsuario.GroupCode)

            'cargar los menues
            SetProgramMessage(String.Format("Cargando el menú desplegable de opciones para el usuario {0}", gUsuario.Nombre))
            Me.LoadApplicationMenu()

        Catch ex As Exception
            MessageBox.Show(String.Format("Error al configurar el menú." & vbNewLine & _
                                          "-Error: {0}", ex.Message))
            ' The error is also logged with the user before Finally hides the progress item.
            push_error_(gUsuario, ex)
        Finally
            ProgressBarEditItem.Visibility = DevExpress.XtraBars.BarItemVisibility.Never
        End Try
    End Sub

    Private Sub LoadApplicationMenu()
        Try
            SetProgramMessage("Cargando el menú desplegable estándar de la aplicación")
            ' Depends on zMENU_FILE, which InitData creates before calling SetMenuConfiguration.
            Me._appMenuDataTable = Me.zMENU_FILE.GetMenuForUser(gUsuario)

            Dim zCLS_MENU_FILE As New CLS_MENU_FILE()
            Me._OptionsDataTable = zCLS_MENU_FILE.GetOptionTable()

            ' Replaced on every build so that items from the previous menu, and their program
            ' codes, no longer match in DisableSatellite.
            InUserOptionTable = New Dictionary(Of Object, CLS_MenuInfo)()
            If _appMenuDataTable IsNot Nothing AndAlso _appMenuDataTable.Rows.Count > 0 Then
                SetProgramMessage(ResourceStrings.GetString(589889310))
                ' Building starts at parent id 0, the root rows of the menu tree, and the root
                ' level's items go straight into the application menu.
                CreateMenuSubItems(_appMenuDataTable, Me._OptionsDataTable, 0, Me.MainApplicationMenu)
            End If

            'creando el menú del usuario
            SettingsSubItem.ItemLinks.Clear()
            ' The fixed entries go after the generated ones: a settings submenu holding change
            ' password and about, followed by exit.
            Dim opts1() As DevExpress.XtraBars.BarItem = {ChangePasswordButton, ProgramInfoButton}
            SettingsSubItem.AddItems(opts1)

            Dim opts2() As DevExpress.XtraBars.BarItem = {SettingsSubItem, ExitBarButtonItem}
            MainApplicationMenu.AddItems(opts2)

            ' These fixed buttons are put back into Items because SetMenuConfiguration cleared
            ' them.
            If Not RibbonControl.Items.Contains(ChangePasswordButton) Then
                RibbonControl.Items.Add(ChangePasswordButton)
            End If
            If Not RibbonControl.Items.Contains(ProgramInfoButton) Then
                RibbonControl.Items.Add(ProgramInfoButton)
            End If
            If Not RibbonControl.Items.Contains(ExitBarButtonItem) Then
                RibbonControl.Items.Add(ExitBarButtonItem)
            End If
            If Not RibbonControl.Items.Contains(SettingsSubItem) Then
                RibbonControl.Items.Add(SettingsSubItem)
            End If

        Catch ex As Exception
            MessageBox.Show(String.Format("Error al cargar el menú desplegable de aplicación." & vbNewLine & _
                                          "-Error: {0}", ex.Message))
        End Try
    End Sub

    ''' <summary>
    ''' Recursive builder. It selects the rows whose MNU_PARENT_ID equals parentId, in MNU_ORDER,
    ''' skips rows without permission, and makes a submenu or a button for each remaining row.
    ''' Children of a skipped submenu are never visited, because the recursion starts only from rows
    ''' that were added.
    ''' </summary>
    Private Sub CreateMenuSubItems(ByVal MenuItemsTable As DataTable, ByVal OptionsTable As DataTable, _
                                   ByVal parentId As Integer, ByVal parentMenu As Object)

        Try
            If parentMenu IsNot Nothing AndAlso GetType(DevExpress.XtraBars.Ribbon.ApplicationMenu).Equals(parentMenu.GetType()) OrElse GetType(DevExpress.XtraBars.BarSubItem).Equals(parentMenu.GetType()) Then

                Dim mnuObj As DevExpress.XtraBars.BarButtonItem
                Dim subMnuObj As DevExpress.XtraBars.BarSubItem
                Dim menuButtonClick As DevExpress.XtraBars.BarButtonItem
                Dim oRow As DataRow
                Dim iMenuCode As Integer
                ' Letter prefix for captions, restarting at "A" in every call. Three permitted
                ' children get "A.", "B." and "C."; a skipped row keeps its letter because
                ' Continue For jumps past the increment.
                Dim menuSuffix = "A"

                ' For the root call the filter is "MNU_PARENT_ID=0".
                Dim dr = MenuItemsTable.Select([String].Format("{0}={1}", "MNU_PARENT_ID", parentId), "MNU_ORDER", DataViewRowState.CurrentRows)

                If dr IsNot Nothing AndAlso dr.Length > 0 Then

                    For Each oRow In dr
                        iMenuCode = CInt(oRow("MNU_ID"))

                        'Si no tiene permiso se excluye.
                        If Not HasPermision(iMenuCode) Then
                            Continue For
                        End If

                        ' A row whose type column, named by a resource string, is 0 becomes a
                        ' submenu; any other value, DBNull included, becomes a clickable button.
                        If Not IsDBNull(oRow(ResourceStrings.GetString(589889369))) AndAlso oRow(ResourceStrings.GetString(589889369)) = 0 Then

                            'SubItem
                            subMnuObj = New DevExpress.XtraBars.BarSubItem()
                            With subMnuObj
                                ' Bar ids are offset by 1000, while Tag keeps the raw MNU_ID that
                                ' MenuItem_Click and GetMenuButton read back.
                                .Id = iMenuCode + 1000
                                .Name = [String].Format("{0}", oRow("MNU_ID").ToString().Trim())
                                .Caption = [String].Format("{0}.{1}", menuSuffix, oRow("MNU_DESC").ToString().Trim())
                                .Description = oRow(ResourceStrings.GetString(589889435)).ToString().Trim()
                                .Tag = iMenuCode
                                .LargeImageIndex = 30
                                .ImageIndex = 11
                                .MenuDrawMode = DevExpress.XtraBars.MenuDrawMode.LargeImagesTextDescription
                                .AllowRightClickInMenu = False
                                ' Dictionary key is the bar item itself; the menu info from the
                                ' row carries the ProgramCode that DisableSatellite compares.
                                InUserOptionTable.Add(subMnuObj, zMENU_FILE.GetMenuInfo(oRow))
                                Me.RibbonControl.Items.Add(subMnuObj)

                                If GetType(DevExpress.XtraBars.Ribbon.ApplicationMenu).Equals(parentMenu.GetType()) Then
                                    DirectCast(parentMenu, DevExpress.XtraBars.Ribbon.ApplicationMenu).ItemLinks.Add(subMnuObj)
                                ElseIf GetType(DevExpress.XtraBars.BarSubItem).Equals(parentMenu.GetType()) Then
                                    DirectCast(parentMenu, DevExpress.XtraBars.BarSubItem).ItemLinks.Add(subMnuObj)
                                    ' Under a submenu, the link is also registered in
                                    ' LinksPersistInfo as well as ItemLinks.
                                    DirectCast(parentMenu, DevExpress.XtraBars.BarSubItem).LinksPersistInfo.Add(New DevExpress.XtraBars.LinkPersistInfo(subMnuObj))
                                End If
                                ' Recurses with this row as parent, so the table must form a tree;
                                ' a row that led back to one of its own ancestors would recurse
                                ' without end.
                                CreateMenuSubItems(MenuItemsTable, OptionsTable, CInt(oRow("MNU_ID")), subMnuObj)
                            End With
                        Else

                            'MenuItem
                            menuButtonClick = New DevExpress.XtraBars.BarButtonItem()
                            mnuObj = menuButtonClick
                            With mnuObj
                                .Id = iMenuCode + 1000
                                .Name = [String].Format("{0}", oRow("MNU_ID").ToString().Trim())

                                .Caption = [String].Format("{0}.{1}", menuSuffix, oRow("MNU_DESC").ToString().Trim())
                                .Description = oRow(ResourceStrings.GetString(589889435)).ToString().Trim()
                                .Tag = iMenuCode
                                .ButtonStyle = DevExpress.XtraBars.BarButtonStyle.Default
                                .AllowRightClickInMenu = False

                                'Recuperar la imagen de la opción
                                Dim img As System.Drawing.Image = GetOptionImage(iMenuCode)
                                If img IsNot Nothing Then
                                    Dim h = Me.LargeImage.Images.Count
                                    LargeImage.AddImage(img)
                                    .LargeImageIndex = h

                                    Dim h1 = SmallImageStatus.Images.Count
                                    SmallImageStatus.AddImage(img)
                                    .ImageIndex = h1
                                Else
                                    .LargeImageIndex = 29
                                    .ImageIndex = 10
                                End If
                                ' Each button gets its own handler, so only the buttons built here
                                ' react to clicks through MenuItem_Click.
                                AddHandler menuButtonClick.ItemClick, AddressOf Me.MenuItem_Click
                            End With

                            InUserOptionTable.Add(menuButtonClick, zMENU_FILE.GetMenuInfo(oRow))

                            Me.RibbonControl.Items.Add(menuButtonClick)
                            If GetType(DevExpress.XtraBars.Ribbon.ApplicationMenu).Equals(parentMenu.GetType()) Then
                                DirectCast(parentMenu, DevExpress.XtraBars.Ribbon.ApplicationMenu).ItemLinks.Add(menuButtonClick)
                            ElseIf GetType(DevExpress.XtraBars.BarSubItem).Equals(parentMenu.GetType()) Then
                                DirectCast(parentMenu, DevExpress.XtraBars.BarSubItem).ItemLinks.Add(menuButtonClick)
                                DirectCast(parentMenu, DevExpress.XtraBars.BarSubItem).LinksPersistInfo.Add(New DevExpress.XtraBars.LinkPersistInfo(menuButtonClick))
                            End If
                        End If
                        ' Advances the prefix one character code, from "A" to "B" and so on.
                        menuSuffix = Chr(Asc(menuSuffix) + 1)
                    Next oRow
                End If
            End If
            ' Runs at the end of every call, the recursive ones included, so alerts are queried
            ' once per submenu level built.
            AlertsControl.GetActiveAlerts()
        Catch ex As Exception
            MessageBox.Show(String.Format("Error al crear el menú desplegable." & vbNewLine & _
                                          "-Error: {0}", ex.Message))
        End Try
    End Sub

    ''' <summary>
    ''' Checks three permission codes in order, C-, T- and O- followed by the menu id, and returns
    ''' True on the first match. For id 57 the filters are PRU_CODE='C-57', then 'T-57', then
    ''' 'O-57'. If the lookup throws, for example because the table is not loaded, a message is
    ''' shown and False is returned.
    ''' </summary>
    Private Function HasPermision(ByVal iMenuId As Integer) As Boolean
        Try

            Dim strFilter = [String].Format("PRU_CODE='C-{0}'", iMenuId)
            Dim drResults = _PermitionsDataTable.Select(strFilter, [String].Empty, DataViewRowState.CurrentRows)
            If drResults IsNot Nothing AndAlso drResults.Length > 0 Then
                Return True
            End If

            'El menú recién creado no tiene permisos, obtener el permiso de la opción padre
            strFilter = [String].Format("PRU_CODE='T-{0}'", iMenuId)
            drResults = _PermitionsDataTable.Select(strFilter, [String].Empty, DataViewRowState.CurrentRows)
            If drResults IsNot Nothing AndAlso drResults.Length > 0 Then
                Return True
            End If

            'Los menú de aplicación tienen este prefijo O-
            strFilter = [String].Format("PRU_CODE='O-{0}'", iMenuId)
            drResults = _PermitionsDataTable.Select(strFilter, [String].Empty, DataViewRowState.CurrentRows)
            If drResults IsNot Nothing AndAlso drResults.Length > 0 Then
                Return True
            End If

        Catch ex As Exception
            MessageBox.Show(String.Format("Error al buscar los permisos de las opciones." & vbNewLine & _
                                          "-Error: {0}", ex.Message))
        End Try
        Return False
    End Function

    Private Function GetOptionImage(ByVal iMenuId As Integer) As System.Drawing.Image
        Dim img As System.Drawing.Image = Nothing
        Try
            Const importField As String = "MNU_IMAGE"
            ' The option row is matched with OPT_ID equal to the menu id, so option ids and menu
            ' ids share the same numbers.
            Dim dr = Me._OptionsDataTable.Select([String].Format("OPT_ID={0}", iMenuId), [String].Empty, DataViewRowState.CurrentRows)
            If dr IsNot Nothing AndAlso dr.Length > 0 AndAlso Not IsDBNull(dr(0)(importField)) Then
                Dim _fileContentByteArr As Byte() = DirectCast(dr(0)(importField), Byte())
                Dim _fileContentMS As New System.IO.MemoryStream(_fileContentByteArr, 0, _fileContentByteArr.Length)

                _fileContentMS.Write(_fileContentByteArr, 0, _fileContentByteArr.Length)

                ' The memory stream is left open because a GDI+ image loaded from a stream needs
                ' that stream for the image's lifetime.
                img = System.Drawing.Image.FromStream(_fileContentMS)
            End If
        Catch ex As Exception
            MessageBox.Show(String.Format("Error al obtener la imagen de la opción." & vbNewLine & _
                                          "-Error: {0}", ex.Message))
        End Try

        Return img
    End Function

#Region "Ribbon Menu Configuration"
    ''' <summary>
    ''' Rebuilds the ribbon from one configuration table on three levels: page rows, group rows
    ''' whose parent column equals the page's MNU_ID, and option rows whose parent equals the
    ''' group's MNU_ID. Each option links to the button already built by CreateMenuSubItems, so
    ''' ribbon and menu share the same item, click handler and Enabled state.
    ''' </summary>
    Private Sub LoadRibbonConfiguration()
        Try '--> Cargar la configuración del panel de tareas
            SetProgramMessage("Configurando el menú de titulos")
            Dim dt = New CLS_RibbonConfiguration().GetSimpleTable()
            Dim zMenuTable = New CLS_MENU().GetMenu()

            For Each ribbonpage As DevExpress.XtraBars.Ribbon.RibbonPage In RibbonControl.Pages
                For Each rpg As DevExpress.XtraBars.Ribbon.RibbonPageGroup In ribbonpage.Groups
                    ' Group links and groups are cleared before the pages so that no link from the
                    ' previous layout remains.
                    rpg.ItemLinks.Clear()
                Next
                ribbonpage.Groups.Clear()
            Next
            RibbonControl.Pages.Clear()

            If dt IsNot Nothing AndAlso dt.Rows.Count > 0 Then
                'Se cargaran las pestañas
                Dim drPages = dt.Select([String].Format(ResourceStrings.GetString(589889271), ResourceStrings.GetString(589887753)), [String].Format(ResourceStrings.GetString(589887770), ResourceStrings.GetString(589887753), ResourceStrings.GetString(589887787)), DataViewRowState.CurrentRows)
                If drPages IsNot Nothing AndAlso drPages.Length > 0 Then

                    For Each oPage As DataRow In drPages
                        Dim itemPage As New DevExpress.XtraBars.Ribbon.RibbonPage(oPage(ResourceStrings.GetString(589872874)).ToString.Trim)
                        Me.RibbonControl.Pages.Add(itemPage)

                        ' Column names and filter format come from resource strings; the group
                        ' filter compares that parent column with the page row's MNU_ID.
                        Dim drGroups = dt.Select([String].Format("{0}={1}", ResourceStrings.GetString(589887753), oPage("MNU_ID")), ResourceStrings.GetString(589887787), DataViewRowState.CurrentRows)
                        If drGroups Is Nothing OrElse drGroups.Length <= 0 Then
                            Continue For
                        End If

                        For Each oGroup As DataRow In drGroups
                            Dim groupItem As New DevExpress.XtraBars.Ribbon.RibbonPageGroup(oGroup(ResourceStrings.GetString(589872874)).ToString.Trim)
                            itemPage.Groups.Add(groupItem)

                            Dim drOptions = dt.Select([String].Format("{0}={1}", ResourceStrings.GetString(589887753), oGroup("MNU_ID")), ResourceStrings.GetString(589887787), DataViewRowState.CurrentRows)
                            If drOptions Is Nothing OrElse drOptions.Length <= 0 Then
                                Continue For
                            End If

                            For Each oOption As DataRow In drOptions
                                ' Same permission test as the application menu, so the ribbon
                                ' never shows an option the menu would hide.
                                If Not HasPermision(CInt(oOption(ResourceStrings.GetString(589887807)))) Then
                                    Continue For
                                End If
                                ' GetMenuButton returns Nothing when no matching button was built;
                                ' the tooltip code then throws inside the inner Try, that error is
                                ' ignored, and the link is skipped.
                                Dim ribbonOpt As DevExpress.XtraBars.BarButtonItem = Me.GetMenuButton(CInt(oOption(ResourceStrings.GetString(589887807))))
                                Try
                                    Dim drMenu = zMenuTable.Select([String].Format("{0}='{1}'", "MNU_ID", oOption(ResourceStrings.GetString(589887807))))
                                    ' The tooltip text comes from the menu table row with the same
                                    ' MNU_ID; an empty description leaves the button without a
                                    ' tooltip.
                                    If drMenu IsNot Nothing AndAlso drMenu.Count > 0 AndAlso Not String.IsNullOrWhiteSpace(drMenu(0)(ResourceStrings.GetString(589889435)).ToString) Then

                                        Dim supert As New DevExpress.Utils.SuperToolTipSetupArgs()
                                        With supert
                                            .Title.Text = ribbonOpt.Caption
                                            .Contents.Text = drMenu(0)(ResourceStrings.GetString(589889435)).ToString.Trim
                                            .Footer.Text = "Press F1 for more help."
                                            .ShowFooterSeparator = True
                                        End With

                                        ribbonOpt.SuperTip = New DevExpress.Utils.SuperToolTip
                                        ribbonOpt.SuperTip.Setup(supert)
                                    End If
                                Catch
                                End Try
                                If ribbonOpt IsNot Nothing Then
                                    groupItem.ItemLinks.Add(ribbonOpt)
                                End If
                            Next oOption
                        Next oGroup
                    Next oPage
                End If
            End If
            ' Pages and groups that received no links are hidden after the build.
            Me.OcultarPaginasGruposVacios()
        Catch ex As Exception
            MessageBox.Show(String.Format("Error al aplicar la configuración de titulos" & vbNewLine & _
                                          "-Error: {0}", ex.Message))
        End Try
    End Sub

    ''' <summary>
    ''' Linear scan of all ribbon items. It returns the first item whose type is exactly
    ''' BarButtonItem and whose numeric Tag equals the menu id, or Nothing when there is none.
    ''' </summary>
    Private Function GetMenuButton(ByVal iMenuCode As Integer) As DevExpress.XtraBars.BarButtonItem
        Dim mnuItem As DevExpress.XtraBars.BarButtonItem = Nothing
        Try
            For Each menuObj As Object In Me.RibbonControl.Items
                If GetType(DevExpress.XtraBars.BarButtonItem).Equals(menuObj.GetType()) Then
                    If DirectCast(menuObj, DevExpress.XtraBars.BarButtonItem).Tag IsNot Nothing AndAlso IsNumeric(DirectCast(menuObj, DevExpress.XtraBars.BarButtonItem).Tag) AndAlso CInt(DirectCast(menuObj, DevExpress.XtraBars.BarButtonItem).Tag) = iMenuCode Then
                        mnuItem = DirectCast(menuObj, DevExpress.XtraBars.BarButtonItem)
                        Exit For
                    End If
                End If
            Next
        Catch ex As Exception
            MessageBox.Show(String.Format("Error al buscar la opción en el menú." & vbNewLine & _
                                          "-Error: {0}", ex.Message))
        End Try
        Return mnuItem
    End Function

    ''' <summary>
    ''' Finds the first submenu whose caption contains "." plus the name, ignoring case and spaces
    ''' at the ends. For example, "prod" matches the caption "B.PRODUCTS", since the captions have
    ''' the form letter-dot-description.
    ''' </summary>
    Private Function GetMenuSubItem(ByVal SubItemName As String) As DevExpress.XtraBars.BarSubItem
        Dim mnuItem As DevExpress.XtraBars.BarSubItem = Nothing

        For Each menuObj As Object In Me.RibbonControl.Items
            If GetType(DevExpress.XtraBars.BarSubItem).Equals(menuObj.GetType()) AndAlso InStr(DirectCast(menuObj, DevExpress.XtraBars.BarSubItem).Caption.Trim.ToUpper(), "." & SubItemName.Trim.ToUpper()) > 0 Then
                mnuItem = DirectCast(menuObj, DevExpress.XtraBars.BarSubItem)
                Exit For
            End If
        Next
        Return mnuItem
    End Function

    ''' <summary>
    ''' Disables every button under the submenu, descending into nested submenus, but leaves the
    ''' nested submenus' own Enabled state unchanged; it always returns True.
    ''' </summary>
    Public Function DeshabilitaSubOpciones(ByVal mnusub As DevExpress.XtraBars.BarSubItem) As Boolean
        Dim lnk As Object
        If mnusub IsNot Nothing AndAlso mnusub.ItemLinks IsNot Nothing AndAlso mnusub.ItemLinks.Count > 0 Then
            For Each lnk In mnusub.ItemLinks
                If GetType(DevExpress.XtraBars.BarSubItemLink).Equals(lnk.GetType()) Then
                    DeshabilitaSubOpciones(DirectCast(lnk.Item, DevExpress.XtraBars.BarSubItem))
                ElseIf GetType(DevExpress.XtraBars.BarButtonItemLink).Equals(lnk.GetType()) Then
                    lnk.Item.Enabled = False
                End If
            Next
        End If
        Return True
    End Function

    ''' <summary>
    ''' The configuration dialog is logged before it opens. When it closes, menu and ribbon are
    ''' rebuilt and satellite expiry is applied again, because the rebuild creates every item
    ''' enabled.
    ''' </summary>
    Public Sub ExecuteMenuConfig()
        Try
            Dim zBitBal As New CLS_Bitacora()
            zBitBal.PushBitacora(gUsuario.ID, CLS_BitacoraInfo.eType.ConfigurarMenú, "Se ejecutó la configuración del menú")
            Using frm As New xESC100013()
                frm.ShowDialog()
            End Using
            Me.SetMenuConfiguration()
            Me.LoadRibbonConfiguration()
            Me.CheckSatelliteMenus()

        Catch ex As Exception
            MessageBox.Show(String.Format("Error al configurar el menú." & vbNewLine & _
                                          "-Error: {0}", ex.Message))
        End Try
    End Sub


    Public Sub LoadImageFromConfig()
        Try
            MyBase.GetCenterPanelImage()
        Catch ex As Exception
            MessageBox.Show(String.Format("Error al aplicar la imagen" & vbNewLine & _
                                          "-Error: {0}", ex.Message))
        End Try
    End Sub
#End Region


#Region "Satellites Configuration"
    ''' <summary>
    ''' The project list is deserialized inside its own empty Try; if that fails, the dialog opens
    ''' without a list. Only OK with a selected project leads to a switch.
    ''' </summary>
    Public Sub ExecuteProjectSwitchForm()
        Try
            Using zls1 As New xESP110011
                Dim bal As New CLS_Project
                With zls1
                    Try
                        .Projects = bal.DeserializeProjects()
                    Catch : End Try

                    If .ShowDialog() = Windows.Forms.DialogResult.OK AndAlso .SelectedProject IsNot Nothing Then
                        ChangeToProject(.SelectedProject)
                    End If
                End With
            End Using
        Catch ex As Exception
            MessageBox.Show(String.Format("Error al cargar el entorno interactivo" & vbNewLine & _
                                         "-Error: {0}", ex.Message))
        End Try
    End Sub

    Public Sub ChangeToProject(ByVal project As CLS_ProjectInfo)
        Try
            Dim zBALCHKNET As New CLS_Project()
            ' The connection settings for the target project are built before the permission check
            ' and are used both for verifying the user and for replacing CONFIG.
            Dim cfg As LORVAVEX.EVRERA.BusinessLayer.CLS_Config99 = zBALCHKNET.GetConnectionStringsObject(project)
            Dim zPermissionService As New CLS_ProjectPermit
            If Not zPermissionService.UserHasPermitionToProject(gUsuario.Iniciales, project.Id) Then
                MessageBox.Show("El usuario no tiene accesos en el proyecto seleccionado")
                Exit Sub
            End If
            ' Logout from the current project is recorded as soon as permission is confirmed,
            ' before the target databases are checked.
            AccessLogService.RecordLogout(gUsuario, CONFIG.CONN_STRING_PASS)

            ' If the target databases cannot be reached, nothing else happens.
            If zBALCHKNET.VerifyConnectionToProjectDatabases(project) Then
                '<---Verificar que el usuario esté en el proyecto
                If CLS_USUARIO.ExistUsuario_(gUsuario.Login, gUsuario.Password, cfg.PassConnectionString) Then
                    '-----PreVerify-----
                    Dim product1 As New LORVAVEX.MINETRA.CoreFoundation.Estuder.BusinessLayer.CLS_ProductInfo() With {.ConnectionString = cfg.EstuderConnectionString}
                    Dim xProd1 As LORVAVEX.MINETRA.CoreFoundation.Estuder.EntityObjects.CLS_ProductInfo = product1.GetEntityObject()
                    If xProd1.EstuderVersion < "1.0.0.0" Then
                        If MessageBox.Show(String.Format("La versión de la base de datos ({0}) no corresponde con la versión del sistema ({1}). ¿Desea actualizar la base de datos {2}?", xProd1.EstuderVersion, "1.0.0.0", vbCrLf), "Actualizar bases de datos", MessageBoxButtons.YesNo, MessageBoxIcon.[Question]) = Windows.Forms.DialogResult.Yes Then
                            Dim xBalPro As New LORVAVEX.MINETRA.Chk_Net.BusinessLayer.CLS_Project()
                            ' The progress maximum of 11 is the number of tables the verification
                            ' processes.
                            Using frmProgress As New xFrmProgress(xBalPro.ProgressTable)
                                With frmProgress
                                    'las tablas a procesar
                                    .ProgressBarControl1.Properties.Maximum = 11
                                    'iniciar el formulario de progreso
                                    .Show()
                                    ' DoEvents lets the progress form paint before the blocking
                                    ' database verification starts.
                                    Application.DoEvents()
                                    'llenar el formularion con los datos
                                    xBalPro.VerifyProjectDatabases(project)
                                    .Close()
                                End With
                            End Using
                        End If
                    End If
                    '------PreVerify------


                    '<---set session
                    AccessLogService.RecordLogout(gUsuario, CONFIG.CONN_STRING_PASS)
                    Dim zBitBal As New CLS_Bitacora()
                    zBitBal.PushBitacora(gUsuario.ID, CLS_BitacoraInfo.eType.Logout, ResourceStrings.GetString(589862012))
                    ' From here on the global CONFIG is the target project's. The base
                    ' configuration is reloaded and InitData rebuilds the session and menus under
                    ' it, and the connection string fields are then copied from the re-read
                    ' configuration.
                    CONFIG = cfg
                    MyBase.ReloadConfiguration()
                    Me.InitData()
                    cfg.LoadXMLSchema()
                    CONFIG.Save()
                    CONFIG.Read()
                    ' Same mapping as LoadLorvavexSysConfiguration: BOOK from System, PASS from
                    ' Pass, SIST from Estuder.
                    CONFIG.CONN_STRING_BOOK = CONFIG.SystemConnectionString
                    CONFIG.CONN_STRING_PASS = CONFIG.PassConnectionString
                    CONFIG.CONN_STRING_SIST = CONFIG.EstuderConnectionString

                    MessageBox.Show("Cambio de proyecto realizado satisfactoriamente", ResourceStrings.GetString(589871875), MessageBoxButtons.OK, MessageBoxIcon.Information)
                Else
                    ' When the user is missing in the target project, login runs against the
                    ' target configuration, and a successful login rebuilds the session. CONFIG is
                    ' not replaced in this branch.
                    MessageBox.Show(String.Format("El usuario {0} no fue encontrado en el proyecto." & vbNewLine & "Se ejecutará el proceso de login en este proyecto.", gUsuario.Login))
                    Dim logonForm = New LORVAVEX.MINETRA.WinForms.ABCP.Classes.CLS_User()
                    If logonForm.Login(gUsuario, Me, True, cfg, cfg.ProjectName) Then
                        Me.RecognizeUser()
                        Me.InitData()
                        Me.VerifyProductsSerialkey()
                    End If
                End If
            End If
        Catch ex As Exception
            MessageBox.Show(String.Format("Error al cargar la información del proyecto." & vbNewLine & _
                                          "-Error: {0}", ex.Message))
        End Try
    End Sub
#End Region

    ''' <summary>
    ''' Builds the session in a fixed order: menu source, center image, duplicate-session check
    ''' (which may end the process), login log entry, menu, ribbon, shortcuts, client configuration,
    ''' startup option.
    ''' </summary>
    Public Function InitData() As Boolean
        Try

            With RibbonControl.Manager
                ' Alt and F10 no longer open the menu, so Alt+A and Alt+Z reach the KeyDown
                ' shortcuts.
                .UseAltKeyForMenu = False
                .UseF10KeyForMenu = False
            End With

            Me.zMENU_FILE = New CLS_MENU()
            Me.GetCenterPanelImage()
            VerifyUserDuplicity()

            Dim zBitBal As New CLS_Bitacora()
            zBitBal.PushBitacora(gUsuario.ID, CLS_BitacoraInfo.eType.Login, ResourceStrings.GetString(589888340))

            ' '<--- inicia el menú
            Me.SetMenuConfiguration()
            ' Ribbon after menu and shortcuts after both, because both reuse buttons and images
            ' the menu build creates.
            Me.LoadRibbonConfiguration()
            ' '<--- inicia la barra de atajos
            Me.GetShortcutConfiguration()
            Me.ChekWizardConfigurationInfo()

            Me.LoadOptionType()

        Catch ex As Exception
            MessageBox.Show(String.Format("Error al inicializar la aplicación" & vbNewLine & _
                                          "-Error: {0}", ex.Message))
        Finally
            SetProgramMessage(String.Empty)
        End Try
    End Function

    ''' <summary>
    ''' Loads the client configuration into cfgInfo and keeps its service in zCfgBal; errors are
    ''' passed up to InitData's handler.
    ''' </summary>
    Private Function ChekWizardConfigurationInfo() As Boolean
        Try
            Me.Cursor = Cursors.WaitCursor
            zCfgBal = New CLS_ClientConfiguration()

            cfgInfo = zCfgBal.GetConfig()

            If String.IsNullOrEmpty(cfgInfo.ClientName) Then
                Dim zls1 As New xESC320010
            End If
        Catch ex As Exception
            Throw ex
        Finally
            SetProgramMessage(String.Empty)
            Me.Cursor = Cursors.Default
        End Try
    End Function

    ''' <summary>
    ''' Full reload: re-reads the configuration file, identifies the user again and rebuilds the
    ''' session.
    ''' </summary>
    Public Function ReloadAllconfiguration() As Boolean
        Try
            LoadLorvavexSysConfiguration()
            Me.RecognizeUser()
            Me.InitData()
            Return True
        Catch ex As Exception
            MessageBox.Show(String.Format("Error al recuperar la configuración del sistema" & vbNewLine & _
                                          "-Error: {0}", ex.Message))
        End Try
    End Function

    ''' <summary>
    ''' Re-reads the configuration and copies its three connection strings into the CONN_STRING
    ''' fields the rest of the program uses.
    ''' </summary>
    Private Function LoadLorvavexSysConfiguration() As Boolean
        Try

            SetProgramMessage("Recuperando la configuración general")

            'carga las conexiones a las bases de datos
            CONFIG.Read()
            CONFIG.CONN_STRING_SIST = CONFIG.EstuderConnectionString
            CONFIG.CONN_STRING_PASS = CONFIG.PassConnectionString
            CONFIG.CONN_STRING_BOOK = CONFIG.SystemConnectionString

        Catch ex As Exception
            MessageBox.Show(String.Format("Error al inicializar la configuración general" & vbNewLine & _
                                          "-Error: {0}", ex.Message))
        End Try

    End Function

    ''' <summary>
    ''' Menu before ribbon, because the ribbon links to buttons created by the menu build.
    ''' </summary>
    Public Sub SetConfiguracionMenu()

        Me.SetMenuConfiguration()
        Me.LoadRibbonConfiguration()
    End Sub


#Region "Navigation Bar"
    ''' <summary>
    ''' Rebuilds the shortcut group from the user's saved shortcuts. An empty table, or one whose
    ''' first row has a null iId, leaves the group empty. Rows with iId of 0 or less are skipped.
    ''' </summary>
    Private Function GetShortcutConfiguration() As Boolean
        Try
            SetProgramMessage("Obteniendo configuración de accesos directos")


            '--> Construyendo el menú de accesos directos
            ShortcutGroup.ItemLinks.Clear()
            Dim myCollection = RecordPopup.LoadDataTable(gUsuario.Login)

            If myCollection Is Nothing OrElse myCollection.Rows.Count <= 0 OrElse IsDBNull(myCollection.Rows(0)("iId")) Then
                Exit Try
            End If
            '---------------------------------------------------------------
            '<--- Obtener la configuración de accesos directos
            For Each dtRow As DataRow In myCollection.Rows
                ' The comparison is late-bound on the cell value, so any iId that is not greater
                ' than 0 is skipped.
                If IsDBNull(dtRow("iId")) OrElse Not dtRow("iId") > 0 Then
                    Continue For
                End If
                Dim shcnf As New RecordPopup()
                With shcnf
                    .SetRecordId(CInt(dtRow("iId")))
                    .SetTitle(dtRow("sNAME").ToString.Trim)
                    .SetTooltip(dtRow("sICON").ToString.Trim)
                    .SetImageName(dtRow("sFILENAME").ToString.Trim)
                    .SetCategory(dtRow("sSHORTDESC").ToString.Trim)
                    .SetNote(dtRow("iOptionID").ToString.Trim)
                    If Not IsDBNull(dtRow("iUSR_ID")) Then
                        ' The iUSR_ID value stored here is what ShortcutNavBarItem_LinkClicked
                        ' tests to decide between running a menu option and opening a file.
                        .SetImageId(CInt(dtRow("iUSR_ID")))
                    End If
                    If Not IsDBNull(dtRow("iTeam_Id")) Then
                        .SetSecondaryId(CInt(dtRow("iTeam_Id")))
                    End If
                    If Not IsDBNull(dtRow("iGroup_Id")) Then
                        .SetTertiaryId(CInt(dtRow("iGroup_Id")))
                    End If
                    .SetLogin(dtRow("sTAG").ToString.Trim)
                End With


                ' AddItem creates both the item and its link in the group; the group's links were
                ' cleared above, so every reload starts from scratch.
                Dim navItem1 As DevExpress.XtraNavBar.NavBarItem = ShortcutGroup.AddItem.Item
                navItem1.Caption = dtRow("sNAME").ToString.Trim
                navItem1.Hint = shcnf.GetTooltip()
                Dim imageSource As System.Drawing.Image = Nothing
                With navItem1
                    ' Shortcuts to menu options reuse the large image of the matching menu button,
                    ' which must already exist; if no button matches, the item has no image. File
                    ' shortcuts load their own image.
                    If shcnf.GetImageId() > 0 Then
                        Dim menubuttonItem As DevExpress.XtraBars.BarButtonItem = GetMenuButton(shcnf.GetImageId())
                        If menubuttonItem IsNot Nothing Then
                            imageSource = LargeImage.Images(menubuttonItem.LargeImageIndex)
                        End If
                    Else
                        imageSource = shcnf.LoadImage()
                    End If
                    .LargeImage = imageSource
                    .SmallImage = imageSource
                    .Tag = shcnf
                    ' The RecordPopup in Tag is what the click, delete and properties handlers
                    ' read back.
                    AddHandler navItem1.LinkClicked, AddressOf ShortcutNavBarItem_LinkClicked
                End With


            Next

        Catch ex As Exception
            MessageBox.Show(String.Format("Error al inicializar la configuración general" & vbNewLine & _
                                          "-Error: {0}", ex.Message))
        End Try
    End Function

    ''' <summary>
    ''' Shows the shortcut dialog at the mouse position, editing sGI, or a new entry when sGI is
    ''' Nothing. The bar is rebuilt only when the dialog reports a selected entry.
    ''' </summary>
    Private Function UserShortcutConfiguration(ByVal sGI As RecordPopup) As Boolean
        Try
            Using zSHC As New MenuPermissionForm()
            zSHC.SetSavedLocation(Me.PointToClient(MousePosition))
            zSHC.SetSelectedEntry(sGI)
            zSHC.ShowDialog()
            If zSHC.GetSelectedEntry() IsNot Nothing Then
                'obtener la configuracion de accesos directos
                GetShortcutConfiguration()
            End If
            End Using
        Catch ex As Exception
            MessageBox.Show(String.Format("Error al configurar el acceso directo." & vbNewLine & _
                                          "-Error: {0}", ex.Message))
        End Try
    End Function
#End Region

#Region "Satellite management"
    Private Sub VerifyMinetraSerialKey()
        Try
            Dim lclLic As CLS_LocalLicenseInfo = (New CLS_LocalLicense()).GetEntityObject()
            ' A missing license object passes. A disabled one disables the entire ribbon, leaving
            ' only the non-ribbon controls usable.
            If lclLic IsNot Nothing AndAlso Not lclLic.Enabled Then
                MessageBox.Show("La licencia del programa no es válida o ha expirado." & vbLf & "Para renovar el programa contacte con el área de ventas de SyvoLor." & vbLf & "Actualice la clave para poder ejecutar el programa.", ResourceStrings.GetString(589886738), MessageBoxButtons.OK, MessageBoxIcon.Information)
                RibbonControl.Enabled = False
            End If
        Catch ex As Exception
            MessageBox.Show(String.Format("Se produjo un error al obtener la validéz del producto." & vbCrLf & "Error: {0}{1}StackTrace{1}{2}", ex.Message, vbCrLf, ex.StackTrace), ResourceStrings.GetString(589871875), MessageBoxButtons.OK, MessageBoxIcon.Information)
        End Try
    End Sub

    ''' <summary>
    ''' Checks each licensed product. diasDif is the number of days from the expiration date to now,
    ''' so it is negative before expiry and positive after it. A serial with a disabled license
    ''' excludes the product at once; otherwise the day count picks a warning alert or exclusion.
    ''' </summary>
    Private Sub VerifyProductsSerialkey()
        Try
            Dim xBal As New CLS_SatelliteBAL() With {.ConnectionString = CONFIG.SystemConnectionString}
            Dim xSats As List(Of CLS_SatelliteInfo) = xBal.GetSatellites()
            Dim AllowClose As Boolean = False
            For Each xSat As CLS_SatelliteInfo In xSats
                ' Alert buttons are cleared on each pass, before any alert for that product is
                ' shown.
                MainAlertControl.Buttons.Clear()
                Dim diasDif As Integer = DateDiff(DateInterval.Day, xSat.ExpirationDate, Now)

                'mostrar un mensaje cuando ya se termino el plazo de licenciamiento del producto.
                RemoveHandler MainAlertControl.AlertClick, AddressOf AlertButton_Click
                ' Removing before adding keeps exactly one handler attached, however often this
                ' runs.
                AddHandler MainAlertControl.AlertClick, AddressOf AlertButton_Click


                If Not String.IsNullOrWhiteSpace(xSat.SerialKey) AndAlso Not xSat.LicenseEnabled Then
                    MessageBox.Show(String.Format("El producto {0} no tiene licencia vigente, este componente se excluirá." & vbCrLf & "Por favor actualice la licencia del producto.", xSat.ProgramCode.ToUpper()), ResourceStrings.GetString(589886738), MessageBoxButtons.OK, MessageBoxIcon.Information)
                    DisableSatellite(xSat.ProgramCode)
                Else
                    ' Expiry 5 days ahead gives -5 and shows this alert; more than 10 days ahead
                    ' shows nothing.
                    If diasDif >= -10 AndAlso diasDif < 0 Then 'si la licencia expirará o ya expiró entre 1 y 10 días.
                        Dim AlrtInfo As New DevExpress.XtraBars.Alerter.AlertInfo(ResourceStrings.GetString(589886868), String.Format("La licencia del producto {0} está vencida, al caducar este producto se excluirá y no será utilizado en el trabajo digital." & vbCrLf & "Favor de gestionar el licenciamiento del producto.", xSat.ProgramCode.ToUpper(), diasDif))
                        AlrtInfo.Tag = CLS_BitacoraInfo.eType.UNLICENCED
                        MainAlertControl.Show(Me, AlrtInfo)
                    End If
                    If diasDif >= 0 AndAlso diasDif <= 10 Then
                        ' Expiry 3 days ago gives 3 and shows this alert with the absolute day
                        ' count.
                        Dim AlrtInfo As New DevExpress.XtraBars.Alerter.AlertInfo(ResourceStrings.GetString(589886868), String.Format("La licencia del producto {0} {2} en {1} días, por favor actualice la licencia del producto.", xSat.ProgramCode.ToUpper(), Math.Abs(diasDif), IIf(diasDif > -10, "expira", "está vencida")))
                        ' Tagging alerts as UNLICENCED makes AlertButton_Click open the satellite
                        ' management form when the alert is clicked.
                        AlrtInfo.Tag = CLS_BitacoraInfo.eType.UNLICENCED
                        MainAlertControl.Show(Me, AlrtInfo)

                    End If
                    ' Expiry 11 or more days ago excludes the product and asks for the management
                    ' form after the loop.
                    If diasDif > 10 Then 'Solo deja pasar 10 días después de que expiró.
                        MessageBox.Show(String.Format("El producto {0} ya expiró, por favor actualice la licencia del producto." & vbCrLf & "Este componente será excluido.", xSat.ProgramCode.ToUpper()), ResourceStrings.GetString(589886738), MessageBoxButtons.OK, MessageBoxIcon.Information)
                        DisableSatellite(xSat.ProgramCode)
                        AllowClose = True
                    End If
                End If
            Next
            ' The management form opens once, however many products expired.
            If AllowClose Then
                Dim zChkNet As New CLS_ChkNet()
                zChkNet.ExecuteSatelliteManagmentForm()
            End If
        Catch ex As Exception
            MessageBox.Show(String.Format("Se produjo un error al obtener la validéz del producto." & vbCrLf & "Error: {0}{1}StackTrace{1}{2}", ex.Message, vbCrLf, ex.StackTrace), ResourceStrings.GetString(589871875), MessageBoxButtons.OK, MessageBoxIcon.Information)
        End Try
    End Sub

    ''' <summary>
    ''' Only alerts tagged UNLICENCED open the management form; other alerts are ignored here.
    ''' </summary>
    Private Sub AlertButton_Click(sender As Object, e As DevExpress.XtraBars.Alerter.AlertClickEventArgs)
        If e.Info.Tag = CLS_BitacoraInfo.eType.UNLICENCED Then
            Dim zChkNet As New CLS_ChkNet()
            zChkNet.ExecuteSatelliteManagmentForm()
        End If
    End Sub

    ''' <summary>
    ''' Disables every menu item whose program code matches, ignoring case and special characters;
    ''' ribbon links share these items, so they are disabled too. If the scan throws, for example
    ''' before InUserOptionTable exists, a submenu found by caption is disabled instead. It returns
    ''' True on both paths.
    ''' </summary>
    Private Function DisableSatellite(ByVal ProgramCode As String) As Boolean
        Try
            If Not String.IsNullOrWhiteSpace(ProgramCode) Then
                Dim programCode1 As String = RemoveSpecialCharacters(ProgramCode.Trim())
                For Each mnuItem In InUserOptionTable
                    If mnuItem.Value Is Nothing OrElse String.IsNullOrWhiteSpace(mnuItem.Value.ProgramCode) OrElse RemoveSpecialCharacters(mnuItem.Value.ProgramCode.Trim()).Equals(programCode1, StringComparison.OrdinalIgnoreCase) = False Then
                        Continue For
                    End If
                    Dim mnuSub As DevExpress.XtraBars.BarSubItem = TryCast(mnuItem.Key, DevExpress.XtraBars.BarSubItem)
                    If mnuSub IsNot Nothing Then
                        mnuSub.Enabled = False
                    Else
                        Dim mnuOption As DevExpress.XtraBars.BarButtonItem = TryCast(mnuItem.Key, DevExpress.XtraBars.BarButtonItem)
                        If mnuOption IsNot Nothing Then
                            mnuOption.Enabled = False
                        End If
                    End If
                Next
            End If
        Catch
            Dim mnuSub As DevExpress.XtraBars.BarSubItem
            mnuSub = GetMenuSubItem(ProgramCode)
            If mnuSub IsNot Nothing Then
                DeshabilitaSubOpciones(mnuSub)
                mnuSub.Enabled = False
            End If
        End Try
        Return True
    End Function

    Private Function DisableSatelliteMenu(ByVal ProgramCode As Object) As Boolean

    End Function

#End Region

    ''' <summary>
    ''' Activates the license service, hands it to the training form and, once the form closes,
    ''' reloads the configuration and rebuilds the session whatever the dialog returned.
    ''' </summary>
    Public Sub ExecuteTrainingForm()
        Using zfrm = New TrainingProjectForm()
            Dim license = New CLS_LicenseServiceProxy()
            license.LicenseServiceActive()
            zfrm.SetLicenseProxy(license)
            zfrm.ShowDialog()
            MyBase.ReloadConfiguration()
            Me.InitData()
        End Using
    End Sub

    ''' <summary>
    ''' Runs only when the password database can be reached and the current project is a training
    ''' one. After the optional deletion, it moves to the last production project, or shows the
    ''' project switch form when that id is 0 or the project is not found.
    ''' </summary>
    Public Sub ExitFromTrainingProject()
        If Not DataAccess.SqlHelper.VerifyDatabaseConnection(CONFIG.PassConnectionString) Then
            Exit Sub
        End If
        Dim zCfgInfo As CLS_EstuderConfigurationInfo = New CLS_ClientConfiguration().GetConfig()
        If zCfgInfo IsNot Nothing AndAlso zCfgInfo.IsTraining Then
            Dim license As New CLS_LicenseServiceProxy()
            license.LicenseServiceActive()
            If MessageBox.Show(ResourceStrings.GetString(589887258), ResourceStrings.GetString(589857661), MessageBoxButtons.YesNo, MessageBoxIcon.Question) = Windows.Forms.DialogResult.Yes Then
                license.DeleteProject(CInt(CONFIG.ProjectCode))
            End If
            'Solicitar el proyecto más reciente para la sesión
            Dim projectId As Integer = 0
            If zCfgInfo IsNot Nothing Then
                projectId = zCfgInfo.LastProductionProjectId
            End If
            If projectId <= 0 Then
                Me.ExecuteProjectSwitchForm()
            Else
                Dim project As CLS_ProjectInfo = license.GetProject(projectId)
                If project IsNot Nothing Then
                    Me.ChangeToProject(project)
                Else
                    Me.ExecuteProjectSwitchForm()
                End If
            End If
        End If
    End Sub
    ''' <summary>
    ''' After the products form closes, menu and ribbon are rebuilt and the center image is
    ''' reloaded.
    ''' </summary>
    Private Sub XtraMinetraToolBar1_ProductsFormClosed() Handles XtraMinetraToolBar1.ProductsFormClosed
        SetConfiguracionMenu()
        LoadImageFromConfig()
    End Sub

    ''' <summary>
    ''' Silent form of the expiry rule in VerifyProductsSerialkey: products expired more than 10
    ''' days ago are disabled again after a menu rebuild; serials are not checked here.
    ''' </summary>
    Private Sub CheckSatelliteMenus()
        Try
            Dim xBal As New CLS_SatelliteBAL() With {.ConnectionString = CONFIG.SystemConnectionString}
            Dim xSats As List(Of CLS_SatelliteInfo) = xBal.GetSatellites()
            For Each xSat As CLS_SatelliteInfo In xSats
                Dim diasDif As Integer = DateDiff(DateInterval.Day, xSat.ExpirationDate, Now)
                'mostrar un mensaje cuando ya se termino el plazo de licenciamiento del producto.
                If diasDif > 10 Then 'Solo deja pasar 10 días después de que expiro.
                    DisableSatellite(xSat.ProgramCode)
                End If
            Next
        Catch ex As Exception
            MessageBox.Show(String.Format("Ocurrió un problema al verificar los derechos de los satelites" & vbCrLf & "Error: {0}", ex.Message), ResourceStrings.GetString(589871875), MessageBoxButtons.OK, MessageBoxIcon.Warning)
        End Try
    End Sub

    ''' <summary>
    ''' Hides groups without links and hides pages where no group has links. Visible is not set back
    ''' to True for groups, but pages and groups are recreated on each ribbon load.
    ''' </summary>
    Private Sub OcultarPaginasGruposVacios()
        For Each RibbonP As DevExpress.XtraBars.Ribbon.RibbonPage In RibbonControl.Pages
            Dim TienePag As Boolean = False
            For Each rpg As DevExpress.XtraBars.Ribbon.RibbonPageGroup In RibbonP.Groups
                If rpg.ItemLinks.Count > 0 Then
                    TienePag = True
                Else
                    rpg.Visible = False
                End If
            Next
            RibbonP.Visible = TienePag
        Next
    End Sub

End Class
