<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class ExcelImportForm
    Inherits LORVAVEX.MINETRA.WinForms.eBookGeneralRibbonForm

    <System.Diagnostics.DebuggerNonUserCode()>
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    Private components As System.ComponentModel.IContainer

    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(ExcelImportForm))
        Me.RibbonPage1 = New DevExpress.XtraBars.Ribbon.RibbonPage()
        Me.RibbonPageGroup1 = New DevExpress.XtraBars.Ribbon.RibbonPageGroup()
        Me.BtnGenerarXML = New DevExpress.XtraBars.BarButtonItem()
        Me.RibbonPageGroup2 = New DevExpress.XtraBars.Ribbon.RibbonPageGroup()
        Me.BtnImportar = New DevExpress.XtraBars.BarButtonItem()
        Me.BtnCancelar = New DevExpress.XtraBars.BarButtonItem()
        Me.ImageCollection1 = New DevExpress.Utils.ImageCollection(Me.components)
        Me.Grid = New DevExpress.XtraGrid.GridControl()
        Me.GridView1 = New DevExpress.XtraGrid.Views.Grid.GridView()
        Me.colRfc = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.colNombreReceptor = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.colTotalIva = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.colSubtotal = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.colFolio = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.colPais = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.colUUID = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.colTotal = New DevExpress.XtraGrid.Columns.GridColumn()
        CType(Me.RibbonControl, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ClientPanel, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.ClientPanel.SuspendLayout()
        CType(Me.GeneralSmallImageCollection, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.RepositoryItemProgressBar1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ImageCollection1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Grid, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.GridView1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'RibbonControl
        '
        Me.RibbonControl.ExpandCollapseItem.Id = 0
        Me.RibbonControl.Items.AddRange(New DevExpress.XtraBars.BarItem() {Me.BtnGenerarXML, Me.BtnImportar, Me.BtnCancelar})
        Me.RibbonControl.LargeImages = Me.ImageCollection1
        Me.RibbonControl.MaxItemId = 11
        Me.RibbonControl.Pages.AddRange(New DevExpress.XtraBars.Ribbon.RibbonPage() {Me.RibbonPage1})
        Me.RibbonControl.Size = New System.Drawing.Size(782, 131)
        Me.RibbonControl.Toolbar.ShowCustomizeItem = False
        '
        'ClientPanel
        '
        Me.ClientPanel.Controls.Add(Me.Grid)
        Me.ClientPanel.Location = New System.Drawing.Point(0, 131)
        Me.ClientPanel.Size = New System.Drawing.Size(782, 417)
        '
        'GeneralSmallImageCollection
        '
        Me.GeneralSmallImageCollection.ImageStream = CType(resources.GetObject("GeneralSmallImageCollection.ImageStream"), DevExpress.Utils.ImageCollectionStreamer)
        Me.GeneralSmallImageCollection.Images.SetKeyName(0, "Guardar.png")
        Me.GeneralSmallImageCollection.Images.SetKeyName(1, "Cancelar.png")
        Me.GeneralSmallImageCollection.Images.SetKeyName(2, "Importar.png")
        Me.GeneralSmallImageCollection.Images.SetKeyName(3, "Salir.png")
        '
        'RibbonPage1
        '
        Me.RibbonPage1.Groups.AddRange(New DevExpress.XtraBars.Ribbon.RibbonPageGroup() {Me.RibbonPageGroup1, Me.RibbonPageGroup2})
        Me.RibbonPage1.Name = "RibbonPage1"
        Me.RibbonPage1.Text = "Facturas Emitidas"
        '
        'RibbonPageGroup1
        '
        Me.RibbonPageGroup1.ItemLinks.Add(Me.BtnGenerarXML)
        Me.RibbonPageGroup1.Name = "RibbonPageGroup1"
        Me.RibbonPageGroup1.Text = "Generar XML"
        '
        'BtnGenerarXML
        '
        Me.BtnGenerarXML.Caption = "Generar XML"
        Me.BtnGenerarXML.Id = 8
        Me.BtnGenerarXML.LargeImageIndex = 0
        Me.BtnGenerarXML.Name = "BtnGenerarXML"
        '
        'RibbonPageGroup2
        '
        Me.RibbonPageGroup2.ItemLinks.Add(Me.BtnImportar)
        Me.RibbonPageGroup2.ItemLinks.Add(Me.BtnCancelar)
        Me.RibbonPageGroup2.Name = "RibbonPageGroup2"
        Me.RibbonPageGroup2.Text = "Archivo"
        '
        'BtnImportar
        '
        Me.BtnImportar.Caption = "Importar Excel"
        Me.BtnImportar.Id = 9
        Me.BtnImportar.LargeImageIndex = 2
        Me.BtnImportar.Name = "BtnImportar"
        '
        'BtnCancelar
        '
        Me.BtnCancelar.Caption = "Cancelar"
        Me.BtnCancelar.Id = 10
        Me.BtnCancelar.LargeImageIndex = 1
        Me.BtnCancelar.Name = "BtnCancelar"
        Me.BtnCancelar.Visibility = DevExpress.XtraBars.BarItemVisibility.Never
        '
        'ImageCollection1
        '
        Me.ImageCollection1.ImageSize = New System.Drawing.Size(32, 32)
        Me.ImageCollection1.ImageStream = CType(resources.GetObject("ImageCollection1.ImageStream"), DevExpress.Utils.ImageCollectionStreamer)
        Me.ImageCollection1.Images.SetKeyName(0, "GenerarXML.png")
        Me.ImageCollection1.Images.SetKeyName(1, "Cancelar.png")
        Me.ImageCollection1.Images.SetKeyName(2, "Importar.png")
        '
        'Grid
        '
        Me.Grid.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Grid.Location = New System.Drawing.Point(0, 0)
        Me.Grid.MainView = Me.GridView1
        Me.Grid.Name = "Grid"
        Me.Grid.Size = New System.Drawing.Size(782, 417)
        Me.Grid.TabIndex = 6
        Me.Grid.ViewCollection.AddRange(New DevExpress.XtraGrid.Views.Base.BaseView() {Me.GridView1})
        '
        'GridView1
        '
        Me.GridView1.Columns.AddRange(New DevExpress.XtraGrid.Columns.GridColumn() {Me.colRfc, Me.colNombreReceptor, Me.colTotalIva, Me.colSubtotal, Me.colFolio, Me.colPais, Me.colUUID, Me.colTotal})
        Me.GridView1.GridControl = Me.Grid
        Me.GridView1.GroupSummary.AddRange(New DevExpress.XtraGrid.GridSummaryItem() {New DevExpress.XtraGrid.GridGroupSummaryItem(DevExpress.Data.SummaryItemType.Sum, "Total", Me.colTotal, String.Empty)})
        Me.GridView1.Name = "GridView1"
        Me.GridView1.OptionsBehavior.AutoExpandAllGroups = True
        '
        'colRfc
        '
        Me.colRfc.Caption = "RFC"
        Me.colRfc.FieldName = "Rfc"
        Me.colRfc.Name = "colRfc"
        Me.colRfc.OptionsColumn.AllowEdit = False
        Me.colRfc.OptionsColumn.ReadOnly = True
        Me.colRfc.Visible = True
        Me.colRfc.VisibleIndex = 0
        '
        'colNombreReceptor
        '
        Me.colNombreReceptor.Caption = "Receptor"
        Me.colNombreReceptor.FieldName = "NombreReceptor"
        Me.colNombreReceptor.Name = "colNombreReceptor"
        Me.colNombreReceptor.OptionsColumn.AllowEdit = False
        Me.colNombreReceptor.OptionsColumn.ReadOnly = True
        Me.colNombreReceptor.Visible = True
        Me.colNombreReceptor.VisibleIndex = 1
        '
        'colTotalIva
        '
        Me.colTotalIva.Caption = "Total IVA"
        Me.colTotalIva.DisplayFormat.FormatString = "n2"
        Me.colTotalIva.DisplayFormat.FormatType = DevExpress.Utils.FormatType.Numeric
        Me.colTotalIva.FieldName = "TotalIva"
        Me.colTotalIva.Name = "colTotalIva"
        Me.colTotalIva.OptionsColumn.AllowEdit = False
        Me.colTotalIva.OptionsColumn.ReadOnly = True
        Me.colTotalIva.Visible = True
        Me.colTotalIva.VisibleIndex = 3
        '
        'colSubtotal
        '
        Me.colSubtotal.Caption = "Subtotal"
        Me.colSubtotal.DisplayFormat.FormatString = "n2"
        Me.colSubtotal.DisplayFormat.FormatType = DevExpress.Utils.FormatType.Numeric
        Me.colSubtotal.FieldName = "Subtotal"
        Me.colSubtotal.Name = "colSubtotal"
        Me.colSubtotal.OptionsColumn.AllowEdit = False
        Me.colSubtotal.OptionsColumn.ReadOnly = True
        Me.colSubtotal.Visible = True
        Me.colSubtotal.VisibleIndex = 4
        '
        'colFolio
        '
        Me.colFolio.Caption = "Folio"
        Me.colFolio.FieldName = "Folio"
        Me.colFolio.GroupInterval = DevExpress.XtraGrid.ColumnGroupInterval.Value
        Me.colFolio.Name = "colFolio"
        Me.colFolio.OptionsColumn.AllowEdit = False
        Me.colFolio.OptionsColumn.ReadOnly = True
        Me.colFolio.Visible = True
        Me.colFolio.VisibleIndex = 5
        '
        'colPais
        '
        Me.colPais.Caption = "Pais"
        Me.colPais.FieldName = "Pais"
        Me.colPais.Name = "colPais"
        Me.colPais.Visible = True
        Me.colPais.VisibleIndex = 2
        '
        'colUUID
        '
        Me.colUUID.Caption = "Folio Fiscal"
        Me.colUUID.FieldName = "UUID"
        Me.colUUID.Name = "colUUID"
        Me.colUUID.Visible = True
        Me.colUUID.VisibleIndex = 6
        '
        'colTotal
        '
        Me.colTotal.Caption = "Total"
        Me.colTotal.FieldName = "Total"
        Me.colTotal.Name = "colTotal"
        Me.colTotal.Visible = True
        Me.colTotal.VisibleIndex = 7
        '
        'ExcelImportForm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(782, 579)
        Me.Name = "ExcelImportForm"
        Me.Text = "Facturas Emitidas"
        CType(Me.RibbonControl, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ClientPanel, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ClientPanel.ResumeLayout(False)
        CType(Me.GeneralSmallImageCollection, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.RepositoryItemProgressBar1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ImageCollection1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Grid, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.GridView1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents BtnGenerarXML As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents BtnImportar As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents BtnCancelar As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents RibbonPage1 As DevExpress.XtraBars.Ribbon.RibbonPage
    Friend WithEvents RibbonPageGroup1 As DevExpress.XtraBars.Ribbon.RibbonPageGroup
    Friend WithEvents ImageCollection1 As DevExpress.Utils.ImageCollection
    Friend WithEvents RibbonPageGroup2 As DevExpress.XtraBars.Ribbon.RibbonPageGroup
    Friend WithEvents Grid As DevExpress.XtraGrid.GridControl
    Friend WithEvents GridView1 As DevExpress.XtraGrid.Views.Grid.GridView
    Friend WithEvents colRfc As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents colNombreReceptor As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents colTotalIva As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents colSubtotal As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents colFolio As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents colPais As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents colUUID As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents colTotal As DevExpress.XtraGrid.Columns.GridColumn
End Class
