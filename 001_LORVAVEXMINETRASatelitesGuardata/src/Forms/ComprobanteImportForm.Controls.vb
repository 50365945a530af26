' Declares the controls and components of a DevExpress ribbon form. These are ribbon pages, groups
' and buttons; a layout control hosting a grid with its columns and in-place repository editors;
' date, text, lookup and check inputs; and helper components such as a folder dialog, a timer, a
' splash screen manager and a tray icon. Only field declarations appear, with no event logic or
' initialization.
Imports DevExpress.XtraBars.Navigation
Namespace Forms
Partial Class ComprobanteImportForm
    Inherits LORVAVEX.MINETRA.WinForms.eBookGeneralRibbonForm

    ''' <summary>
    ''' Assigning any WithEvents field re-binds its Handles-clause handlers. Replacing a control
    ''' instance moves event wiring to the new object and detaches it from the old one. Friend
    ''' access lets any code in the same assembly reach these controls.
    ''' </summary>
    Friend WithEvents RibbonPage1 As DevExpress.XtraBars.Ribbon.RibbonPage
    Friend WithEvents RibbonPageGroup2 As DevExpress.XtraBars.Ribbon.RibbonPageGroup
    Friend WithEvents RibbonPageGroup3 As DevExpress.XtraBars.Ribbon.RibbonPageGroup
    Friend WithEvents SearchBarButtonItem As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents PreviewBarButtonItem As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents ExcelBarButtonItem As DevExpress.XtraBars.BarButtonItem
    ''' <summary>
    ''' An ImageCollection holds images that other components can reference by index.
    ''' </summary>
    Friend WithEvents LargeImageCollection As DevExpress.Utils.ImageCollection
    Friend WithEvents LayoutControl1 As DevExpress.XtraLayout.LayoutControl
    ''' <summary>
    ''' The GridControl renders rows through the GridView declared next, and the GridColumn fields
    ''' below are column objects of a grid view.
    ''' </summary>
    Friend WithEvents ValidatedFilesGridControl As DevExpress.XtraGrid.GridControl
    Friend WithEvents ValidateFiles1GridView As DevExpress.XtraGrid.Views.Grid.GridView
    Friend WithEvents FileNameGridColumn As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents GridColumnIsValid As DevExpress.XtraGrid.Columns.GridColumn
    ''' <summary>
    ''' Repository items are in-place editors that a grid column uses for display and editing once
    ''' set as its column editor, and one instance can serve several columns.
    ''' </summary>
    Friend WithEvents IsValidRepositoryItemCheckEdit As DevExpress.XtraEditors.Repository.RepositoryItemCheckEdit
    Friend WithEvents GridColumnResult As DevExpress.XtraGrid.Columns.GridColumn
    ''' <summary>
    ''' A memo editor lets a cell show and edit multi-line text.
    ''' </summary>
    Friend WithEvents ResultMessageRepositoryItemMemoEdit As DevExpress.XtraEditors.Repository.RepositoryItemMemoEdit
    Friend WithEvents InvoiceDateGridColumn As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents EmisorRFCGridColumn As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents ReceptorRFCGridColumn As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents SerieGridColumn As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents FolioGridColumn As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents TotalAmountGridColumn As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents SubTotalGridColumn As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents NumEmpleadoGridColumn As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents GridColumn1 As DevExpress.XtraGrid.Columns.GridColumn
    ''' <summary>
    ''' A hyperlink editor displays cell values as clickable links and raises a click event for
    ''' them.
    ''' </summary>
    Friend WithEvents RepositoryItemHyperLinkEdit2 As DevExpress.XtraEditors.Repository.RepositoryItemHyperLinkEdit
    Friend WithEvents CFDStructRepositoryItemCheckEdit As DevExpress.XtraEditors.Repository.RepositoryItemCheckEdit
    Friend WithEvents OriginalStringRepositoryItemCheckEdit As DevExpress.XtraEditors.Repository.RepositoryItemCheckEdit
    Friend WithEvents CertificateRepositoryItemCheckEdit As DevExpress.XtraEditors.Repository.RepositoryItemCheckEdit
    Friend WithEvents FoliosRepositoryItemCheckEdit As DevExpress.XtraEditors.Repository.RepositoryItemCheckEdit
    Friend WithEvents DigitalSealRepositoryItemCheckEdit As DevExpress.XtraEditors.Repository.RepositoryItemCheckEdit
    Friend WithEvents BasicContentRepositoryItemCheckEdit As DevExpress.XtraEditors.Repository.RepositoryItemCheckEdit
    Friend WithEvents ImportedRepositoryItemCheckEdit As DevExpress.XtraEditors.Repository.RepositoryItemCheckEdit
    Friend WithEvents LayoutControlGroup1 As DevExpress.XtraLayout.LayoutControlGroup
    ''' <summary>
    ''' Each LayoutControlItem wraps one control inside LayoutControl1 so the layout sizes and
    ''' positions it.
    ''' </summary>
    Friend WithEvents LayoutControlItem1 As DevExpress.XtraLayout.LayoutControlItem
    Friend WithEvents FolderBrowserDialog1 As System.Windows.Forms.FolderBrowserDialog
    Friend WithEvents IvaGridColumn As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents RepositoryItemTextEdit1 As DevExpress.XtraEditors.Repository.RepositoryItemTextEdit
    Friend WithEvents LayoutControlItem7 As DevExpress.XtraLayout.LayoutControlItem
    ''' <summary>
    ''' These are DateEdit editors despite the TextEdit suffix, so their values are dates rather
    ''' than free text.
    ''' </summary>
    Friend WithEvents FiniTextEdit As DevExpress.XtraEditors.DateEdit
    Friend WithEvents FfinTextEdit As DevExpress.XtraEditors.DateEdit
    Friend WithEvents LayoutControlItem8 As DevExpress.XtraLayout.LayoutControlItem
    Friend WithEvents RetencionesGridColumn As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents GroupControl1 As DevExpress.XtraEditors.GroupControl
    Friend WithEvents LayoutControlItem9 As DevExpress.XtraLayout.LayoutControlItem
    Friend WithEvents ChkEValidaEstatusSAT As DevExpress.XtraEditors.CheckEdit
    ''' <summary>
    ''' Empty space items reserve blank cells in the layout without hosting a control.
    ''' </summary>
    Friend WithEvents EmptySpaceItem1 As DevExpress.XtraLayout.EmptySpaceItem
    Friend WithEvents EmptySpaceItem2 As DevExpress.XtraLayout.EmptySpaceItem
    Friend WithEvents LayoutControlItem11 As DevExpress.XtraLayout.LayoutControlItem
    ''' <summary>
    ''' Private, unlike the Friend fields, so only this class can show or close the splash screen.
    ''' </summary>
    Private WithEvents SplashScreenManager2 As DevExpress.XtraSplashScreen.SplashScreenManager
    Friend WithEvents RFCTextEdit As DevExpress.XtraEditors.TextEdit
    Friend WithEvents LayoutControlItem10 As DevExpress.XtraLayout.LayoutControlItem
    ''' <summary>
    ''' A LookUpEdit selects one value from a bound list rather than accepting typed text.
    ''' </summary>
    Friend WithEvents TipoDocumentoLookUpEdit As DevExpress.XtraEditors.LookUpEdit
    Friend WithEvents LayoutControlItem12 As DevExpress.XtraLayout.LayoutControlItem
    Friend WithEvents ProdTrabajadorCheckEdit As DevExpress.XtraEditors.CheckEdit
    Friend WithEvents ProdProveedorCheckEdit As DevExpress.XtraEditors.CheckEdit
    Friend WithEvents ProductoCheckEdit As DevExpress.XtraEditors.CheckEdit
    Friend WithEvents TrabajadorCheckEdit As DevExpress.XtraEditors.CheckEdit
    Friend WithEvents ProveedorCheckEdit As DevExpress.XtraEditors.CheckEdit
    Friend WithEvents ClienteCheckEdit As DevExpress.XtraEditors.CheckEdit
    ''' <summary>
    ''' Timer and NotifyIcon are unqualified and resolve through imported namespaces, so importing
    ''' another namespace with a Timer type would make this name ambiguous.
    ''' </summary>
    Friend WithEvents QueryTimer As Timer
    Friend WithEvents RibbonPageGroup1 As DevExpress.XtraBars.Ribbon.RibbonPageGroup
    Friend WithEvents WSBarButtonItem As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents CancelBarButtonItem As DevExpress.XtraBars.BarButtonItem
    ''' <summary>
    ''' A NotifyIcon places an icon in the system notification area while its Visible property is
    ''' true.
    ''' </summary>
    Friend WithEvents NotifyIcon1 As NotifyIcon
End Class
End Namespace
