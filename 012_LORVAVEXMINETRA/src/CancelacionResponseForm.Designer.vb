Partial Public NotInheritable Class CancelacionResponseForm
    Inherits Global.LORVAVEX.MINETRA.WinForms.eBookGeneralRibbonForm
    
    'NOTA: el Diseñador de Windows Forms necesita el siguiente procedimiento
    'Se puede modificar usando el Diseñador de Windows Forms.  
    'No lo modifique con el editor de código.
    <Global.System.Diagnostics.DebuggerStepThrough()>  _
    Private Sub InitializeComponent()
        Me._components = New System.ComponentModel.Container()
        Dim gridLevelNode1 As DevExpress.XtraGrid.GridLevelNode = New DevExpress.XtraGrid.GridLevelNode()
        Dim superToolTip50 As DevExpress.Utils.SuperToolTip = New DevExpress.Utils.SuperToolTip()
        Dim toolTipTitleItem100 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem()
        Dim toolTipItem100 As DevExpress.Utils.ToolTipItem = New DevExpress.Utils.ToolTipItem()
        Dim toolTipTitleItem101 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem()
        Dim superToolTip51 As DevExpress.Utils.SuperToolTip = New DevExpress.Utils.SuperToolTip()
        Dim toolTipTitleItem102 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem()
        Dim toolTipItem101 As DevExpress.Utils.ToolTipItem = New DevExpress.Utils.ToolTipItem()
        Dim toolTipTitleItem103 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem()
        Dim superToolTip52 As DevExpress.Utils.SuperToolTip = New DevExpress.Utils.SuperToolTip()
        Dim toolTipTitleItem104 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem()
        Dim toolTipItem102 As DevExpress.Utils.ToolTipItem = New DevExpress.Utils.ToolTipItem()
        Dim toolTipTitleItem105 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem()
        Dim superToolTip53 As DevExpress.Utils.SuperToolTip = New DevExpress.Utils.SuperToolTip()
        Dim toolTipTitleItem106 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem()
        Dim toolTipItem103 As DevExpress.Utils.ToolTipItem = New DevExpress.Utils.ToolTipItem()
        Dim toolTipTitleItem107 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem()
        Dim superToolTip54 As DevExpress.Utils.SuperToolTip = New DevExpress.Utils.SuperToolTip()
        Dim toolTipTitleItem108 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem()
        Dim toolTipItem104 As DevExpress.Utils.ToolTipItem = New DevExpress.Utils.ToolTipItem()
        Dim toolTipTitleItem109 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem()
        Dim superToolTip55 As DevExpress.Utils.SuperToolTip = New DevExpress.Utils.SuperToolTip()
        Dim toolTipTitleItem110 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem()
        Dim toolTipItem105 As DevExpress.Utils.ToolTipItem = New DevExpress.Utils.ToolTipItem()
        Dim toolTipTitleItem111 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(CancelacionResponseForm))
        Me.GridView1 = New DevExpress.XtraGrid.Views.Grid.GridView()
        Me.GridColumn1 = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.GridColumn2 = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.GridColumn3 = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.GridColumn4 = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.GridColumn5 = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.GridColumn6 = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.grdPersonas = New DevExpress.XtraGrid.GridControl()
        Me.gridView = New DevExpress.XtraGrid.Views.Grid.GridView()
        Me.colFEventLog = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.colCType = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.colNVoucherNumber = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.colMDescripcionEvento = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.colCUserName = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.colVal1 = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.colVal2 = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.colVal3 = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.colAppName = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.colDVoucher = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.colCUserGroupCode = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.colNUserGroupNumber = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.colRUserOrgGST = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.colComprobante = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.colCUserOrgNumber = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.colCUserDepartment = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.colM_NCodigoTipoEvento = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.colC_CCodigoMoneda = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.colMontoTotalRegistrado = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.colM_MComentarios = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.colM_NEventoSiguiente = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.RepositoryItemCheckEdit1 = New DevExpress.XtraEditors.Repository.RepositoryItemCheckEdit()
        Me.RepositoryItemCheckEdit2 = New DevExpress.XtraEditors.Repository.RepositoryItemCheckEdit()
        Me.RepositoryItemCheckEdit10 = New DevExpress.XtraEditors.Repository.RepositoryItemCheckEdit()
        Me.RibbonPage1 = New DevExpress.XtraBars.Ribbon.RibbonPage()
        Me.RibbonPageGroup1 = New DevExpress.XtraBars.Ribbon.RibbonPageGroup()
        Me.BarButtonRefrescar = New DevExpress.XtraBars.BarButtonItem()
        Me.RBI_ItemSaveAll = New DevExpress.XtraBars.BarButtonItem()
        Me.RNBB_Agrupar = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.BBR_OP_CancelarCFDI_Cliente = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.RibbonPageGroup2 = New DevExpress.XtraBars.Ribbon.RibbonPageGroup()
        Me.BarNuevo = New DevExpress.XtraBars.BarSubItem()
        Me.BarNuevoAux = New DevExpress.XtraBars.BarButtonItem()
        Me.BarNuevoPorAplicacion = New DevExpress.XtraBars.BarButtonItem()
        Me.BarButtonAnular = New DevExpress.XtraBars.BarButtonItem()
        Me.BarButtonClientes = New DevExpress.XtraBars.BarButtonItem()
        Me.RibbonPageGroup3 = New DevExpress.XtraBars.Ribbon.RibbonPageGroup()
        Me.BarButtonPreliquidaciones = New DevExpress.XtraBars.BarButtonItem()
        Me.BarButtonLiquidaEmpleado = New DevExpress.XtraBars.BarButtonItem()
        Me.RibbonPageGroup4 = New DevExpress.XtraBars.Ribbon.RibbonPageGroup()
        Me.BarButtonMarcaRefrescarEnvio = New DevExpress.XtraBars.BarButtonItem()
        Me.LargeImageCollection = New DevExpress.Utils.ImageCollection(Me._components)
        Me.LayoutControl1 = New DevExpress.XtraLayout.LayoutControl()
        Me.LabelControl1 = New DevExpress.XtraEditors.LabelControl()
        Me.Root = New DevExpress.XtraLayout.LayoutControlGroup()
        Me.LayoutControlItem1 = New DevExpress.XtraLayout.LayoutControlItem()
        Me.LayoutControlItem2 = New DevExpress.XtraLayout.LayoutControlItem()
        CType(Me.RibbonControl, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ClientPanel, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.ClientPanel.SuspendLayout()
        CType(Me.GeneralSmallImageCollection, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.RepositoryItemProgressBar1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.GridView1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.grdPersonas, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.gridView, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.RepositoryItemCheckEdit1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.RepositoryItemCheckEdit2, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.RepositoryItemCheckEdit10, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LargeImageCollection, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LayoutControl1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.LayoutControl1.SuspendLayout()
        CType(Me.Root, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LayoutControlItem1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LayoutControlItem2, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'RibbonControl
        '
        Me.RibbonControl.ExpandCollapseItem.Id = 0
        Me.RibbonControl.Items.AddRange(New DevExpress.XtraBars.BarItem() {Me.BarNuevoPorAplicacion, Me.BarButtonPreliquidaciones, Me.BarButtonLiquidaEmpleado, Me.BarButtonMarcaRefrescarEnvio, Me.BarButtonRefrescar, Me.BarButtonAnular, Me.BarNuevoAux, Me.BarNuevo, Me.BarButtonClientes})
        Me.RibbonControl.LargeImages = Me.LargeImageCollection
        Me.RibbonControl.MaxItemId = 27
        Me.RibbonControl.Items.Add(Me.RBI_ItemSaveAll)
        Me.RibbonControl.Pages.AddRange(New DevExpress.XtraBars.Ribbon.RibbonPage() {Me.RibbonPage1})
        Me.RibbonControl.Size = New System.Drawing.Size(790, 130)
        Me.RibbonControl.Toolbar.ShowCustomizeItem = False
        '
        'ClientPanel
        '
        Me.ClientPanel.Controls.Add(Me.LayoutControl1)
        Me.ClientPanel.Location = New System.Drawing.Point(0, 130)
        Me.ClientPanel.Size = New System.Drawing.Size(790, 438)
        '
        'GeneralSmallImageCollection
        '
        Me.GeneralSmallImageCollection.ImageStream = CType(resources.GetObject("GeneralSmallImageCollection.ImageStream"), DevExpress.Utils.ImageCollectionStreamer)
        '
        'GridView1
        '
        Me.GridView1.Columns.AddRange(New DevExpress.XtraGrid.Columns.GridColumn() {Me.GridColumn1, Me.GridColumn2, Me.GridColumn3, Me.GridColumn4, Me.GridColumn5, Me.GridColumn6})
        Me.GridView1.GridControl = Me.grdPersonas
        Me.GridView1.Name = "GridView1"
        Me.GridView1.OptionsBehavior.Editable = False
        Me.GridView1.OptionsBehavior.ReadOnly = True
        Me.GridView1.OptionsView.ShowGroupPanel = False
        '
        'GridColumn1
        '
        Me.GridColumn1.Caption = "GridColumn1"
        Me.GridColumn1.DisplayFormat.FormatString = "N2"
        Me.GridColumn1.DisplayFormat.FormatType = DevExpress.Utils.FormatType.DateTime
        Me.GridColumn1.FieldName = "GridColumn1"
        Me.GridColumn1.Name = "GridColumn1"
        Me.GridColumn1.Visible = True
        Me.GridColumn1.VisibleIndex = 0
        '
        'GridColumn2
        '
        Me.GridColumn2.Caption = "Tipo"
        Me.GridColumn2.FieldName = "GridColumn2"
        Me.GridColumn2.Name = "GridColumn2"
        Me.GridColumn2.Visible = True
        Me.GridColumn2.VisibleIndex = 1
        '
        'GridColumn3
        '
        Me.GridColumn3.Caption = "N_VoucherNumber"
        Me.GridColumn3.FieldName = "GridColumn3"
        Me.GridColumn3.Name = "GridColumn6"
        Me.GridColumn3.Visible = True
        Me.GridColumn3.VisibleIndex = 2
        '
        'GridColumn4
        '
        Me.GridColumn4.Caption = "M_DescripcionEvento"
        Me.GridColumn4.FieldName = "GridColumn4"
        Me.GridColumn4.Name = "GridColumn7"
        Me.GridColumn4.Visible = True
        Me.GridColumn4.VisibleIndex = 3
        '
        'GridColumn5
        '
        Me.GridColumn5.Caption = "Fecha"
        Me.GridColumn5.FieldName = "GridColumn5"
        Me.GridColumn5.Name = "GridColumn8"
        Me.GridColumn5.Visible = True
        Me.GridColumn5.VisibleIndex = 4
        '
        'GridColumn6
        '
        Me.GridColumn6.Caption = "BD"
        Me.GridColumn6.FieldName = "GridColumn6"
        Me.GridColumn6.Name = "GridColumn9"
        '
        'grdPersonas
        '
        gridLevelNode1.LevelTemplate = Me.GridView1
        gridLevelNode1.RelationName = "Level1"
        Me.grdPersonas.LevelTree.Nodes.AddRange(New DevExpress.XtraGrid.GridLevelNode() {gridLevelNode1})
        Me.grdPersonas.Location = New System.Drawing.Point(2, 19)
        Me.grdPersonas.MainView = Me.gridView
        Me.grdPersonas.MenuManager = Me.RibbonControl
        Me.grdPersonas.Name = "grdPersonas"
        Me.grdPersonas.RepositoryItems.AddRange(New DevExpress.XtraEditors.Repository.RepositoryItem() {Me.RepositoryItemCheckEdit2, Me.RepositoryItemCheckEdit10, Me.RepositoryItemCheckEdit1})
        Me.grdPersonas.Size = New System.Drawing.Size(786, 417)
        Me.grdPersonas.TabIndex = 7
        Me.grdPersonas.ViewCollection.AddRange(New DevExpress.XtraGrid.Views.Base.BaseView() {Me.gridView, Me.GridView1})
        '
        'gridView
        '
        Me.gridView.Appearance.Preview.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Italic)
        Me.gridView.Appearance.Preview.ForeColor = System.Drawing.Color.Black
        Me.gridView.Appearance.Preview.Options.UseFont = True
        Me.gridView.Appearance.Preview.Options.UseForeColor = True
        Me.gridView.Columns.AddRange(New DevExpress.XtraGrid.Columns.GridColumn() {Me.colFEventLog, Me.colCType, Me.colNVoucherNumber, Me.colMDescripcionEvento, Me.colCUserName, Me.colVal1, Me.colVal2, Me.colVal3, Me.colAppName, Me.colDVoucher, Me.colCUserGroupCode, Me.colNUserGroupNumber, Me.colRUserOrgGST, Me.colComprobante, Me.colCUserOrgNumber, Me.colCUserDepartment, Me.colM_NCodigoTipoEvento, Me.colC_CCodigoMoneda, Me.colMontoTotalRegistrado, Me.colM_MComentarios, Me.colM_NEventoSiguiente})
        Me.gridView.GridControl = Me.grdPersonas
        Me.gridView.Name = "gridView"
        Me.gridView.OptionsBehavior.Editable = False
        Me.gridView.OptionsSelection.CheckBoxSelectorColumnWidth = 60
        Me.gridView.OptionsSelection.EnableAppearanceFocusedRow = False
        Me.gridView.OptionsSelection.MultiSelect = True
        Me.gridView.OptionsSelection.MultiSelectMode = DevExpress.XtraGrid.Views.Grid.GridMultiSelectMode.CheckBoxRowSelect
        Me.gridView.OptionsSelection.ShowCheckBoxSelectorInColumnHeader = DevExpress.Utils.DefaultBoolean.[True]
        Me.gridView.OptionsSelection.ShowCheckBoxSelectorInGroupRow = DevExpress.Utils.DefaultBoolean.[True]
        Me.gridView.OptionsView.AutoCalcPreviewLineCount = True
        Me.gridView.OptionsView.BestFitMode = DevExpress.XtraGrid.Views.Grid.GridBestFitMode.Full
        Me.gridView.OptionsView.ColumnAutoWidth = False
        Me.gridView.OptionsView.ShowFooter = True
        Me.gridView.OptionsView.ShowPreview = True
        Me.gridView.OptionsView.ShowPreviewRowLines = DevExpress.Utils.DefaultBoolean.[False]
        Me.gridView.OptionsView.ShowViewCaption = True
        Me.gridView.PreviewFieldName = "M_MComentarios"
        Me.gridView.ViewCaption = "Eventos Contables"
        '
        'colFEventLog
        '
        Me.colFEventLog.Caption = "Fecha"
        Me.colFEventLog.FieldName = "F_EventLog"
        Me.colFEventLog.Name = "colFEventLog"
        '
        'colCType
        '
        Me.colCType.Caption = "Tipo"
        Me.colCType.FieldName = "C_CType"
        Me.colCType.Name = "colCType"
        Me.colCType.Visible = True
        Me.colCType.VisibleIndex = 4
        Me.colCType.Width = 86
        '
        'colNVoucherNumber
        '
        Me.colNVoucherNumber.Caption = "Num"
        Me.colNVoucherNumber.FieldName = "N_VoucherNumber"
        Me.colNVoucherNumber.Name = "colNVoucherNumber"
        Me.colNVoucherNumber.Visible = True
        Me.colNVoucherNumber.VisibleIndex = 5
        Me.colNVoucherNumber.Width = 62
        '
        'colMDescripcionEvento
        '
        Me.colMDescripcionEvento.Caption = "Eventos"
        Me.colMDescripcionEvento.FieldName = "M_DescripcionEvento"
        Me.colMDescripcionEvento.Name = "colMDescripcionEvento"
        Me.colMDescripcionEvento.Visible = True
        Me.colMDescripcionEvento.VisibleIndex = 6
        Me.colMDescripcionEvento.Width = 71
        '
        'colCUserName
        '
        Me.colCUserName.Caption = "Aplicación"
        Me.colCUserName.FieldName = "A_AppName"
        Me.colCUserName.Name = "colCUserName"
        Me.colCUserName.Visible = True
        Me.colCUserName.VisibleIndex = 7
        Me.colCUserName.Width = 113
        '
        'colVal1
        '
        Me.colVal1.Caption = "Nombre"
        Me.colVal1.FieldName = "C_Val3"
        Me.colVal1.Name = "colVal1"
        Me.colVal1.Visible = True
        Me.colVal1.VisibleIndex = 8
        Me.colVal1.Width = 94
        '
        'colVal2
        '
        Me.colVal2.Caption = "Razon_social"
        Me.colVal2.FieldName = "M_IdentificaA"
        Me.colVal2.Name = "colVal2"
        Me.colVal2.OptionsColumn.AllowEdit = False
        Me.colVal2.Visible = True
        Me.colVal2.VisibleIndex = 9
        '
        'colVal3
        '
        Me.colVal3.Caption = "Usuario"
        Me.colVal3.FieldName = "N_UserName"
        Me.colVal3.Name = "colVal3"
        Me.colVal3.Visible = True
        Me.colVal3.VisibleIndex = 10
        Me.colVal3.Width = 94
        '
        'colAppName
        '
        Me.colAppName.Caption = "Ruc"
        Me.colAppName.FieldName = "D_Date1"
        Me.colAppName.Name = "colAppName"
        Me.colAppName.OptionsColumn.AllowEdit = False
        Me.colAppName.Visible = True
        Me.colAppName.VisibleIndex = 11
        '
        'colDVoucher
        '
        Me.colDVoucher.Caption = "Fecha"
        Me.colDVoucher.FieldName = "Fecha"
        Me.colDVoucher.Name = "colDVoucher"
        Me.colDVoucher.Summary.AddRange(New DevExpress.XtraGrid.GridSummaryItem() {New DevExpress.XtraGrid.GridColumnSummaryItem(DevExpress.Data.SummaryItemType.Count, "Fecha", "({0:#,###})")})
        Me.colDVoucher.Visible = True
        Me.colDVoucher.VisibleIndex = 12
        Me.colDVoucher.Width = 94
        '
        'colCUserGroupCode
        '
        Me.colCUserGroupCode.Caption = "C_UserGroupCode"
        Me.colCUserGroupCode.DisplayFormat.FormatString = "{0:#,0.00}"
        Me.colCUserGroupCode.DisplayFormat.FormatType = DevExpress.Utils.FormatType.Numeric
        Me.colCUserGroupCode.FieldName = "C_UserGroupCode"
        Me.colCUserGroupCode.Name = "colCUserGroupCode"
        Me.colCUserGroupCode.Summary.AddRange(New DevExpress.XtraGrid.GridSummaryItem() {New DevExpress.XtraGrid.GridColumnSummaryItem(DevExpress.Data.SummaryItemType.Sum, "C_UserGroupCode", "{0:#,0.00}")})
        Me.colCUserGroupCode.Visible = True
        Me.colCUserGroupCode.VisibleIndex = 13
        Me.colCUserGroupCode.Width = 94
        '
        'colNUserGroupNumber
        '
        Me.colNUserGroupNumber.Caption = "D_ENTREGADO"
        Me.colNUserGroupNumber.DisplayFormat.FormatString = "N2"
        Me.colNUserGroupNumber.DisplayFormat.FormatType = DevExpress.Utils.FormatType.DateTime
        Me.colNUserGroupNumber.FieldName = "N_UserGroupNumber"
        Me.colNUserGroupNumber.Name = "colNUserGroupNumber"
        Me.colNUserGroupNumber.Visible = True
        Me.colNUserGroupNumber.VisibleIndex = 2
        Me.colNUserGroupNumber.Width = 94
        '
        'colRUserOrgGST
        '
        Me.colRUserOrgGST.Caption = "PUNTO VENTA"
        Me.colRUserOrgGST.DisplayFormat.FormatString = "N2"
        Me.colRUserOrgGST.DisplayFormat.FormatType = DevExpress.Utils.FormatType.DateTime
        Me.colRUserOrgGST.FieldName = "R_UserOrgGST"
        Me.colRUserOrgGST.Name = "colRUserOrgGST"
        Me.colRUserOrgGST.Visible = True
        Me.colRUserOrgGST.VisibleIndex = 3
        Me.colRUserOrgGST.Width = 94
        '
        'colComprobante
        '
        Me.colComprobante.Caption = "Comprobante"
        Me.colComprobante.FieldName = "Comprobante"
        Me.colComprobante.Name = "colComprobante"
        Me.colComprobante.Width = 130
        '
        'colCUserOrgNumber
        '
        Me.colCUserOrgNumber.AppearanceCell.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, CType((System.Drawing.FontStyle.Bold Or System.Drawing.FontStyle.Underline), System.Drawing.FontStyle))
        Me.colCUserOrgNumber.AppearanceCell.Options.UseFont = True
        Me.colCUserOrgNumber.Caption = "C_UserOrgNumber"
        Me.colCUserOrgNumber.FieldName = "C_UserOrgNumber"
        Me.colCUserOrgNumber.Name = "colCUserOrgNumber"
        Me.colCUserOrgNumber.Visible = True
        Me.colCUserOrgNumber.VisibleIndex = 1
        Me.colCUserOrgNumber.Width = 120
        '
        'colCUserDepartment
        '
        Me.colCUserDepartment.Caption = "C_UserDepartment"
        Me.colCUserDepartment.FieldName = "C_UserDepartment"
        Me.colCUserDepartment.Name = "colCUserDepartment"
        '
        'colM_NCodigoTipoEvento
        '
        Me.colM_NCodigoTipoEvento.Caption = "M_NCodigoTipoEvento"
        Me.colM_NCodigoTipoEvento.FieldName = "M_NCodigoTipoEvento"
        Me.colM_NCodigoTipoEvento.Name = "colM_NCodigoTipoEvento"
        '
        'colC_CCodigoMoneda
        '
        Me.colC_CCodigoMoneda.Caption = "C_CCodigoMoneda"
        Me.colC_CCodigoMoneda.FieldName = "C_CCodigoMoneda"
        Me.colC_CCodigoMoneda.Name = "colC_CCodigoMoneda"
        '
        'colMontoTotalRegistrado
        '
        Me.colMontoTotalRegistrado.Caption = "MontoTotalRegistrado"
        Me.colMontoTotalRegistrado.FieldName = "MontoTotalRegistrado"
        Me.colMontoTotalRegistrado.Name = "colMontoTotalRegistrado"
        '
        'colM_MComentarios
        '
        Me.colM_MComentarios.Caption = "M_MComentarios"
        Me.colM_MComentarios.FieldName = "M_MComentarios"
        Me.colM_MComentarios.Name = "colM_MComentarios"
        Me.colM_MComentarios.OptionsEditForm.Visible = DevExpress.Utils.DefaultBoolean.[False]
        '
        'colM_NEventoSiguiente
        '
        Me.colM_NEventoSiguiente.Caption = "M_NEventoSiguiente"
        Me.colM_NEventoSiguiente.ColumnEdit = Me.RepositoryItemCheckEdit1
        Me.colM_NEventoSiguiente.FieldName = "M_NEventoSiguiente"
        Me.colM_NEventoSiguiente.Name = "colM_NEventoSiguiente"
        '
        'RepositoryItemCheckEdit1
        '
        Me.RepositoryItemCheckEdit1.AutoHeight = False
        Me.RepositoryItemCheckEdit1.DisplayValueChecked = "True"
        Me.RepositoryItemCheckEdit1.DisplayValueGrayed = "NULL"
        Me.RepositoryItemCheckEdit1.DisplayValueUnchecked = "False"
        Me.RepositoryItemCheckEdit1.Name = "RepositoryItemCheckEdit1"
        '
        'RepositoryItemCheckEdit2
        '
        Me.RepositoryItemCheckEdit2.CheckStyle = DevExpress.XtraEditors.Controls.CheckStyles.Style16
        Me.RepositoryItemCheckEdit2.LookAndFeel.Style = DevExpress.LookAndFeel.LookAndFeelStyle.Flat
        Me.RepositoryItemCheckEdit2.Name = "RepositoryItemCheckEdit2"
        Me.RepositoryItemCheckEdit2.NullStyle = DevExpress.XtraEditors.Controls.StyleIndeterminate.Unchecked
        '
        'RepositoryItemCheckEdit10
        '
        Me.RepositoryItemCheckEdit10.AutoHeight = False
        Me.RepositoryItemCheckEdit10.CheckStyle = DevExpress.XtraEditors.Controls.CheckStyles.Style16
        Me.RepositoryItemCheckEdit10.LookAndFeel.Style = DevExpress.LookAndFeel.LookAndFeelStyle.Flat
        Me.RepositoryItemCheckEdit10.Name = "RepositoryItemCheckEdit10"
        Me.RepositoryItemCheckEdit10.NullStyle = DevExpress.XtraEditors.Controls.StyleIndeterminate.Unchecked
        '
        'RibbonPage1
        '
        Me.RibbonPage1.Groups.AddRange(New DevExpress.XtraBars.Ribbon.RibbonPageGroup() {Me.RibbonPageGroup1, Me.RibbonPageGroup2, Me.RibbonPageGroup3, Me.RibbonPageGroup4})
        Me.RibbonPage1.Name = "RibbonPage1"
        Me.RibbonPage1.Text = "General"
        '
        'RibbonPageGroup1
        '
        Me.RibbonPageGroup1.ItemLinks.Add(Me.BarButtonRefrescar)
        Me.RibbonPageGroup1.ItemLinks.Add(Me.RBI_ItemSaveAll)
        Me.RibbonPageGroup1.Name = "RibbonPageGroup1"
        Me.RibbonPageGroup1.Text = "Navegar"
        '
        'BarButtonRefrescar
        '
        Me.BarButtonRefrescar.Caption = "&Refrescar"
        Me.BarButtonRefrescar.Id = 21
        Me.BarButtonRefrescar.ImageOptions.LargeImageIndex = 5
        Me.BarButtonRefrescar.Name = "BarButtonRefrescar"
        '
        'RBI_ItemSaveAll
        '
        Me.RBI_ItemSaveAll.Caption = "Abrir documento"
        Me.RBI_ItemSaveAll.Name = "RBI_ItemSaveAll"
        '
        'RNBB_Agrupar
        '
        Me.RNBB_Agrupar.Caption = "Emisor"
        Me.RNBB_Agrupar.FieldName = "EMISOR"
        Me.RNBB_Agrupar.Name = "RNBB_Agrupar"
        Me.gridView.Columns.Add(Me.RNBB_Agrupar)
        '
        'BBR_OP_CancelarCFDI_Cliente
        '
        Me.BBR_OP_CancelarCFDI_Cliente.Caption = "Receptor"
        Me.BBR_OP_CancelarCFDI_Cliente.FieldName = "RECEPTOR"
        Me.BBR_OP_CancelarCFDI_Cliente.Name = "BBR_OP_CancelarCFDI_Cliente"
        Me.gridView.Columns.Add(Me.BBR_OP_CancelarCFDI_Cliente)
        Me.BarButtonRefrescar.RibbonStyle = DevExpress.XtraBars.Ribbon.RibbonItemStyles.Large
        toolTipTitleItem100.Text = "Refrescar"
        toolTipItem100.LeftIndent = 6
        toolTipItem100.Text = "Refrescar grilla que contiene la información."
        toolTipTitleItem101.LeftIndent = 6
        toolTipTitleItem101.Text = "Presione F1 para más ayuda."
        superToolTip50.Items.Add(toolTipTitleItem100)
        superToolTip50.Items.Add(toolTipItem100)
        superToolTip50.Items.Add(toolTipTitleItem101)
        Me.BarButtonRefrescar.SuperTip = superToolTip50
        '
        'RibbonPageGroup2
        '
        Me.RibbonPageGroup2.ItemLinks.Add(Me.BarNuevo)
        Me.RibbonPageGroup2.ItemLinks.Add(Me.BarButtonClientes)
        Me.RibbonPageGroup2.Name = "RibbonPageGroup2"
        Me.RibbonPageGroup2.Text = "Registro"
        '
        'BarNuevo
        '
        Me.BarNuevo.Caption = "&Nuevo"
        Me.BarNuevo.Id = 25
        Me.BarNuevo.ImageOptions.LargeImageIndex = 0
        Me.BarNuevo.LinksPersistInfo.AddRange(New DevExpress.XtraBars.LinkPersistInfo() {New DevExpress.XtraBars.LinkPersistInfo(Me.BarNuevoAux), New DevExpress.XtraBars.LinkPersistInfo(Me.BarNuevoPorAplicacion), New DevExpress.XtraBars.LinkPersistInfo(Me.BarButtonAnular)})
        Me.BarNuevo.Name = "BarNuevo"
        '
        'BarNuevoAux
        '
        Me.BarNuevoAux.Caption = "Auxiliar"
        Me.BarNuevoAux.Id = 23
        Me.BarNuevoAux.ImageOptions.LargeImageIndex = 0
        Me.BarNuevoAux.Name = "BarNuevoAux"
        Me.BarNuevoAux.RibbonStyle = DevExpress.XtraBars.Ribbon.RibbonItemStyles.Large
        toolTipTitleItem102.Text = "Auxiliar"
        toolTipItem101.LeftIndent = 6
        toolTipItem101.Text = "Click para agregar una nueva persona."
        toolTipTitleItem103.LeftIndent = 6
        toolTipTitleItem103.Text = "Presione F1 para más ayuda."
        superToolTip51.Items.Add(toolTipTitleItem102)
        superToolTip51.Items.Add(toolTipItem101)
        superToolTip51.Items.Add(toolTipTitleItem103)
        Me.BarNuevoAux.SuperTip = superToolTip51
        '
        'BarNuevoPorAplicacion
        '
        Me.BarNuevoPorAplicacion.Caption = "Por mineTra"
        Me.BarNuevoPorAplicacion.Id = 11
        Me.BarNuevoPorAplicacion.ImageOptions.LargeImageIndex = 0
        Me.BarNuevoPorAplicacion.Name = "BarNuevoPorAplicacion"
        Me.BarNuevoPorAplicacion.RibbonStyle = DevExpress.XtraBars.Ribbon.RibbonItemStyles.Large
        toolTipTitleItem104.Text = "Por aplicación"
        toolTipItem102.LeftIndent = 6
        toolTipItem102.Text = "Click para agregar una nueva persona."
        toolTipTitleItem105.LeftIndent = 6
        toolTipTitleItem105.Text = "Presione F1 para más ayuda."
        superToolTip52.Items.Add(toolTipTitleItem104)
        superToolTip52.Items.Add(toolTipItem102)
        superToolTip52.Items.Add(toolTipTitleItem105)
        Me.BarNuevoPorAplicacion.SuperTip = superToolTip52
        '
        'BarButtonAnular
        '
        Me.BarButtonAnular.Caption = "&Anular Evento"
        Me.BarButtonAnular.Id = 22
        Me.BarButtonAnular.ImageOptions.LargeImageIndex = 0
        Me.BarButtonAnular.Name = "BarButtonAnular"
        Me.BarButtonAnular.RibbonStyle = DevExpress.XtraBars.Ribbon.RibbonItemStyles.Large
        toolTipTitleItem106.Text = "Anular Evento"
        toolTipItem103.LeftIndent = 6
        toolTipItem103.Text = "Click para anular la persona."
        toolTipTitleItem107.LeftIndent = 6
        toolTipTitleItem107.Text = "Presione F1 para más ayuda."
        superToolTip53.Items.Add(toolTipTitleItem106)
        superToolTip53.Items.Add(toolTipItem103)
        superToolTip53.Items.Add(toolTipTitleItem107)
        Me.BarButtonAnular.SuperTip = superToolTip53
        '
        'BarButtonClientes
        '
        Me.BarButtonClientes.Caption = "Clientes"
        Me.BarButtonClientes.Id = 26
        Me.BarButtonClientes.ImageOptions.LargeImageIndex = 6
        Me.BarButtonClientes.Name = "BarButtonClientes"
        '
        'RibbonPageGroup3
        '
        Me.RibbonPageGroup3.ItemLinks.Add(Me.BarButtonPreliquidaciones)
        Me.RibbonPageGroup3.ItemLinks.Add(Me.BarButtonLiquidaEmpleado)
        Me.RibbonPageGroup3.Name = "RibbonPageGroup3"
        Me.RibbonPageGroup3.Text = "Liquidaciones"
        '
        'BarButtonPreliquidaciones
        '
        Me.BarButtonPreliquidaciones.Caption = "Remuneraciones"
        Me.BarButtonPreliquidaciones.Id = 14
        Me.BarButtonPreliquidaciones.ImageOptions.LargeImageIndex = 1
        Me.BarButtonPreliquidaciones.Name = "BarButtonPreliquidaciones"
        Me.BarButtonPreliquidaciones.RibbonStyle = DevExpress.XtraBars.Ribbon.RibbonItemStyles.Large
        toolTipTitleItem108.Text = "Remuneraciones"
        toolTipItem104.LeftIndent = 6
        toolTipItem104.Text = "Click para generar una liquidación de una remuneracíon a trabajadores o colegios" &
    "."
        toolTipTitleItem109.LeftIndent = 6
        toolTipTitleItem109.Text = "Presione F1 para más ayuda."
        superToolTip54.Items.Add(toolTipTitleItem108)
        superToolTip54.Items.Add(toolTipItem104)
        superToolTip54.Items.Add(toolTipTitleItem109)
        Me.BarButtonPreliquidaciones.SuperTip = superToolTip54
        '
        'BarButtonLiquidaEmpleado
        '
        Me.BarButtonLiquidaEmpleado.Caption = "Liquidar Empleados"
        Me.BarButtonLiquidaEmpleado.Id = 15
        Me.BarButtonLiquidaEmpleado.ImageOptions.LargeImageIndex = 3
        Me.BarButtonLiquidaEmpleado.Name = "BarButtonLiquidaEmpleado"
        Me.BarButtonLiquidaEmpleado.RibbonStyle = DevExpress.XtraBars.Ribbon.RibbonItemStyles.Large
        toolTipTitleItem110.Text = "Liquidar Empleados"
        toolTipItem105.LeftIndent = 6
        toolTipItem105.Text = "Click para liquidar a los empleados."
        toolTipTitleItem111.LeftIndent = 6
        toolTipTitleItem111.Text = "Presione F1 para más ayuda."
        superToolTip55.Items.Add(toolTipTitleItem110)
        superToolTip55.Items.Add(toolTipItem105)
        superToolTip55.Items.Add(toolTipTitleItem111)
        Me.BarButtonLiquidaEmpleado.SuperTip = superToolTip55
        '
        'RibbonPageGroup4
        '
        Me.RibbonPageGroup4.ItemLinks.Add(Me.BarButtonMarcaRefrescarEnvio)
        Me.RibbonPageGroup4.Name = "RibbonPageGroup4"
        Me.RibbonPageGroup4.Text = "Envios"
        '
        'BarButtonMarcaRefrescarEnvio
        '
        Me.BarButtonMarcaRefrescarEnvio.Caption = "&Envio Eventos"
        Me.BarButtonMarcaRefrescarEnvio.Id = 16
        Me.BarButtonMarcaRefrescarEnvio.ImageOptions.LargeImageIndex = 2
        Me.BarButtonMarcaRefrescarEnvio.Name = "BarButtonMarcaRefrescarEnvio"
        Me.BarButtonMarcaRefrescarEnvio.RibbonStyle = DevExpress.XtraBars.Ribbon.RibbonItemStyles.Large
        '
        'LargeImageCollection
        '
        Me.LargeImageCollection.ImageSize = New System.Drawing.Size(32, 32)
        Me.LargeImageCollection.ImageStream = CType(resources.GetObject("LargeImageCollection.ImageStream"), DevExpress.Utils.ImageCollectionStreamer)
        Me.LargeImageCollection.Images.SetKeyName(0, "Inbox_64xLG.png")
        Me.LargeImageCollection.Images.SetKeyName(1, "List_64xLG.png")
        Me.LargeImageCollection.Images.SetKeyName(2, "Undo_64xLG.png")
        Me.LargeImageCollection.Images.SetKeyName(3, "NewEmployee_64x64.png")
        Me.LargeImageCollection.Images.SetKeyName(4, "DocumentsSource_64x64.png")
        Me.LargeImageCollection.Images.SetKeyName(5, "Refresh2_32x32.png")
        Me.LargeImageCollection.Images.SetKeyName(6, "Clientes_64x64.png")
        '
        'LayoutControl1
        '
        Me.LayoutControl1.Controls.Add(Me.LabelControl1)
        Me.LayoutControl1.Controls.Add(Me.grdPersonas)
        Me.LayoutControl1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.LayoutControl1.Location = New System.Drawing.Point(0, 0)
        Me.LayoutControl1.Name = "LayoutControl1"
        Me.LayoutControl1.OptionsView.UseDefaultDragAndDropRendering = False
        Me.LayoutControl1.Root = Me.Root
        Me.LayoutControl1.Size = New System.Drawing.Size(790, 438)
        Me.LayoutControl1.TabIndex = 0
        Me.LayoutControl1.Text = "LayoutControl1"
        '
        'LabelControl1
        '
        Me.LabelControl1.Appearance.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold)
        Me.LabelControl1.Appearance.Options.UseFont = True
        Me.LabelControl1.Location = New System.Drawing.Point(349, 2)
        Me.LabelControl1.Name = "LabelControl1"
        Me.LabelControl1.Size = New System.Drawing.Size(91, 13)
        Me.LabelControl1.StyleController = Me.LayoutControl1
        Me.LabelControl1.TabIndex = 8
        Me.LabelControl1.Text = "Tipos y Eventos"
        '
        'Root
        '
        Me.Root.EnableIndentsWithoutBorders = DevExpress.Utils.DefaultBoolean.[True]
        Me.Root.GroupBordersVisible = False
        Me.Root.Items.AddRange(New DevExpress.XtraLayout.BaseLayoutItem() {Me.LayoutControlItem1, Me.LayoutControlItem2})
        Me.Root.Name = "Root"
        Me.Root.Padding = New DevExpress.XtraLayout.Utils.Padding(0, 0, 0, 0)
        Me.Root.Size = New System.Drawing.Size(790, 438)
        Me.Root.TextVisible = False
        '
        'LayoutControlItem1
        '
        Me.LayoutControlItem1.Control = Me.grdPersonas
        Me.LayoutControlItem1.Location = New System.Drawing.Point(0, 17)
        Me.LayoutControlItem1.Name = "LayoutControlItem1"
        Me.LayoutControlItem1.Size = New System.Drawing.Size(790, 421)
        Me.LayoutControlItem1.TextSize = New System.Drawing.Size(0, 0)
        Me.LayoutControlItem1.TextVisible = False
        '
        'LayoutControlItem2
        '
        Me.LayoutControlItem2.Control = Me.LabelControl1
        Me.LayoutControlItem2.ControlAlignment = System.Drawing.ContentAlignment.TopCenter
        Me.LayoutControlItem2.Location = New System.Drawing.Point(0, 0)
        Me.LayoutControlItem2.Name = "LayoutControlItem2"
        Me.LayoutControlItem2.Size = New System.Drawing.Size(790, 17)
        Me.LayoutControlItem2.TextSize = New System.Drawing.Size(0, 0)
        Me.LayoutControlItem2.TextVisible = False
        '
        'eBooks
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(790, 599)
        Me.Name = "eBooks"
        Me.Text = "Libros Electrónicos"
        CType(Me.RibbonControl, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ClientPanel, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ClientPanel.ResumeLayout(False)
        CType(Me.GeneralSmallImageCollection, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.RepositoryItemProgressBar1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.GridView1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.grdPersonas, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.gridView, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.RepositoryItemCheckEdit1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.RepositoryItemCheckEdit2, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.RepositoryItemCheckEdit10, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LargeImageCollection, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LayoutControl1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.LayoutControl1.ResumeLayout(False)
        CType(Me.Root, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LayoutControlItem1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LayoutControlItem2, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents GridView1 As DevExpress.XtraGrid.Views.Grid.GridView
    Friend WithEvents GridColumn1 As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents GridColumn2 As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents GridColumn3 As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents GridColumn4 As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents GridColumn5 As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents GridColumn6 As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents grdPersonas As DevExpress.XtraGrid.GridControl
    Friend WithEvents gridView As DevExpress.XtraGrid.Views.Grid.GridView
    Friend WithEvents colFEventLog As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents colCType As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents colNVoucherNumber As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents colMDescripcionEvento As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents colCUserName As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents colVal1 As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents colVal2 As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents colVal3 As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents colAppName As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents colDVoucher As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents colCUserGroupCode As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents colNUserGroupNumber As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents colRUserOrgGST As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents colComprobante As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents colCUserOrgNumber As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents colCUserDepartment As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents colM_NCodigoTipoEvento As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents colC_CCodigoMoneda As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents colMontoTotalRegistrado As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents colM_MComentarios As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents colM_NEventoSiguiente As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents RepositoryItemCheckEdit1 As DevExpress.XtraEditors.Repository.RepositoryItemCheckEdit
    Friend WithEvents RepositoryItemCheckEdit2 As DevExpress.XtraEditors.Repository.RepositoryItemCheckEdit
    Friend WithEvents RepositoryItemCheckEdit10 As DevExpress.XtraEditors.Repository.RepositoryItemCheckEdit
    Friend WithEvents RibbonPage1 As DevExpress.XtraBars.Ribbon.RibbonPage
    Friend WithEvents RibbonPageGroup1 As DevExpress.XtraBars.Ribbon.RibbonPageGroup
    Friend WithEvents BarButtonRefrescar As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents RibbonPageGroup2 As DevExpress.XtraBars.Ribbon.RibbonPageGroup
    Friend WithEvents BarNuevo As DevExpress.XtraBars.BarSubItem
    Friend WithEvents BarNuevoAux As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents BarNuevoPorAplicacion As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents BarButtonAnular As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents BarButtonClientes As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents RibbonPageGroup3 As DevExpress.XtraBars.Ribbon.RibbonPageGroup
    Friend WithEvents BarButtonPreliquidaciones As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents BarButtonLiquidaEmpleado As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents RibbonPageGroup4 As DevExpress.XtraBars.Ribbon.RibbonPageGroup
    Friend WithEvents BarButtonMarcaRefrescarEnvio As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents LargeImageCollection As DevExpress.Utils.ImageCollection
    Friend WithEvents LayoutControl1 As DevExpress.XtraLayout.LayoutControl
    Friend WithEvents LabelControl1 As DevExpress.XtraEditors.LabelControl
    Friend WithEvents Root As DevExpress.XtraLayout.LayoutControlGroup
    Friend WithEvents LayoutControlItem1 As DevExpress.XtraLayout.LayoutControlItem
    Friend WithEvents LayoutControlItem2 As DevExpress.XtraLayout.LayoutControlItem
    Friend WithEvents RBI_ItemSaveAll As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents RNBB_Agrupar As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents BBR_OP_CancelarCFDI_Cliente As DevExpress.XtraGrid.Columns.GridColumn
End Class
