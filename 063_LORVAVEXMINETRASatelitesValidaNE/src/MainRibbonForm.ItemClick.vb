' Main ribbon window code that runs the start-up login and routes ribbon clicks to AppActions or
' to the session refresh. On load it selects the main page, puts a new CLS_USUARIO in the shared
' gUsuario and calls ApplyUserSession, which the login, refresh and check-session buttons also
' call again. The report, settings, navigation and print handlers share the _isReady flag with the
' load handler as a busy guard. Errors are shown in a message box with a resource text and the
' exception message.
Imports DevExpress.XtraBars
Imports LORVAVEX.MINETRA.CoreFoundation.Chk_Net.BusinessLayer
Imports LORVAVEX.EVRERA
Imports LORVAVEX.EVRERA.Classes

Partial Public NotInheritable Class MainRibbonForm
    Inherits DevExpress.XtraBars.Ribbon.RibbonForm

    ''' <summary>
    ''' WithEvents lets handlers attach to these ribbon items with Handles clauses.
    ''' </summary>
    Friend WithEvents barButtonItemRestore As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents AboutButton As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents barButtonItemExportPdf As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents HelpButton As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents barButtonItemExportCsv As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents ReportsButton As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents ArchiveButton As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents barSubItemFileMenu As DevExpress.XtraBars.BarSubItem
    Friend WithEvents EditMenu As DevExpress.XtraBars.BarSubItem
    Friend WithEvents ViewMenu As DevExpress.XtraBars.BarSubItem
    Friend WithEvents barSubItemFormatMenu As DevExpress.XtraBars.BarSubItem
    Friend WithEvents WindowMenu As DevExpress.XtraBars.BarSubItem
    Friend WithEvents HelpMenu As DevExpress.XtraBars.BarSubItem
    Friend WithEvents barSubItemViewMenu As DevExpress.XtraBars.BarSubItem
    Friend WithEvents barSubItemHelpMenu As DevExpress.XtraBars.BarSubItem
    Friend WithEvents barSubItemNavigate As DevExpress.XtraBars.BarSubItem
    Friend WithEvents OptionsMenu As DevExpress.XtraBars.BarSubItem
    Friend WithEvents SupportMenu As DevExpress.XtraBars.BarSubItem
    Friend WithEvents MaintenanceMenu As DevExpress.XtraBars.BarSubItem
    Friend WithEvents AccountMenu As DevExpress.XtraBars.BarSubItem
    Friend WithEvents barSubItemColors As DevExpress.XtraBars.BarSubItem
    Friend WithEvents ExportMenu As DevExpress.XtraBars.BarSubItem
    Friend WithEvents barSubItemShapes As DevExpress.XtraBars.BarSubItem
    Friend WithEvents barSubItemCharts As DevExpress.XtraBars.BarSubItem
    Friend WithEvents barSubItemTables As DevExpress.XtraBars.BarSubItem
    Friend WithEvents barSubItemPictures As DevExpress.XtraBars.BarSubItem
    Friend WithEvents barSubItemLinks As DevExpress.XtraBars.BarSubItem
    Friend WithEvents barSubItemComments As DevExpress.XtraBars.BarSubItem
    Friend WithEvents barSubItemHistory As DevExpress.XtraBars.BarSubItem
    Friend WithEvents barButtonItemBookmark As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents barButtonItemFavorite As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents ProfileButton As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents LogoutButton As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents barButtonItemPublish As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents barButtonItemArchive As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents SearchButton As DevExpress.XtraBars.BarButtonItem


    Private Overloads Sub OnFormClosing(sender As Object, e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
    End Sub


    ''' <summary>
    ''' The _isReady check stops the load body from running while another guarded action holds the
    ''' flag.
    ''' </summary>
    Private Sub OnFormLoad(sender As Object, e As EventArgs) Handles MyBase.Load
        Try
            If Me._isReady Then
                Me._isReady = False

                ' gUsuario is replaced before ApplyUserSession, so the login always starts from a
                ' fresh user object.
                Me.MainRibbon.SelectedPage = Me.MainPage
                gUsuario = New CLS_USUARIO
                Me.ApplyUserSession()

            End If


        Catch ex As Exception
            MessageBox.Show(StringResources.a(-254420150) + ex.Message)
        Finally
            ' Finally sets _isReady to True even when the check above skipped the body, so guarded
            ' handlers are enabled after load whatever the flag was before.
            Me._isReady = True
        End Try
    End Sub

    Private Sub OnLaunchItemClick(sender As Object, e As ItemClickEventArgs)

        AppActions.a(Nothing)

    End Sub

    Private Sub OnOpenItemClick(sender As Object, e As ItemClickEventArgs)
        AppActions.a(Me, Nothing)
    End Sub


    Private Sub OnCloseItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs)
        AppActions.b(Me)
    End Sub

    ''' <summary>
    ''' The login, refresh-session and check-session buttons all just rerun ApplyUserSession and
    ''' ignore its result. A failure shows only as a message box, and a rejected login closes the
    ''' application.
    ''' </summary>
    Private Sub OnLoginItemClick(sender As Object, e As ItemClickEventArgs)
        Dim Tmp = Me.ApplyUserSession()
    End Sub

    Private Sub OnRefreshSessionItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs)
        Dim Tmp = Me.ApplyUserSession()
    End Sub

    Private Sub OnCheckSessionItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs)

        Dim Tmp = Me.ApplyUserSession()
    End Sub

    ''' <summary>
    ''' Returns False only when an exception is caught, and returns True after a rejected login that
    ''' has already asked the application to exit.
    ''' </summary>
    Private Function ApplyUserSession() As Boolean

        Try

            ' Funciones.login_ receives the shared gUsuario and yields the pass or fail flag
            ' tested below.
            Dim Int = Funciones.login_(gUsuario)
            If Int = True Then
                ' The captions are set only when gUsuario exists and has a non-empty Login.
                ' Otherwise a passed login leaves the ribbon captions unchanged.
                If Not gUsuario Is Nothing Then
                    If Not gUsuario.Login Is Nothing Then
                        If gUsuario.Login <> String.Empty Then
                            ' Inside the form, Name resolves to the form's own Name property, so
                            ' this caption shows the form name, not the user's.
                            Me.FormNameItem.Caption = Name
                            ' The resource text is used as a format string, with
                            ' SateliteProductName as argument 0 and SateliteProductVersion as
                            ' argument 1.
                            Me.GetRibbonSubItemS.Caption = String.Format(StringResources.a(-254420140), SateliteProductName, SateliteProductVersion)
                            Me.GetRibbonSubItemU.Caption = gUsuario.Nombre

                            Me.GetRibbonSubItemV.Caption = CONFIG.ProjectName

                            Dim BLM As New CLS_SatelliteBAL()


                        End If
                    End If
                End If
            Else
                ' Application.Exit lets the method go on to Return True instead of stopping it at
                ' once.
                Application.Exit()
            End If


            Return True
        Catch ex As Exception
            ' If() replaces a null message with an empty string before it is shown.
            MessageBox.Show(If(ex.Message, String.Empty))
            Return False
        End Try

    End Function

    ''' <summary>
    ''' While _isReady is False, a click is ignored without any message. Finally restores the flag
    ''' and the default cursor even when AppActions.j throws, so an error cannot leave the form
    ''' locked.
    ''' </summary>
    Private Sub OnReportItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs)
        If Me._isReady Then
            Me._isReady = False
            Me.Cursor = Cursors.WaitCursor
            Try
                AppActions.j(Me)
            Catch ex As Exception
                MessageBox.Show(String.Format(StringResources.a(-254420187), ex.Message))
            Finally
                Me._isReady = True
                Me.Cursor = Cursors.Default
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Uses the same busy guard as the report handler, differing only in the action called and the
    ''' resource text of the error message.
    ''' </summary>
    Private Sub OnSettingsItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs)
        If Me._isReady Then
            Me._isReady = False
            Me.Cursor = Cursors.WaitCursor
            Try
                AppActions.m(Me)
            Catch ex As Exception
                MessageBox.Show(String.Format(StringResources.a(-254420199), ex.Message))
            Finally
                Me._isReady = True
                Me.Cursor = Cursors.Default
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Follows the same guarded pattern, so a navigation click during load or during another
    ''' guarded action does nothing.
    ''' </summary>
    Private Sub FormNavigator(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs)
        If Me._isReady Then
            Me._isReady = False
            Me.Cursor = Cursors.WaitCursor


            Try

                AppActions.c(Me)
            Catch ex As Exception
                MessageBox.Show(String.Format(StringResources.a(-254420276), ex.Message))
            Finally
                Me._isReady = True
                Me.Cursor = Cursors.Default
            End Try

        End If
    End Sub

    ''' <summary>
    ''' Uses the same busy guard and cursor handling as the other guarded handlers, with its own
    ''' resource text for errors.
    ''' </summary>
    Private Sub OnPrintItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs)
        If Me._isReady Then
            Me._isReady = False
            Me.Cursor = Cursors.WaitCursor
            Try
                AppActions.h(Me)
            Catch ex As Exception
                MessageBox.Show(String.Format(StringResources.a(-254420292), ex.Message))
            Finally
                Me._isReady = True
                Me.Cursor = Cursors.Default
            End Try
        End If
    End Sub


    ''' <summary>
    ''' Unlike the guarded handlers, this one and the launch, open and close handlers call
    ''' AppActions with no busy check or exception handling.
    ''' </summary>
    Private Sub OnResetItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs)
        AppActions.a()
    End Sub


End Class
