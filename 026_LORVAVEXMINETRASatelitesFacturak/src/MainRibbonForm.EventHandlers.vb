Imports DevExpress.XtraBars
Imports LORVAVEX
Imports LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer.AssemblyStructures
Imports LORVAVEX.MINETRA.CoreFoundation.Chk_Net.BusinessLayer
Imports LORVAVEX.MINETRA.Satelites.Facturak.eFacturasWinForms

Partial Public NotInheritable Class MainRibbonForm
    Inherits DevExpress.XtraBars.Ribbon.RibbonForm

#Region "Instance Variables"

    Friend WithEvents FileMenu As DevExpress.XtraBars.BarSubItem
    Friend WithEvents EditMenu As DevExpress.XtraBars.BarSubItem
    Friend WithEvents ViewMenu As DevExpress.XtraBars.BarSubItem
    Friend WithEvents ToolsMenu As DevExpress.XtraBars.BarSubItem
    Friend WithEvents WindowMenu As DevExpress.XtraBars.BarSubItem
    Friend WithEvents MainPage2 As DevExpress.XtraBars.Ribbon.RibbonPage
    Friend WithEvents MainPageGroup As DevExpress.XtraBars.Ribbon.RibbonPageGroup
    Friend WithEvents ReportsMenu2 As DevExpress.XtraBars.BarSubItem
    Friend WithEvents ConfigMenu2 As DevExpress.XtraBars.BarSubItem
    Friend WithEvents UsersMenu As DevExpress.XtraBars.BarSubItem
    Friend WithEvents SessionMenu2 As DevExpress.XtraBars.BarSubItem
    Friend WithEvents ExportMenu2 As DevExpress.XtraBars.BarSubItem
    Friend WithEvents ImportMenu2 As DevExpress.XtraBars.BarSubItem
    Friend WithEvents SupportMenu As DevExpress.XtraBars.BarSubItem
    Friend WithEvents HelpMenu2 As DevExpress.XtraBars.BarSubItem
    Friend WithEvents AdminMenu2 As DevExpress.XtraBars.BarSubItem
    Friend WithEvents ShortcutsMenu2 As DevExpress.XtraBars.BarSubItem
    Friend WithEvents NewOperationItem As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents OpenItem As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents SaveItem As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents PrintItem As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents SearchItem As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents SecondPage As DevExpress.XtraBars.Ribbon.RibbonPage
    Friend WithEvents SecondPageGroup As DevExpress.XtraBars.Ribbon.RibbonPageGroup
    Friend WithEvents ExportItem As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents ReportItem As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents ImportItem As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents ConfigItem As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents ExitItem As DevExpress.XtraBars.BarButtonItem

#End Region

#Region "Event Handlers"

    Private Sub OnFormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
    End Sub

    Private Sub OnFormLoad(sender As Object, e As EventArgs) Handles MyBase.Load
        Try
            If _isIdle Then
                _isIdle = False
                Me.MainRibbonControl.SelectedPage = RibbonPage1
                PROCNASA.GLOBAL.gUsuario = New PROCNASA.Classes.CLS_USUARIO
                VerifyLicense()
            End If
        Catch ex As Exception
            MessageBox.Show(StringTable.a(-371915302) & ex.Message)
        Finally
            _isIdle = True
        End Try
    End Sub

#End Region

#Region "Menu Bar"

    Private Sub OnNewClick(sender As Object, e As ItemClickEventArgs)
        FormLauncher.ShowOrderForm(Me, String.Empty, String.Empty, 0)
    End Sub

    Private Sub OnOpenClick(sender As Object, e As ItemClickEventArgs)
        FormLauncher.ShowHome(Me)
    End Sub

    Private Sub OnNewOperationClick(sender As Object, e As ItemClickEventArgs)
        FormLauncher.ShowInvoiceSelection(String.Empty, String.Empty)
    End Sub

    Private Sub OnStartupClick(sender As Object, e As ItemClickEventArgs)
        FormLauncher.LaunchBookViewer(Nothing)
    End Sub

    Private Sub OnSetupClick(sender As Object, e As ItemClickEventArgs)
        FormLauncher.LaunchBookAndVerifyMailTemplates(Nothing)
    End Sub

    Private Sub OnOptionsClick(sender As Object, e As ItemClickEventArgs)
        FormLauncher.LaunchBookWindow(Nothing)
    End Sub

    Private Sub OnFormStartClick(sender As Object, e As ItemClickEventArgs)
        FormLauncher.OpenInvoiceFormWithArgs(Me, Nothing)
    End Sub

    Private Sub OnFormSetupClick(sender As Object, e As ItemClickEventArgs)
        FormLauncher.OpenCfdVersionForm(Me, Nothing)
    End Sub

    Private Sub OnFormOptionsClick(sender As Object, e As ItemClickEventArgs)
        FormLauncher.OpenDocumentForm(Me, Nothing)
    End Sub

    Private Sub OnCloseFormClick(sender As Object, e As ItemClickEventArgs)
        FormLauncher.ShowReportForm(Me)
    End Sub

    Private Sub OnResetClick(sender As Object, e As ItemClickEventArgs)
        FormLauncher.OpenBookById()
    End Sub

    Private Sub AppCommands(sender As Object, e As ItemClickEventArgs)
        FormLauncher.ShowSeriesForm(Me, String.Empty)
    End Sub

    Private Sub OnSearchClick(sender As Object, e As ItemClickEventArgs)
        FormLauncher.ShowOperationSeries(Me, String.Empty, String.Empty)
    End Sub

    Private Sub OnDisplayClick(sender As Object, e As ItemClickEventArgs)
        FormLauncher.ShowFec560010(Me)
    End Sub

    Private Sub OnVerifyLicenseClick(sender As Object, e As ItemClickEventArgs)
        Dim valid As Boolean = VerifyLicense()
    End Sub

    Private Sub OnRefreshLicenseClick(sender As Object, e As ItemClickEventArgs)
        Dim valid As Boolean = VerifyLicense()
    End Sub

    Private Sub OnCheckExpiryClick(sender As Object, e As ItemClickEventArgs)
        Dim valid As Boolean = VerifyLicense()
    End Sub

#End Region

    Private Function VerifyLicense() As Boolean
        Try
            If PROCNASA.Funciones.login_(PROCNASA.GLOBAL.gUsuario) Then
                If PROCNASA.GLOBAL.gUsuario IsNot Nothing AndAlso PROCNASA.GLOBAL.gUsuario.Login IsNot Nothing AndAlso PROCNASA.GLOBAL.gUsuario.Login <> String.Empty Then
                    BarStaticItem1.Caption = MyBase.Name
                    BarStaticItem2.Caption = String.Format(StringTable.a(-371915316), PROCNASA.GLOBAL.SateliteProductName, PROCNASA.GLOBAL.SateliteProductVersion)
                    BarStaticItem3.Caption = PROCNASA.GLOBAL.gUsuario.Nombre
                    BarStaticItem4.Caption = PROCNASA.GLOBAL.CONFIG.ProjectName
                    Dim satellite As New CLS_SatelliteBAL()
                    Dim facturacion As New CLS_eFacturacion()
                    Try
                        If Not satellite.VerifyProductExpiration(facturacion.GetAssemblyName()) Then
                            MessageBox.Show(String.Format(StringTable.a(-371854369), facturacion.GetAssemblyName()))
                            End
                        End If
                    Catch ex As Exception
                    End Try
                End If
            Else
                Application.Exit()
            End If
            Return True
        Catch ex As Exception
            MessageBox.Show(ex.Message & "")
            Return False
        End Try
    End Function

#Region "Facturacion"

    Private Sub OnRunClick(sender As Object, e As ItemClickEventArgs)
        If _isIdle Then
            _isIdle = False
            Me.Cursor = Cursors.WaitCursor
            Try
                FormLauncher.ShowFepForm(Me)
            Catch ex As Exception
                MessageBox.Show(String.Format(StringTable.a(-371915267), ex.Message))
            Finally
                _isIdle = True
                Me.Cursor = Cursors.Default
            End Try
        End If
    End Sub

    Private Sub OnEndClick(sender As Object, e As ItemClickEventArgs)
        If _isIdle Then
            _isIdle = False
            Me.Cursor = Cursors.WaitCursor
            Try
                FormLauncher.OpenBookFromDatabase()
            Catch ex As Exception
                MessageBox.Show(String.Format(StringTable.a(-371915470), ex.Message))
            Finally
                _isIdle = True
                Me.Cursor = Cursors.Default
            End Try
        End If
    End Sub

    Private Sub OnGenerateClick(sender As Object, e As ItemClickEventArgs)
        If _isIdle Then
            _isIdle = False
            Me.Cursor = Cursors.WaitCursor
            Try
                FormLauncher.ShowInvoiceList(Me)
            Catch ex As Exception
                MessageBox.Show(String.Format(StringTable.a(-371915432), ex.Message))
            Finally
                _isIdle = True
                Me.Cursor = Cursors.Default
            End Try
        End If
    End Sub

    Private Sub OnPrintClick(sender As Object, e As ItemClickEventArgs)
        If _isIdle Then
            _isIdle = False
            Me.Cursor = Cursors.WaitCursor
            Try
                FormLauncher.ShowInvoiceListMdi(Me)
            Catch ex As Exception
                MessageBox.Show(String.Format(StringTable.a(-371915432), ex.Message))
            Finally
                _isIdle = True
                Me.Cursor = Cursors.Default
            End Try
        End If
    End Sub

#End Region
End Class
