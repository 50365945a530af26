' Declares the ribbon items, grid columns and private state of a ribbon form that shows report
' rows in a grid. The ribbon holds settings and accounts buttons, a selection submenu with four
' items, and two items named BarButtonItem1 and BarButtonItem2. The grid columns cover fields such
' as RFCEmisor, UUID, Total, Saldo, HasError and Mensaje. The private fields hold a business-layer
' object, data tables, data sets, a relation, company and configuration objects, a background
' callback and a loading splash. Each of these fields stays Nothing until it is assigned.
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.DefaultBooks
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.DefaultBooks
Imports LORVAVEX.EVRERA.BackgroundTask
Imports LORVAVEX.EVRERA.Controls
Imports LORVAVEX.MINETRA.Satelites.Guardata.Core.EntityObjects.DIOT
Imports LORVAVEX.MINETRA.Satelites.Guardata.Core.BusinessLayer.DIOT

Namespace Forms.DIOT
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class DiotReportForm
    Inherits LORVAVEX.MINETRA.WinForms.eBookGeneralRibbonForm

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' Because these items are declared WithEvents, the form can attach handlers to them with
    ''' Handles clauses. Assigning a new instance to one of these fields moves those handlers from
    ''' the old instance to the new one.
    ''' </summary>
    Friend WithEvents settingsBarButtonItem As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents RibbonPageGroup4 As DevExpress.XtraBars.Ribbon.RibbonPageGroup
    Friend WithEvents seleccionBarSubItem As DevExpress.XtraBars.BarSubItem
    Friend WithEvents MarcarTodosBarButtonItem As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents DesmarcarTodosBarButtonItem As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents MarcarErroresBarButtonItem As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents DesmarcarErroresBarButtonItem As DevExpress.XtraBars.BarButtonItem
    ''' <summary>
    ''' The grid columns are also WithEvents, so column events can be handled the same way as the
    ''' ribbon item events.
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
    Friend WithEvents BarButtonItem2 As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents NumPolizaGridColumn As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents CuentasBarButtonItem As DevExpress.XtraBars.BarButtonItem

    ''' <summary>
    ''' None of the fields from here on is WithEvents, so any event wiring for them has to use
    ''' AddHandler instead of Handles clauses.
    ''' </summary>
    Private Callback As CLS_BackgroundCallBack
    Private Splash As CTRL_LoadingSplash
    Private DIOT_BAL As CLS_DIOT_BAL
    Private dtDiot As DataTable
    Private dtFacturasDiot As DataTable
    ''' <summary>
    ''' FileName and Period are Nothing until set, so any code that reads them must allow for
    ''' Nothing.
    ''' </summary>
    Private FileName As String
    Private Period As String
    Private CompaniaInfo As CLS_CompaniaInfo
    Private CompaniaBAL As CLS_CompaniaBAL
    ''' <summary>
    ''' Both names share one As clause, so ds and dsComercioExterior are both DataSet fields.
    ''' </summary>
    Private ds, dsComercioExterior As DataSet
    ''' <summary>
    ''' A DataRelation can only link a parent and a child table that belong to the same DataSet, so
    ''' rel must be built from two tables of one DataSet instance.
    ''' </summary>
    Private rel As DataRelation
    Private configInfo As CLS_ConfigDIOT_Info

End Class
End Namespace
