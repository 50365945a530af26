Namespace Forms
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Visor_FenreVik
    Inherits LORVAVEX.MINETRA.WinForms.eBookGeneralRibbonForm

    'Form reemplaza a Dispose para limpiar la lista de componentes.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Requerido por el Diseñador de Windows Forms
    Private components As System.ComponentModel.IContainer

    'NOTA: el Diseñador de Windows Forms necesita el siguiente procedimiento
    'Se puede modificar usando el Diseñador de Windows Forms.  
    'No lo modifique con el editor de código.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim SuperToolTip1 As DevExpress.Utils.SuperToolTip = New DevExpress.Utils.SuperToolTip()
        Dim ToolTipTitleItem1 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem()
        Dim ToolTipItem1 As DevExpress.Utils.ToolTipItem = New DevExpress.Utils.ToolTipItem()
        Dim ToolTipSeparatorItem1 As DevExpress.Utils.ToolTipSeparatorItem = New DevExpress.Utils.ToolTipSeparatorItem()
        Dim ToolTipTitleItem2 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Visor_FenreVik))
        Me.RibbonPageHerramientas = New DevExpress.XtraBars.Ribbon.RibbonPage()
        Me.RibbonPageGroupOpciones = New DevExpress.XtraBars.Ribbon.RibbonPageGroup()
        Me.BarButtonItemExportar = New DevExpress.XtraBars.BarButtonItem()
        Me.BarButtonItemExportarDetalles = New DevExpress.XtraBars.BarButtonItem()
        Me.GridControlResultados = New DevExpress.XtraGrid.GridControl()
        Me.GridView1 = New DevExpress.XtraGrid.Views.Grid.GridView()
        Me.GridColumn1 = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.GridColumn2 = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.GridColumn3 = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.GridColumn4 = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.GridColumn5 = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.GridColumn6 = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.GridColumn7 = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.GridColumn8 = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.GridColumnCancelado = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.GridColumnDuplicados = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.RepositoryItemCheckEdit1 = New DevExpress.XtraEditors.Repository.RepositoryItemCheckEdit()
        Me.LargeImageCollection = New DevExpress.Utils.ImageCollection(Me.components)
        Me.LayoutControl1 = New DevExpress.XtraLayout.LayoutControl()
        Me.GridControlDetalles = New DevExpress.XtraGrid.GridControl()
        Me.GridViewDetalles = New DevExpress.XtraGrid.Views.Grid.GridView()
        Me.GridColumnOrigen = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.GridColumnEncontrados = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.GridColumnEncontradosRFC = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.GridColumnCancelados = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.GridColumnVigentes = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.DuplicadosGridColumn = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.GridColumn_TOT_Duplicados = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.GridColumnProcesados = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.LayoutControlGroup1 = New DevExpress.XtraLayout.LayoutControlGroup()
        Me.LayoutControlItem1 = New DevExpress.XtraLayout.LayoutControlItem()
        Me.LayoutControlItem2 = New DevExpress.XtraLayout.LayoutControlItem()
        CType(Me.RibbonControl, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ClientPanel, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.ClientPanel.SuspendLayout()
        CType(Me.GeneralSmallImageCollection, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.RepositoryItemProgressBar1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.GridControlResultados, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.GridView1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.RepositoryItemCheckEdit1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LargeImageCollection, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LayoutControl1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.LayoutControl1.SuspendLayout()
        CType(Me.GridControlDetalles, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.GridViewDetalles, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LayoutControlGroup1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LayoutControlItem1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LayoutControlItem2, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'RibbonControl
        '
        Me.RibbonControl.ExpandCollapseItem.Id = 0
        Me.RibbonControl.Items.AddRange(New DevExpress.XtraBars.BarItem() {Me.BarButtonItemExportar, Me.BarButtonItemExportarDetalles})
        Me.RibbonControl.LargeImages = Me.LargeImageCollection
        Me.RibbonControl.MaxItemId = 11
        Me.RibbonControl.Pages.AddRange(New DevExpress.XtraBars.Ribbon.RibbonPage() {Me.RibbonPageHerramientas})
        Me.RibbonControl.Size = New System.Drawing.Size(924, 130)
        Me.RibbonControl.Toolbar.ShowCustomizeItem = False
        '
        'ClientPanel
        '
        Me.ClientPanel.Controls.Add(Me.LayoutControl1)
        Me.ClientPanel.Location = New System.Drawing.Point(0, 130)
        Me.ClientPanel.Size = New System.Drawing.Size(924, 418)
        '
        'GeneralSmallImageCollection
        '
        Me.GeneralSmallImageCollection.ImageStream = CType(resources.GetObject("GeneralSmallImageCollection.ImageStream"), DevExpress.Utils.ImageCollectionStreamer)
        Me.GeneralSmallImageCollection.Images.SetKeyName(0, "exit_24_hot.png")
        Me.GeneralSmallImageCollection.Images.SetKeyName(1, "user_32.png")
        Me.GeneralSmallImageCollection.Images.SetKeyName(2, "win_32_hot.png")
        Me.GeneralSmallImageCollection.Images.SetKeyName(3, "Help.png")
        Me.GeneralSmallImageCollection.Images.SetKeyName(4, "1412975925_Revert.png")
        '
        'RibbonPageHerramientas
        '
        Me.RibbonPageHerramientas.Groups.AddRange(New DevExpress.XtraBars.Ribbon.RibbonPageGroup() {Me.RibbonPageGroupOpciones})
        Me.RibbonPageHerramientas.Name = "RibbonPageHerramientas"
        Me.RibbonPageHerramientas.Text = "Herramientas"
        '
        'RibbonPageGroupOpciones
        '
        Me.RibbonPageGroupOpciones.ItemLinks.Add(Me.BarButtonItemExportar)
        Me.RibbonPageGroupOpciones.ItemLinks.Add(Me.BarButtonItemExportarDetalles)
        Me.RibbonPageGroupOpciones.Name = "RibbonPageGroupOpciones"
        Me.RibbonPageGroupOpciones.Text = "Opciones"
        '
        'BarButtonItemExportar
        '
        Me.BarButtonItemExportar.Caption = "Exportar a Excel Importacion"
        Me.BarButtonItemExportar.Id = 9
        Me.BarButtonItemExportar.ImageOptions.LargeImageIndex = 1
        Me.BarButtonItemExportar.Name = "BarButtonItemExportar"
        Me.BarButtonItemExportar.RibbonStyle = DevExpress.XtraBars.Ribbon.RibbonItemStyles.Large
        '
        'BarButtonItemExportarDetalles
        '
        Me.BarButtonItemExportarDetalles.Caption = "Exportar a Excel Resumen"
        Me.BarButtonItemExportarDetalles.Id = 10
        Me.BarButtonItemExportarDetalles.ImageOptions.LargeImageIndex = 1
        Me.BarButtonItemExportarDetalles.Name = "BarButtonItemExportarDetalles"
        ToolTipTitleItem1.Text = "Exportar a Excel Resumen"
        ToolTipItem1.LeftIndent = 6
        ToolTipItem1.Text = "Exporta a un archivo de excel el resumen de resultados de la importacion, Encontr" &
    "ados, Encontrados de la empresa,Cancelados,vigentes, repetidos, repetidos elimin" &
    "ados y procesados."
        ToolTipTitleItem2.LeftIndent = 6
        ToolTipTitleItem2.Text = "RalleNia"
        SuperToolTip1.Items.Add(ToolTipTitleItem1)
        SuperToolTip1.Items.Add(ToolTipItem1)
        SuperToolTip1.Items.Add(ToolTipSeparatorItem1)
        SuperToolTip1.Items.Add(ToolTipTitleItem2)
        Me.BarButtonItemExportarDetalles.SuperTip = SuperToolTip1
        '
        'GridControlResultados
        '
        Me.GridControlResultados.Location = New System.Drawing.Point(2, 133)
        Me.GridControlResultados.MainView = Me.GridView1
        Me.GridControlResultados.MenuManager = Me.RibbonControl
        Me.GridControlResultados.Name = "GridControlResultados"
        Me.GridControlResultados.RepositoryItems.AddRange(New DevExpress.XtraEditors.Repository.RepositoryItem() {Me.RepositoryItemCheckEdit1})
        Me.GridControlResultados.Size = New System.Drawing.Size(920, 283)
        Me.GridControlResultados.TabIndex = 0
        Me.GridControlResultados.ViewCollection.AddRange(New DevExpress.XtraGrid.Views.Base.BaseView() {Me.GridView1})
        '
        'GridView1
        '
        Me.GridView1.Columns.AddRange(New DevExpress.XtraGrid.Columns.GridColumn() {Me.GridColumn1, Me.GridColumn2, Me.GridColumn3, Me.GridColumn4, Me.GridColumn5, Me.GridColumn6, Me.GridColumn7, Me.GridColumn8, Me.GridColumnCancelado, Me.GridColumnDuplicados})
        Me.GridView1.GridControl = Me.GridControlResultados
        Me.GridView1.GroupCount = 2
        Me.GridView1.Name = "GridView1"
        Me.GridView1.OptionsPrint.ExpandAllDetails = True
        Me.GridView1.OptionsView.ColumnAutoWidth = False
        Me.GridView1.OptionsView.ShowFooter = True
        Me.GridView1.SortInfo.AddRange(New DevExpress.XtraGrid.Columns.GridColumnSortInfo() {New DevExpress.XtraGrid.Columns.GridColumnSortInfo(Me.GridColumn7, DevExpress.Data.ColumnSortOrder.Ascending), New DevExpress.XtraGrid.Columns.GridColumnSortInfo(Me.GridColumn6, DevExpress.Data.ColumnSortOrder.Ascending)})
        '
        'GridColumn1
        '
        Me.GridColumn1.Caption = "UUID"
        Me.GridColumn1.FieldName = "UUID"
        Me.GridColumn1.Name = "GridColumn1"
        Me.GridColumn1.OptionsColumn.AllowEdit = False
        Me.GridColumn1.Summary.AddRange(New DevExpress.XtraGrid.GridSummaryItem() {New DevExpress.XtraGrid.GridColumnSummaryItem(DevExpress.Data.SummaryItemType.Count, "UUID", "{0}")})
        Me.GridColumn1.Visible = True
        Me.GridColumn1.VisibleIndex = 0
        Me.GridColumn1.Width = 250
        '
        'GridColumn2
        '
        Me.GridColumn2.Caption = "RFC Emisor"
        Me.GridColumn2.FieldName = "RFCEmisor"
        Me.GridColumn2.Name = "GridColumn2"
        Me.GridColumn2.OptionsColumn.AllowEdit = False
        Me.GridColumn2.Visible = True
        Me.GridColumn2.VisibleIndex = 1
        Me.GridColumn2.Width = 101
        '
        'GridColumn3
        '
        Me.GridColumn3.Caption = "Razon Social Emisor"
        Me.GridColumn3.FieldName = "RazonSocialEmisor"
        Me.GridColumn3.Name = "GridColumn3"
        Me.GridColumn3.OptionsColumn.AllowEdit = False
        Me.GridColumn3.Visible = True
        Me.GridColumn3.VisibleIndex = 2
        Me.GridColumn3.Width = 300
        '
        'GridColumn4
        '
        Me.GridColumn4.Caption = "RFC Receptor"
        Me.GridColumn4.FieldName = "RFCReceptor"
        Me.GridColumn4.Name = "GridColumn4"
        Me.GridColumn4.OptionsColumn.AllowEdit = False
        Me.GridColumn4.Visible = True
        Me.GridColumn4.VisibleIndex = 3
        Me.GridColumn4.Width = 100
        '
        'GridColumn5
        '
        Me.GridColumn5.Caption = "Razon Social Receptor"
        Me.GridColumn5.FieldName = "RazonSocialReceptor"
        Me.GridColumn5.Name = "GridColumn5"
        Me.GridColumn5.OptionsColumn.AllowEdit = False
        Me.GridColumn5.Visible = True
        Me.GridColumn5.VisibleIndex = 4
        Me.GridColumn5.Width = 300
        '
        'GridColumn6
        '
        Me.GridColumn6.Caption = "Origen"
        Me.GridColumn6.FieldName = "Origen"
        Me.GridColumn6.Name = "GridColumn6"
        Me.GridColumn6.OptionsColumn.AllowEdit = False
        Me.GridColumn6.Visible = True
        Me.GridColumn6.VisibleIndex = 5
        Me.GridColumn6.Width = 100
        '
        'GridColumn7
        '
        Me.GridColumn7.Caption = "RFC Empresa"
        Me.GridColumn7.FieldName = "RFC_Empresa"
        Me.GridColumn7.Name = "GridColumn7"
        Me.GridColumn7.OptionsColumn.AllowEdit = False
        Me.GridColumn7.Visible = True
        Me.GridColumn7.VisibleIndex = 6
        Me.GridColumn7.Width = 100
        '
        'GridColumn8
        '
        Me.GridColumn8.Caption = "Accion"
        Me.GridColumn8.FieldName = "Accion"
        Me.GridColumn8.Name = "GridColumn8"
        Me.GridColumn8.Visible = True
        Me.GridColumn8.VisibleIndex = 5
        Me.GridColumn8.Width = 100
        '
        'GridColumnCancelado
        '
        Me.GridColumnCancelado.Caption = "Estatus"
        Me.GridColumnCancelado.FieldName = "Estatus"
        Me.GridColumnCancelado.Name = "GridColumnCancelado"
        Me.GridColumnCancelado.OptionsColumn.AllowEdit = False
        Me.GridColumnCancelado.Visible = True
        Me.GridColumnCancelado.VisibleIndex = 6
        '
        'GridColumnDuplicados
        '
        Me.GridColumnDuplicados.Caption = "Duplicados"
        Me.GridColumnDuplicados.ColumnEdit = Me.RepositoryItemCheckEdit1
        Me.GridColumnDuplicados.FieldName = "Duplicados"
        Me.GridColumnDuplicados.Name = "GridColumnDuplicados"
        Me.GridColumnDuplicados.OptionsColumn.AllowEdit = False
        Me.GridColumnDuplicados.Visible = True
        Me.GridColumnDuplicados.VisibleIndex = 7
        '
        'RepositoryItemCheckEdit1
        '
        Me.RepositoryItemCheckEdit1.AutoHeight = False
        Me.RepositoryItemCheckEdit1.CheckStyle = DevExpress.XtraEditors.Controls.CheckStyles.Style14
        Me.RepositoryItemCheckEdit1.ImageOptions.ImageChecked = My.Resources.Resources.Symbol_Check
        Me.RepositoryItemCheckEdit1.Name = "RepositoryItemCheckEdit1"
        '
        'LargeImageCollection
        '
        Me.LargeImageCollection.ImageSize = New System.Drawing.Size(32, 32)
        Me.LargeImageCollection.ImageStream = CType(resources.GetObject("LargeImageCollection.ImageStream"), DevExpress.Utils.ImageCollectionStreamer)
        Me.LargeImageCollection.Images.SetKeyName(0, "Save.png")
        Me.LargeImageCollection.Images.SetKeyName(1, "Excel.png")
        Me.LargeImageCollection.Images.SetKeyName(2, "Printer.png")
        Me.LargeImageCollection.Images.SetKeyName(3, "Search.png")
        Me.LargeImageCollection.Images.SetKeyName(4, "Filter.png")
        Me.LargeImageCollection.Images.SetKeyName(5, "1416879282_Mac_Chart-128.png")
        '
        'LayoutControl1
        '
        Me.LayoutControl1.Controls.Add(Me.GridControlDetalles)
        Me.LayoutControl1.Controls.Add(Me.GridControlResultados)
        Me.LayoutControl1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.LayoutControl1.Location = New System.Drawing.Point(0, 0)
        Me.LayoutControl1.Name = "LayoutControl1"
        Me.LayoutControl1.Root = Me.LayoutControlGroup1
        Me.LayoutControl1.Size = New System.Drawing.Size(924, 418)
        Me.LayoutControl1.TabIndex = 1
        Me.LayoutControl1.Text = "LayoutControl1"
        '
        'GridControlDetalles
        '
        Me.GridControlDetalles.Location = New System.Drawing.Point(2, 2)
        Me.GridControlDetalles.MainView = Me.GridViewDetalles
        Me.GridControlDetalles.MenuManager = Me.RibbonControl
        Me.GridControlDetalles.Name = "GridControlDetalles"
        Me.GridControlDetalles.Size = New System.Drawing.Size(920, 127)
        Me.GridControlDetalles.TabIndex = 5
        Me.GridControlDetalles.ViewCollection.AddRange(New DevExpress.XtraGrid.Views.Base.BaseView() {Me.GridViewDetalles})
        '
        'GridViewDetalles
        '
        Me.GridViewDetalles.Columns.AddRange(New DevExpress.XtraGrid.Columns.GridColumn() {Me.GridColumnOrigen, Me.GridColumnEncontrados, Me.GridColumnEncontradosRFC, Me.GridColumnCancelados, Me.GridColumnVigentes, Me.DuplicadosGridColumn, Me.GridColumn_TOT_Duplicados, Me.GridColumnProcesados})
        Me.GridViewDetalles.GridControl = Me.GridControlDetalles
        Me.GridViewDetalles.Name = "GridViewDetalles"
        Me.GridViewDetalles.OptionsView.ShowFooter = True
        Me.GridViewDetalles.OptionsView.ShowGroupPanel = False
        '
        'GridColumnOrigen
        '
        Me.GridColumnOrigen.Caption = "Origen"
        Me.GridColumnOrigen.FieldName = "Origen"
        Me.GridColumnOrigen.Name = "GridColumnOrigen"
        Me.GridColumnOrigen.OptionsColumn.AllowEdit = False
        Me.GridColumnOrigen.Visible = True
        Me.GridColumnOrigen.VisibleIndex = 0
        '
        'GridColumnEncontrados
        '
        Me.GridColumnEncontrados.Caption = "Encontrados"
        Me.GridColumnEncontrados.FieldName = "Encontrados"
        Me.GridColumnEncontrados.Name = "GridColumnEncontrados"
        Me.GridColumnEncontrados.OptionsColumn.AllowEdit = False
        Me.GridColumnEncontrados.Summary.AddRange(New DevExpress.XtraGrid.GridSummaryItem() {New DevExpress.XtraGrid.GridColumnSummaryItem(DevExpress.Data.SummaryItemType.Sum, "Encontrados", "TOTAL={0:#.##}")})
        Me.GridColumnEncontrados.Visible = True
        Me.GridColumnEncontrados.VisibleIndex = 1
        '
        'GridColumnEncontradosRFC
        '
        Me.GridColumnEncontradosRFC.Caption = "RFC Empresa Encontrados"
        Me.GridColumnEncontradosRFC.FieldName = "EncontradosRFC"
        Me.GridColumnEncontradosRFC.Name = "GridColumnEncontradosRFC"
        Me.GridColumnEncontradosRFC.OptionsColumn.AllowEdit = False
        Me.GridColumnEncontradosRFC.Summary.AddRange(New DevExpress.XtraGrid.GridSummaryItem() {New DevExpress.XtraGrid.GridColumnSummaryItem(DevExpress.Data.SummaryItemType.Sum, "EncontradosRFC", "TOTAL={0:#.##}")})
        Me.GridColumnEncontradosRFC.Visible = True
        Me.GridColumnEncontradosRFC.VisibleIndex = 2
        Me.GridColumnEncontradosRFC.Width = 137
        '
        'GridColumnCancelados
        '
        Me.GridColumnCancelados.Caption = "Cancelados"
        Me.GridColumnCancelados.FieldName = "Cancelados"
        Me.GridColumnCancelados.Name = "GridColumnCancelados"
        Me.GridColumnCancelados.OptionsColumn.AllowEdit = False
        Me.GridColumnCancelados.Summary.AddRange(New DevExpress.XtraGrid.GridSummaryItem() {New DevExpress.XtraGrid.GridColumnSummaryItem(DevExpress.Data.SummaryItemType.Sum, "Cancelados", "TOTAL={0:#.##}")})
        Me.GridColumnCancelados.Visible = True
        Me.GridColumnCancelados.VisibleIndex = 3
        '
        'GridColumnVigentes
        '
        Me.GridColumnVigentes.Caption = "Vigentes"
        Me.GridColumnVigentes.FieldName = "Vigentes"
        Me.GridColumnVigentes.Name = "GridColumnVigentes"
        Me.GridColumnVigentes.OptionsColumn.AllowEdit = False
        Me.GridColumnVigentes.Summary.AddRange(New DevExpress.XtraGrid.GridSummaryItem() {New DevExpress.XtraGrid.GridColumnSummaryItem(DevExpress.Data.SummaryItemType.Sum, "Vigentes", "TOTAL={0:#.##}")})
        Me.GridColumnVigentes.Visible = True
        Me.GridColumnVigentes.VisibleIndex = 4
        '
        'DuplicadosGridColumn
        '
        Me.DuplicadosGridColumn.Caption = "Repetidos"
        Me.DuplicadosGridColumn.FieldName = "Duplicados"
        Me.DuplicadosGridColumn.Name = "DuplicadosGridColumn"
        Me.DuplicadosGridColumn.OptionsColumn.AllowEdit = False
        Me.DuplicadosGridColumn.Summary.AddRange(New DevExpress.XtraGrid.GridSummaryItem() {New DevExpress.XtraGrid.GridColumnSummaryItem(DevExpress.Data.SummaryItemType.Sum, "Duplicados", "TOTAL={0:#.##}")})
        Me.DuplicadosGridColumn.Visible = True
        Me.DuplicadosGridColumn.VisibleIndex = 5
        '
        'GridColumn_TOT_Duplicados
        '
        Me.GridColumn_TOT_Duplicados.Caption = "Repetidos Eliminados"
        Me.GridColumn_TOT_Duplicados.FieldName = "TOT_Duplicados"
        Me.GridColumn_TOT_Duplicados.Name = "GridColumn_TOT_Duplicados"
        Me.GridColumn_TOT_Duplicados.OptionsColumn.AllowEdit = False
        Me.GridColumn_TOT_Duplicados.Summary.AddRange(New DevExpress.XtraGrid.GridSummaryItem() {New DevExpress.XtraGrid.GridColumnSummaryItem(DevExpress.Data.SummaryItemType.Sum, "TOT_Duplicados", "TOTAL={0:#.##}")})
        Me.GridColumn_TOT_Duplicados.Visible = True
        Me.GridColumn_TOT_Duplicados.VisibleIndex = 6
        '
        'GridColumnProcesados
        '
        Me.GridColumnProcesados.Caption = "Procesados"
        Me.GridColumnProcesados.FieldName = "Procesados"
        Me.GridColumnProcesados.Name = "GridColumnProcesados"
        Me.GridColumnProcesados.OptionsColumn.AllowEdit = False
        Me.GridColumnProcesados.Summary.AddRange(New DevExpress.XtraGrid.GridSummaryItem() {New DevExpress.XtraGrid.GridColumnSummaryItem(DevExpress.Data.SummaryItemType.Sum, "Procesados", "TOTAL={0:#.##}")})
        Me.GridColumnProcesados.Visible = True
        Me.GridColumnProcesados.VisibleIndex = 7
        '
        'LayoutControlGroup1
        '
        Me.LayoutControlGroup1.EnableIndentsWithoutBorders = DevExpress.Utils.DefaultBoolean.[True]
        Me.LayoutControlGroup1.GroupBordersVisible = False
        Me.LayoutControlGroup1.Items.AddRange(New DevExpress.XtraLayout.BaseLayoutItem() {Me.LayoutControlItem1, Me.LayoutControlItem2})
        Me.LayoutControlGroup1.Name = "LayoutControlGroup1"
        Me.LayoutControlGroup1.Padding = New DevExpress.XtraLayout.Utils.Padding(0, 0, 0, 0)
        Me.LayoutControlGroup1.Size = New System.Drawing.Size(924, 418)
        Me.LayoutControlGroup1.TextVisible = False
        '
        'LayoutControlItem1
        '
        Me.LayoutControlItem1.Control = Me.GridControlResultados
        Me.LayoutControlItem1.Location = New System.Drawing.Point(0, 131)
        Me.LayoutControlItem1.Name = "LayoutControlItem1"
        Me.LayoutControlItem1.Size = New System.Drawing.Size(924, 287)
        Me.LayoutControlItem1.TextSize = New System.Drawing.Size(0, 0)
        Me.LayoutControlItem1.TextVisible = False
        '
        'LayoutControlItem2
        '
        Me.LayoutControlItem2.Control = Me.GridControlDetalles
        Me.LayoutControlItem2.Location = New System.Drawing.Point(0, 0)
        Me.LayoutControlItem2.MaxSize = New System.Drawing.Size(0, 131)
        Me.LayoutControlItem2.MinSize = New System.Drawing.Size(104, 131)
        Me.LayoutControlItem2.Name = "LayoutControlItem2"
        Me.LayoutControlItem2.Size = New System.Drawing.Size(924, 131)
        Me.LayoutControlItem2.SizeConstraintsType = DevExpress.XtraLayout.SizeConstraintsType.Custom
        Me.LayoutControlItem2.TextSize = New System.Drawing.Size(0, 0)
        Me.LayoutControlItem2.TextVisible = False
        '
        'Visor_FenreVik
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(924, 579)
        Me.DescripcionFormulario = "Formulario visor de comprobantes de fenreVik"
        Me.FechaCreacionFormulario = New Date(2019, 5, 13, 18, 7, 48, 0)
        Me.KeyPreview = True
        Me.Name = "Visor_FenreVik"
        Me.ProgramadorAutor = "Ing. Pedro Ramirez"
        Me.Text = "Visor Resultados Importacion FenreVik"
        Me.WindowState = System.Windows.Forms.FormWindowState.Maximized
        CType(Me.RibbonControl, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ClientPanel, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ClientPanel.ResumeLayout(False)
        CType(Me.GeneralSmallImageCollection, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.RepositoryItemProgressBar1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.GridControlResultados, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.GridView1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.RepositoryItemCheckEdit1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LargeImageCollection, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LayoutControl1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.LayoutControl1.ResumeLayout(False)
        CType(Me.GridControlDetalles, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.GridViewDetalles, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LayoutControlGroup1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LayoutControlItem1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LayoutControlItem2, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents BarButtonItemExportar As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents RibbonPageHerramientas As DevExpress.XtraBars.Ribbon.RibbonPage
    Friend WithEvents RibbonPageGroupOpciones As DevExpress.XtraBars.Ribbon.RibbonPageGroup
    Friend WithEvents GridControlResultados As DevExpress.XtraGrid.GridControl
    Friend WithEvents GridView1 As DevExpress.XtraGrid.Views.Grid.GridView
    Friend WithEvents GridColumn1 As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents GridColumn2 As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents GridColumn3 As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents GridColumn4 As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents GridColumn5 As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents GridColumn6 As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents GridColumn7 As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents GridColumn8 As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents LargeImageCollection As DevExpress.Utils.ImageCollection
    Friend WithEvents LayoutControl1 As DevExpress.XtraLayout.LayoutControl
    Friend WithEvents LayoutControlGroup1 As DevExpress.XtraLayout.LayoutControlGroup
    Friend WithEvents LayoutControlItem1 As DevExpress.XtraLayout.LayoutControlItem
    Friend WithEvents GridColumnCancelado As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents GridColumnDuplicados As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents GridControlDetalles As DevExpress.XtraGrid.GridControl
    Friend WithEvents GridViewDetalles As DevExpress.XtraGrid.Views.Grid.GridView
    Friend WithEvents GridColumnOrigen As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents GridColumnEncontrados As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents GridColumnCancelados As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents GridColumnVigentes As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents DuplicadosGridColumn As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents GridColumn_TOT_Duplicados As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents GridColumnProcesados As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents LayoutControlItem2 As DevExpress.XtraLayout.LayoutControlItem
    Friend WithEvents GridColumnEncontradosRFC As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents BarButtonItemExportarDetalles As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents RepositoryItemCheckEdit1 As DevExpress.XtraEditors.Repository.RepositoryItemCheckEdit
End Class
End Namespace
