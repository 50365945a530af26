' Declares the controls and form-wide state of a DevExpress ribbon form that inherits
' eBookGeneralRibbonForm: ribbon bar buttons, a grid's columns, a pivot grid with its fields, and
' the split container and layout controls that arrange them. The controls are Friend WithEvents
' fields, so any method of the class can bind their events with Handles clauses, and assigning a
' new instance to one rebinds those handlers. The private fields after them hold data tables, data
' sets, a data relation, column-name arrays, business-layer objects and a background callback with
' a splash control, all Nothing until assigned.
Imports LORVAVEX.EVRERA
Imports NSCP = LORVAVEX.MINETRA.Satelites.Guardata.Core
Imports NCC = LORVAVEX.MINETRA.CoreFoundation
Namespace Forms.DIOT
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Public Class DiotReportForm2
    Inherits LORVAVEX.MINETRA.WinForms.eBookGeneralRibbonForm

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' Being WithEvents, these bar buttons can have ItemClick handlers attached through Handles
    ''' clauses naming the field.
    ''' </summary>
    Friend WithEvents DesmarcarTodosBarButtonItem As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents MarcarErroresBarButtonItem As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents DesmarcarErroresBarButtonItem As DevExpress.XtraBars.BarButtonItem
    ''' <summary>
    ''' The grid columns and the pivot fields are not a one-to-one mirror: the 24 grid columns
    ''' include UUID, RFCReceptor, HasError and Mensaje, which have no pivot field, and the pivot
    ''' has Folio, SubTotal and TotalDeNotas, which have no grid column, so a change to one set does
    ''' not carry over to the other.
    ''' </summary>
    Friend WithEvents IDGridColumn As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents RazonSocialEmisorGridColumn As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents RFCEmisorGridColumn As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents RazonSocialReceptorGridColumn As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents RFCReceptorGridColumn As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents OrigenGridColumn As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents TipoComprobanteGridColumn As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents SerieGridColumn As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents UUIDGridColumn As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents VersionGridColumn As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents MetodoPagoGridColumn As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents FormaDePagoGridColumn As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents MonedaGridColumn As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents TipoCambioGridColumn As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents IVAGridColumn As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents TotalGridColumn As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents TotalDePagosGridColumn As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents TotalDeCreditosGridColumn As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents TotalPagadoGridColumn As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents SaldoGridColumn As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents PagadoGridColumn As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents AplicaGridColumn As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents HasErrorGridColumn As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents MensajeGridColumn As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents BarButtonItem1 As DevExpress.XtraBars.BarButtonItem
    ''' <summary>
    ''' A PivotGridField shows data only while it belongs to this control's Fields collection.
    ''' </summary>
    Friend WithEvents FacturasPivotGridControl As DevExpress.XtraPivotGrid.PivotGridControl
    Friend WithEvents IdPivotGridField As DevExpress.XtraPivotGrid.PivotGridField
    Friend WithEvents RazonSocialEmisorPivotGridField As DevExpress.XtraPivotGrid.PivotGridField
    Friend WithEvents RFCEmisorPivotGridField As DevExpress.XtraPivotGrid.PivotGridField
    Friend WithEvents RazonSocialReceptorPivotGridField As DevExpress.XtraPivotGrid.PivotGridField
    Friend WithEvents OrigenPivotGridField As DevExpress.XtraPivotGrid.PivotGridField
    Friend WithEvents TipoComprobantePivotGridField As DevExpress.XtraPivotGrid.PivotGridField
    Friend WithEvents SeriePivotGridField As DevExpress.XtraPivotGrid.PivotGridField
    Friend WithEvents FolioPivotGridField As DevExpress.XtraPivotGrid.PivotGridField
    Friend WithEvents VersionPivotGridField As DevExpress.XtraPivotGrid.PivotGridField
    Friend WithEvents MetodoDePagoPivotGridField As DevExpress.XtraPivotGrid.PivotGridField
    Friend WithEvents FormaDePagoPivotGridField As DevExpress.XtraPivotGrid.PivotGridField
    Friend WithEvents MonedaPivotGridField As DevExpress.XtraPivotGrid.PivotGridField
    Friend WithEvents TipoCambioPivotGridField As DevExpress.XtraPivotGrid.PivotGridField
    Friend WithEvents IVAPivotGridField As DevExpress.XtraPivotGrid.PivotGridField
    Friend WithEvents SubTotalPivotGridField As DevExpress.XtraPivotGrid.PivotGridField
    Friend WithEvents TotalPivotGridField As DevExpress.XtraPivotGrid.PivotGridField
    Friend WithEvents TotalDePagosPivotGridField As DevExpress.XtraPivotGrid.PivotGridField
    Friend WithEvents TotalDeNotasPivotGridField As DevExpress.XtraPivotGrid.PivotGridField
    Friend WithEvents TotalPagadoPivotGridField As DevExpress.XtraPivotGrid.PivotGridField
    Friend WithEvents SaldoPivotGridField As DevExpress.XtraPivotGrid.PivotGridField
    Friend WithEvents PagadoPivotGridField As DevExpress.XtraPivotGrid.PivotGridField
    Friend WithEvents AplicaPivotGridField As DevExpress.XtraPivotGrid.PivotGridField
    Friend WithEvents BarButtonItem2 As DevExpress.XtraBars.BarButtonItem
    ''' <summary>
    ''' A LayoutControlItem places one control inside a LayoutControl and must belong to a group of
    ''' that same layout control, so moving a control between LayoutControl5 and LayoutControl6
    ''' means moving its item too.
    ''' </summary>
    Friend WithEvents SplitContainerControl1 As DevExpress.XtraEditors.SplitContainerControl
    Friend WithEvents LayoutControl5 As DevExpress.XtraLayout.LayoutControl
    Friend WithEvents LayoutControlGroup5 As DevExpress.XtraLayout.LayoutControlGroup
    Friend WithEvents LayoutControlItem9 As DevExpress.XtraLayout.LayoutControlItem
    Friend WithEvents LayoutControl6 As DevExpress.XtraLayout.LayoutControl
    Friend WithEvents LayoutControlGroup6 As DevExpress.XtraLayout.LayoutControlGroup
    Friend WithEvents LayoutControlItem6 As DevExpress.XtraLayout.LayoutControlItem
    Friend WithEvents LayoutControlItem8 As DevExpress.XtraLayout.LayoutControlItem

    ''' <summary>
    ''' Class-level Dim fields are Private in a class; these stay Nothing until assigned, so any
    ''' code using them must run after they are created.
    ''' </summary>
    Dim Callback As BackgroundTask.CLS_BackgroundCallBack
    Dim Splash As Controls.CTRL_LoadingSplash

    Dim DIOT_BAL As NSCP.BusinessLayer.DIOT.CLS_DIOT_BAL
    ''' <summary>
    ''' A DataTable can belong to only one DataSet at a time, so adding either table to a second
    ''' DataSet while it is still in another raises an exception.
    ''' </summary>
    Dim dtDiot As DataTable
    Dim dtFacturasDiot As DataTable
    ''' <summary>
    ''' Both start as Nothing; concatenation with &amp; treats Nothing as empty, but calling a
    ''' String method on them before assignment throws NullReferenceException.
    ''' </summary>
    Dim FileName As String
    Dim Period As String

    Dim CompaniaInfo As NCC.eBook.EntityObjects.DefaultBooks.CLS_CompaniaInfo
    Dim CompaniaBAL As NCC.eBook.BusinessLayer.DefaultBooks.CLS_CompaniaBAL

    Dim _reportDataSet As DataSet
    Dim dsComercioExterior As DataSet
    ''' <summary>
    ''' A DataRelation links columns of two tables that must be in the same DataSet, with matching
    ''' column types; with the default constraints, adding it requires unique parent values and
    ''' matching child values.
    ''' </summary>
    Dim _ivaRelation As DataRelation
    ''' <summary>
    ''' Declared without a size, these arrays are Nothing rather than empty until assigned, so
    ''' reading Length before then throws.
    ''' </summary>
    Dim ColumnsDIOT() As String
    Dim ColumnsDIOTIImpuestos() As String
    Dim configInfo As NSCP.EntityObjects.DIOT.CLS_ConfigDIOT_Info
    Dim defaultOrigin As String
End Class
End Namespace
