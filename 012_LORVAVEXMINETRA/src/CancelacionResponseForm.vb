' A ribbon form whose main grid, detail grid view, ribbon pages, groups and buttons, image
' collection, layout and check-box repository editors are DevExpress controls held in the fields
' below and created by InitializeComponent. Construction runs in a fixed order: field initializers
' first, then InitializeComponent, then a pass that rewrites each main-grid column's field name,
' and each of its summary items' field names, to trimmed upper case. That lets lookups by
' upper-case names such as JUUID match whatever casing the designer stored. The remaining fields
' hold per-instance state that starts unset.
<Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Public NotInheritable Class CancelacionResponseForm
    Inherits LORVAVEX.MINETRA.WinForms.eBookGeneralRibbonForm

    'Requerido por el Diseñador de Windows Forms
    Private _components As System.ComponentModel.IContainer
    ''' <summary>
    ''' Declaring these WithEvents lets Handles clauses bind to their events; assigning a different
    ''' instance to one of them moves those handlers to the new control.
    ''' </summary>
    Private WithEvents _mainRibbonPage As DevExpress.XtraBars.Ribbon.RibbonPage
    Private WithEvents _barButtonItemD As DevExpress.XtraBars.BarButtonItem
    Private WithEvents _barButtonItemE As DevExpress.XtraBars.BarButtonItem
    Private WithEvents _barButtonItemF As DevExpress.XtraBars.BarButtonItem
    Private WithEvents _barButtonItemG As DevExpress.XtraBars.BarButtonItem
    Private WithEvents _ribbonPageGroupH As DevExpress.XtraBars.Ribbon.RibbonPageGroup
    Private WithEvents _barButtonItemI As DevExpress.XtraBars.BarButtonItem
    Private WithEvents _gridColumnI As DevExpress.XtraGrid.Columns.GridColumn
    Private WithEvents _gridColumnJ As DevExpress.XtraGrid.Columns.GridColumn
    Private WithEvents _barButtonItemK As DevExpress.XtraBars.BarButtonItem
    Private WithEvents _ribbonPageGroupL As DevExpress.XtraBars.Ribbon.RibbonPageGroup
    Private WithEvents _actionPageGroup As DevExpress.XtraBars.Ribbon.RibbonPageGroup
    Private WithEvents _barButtonItemN As DevExpress.XtraBars.BarButtonItem
    Private WithEvents _ribbonPageGroupO As DevExpress.XtraBars.Ribbon.RibbonPageGroup
    Private WithEvents _barSubItemP As DevExpress.XtraBars.BarSubItem
    Private WithEvents _imageCollection As DevExpress.Utils.ImageCollection
    Private WithEvents _layoutControl As DevExpress.XtraLayout.LayoutControl
    Private WithEvents _statusLabel As DevExpress.XtraEditors.LabelControl
    Private WithEvents _gridColumnV As DevExpress.XtraGrid.Columns.GridColumn
    Private WithEvents _gridColumnW As DevExpress.XtraGrid.Columns.GridColumn
    Private WithEvents _gridColumnX As DevExpress.XtraGrid.Columns.GridColumn
    Private WithEvents _gridColumnY As DevExpress.XtraGrid.Columns.GridColumn
    Private WithEvents _gridColumnZ As DevExpress.XtraGrid.Columns.GridColumn
    Private WithEvents CfdiExporter As DevExpress.XtraGrid.Columns.GridColumn
    Private WithEvents _detailGridView As DevExpress.XtraGrid.Views.Grid.GridView
    Private WithEvents _detailColumnC As DevExpress.XtraGrid.Columns.GridColumn
    Private WithEvents _detailColumnD As DevExpress.XtraGrid.Columns.GridColumn
    Private WithEvents _detailColumnE As DevExpress.XtraGrid.Columns.GridColumn
    Private WithEvents _detailColumnF As DevExpress.XtraGrid.Columns.GridColumn
    Private WithEvents _detailColumnG As DevExpress.XtraGrid.Columns.GridColumn
    Private WithEvents _detailColumnH As DevExpress.XtraGrid.Columns.GridColumn
    Private WithEvents _detailColumnI As DevExpress.XtraGrid.Columns.GridColumn
    Private WithEvents StringResources As DevExpress.XtraGrid.Columns.GridColumn
    Private WithEvents _detailColumnK As DevExpress.XtraGrid.Columns.GridColumn
    Private WithEvents _detailColumnL As DevExpress.XtraGrid.Columns.GridColumn
    Private WithEvents _detailColumnM As DevExpress.XtraGrid.Columns.GridColumn
    Private WithEvents _detailColumnN As DevExpress.XtraGrid.Columns.GridColumn
    Private WithEvents _detailColumnO As DevExpress.XtraGrid.Columns.GridColumn
    Private WithEvents _detailColumnP As DevExpress.XtraGrid.Columns.GridColumn
    Private WithEvents _detailColumnQ As DevExpress.XtraGrid.Columns.GridColumn
    Private WithEvents _detailColumnR As DevExpress.XtraGrid.Columns.GridColumn
    Private WithEvents _detailColumnS As DevExpress.XtraGrid.Columns.GridColumn
    Private WithEvents _detailColumnT As DevExpress.XtraGrid.Columns.GridColumn
    Private WithEvents _detailColumnU As DevExpress.XtraGrid.Columns.GridColumn
    Private WithEvents _detailColumnV As DevExpress.XtraGrid.Columns.GridColumn
    Private WithEvents _detailColumnW As DevExpress.XtraGrid.Columns.GridColumn
    Private WithEvents _checkEditX As DevExpress.XtraEditors.Repository.RepositoryItemCheckEdit
    Private WithEvents _checkEditY As DevExpress.XtraEditors.Repository.RepositoryItemCheckEdit
    Private WithEvents _checkEditZ As DevExpress.XtraEditors.Repository.RepositoryItemCheckEdit
    Private WithEvents _layoutControlGroup As DevExpress.XtraLayout.LayoutControlGroup
    Private WithEvents _gridItem As DevExpress.XtraLayout.LayoutControlItem
    Private WithEvents _captionItem As DevExpress.XtraLayout.LayoutControlItem
    Private WithEvents _barButtonItemDa As DevExpress.XtraBars.BarButtonItem

    ''' <summary>
    ''' Created empty for each instance, so no two forms share entries; each string key maps to its
    ''' own list of strings.
    ''' </summary>
    Dim _groupedColumns As New Dictionary(Of String, List(Of String))
    ''' <summary>
    ''' Read once per instance while field initializers run, which happens before
    ''' InitializeComponent in the constructor, so later changes to ProjectCode do not reach an open
    ''' form.
    ''' </summary>
    Dim _configFilePath As String = LORVAVEX.EVRERA.GLOBAL.CONFIG.ProjectCode

    ''' <summary>
    ''' Stays Nothing until code assigns it, so any reader must cope with the unset case.
    ''' </summary>
    Private _cancelConfig As LORVAVEX.MINETRA.Satelites.CancelaNET.EntityObjects.CLS_CancelacionConfig_Info

    ''' <summary>
    ''' Starts as Nothing; nothing in the constructor creates it.
    ''' </summary>
    Private BackgroundCallback As LORVAVEX.EVRERA.BackgroundTask.CLS_BackgroundCallBack
    ''' <summary>
    ''' Starts as Nothing like the callback above, so it exists only once something assigns it.
    ''' </summary>
    Private _loadingSplash As LORVAVEX.EVRERA.Controls.CTRL_LoadingSplash

    ''' <summary>
    ''' Holds the enum's default value until assigned.
    ''' </summary>
    Private _cancelationType As LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects.CLS_FacturasCancelacion_Info.eTipoCancelacion


    Public Sub New()
        ' Must run first, because the grid views and their columns are created here and
        ' `gridView` is still Nothing before this call.
        Me.InitializeComponent()

        ' Upper-cases and trims the field name for each column, so a designer value of " uuid "
        ' becomes "UUID" and matches JUUID. ToUpper runs before Trim, which gives the same result
        ' as the reverse order.
        For Each col As DevExpress.XtraGrid.Columns.GridColumn In gridView.Columns
            col.FieldName = col.FieldName.ToUpper.Trim
            ' Summary items keep their own field name, so each one is normalized the same way;
            ' otherwise a summary could still point at the old casing after its column changed.
            For Each it As DevExpress.XtraGrid.GridColumnSummaryItem In col.Summary
                it.FieldName = it.FieldName.ToUpper.Trim
            Next
        Next
        ' The preview field is upper-cased to match the column names, but it is not trimmed.
        gridView.PreviewFieldName = gridView.PreviewFieldName.ToUpper
    End Sub

End Class

''' <summary>The response grid's columns (JUUID: the UUID column, read upper-cased).</summary>
Friend Module CANCELA_NET_COLUMN_FORM
    ''' <summary>
    ''' The value is already upper case, so it compares equal to column field names after the
    ''' constructor's normalization without converting it again.
    ''' </summary>
    Public Const JUUID As String = "UUID"
End Module
