<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class CfdiComprobanteForm
    Inherits LORVAVEX.MINETRA.WinForms.eBookGeneralRibbonForm

    'Form reemplaza a Dispose para limpiar la lista de componentes.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso _components IsNot Nothing Then
            _components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Requerido por el Diseñador de Windows Forms
    Private _components As System.ComponentModel.IContainer

    Private ButtonImportInvoices As DevExpress.XtraBars.BarButtonItem
    Private ButtonSelectFiles As DevExpress.XtraBars.BarButtonItem
    Private ButtonValidate As DevExpress.XtraBars.BarButtonItem
    Private ButtonSaveInvoices As DevExpress.XtraBars.BarButtonItem
    Private ImportPage As DevExpress.XtraBars.Ribbon.RibbonPage
    Private ImportPageGroup As DevExpress.XtraBars.Ribbon.RibbonPageGroup
    Private ButtonClearList As DevExpress.XtraBars.BarButtonItem
    Private ButtonRemoveInvoice As DevExpress.XtraBars.BarButtonItem
    Private ButtonImages As DevExpress.Utils.ImageCollection
    Private FooterPanel As DevExpress.XtraEditors.PanelControl
    Private LargeImages As DevExpress.Utils.ImageCollection
    Private ButtonExportInvoices As DevExpress.XtraBars.BarButtonItem
    Private ButtonPrintReport As DevExpress.XtraBars.BarButtonItem
    Private ButtonSettings As DevExpress.XtraBars.BarButtonItem
    Private ExportPageGroup As DevExpress.XtraBars.Ribbon.RibbonPageGroup
    Private ButtonHelp As DevExpress.XtraBars.BarButtonItem
    Private ViewPageGroup As DevExpress.XtraBars.Ribbon.RibbonPageGroup
    Private ButtonRefreshList As DevExpress.XtraBars.BarButtonItem
    Private ButtonSelectAll As DevExpress.XtraBars.BarButtonItem
    Private OptionsPageGroup As DevExpress.XtraBars.Ribbon.RibbonPageGroup
    Private StatusPageGroup As DevExpress.XtraBars.Ribbon.RibbonPageGroup
    Private ButtonCancelImport As DevExpress.XtraBars.BarButtonItem
    Private CheckEditSelect As DevExpress.XtraEditors.Repository.RepositoryItemCheckEdit
    Private ButtonProgress As DevExpress.XtraBars.BarButtonItem
    Private ImportProgressBar As LORVAVEX.MINETRA.WinForms.XtraProgressControl
    Private ButtonStopImport As DevExpress.XtraBars.BarButtonItem
    Private InvoiceGrid As DevExpress.XtraGrid.GridControl
    Private InvoiceGridView As DevExpress.XtraGrid.Views.Grid.GridView
    Private GridPageGroup As DevExpress.XtraBars.Ribbon.RibbonPageGroup
    Private MenuMore As DevExpress.XtraBars.BarSubItem
    Private ButtonMenuOpen As DevExpress.XtraBars.BarButtonItem
    Private PictureEditor As DevExpress.XtraEditors.Repository.RepositoryItemPictureEdit
    Private ButtonMenuSave As DevExpress.XtraBars.BarButtonItem
    Private ButtonMenuDelete As DevExpress.XtraBars.BarButtonItem
    Private ButtonMenuRestore As DevExpress.XtraBars.BarButtonItem
    Private ButtonMenuExport As DevExpress.XtraBars.BarButtonItem
    Private CheckEditMark As DevExpress.XtraEditors.Repository.RepositoryItemCheckEdit
    Private ButtonOpenFile As DevExpress.XtraBars.BarButtonItem
    Private StatusImageComboEditor As DevExpress.XtraEditors.Repository.RepositoryItemImageComboBox
    Private MenuImages As DevExpress.Utils.ImageCollection
    Private ButtonFilterAll As DevExpress.XtraBars.BarButtonItem
    Private ButtonFilterErrors As DevExpress.XtraBars.BarButtonItem
    Private ButtonFilterValid As DevExpress.XtraBars.BarButtonItem
    Private ButtonSortByDate As DevExpress.XtraBars.BarButtonItem
    Private ButtonSortByTotal As DevExpress.XtraBars.BarButtonItem
    Private ButtonGroupByClient As DevExpress.XtraBars.BarButtonItem
    Private ButtonCollapseAll As DevExpress.XtraBars.BarButtonItem
    Private DetailGrid As DevExpress.XtraGrid.GridControl
    Private DetailGridView As DevExpress.XtraGrid.Views.Grid.GridView
    Private ErrorGridView As DevExpress.XtraGrid.Views.Grid.GridView
    Private CheckEditError As DevExpress.XtraEditors.Repository.RepositoryItemCheckEdit
    Private LayoutPanel As DevExpress.XtraLayout.LayoutControl
    Private RootLayoutGroup As DevExpress.XtraLayout.LayoutControlGroup
    Private GridLayoutItem As DevExpress.XtraLayout.LayoutControlItem
    Private StatusLayoutItem As DevExpress.XtraLayout.LayoutControlItem
    Private _invoiceFileDialog As System.Windows.Forms.OpenFileDialog
    Private SplashManager As DevExpress.XtraSplashScreen.SplashScreenManager
    Private _gridSelection As LORVAVEX.MINETRA.WinForms.Common.GridCheckMarksSelection
    Private _userPermissions As LORVAVEX.EVRERA.Classes.CLS_PERMISOS
    Private _invoiceExporter As LORVAVEX.MINETRA.Satelites.Facturak.eFacturasWinForms.CLS_Invoices
    Private _generalConfig As LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.Facturak.CLS_GeneralConfigInfo
    Private _importService As LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer.Interfaces.CLS_ImportCFDBAL
End Class
