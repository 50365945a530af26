Namespace Forms
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ReportGroupConfigForm
    Inherits LORVAVEX.MINETRA.WinForms.eBookGeneralRibbonForm

    'Form reemplaza a Dispose para limpiar la lista de componentes.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Requerido por el Diseñador de Windows Forms
    Private components As System.ComponentModel.IContainer

    'NOTA: el Diseñador de Windows Forms necesita el siguiente procedimiento
    'Se puede modificar usando el Diseñador de Windows Forms.  
    'No lo modifique con el editor de código.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(ReportGroupConfigForm))
        Me.ReportesGridControl = New DevExpress.XtraGrid.GridControl()
        Me.ReportesGridView = New DevExpress.XtraGrid.Views.Grid.GridView()
        Me.PromptGridColumn = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.ReportNameGridColumn = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.ReportNameRepositoryItemLookUpEdit = New DevExpress.XtraEditors.Repository.RepositoryItemLookUpEdit()
        Me.PrincipalRibbonPage = New DevExpress.XtraBars.Ribbon.RibbonPage()
        Me.ReportesRibbonPageGroup = New DevExpress.XtraBars.Ribbon.RibbonPageGroup()
        Me.AddReportBarButtonItem = New DevExpress.XtraBars.BarButtonItem()
        Me.EditBarButtonItem = New DevExpress.XtraBars.BarButtonItem()
        Me.DeleteBarButtonItem = New DevExpress.XtraBars.BarButtonItem()
        Me.ExecuteRibbonPageGroup = New DevExpress.XtraBars.Ribbon.RibbonPageGroup()
        Me.ExecuteReportBarButtonItem = New DevExpress.XtraBars.BarButtonItem()
        Me.PlantilasRibbonPageGroup = New DevExpress.XtraBars.Ribbon.RibbonPageGroup()
        Me.PlantillasBarButtonItem = New DevExpress.XtraBars.BarButtonItem()
        Me.LargeImageCollection = New DevExpress.Utils.ImageCollection(Me.components)
        CType(Me.RibbonControl, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ClientPanel, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.ClientPanel.SuspendLayout()
        CType(Me.GeneralSmallImageCollection, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.RepositoryItemProgressBar1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ReportesGridControl, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ReportesGridView, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ReportNameRepositoryItemLookUpEdit, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LargeImageCollection, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'RibbonControl
        '
        Me.RibbonControl.ExpandCollapseItem.Id = 0
        Me.RibbonControl.Items.AddRange(New DevExpress.XtraBars.BarItem() {Me.AddReportBarButtonItem, Me.EditBarButtonItem, Me.DeleteBarButtonItem, Me.ExecuteReportBarButtonItem, Me.PlantillasBarButtonItem})
        Me.RibbonControl.LargeImages = Me.LargeImageCollection
        Me.RibbonControl.MaxItemId = 14
        Me.RibbonControl.Pages.AddRange(New DevExpress.XtraBars.Ribbon.RibbonPage() {Me.PrincipalRibbonPage})
        Me.RibbonControl.Size = New System.Drawing.Size(636, 131)
        Me.RibbonControl.Toolbar.ShowCustomizeItem = False
        '
        'ClientPanel
        '
        Me.ClientPanel.Controls.Add(Me.ReportesGridControl)
        Me.ClientPanel.Location = New System.Drawing.Point(0, 131)
        Me.ClientPanel.Size = New System.Drawing.Size(636, 257)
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
        'ReportesGridControl
        '
        Me.ReportesGridControl.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ReportesGridControl.Location = New System.Drawing.Point(0, 0)
        Me.ReportesGridControl.MainView = Me.ReportesGridView
        Me.ReportesGridControl.MenuManager = Me.RibbonControl
        Me.ReportesGridControl.Name = "ReportesGridControl"
        Me.ReportesGridControl.RepositoryItems.AddRange(New DevExpress.XtraEditors.Repository.RepositoryItem() {Me.ReportNameRepositoryItemLookUpEdit})
        Me.ReportesGridControl.Size = New System.Drawing.Size(636, 257)
        Me.ReportesGridControl.TabIndex = 0
        Me.ReportesGridControl.ViewCollection.AddRange(New DevExpress.XtraGrid.Views.Base.BaseView() {Me.ReportesGridView})
        '
        'ReportesGridView
        '
        Me.ReportesGridView.Appearance.ViewCaption.Font = New System.Drawing.Font("Tahoma", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ReportesGridView.Appearance.ViewCaption.Options.UseFont = True
        Me.ReportesGridView.Columns.AddRange(New DevExpress.XtraGrid.Columns.GridColumn() {Me.PromptGridColumn, Me.ReportNameGridColumn})
        Me.ReportesGridView.GridControl = Me.ReportesGridControl
        Me.ReportesGridView.Name = "ReportesGridView"
        Me.ReportesGridView.OptionsBehavior.AllowAddRows = DevExpress.Utils.DefaultBoolean.[False]
        Me.ReportesGridView.OptionsBehavior.AllowDeleteRows = DevExpress.Utils.DefaultBoolean.[False]
        Me.ReportesGridView.OptionsBehavior.Editable = False
        Me.ReportesGridView.OptionsBehavior.ReadOnly = True
        Me.ReportesGridView.OptionsView.ShowFooter = True
        Me.ReportesGridView.OptionsView.ShowViewCaption = True
        Me.ReportesGridView.ViewCaption = "Reportes del Grupo: "
        '
        'PromptGridColumn
        '
        Me.PromptGridColumn.Caption = "Nombre"
        Me.PromptGridColumn.FieldName = "Prompt"
        Me.PromptGridColumn.Name = "PromptGridColumn"
        Me.PromptGridColumn.Visible = True
        Me.PromptGridColumn.VisibleIndex = 0
        '
        'ReportNameGridColumn
        '
        Me.ReportNameGridColumn.Caption = "Reporte"
        Me.ReportNameGridColumn.ColumnEdit = Me.ReportNameRepositoryItemLookUpEdit
        Me.ReportNameGridColumn.FieldName = "OptionTypeId"
        Me.ReportNameGridColumn.Name = "ReportNameGridColumn"
        Me.ReportNameGridColumn.Visible = True
        Me.ReportNameGridColumn.VisibleIndex = 1
        '
        'ReportNameRepositoryItemLookUpEdit
        '
        Me.ReportNameRepositoryItemLookUpEdit.AutoHeight = False
        Me.ReportNameRepositoryItemLookUpEdit.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)})
        Me.ReportNameRepositoryItemLookUpEdit.Name = "ReportNameRepositoryItemLookUpEdit"
        '
        'PrincipalRibbonPage
        '
        Me.PrincipalRibbonPage.Groups.AddRange(New DevExpress.XtraBars.Ribbon.RibbonPageGroup() {Me.ReportesRibbonPageGroup, Me.ExecuteRibbonPageGroup, Me.PlantilasRibbonPageGroup})
        Me.PrincipalRibbonPage.Name = "PrincipalRibbonPage"
        Me.PrincipalRibbonPage.Text = "Principal"
        '
        'ReportesRibbonPageGroup
        '
        Me.ReportesRibbonPageGroup.ItemLinks.Add(Me.AddReportBarButtonItem)
        Me.ReportesRibbonPageGroup.ItemLinks.Add(Me.EditBarButtonItem)
        Me.ReportesRibbonPageGroup.ItemLinks.Add(Me.DeleteBarButtonItem)
        Me.ReportesRibbonPageGroup.Name = "ReportesRibbonPageGroup"
        Me.ReportesRibbonPageGroup.Text = "ABC"
        '
        'AddReportBarButtonItem
        '
        Me.AddReportBarButtonItem.Caption = "Agregar"
        Me.AddReportBarButtonItem.Id = 9
        Me.AddReportBarButtonItem.LargeImageIndex = 0
        Me.AddReportBarButtonItem.Name = "AddReportBarButtonItem"
        '
        'EditBarButtonItem
        '
        Me.EditBarButtonItem.Caption = "Editar"
        Me.EditBarButtonItem.Id = 10
        Me.EditBarButtonItem.LargeImageIndex = 2
        Me.EditBarButtonItem.Name = "EditBarButtonItem"
        '
        'DeleteBarButtonItem
        '
        Me.DeleteBarButtonItem.Caption = "Borrar"
        Me.DeleteBarButtonItem.Id = 11
        Me.DeleteBarButtonItem.LargeImageIndex = 1
        Me.DeleteBarButtonItem.Name = "DeleteBarButtonItem"
        '
        'ExecuteRibbonPageGroup
        '
        Me.ExecuteRibbonPageGroup.ItemLinks.Add(Me.ExecuteReportBarButtonItem)
        Me.ExecuteRibbonPageGroup.Name = "ExecuteRibbonPageGroup"
        Me.ExecuteRibbonPageGroup.Text = "Ejecutar"
        '
        'ExecuteReportBarButtonItem
        '
        Me.ExecuteReportBarButtonItem.Caption = "Ejecutar"
        Me.ExecuteReportBarButtonItem.Id = 12
        Me.ExecuteReportBarButtonItem.LargeImageIndex = 3
        Me.ExecuteReportBarButtonItem.Name = "ExecuteReportBarButtonItem"
        '
        'PlantilasRibbonPageGroup
        '
        Me.PlantilasRibbonPageGroup.ItemLinks.Add(Me.PlantillasBarButtonItem)
        Me.PlantilasRibbonPageGroup.Name = "PlantilasRibbonPageGroup"
        Me.PlantilasRibbonPageGroup.Text = "Plantillas"
        '
        'PlantillasBarButtonItem
        '
        Me.PlantillasBarButtonItem.Caption = "Instalar Plantillas polizas"
        Me.PlantillasBarButtonItem.Id = 13
        Me.PlantillasBarButtonItem.LargeImageIndex = 4
        Me.PlantillasBarButtonItem.Name = "PlantillasBarButtonItem"
        '
        'LargeImageCollection
        '
        Me.LargeImageCollection.ImageSize = New System.Drawing.Size(32, 32)
        Me.LargeImageCollection.ImageStream = CType(resources.GetObject("LargeImageCollection.ImageStream"), DevExpress.Utils.ImageCollectionStreamer)
        Me.LargeImageCollection.Images.SetKeyName(0, "Report Add.png")
        Me.LargeImageCollection.Images.SetKeyName(1, "Report Delete.png")
        Me.LargeImageCollection.Images.SetKeyName(2, "Report Edit 2.png")
        Me.LargeImageCollection.Images.SetKeyName(3, "Report.png")
        Me.LargeImageCollection.Images.SetKeyName(4, "1422485593_x-office-spreadsheet-template.png")
        '
        'ReportGroupConfigForm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.ClientSize = New System.Drawing.Size(636, 419)
        Me.Name = "xSYSALIX200010"
        Me.Text = "Configuración de Reportes de las agrupaciones"
        CType(Me.RibbonControl, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ClientPanel, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ClientPanel.ResumeLayout(False)
        CType(Me.GeneralSmallImageCollection, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.RepositoryItemProgressBar1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ReportesGridControl, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ReportesGridView, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ReportNameRepositoryItemLookUpEdit, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LargeImageCollection, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents ReportesGridControl As DevExpress.XtraGrid.GridControl
    Friend WithEvents ReportesGridView As DevExpress.XtraGrid.Views.Grid.GridView
    Friend WithEvents AddReportBarButtonItem As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents EditBarButtonItem As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents DeleteBarButtonItem As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents PrincipalRibbonPage As DevExpress.XtraBars.Ribbon.RibbonPage
    Friend WithEvents ReportesRibbonPageGroup As DevExpress.XtraBars.Ribbon.RibbonPageGroup
    Friend WithEvents LargeImageCollection As DevExpress.Utils.ImageCollection
    Friend WithEvents PromptGridColumn As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents ReportNameGridColumn As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents ReportNameRepositoryItemLookUpEdit As DevExpress.XtraEditors.Repository.RepositoryItemLookUpEdit
    Friend WithEvents ExecuteReportBarButtonItem As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents ExecuteRibbonPageGroup As DevExpress.XtraBars.Ribbon.RibbonPageGroup
    Friend WithEvents PlantillasBarButtonItem As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents PlantilasRibbonPageGroup As DevExpress.XtraBars.Ribbon.RibbonPageGroup
End Class
End Namespace
