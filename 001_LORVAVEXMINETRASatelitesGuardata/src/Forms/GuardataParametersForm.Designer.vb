Namespace Forms
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class GuardataParametersForm
    Inherits LORVAVEX.MINETRA.WinForms.eBookGeneralRibbonForm

    'Form reemplaza a Dispose para limpiar la lista de componentes.
    <System.Diagnostics.DebuggerNonUserCode()>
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
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(GuardataParametersForm))
        Me.RibbonPage1 = New DevExpress.XtraBars.Ribbon.RibbonPage()
        Me.RibbonPageGroup1 = New DevExpress.XtraBars.Ribbon.RibbonPageGroup()
        Me.AceptarXMLBarButtonItem = New DevExpress.XtraBars.BarButtonItem()
        Me.VPreviaBarButtonItem = New DevExpress.XtraBars.BarButtonItem()
        Me.RibbonPageGroup2 = New DevExpress.XtraBars.Ribbon.RibbonPageGroup()
        Me.BuscarBarButtonItem1 = New DevExpress.XtraBars.BarButtonItem()
        Me.ExportToExelBarButtonItem = New DevExpress.XtraBars.BarButtonItem()
        Me.ExportToPDFBarButtonItem = New DevExpress.XtraBars.BarButtonItem()
        Me.BuscarBarButtonItem = New DevExpress.XtraBars.BarButtonItem()
        Me.VistaPreviaBarButtonItem = New DevExpress.XtraBars.BarButtonItem()
        Me.ExportarExcelBarButtonItem = New DevExpress.XtraBars.BarButtonItem()
        Me.ReenviarBarButtonItem = New DevExpress.XtraBars.BarButtonItem()
        Me.CancelarBarButtonItem = New DevExpress.XtraBars.BarButtonItem()
        Me.ImprimirPDFBarButtonItem = New DevExpress.XtraBars.BarButtonItem()
        Me.PanelControl1 = New DevExpress.XtraEditors.PanelControl()
        Me.ParamGridControl = New DevExpress.XtraGrid.GridControl()
        Me.ParametrosGridView = New DevExpress.XtraGrid.Views.Grid.GridView()
        Me.GC_Parametro = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.GC_Descripcion = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.RepositoryItemCheckEdit1 = New DevExpress.XtraEditors.Repository.RepositoryItemCheckEdit()
        Me.LargeImage = New DevExpress.Utils.ImageCollection(Me.components)
        CType(Me.RibbonControl, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ClientPanel, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.ClientPanel.SuspendLayout()
        CType(Me.GeneralSmallImageCollection, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.RepositoryItemProgressBar1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PanelControl1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ParamGridControl, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ParametrosGridView, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.RepositoryItemCheckEdit1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LargeImage, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'RibbonControl
        '
        '
        '
        '
        Me.RibbonControl.ExpandCollapseItem.Id = 0
        Me.RibbonControl.Items.AddRange(New DevExpress.XtraBars.BarItem() {Me.ReenviarBarButtonItem, Me.CancelarBarButtonItem, Me.AceptarXMLBarButtonItem, Me.ImprimirPDFBarButtonItem, Me.BuscarBarButtonItem, Me.VistaPreviaBarButtonItem, Me.ExportarExcelBarButtonItem, Me.BuscarBarButtonItem1, Me.ExportToExelBarButtonItem, Me.ExportToPDFBarButtonItem, Me.VPreviaBarButtonItem})
        Me.RibbonControl.LargeImages = Me.LargeImage
        Me.RibbonControl.MaxItemId = 24
        Me.RibbonControl.Pages.AddRange(New DevExpress.XtraBars.Ribbon.RibbonPage() {Me.RibbonPage1})
        Me.RibbonControl.Size = New System.Drawing.Size(457, 131)
        Me.RibbonControl.Toolbar.ShowCustomizeItem = False
        '
        'ClientPanel
        '
        Me.ClientPanel.Controls.Add(Me.ParamGridControl)
        Me.ClientPanel.Controls.Add(Me.PanelControl1)
        Me.ClientPanel.Location = New System.Drawing.Point(0, 131)
        Me.ClientPanel.Size = New System.Drawing.Size(457, 417)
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
        'RibbonPage1
        '
        Me.RibbonPage1.Groups.AddRange(New DevExpress.XtraBars.Ribbon.RibbonPageGroup() {Me.RibbonPageGroup1, Me.RibbonPageGroup2})
        Me.RibbonPage1.Name = "RibbonPage1"
        Me.RibbonPage1.Text = "Parámetros"
        '
        'RibbonPageGroup1
        '
        Me.RibbonPageGroup1.ItemLinks.Add(Me.AceptarXMLBarButtonItem)
        Me.RibbonPageGroup1.ItemLinks.Add(Me.VPreviaBarButtonItem)
        Me.RibbonPageGroup1.Name = "RibbonPageGroup1"
        Me.RibbonPageGroup1.Text = "Opciones"
        '
        'AceptarXMLBarButtonItem
        '
        Me.AceptarXMLBarButtonItem.Caption = "Aceptar"
        Me.AceptarXMLBarButtonItem.Id = 12
        Me.AceptarXMLBarButtonItem.LargeImageIndex = 4
        Me.AceptarXMLBarButtonItem.Name = "AceptarXMLBarButtonItem"
        '
        'VPreviaBarButtonItem
        '
        Me.VPreviaBarButtonItem.Caption = "Vista Previa"
        Me.VPreviaBarButtonItem.Id = 23
        Me.VPreviaBarButtonItem.LargeImageIndex = 0
        Me.VPreviaBarButtonItem.Name = "VPreviaBarButtonItem"
        '
        'RibbonPageGroup2
        '
        Me.RibbonPageGroup2.ItemLinks.Add(Me.BuscarBarButtonItem1)
        Me.RibbonPageGroup2.ItemLinks.Add(Me.ExportToExelBarButtonItem)
        Me.RibbonPageGroup2.ItemLinks.Add(Me.ExportToPDFBarButtonItem)
        Me.RibbonPageGroup2.Name = "RibbonPageGroup2"
        Me.RibbonPageGroup2.Text = "Herramientas"
        '
        'BuscarBarButtonItem1
        '
        Me.BuscarBarButtonItem1.Caption = "Buscar"
        Me.BuscarBarButtonItem1.Id = 20
        Me.BuscarBarButtonItem1.LargeImageIndex = 23
        Me.BuscarBarButtonItem1.Name = "BuscarBarButtonItem1"
        '
        'ExportToExelBarButtonItem
        '
        Me.ExportToExelBarButtonItem.Caption = "Exportar a Exel"
        Me.ExportToExelBarButtonItem.Id = 21
        Me.ExportToExelBarButtonItem.LargeImageIndex = 17
        Me.ExportToExelBarButtonItem.Name = "ExportToExelBarButtonItem"
        '
        'ExportToPDFBarButtonItem
        '
        Me.ExportToPDFBarButtonItem.Caption = "Exportar PDF"
        Me.ExportToPDFBarButtonItem.Id = 22
        Me.ExportToPDFBarButtonItem.LargeImageIndex = 22
        Me.ExportToPDFBarButtonItem.Name = "ExportToPDFBarButtonItem"
        '
        'BuscarBarButtonItem
        '
        Me.BuscarBarButtonItem.Caption = "Buscar"
        Me.BuscarBarButtonItem.Id = 16
        Me.BuscarBarButtonItem.LargeImageIndex = 23
        Me.BuscarBarButtonItem.Name = "BuscarBarButtonItem"
        '
        'VistaPreviaBarButtonItem
        '
        Me.VistaPreviaBarButtonItem.Caption = "Vista previa"
        Me.VistaPreviaBarButtonItem.Id = 17
        Me.VistaPreviaBarButtonItem.Name = "VistaPreviaBarButtonItem"
        '
        'ExportarExcelBarButtonItem
        '
        Me.ExportarExcelBarButtonItem.Caption = "Exportar a Excel"
        Me.ExportarExcelBarButtonItem.Id = 18
        Me.ExportarExcelBarButtonItem.Name = "ExportarExcelBarButtonItem"
        '
        'ReenviarBarButtonItem
        '
        Me.ReenviarBarButtonItem.Caption = "Reenviar"
        Me.ReenviarBarButtonItem.Id = 10
        Me.ReenviarBarButtonItem.LargeImageIndex = 2
        Me.ReenviarBarButtonItem.Name = "ReenviarBarButtonItem"
        Me.ReenviarBarButtonItem.RibbonStyle = DevExpress.XtraBars.Ribbon.RibbonItemStyles.Large
        '
        'CancelarBarButtonItem
        '
        Me.CancelarBarButtonItem.Caption = "Cancelar"
        Me.CancelarBarButtonItem.Id = 11
        Me.CancelarBarButtonItem.LargeImageIndex = 1
        Me.CancelarBarButtonItem.Name = "CancelarBarButtonItem"
        Me.CancelarBarButtonItem.RibbonStyle = DevExpress.XtraBars.Ribbon.RibbonItemStyles.Large
        '
        'ImprimirPDFBarButtonItem
        '
        Me.ImprimirPDFBarButtonItem.Caption = "Imprimir PDF"
        Me.ImprimirPDFBarButtonItem.Id = 15
        Me.ImprimirPDFBarButtonItem.Name = "ImprimirPDFBarButtonItem"
        '
        'PanelControl1
        '
        Me.PanelControl1.Dock = System.Windows.Forms.DockStyle.Top
        Me.PanelControl1.Location = New System.Drawing.Point(0, 0)
        Me.PanelControl1.Name = "PanelControl1"
        Me.PanelControl1.Size = New System.Drawing.Size(457, 28)
        Me.PanelControl1.TabIndex = 0
        '
        'ParamGridControl
        '
        Me.ParamGridControl.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ParamGridControl.Location = New System.Drawing.Point(0, 28)
        Me.ParamGridControl.MainView = Me.ParametrosGridView
        Me.ParamGridControl.MenuManager = Me.RibbonControl
        Me.ParamGridControl.Name = "ParamGridControl"
        Me.ParamGridControl.RepositoryItems.AddRange(New DevExpress.XtraEditors.Repository.RepositoryItem() {Me.RepositoryItemCheckEdit1})
        Me.ParamGridControl.Size = New System.Drawing.Size(457, 389)
        Me.ParamGridControl.TabIndex = 1
        Me.ParamGridControl.ViewCollection.AddRange(New DevExpress.XtraGrid.Views.Base.BaseView() {Me.ParametrosGridView})
        '
        'ParametrosGridView
        '
        Me.ParametrosGridView.Columns.AddRange(New DevExpress.XtraGrid.Columns.GridColumn() {Me.GC_Parametro, Me.GC_Descripcion})
        Me.ParametrosGridView.GridControl = Me.ParamGridControl
        Me.ParametrosGridView.Name = "ParametrosGridView"
        Me.ParametrosGridView.OptionsBehavior.Editable = False
        Me.ParametrosGridView.OptionsBehavior.ReadOnly = True
        Me.ParametrosGridView.OptionsPrint.AutoWidth = False
        Me.ParametrosGridView.OptionsView.ShowFooter = True
        Me.ParametrosGridView.OptionsView.ShowViewCaption = True
        Me.ParametrosGridView.ViewCaption = " "
        '
        'GC_Parametro
        '
        Me.GC_Parametro.Caption = "Parámetro"
        Me.GC_Parametro.FieldName = "Parameter"
        Me.GC_Parametro.Name = "GC_Parametro"
        Me.GC_Parametro.Visible = True
        Me.GC_Parametro.VisibleIndex = 0
        '
        'GC_Descripcion
        '
        Me.GC_Descripcion.Caption = "Descripción"
        Me.GC_Descripcion.FieldName = "Description"
        Me.GC_Descripcion.Name = "GC_Descripcion"
        Me.GC_Descripcion.Visible = True
        Me.GC_Descripcion.VisibleIndex = 1
        '
        'RepositoryItemCheckEdit1
        '
        Me.RepositoryItemCheckEdit1.AutoHeight = False
        Me.RepositoryItemCheckEdit1.Name = "RepositoryItemCheckEdit1"
        '
        'LargeImage
        '
        Me.LargeImage.ImageSize = New System.Drawing.Size(32, 32)
        Me.LargeImage.ImageStream = CType(resources.GetObject("LargeImage.ImageStream"), DevExpress.Utils.ImageCollectionStreamer)
        Me.LargeImage.Images.SetKeyName(0, "Documents Search_32x32.png")
        Me.LargeImage.Images.SetKeyName(1, "Documents Delete_32x32.png")
        Me.LargeImage.Images.SetKeyName(2, "Mail Send Recieve 2_32x32.png")
        Me.LargeImage.Images.SetKeyName(3, "SpreadSheet Progress_32x32.png")
        Me.LargeImage.Images.SetKeyName(4, "Symbol Check_32x32.png")
        Me.LargeImage.Images.SetKeyName(5, "Symbol Up 2.png")
        Me.LargeImage.Images.SetKeyName(6, "XML Data 1_32x32.png")
        Me.LargeImage.Images.SetKeyName(7, "Copy.png")
        Me.LargeImage.Images.SetKeyName(8, "Table Row Add Before.png")
        Me.LargeImage.Images.SetKeyName(9, "iconoxml.jpg")
        Me.LargeImage.Images.SetKeyName(10, "exit_32_hot.png")
        Me.LargeImage.Images.SetKeyName(11, "Help.png")
        Me.LargeImage.Images.SetKeyName(12, "Printing-and-Publishing.png")
        Me.LargeImage.Images.SetKeyName(13, "Filter.png")
        Me.LargeImage.Images.SetKeyName(14, "Printer 2.png")
        Me.LargeImage.Images.SetKeyName(15, "1373486328_Microsoft Office 2007 Word.png")
        Me.LargeImage.Images.SetKeyName(16, "Calender New.png")
        Me.LargeImage.Images.SetKeyName(17, "Excel.png")
        Me.LargeImage.Images.SetKeyName(18, "Printer.png")
        Me.LargeImage.Images.SetKeyName(19, "Search.png")
        Me.LargeImage.Images.SetKeyName(20, "1383960032_Word_alt_1.png")
        Me.LargeImage.Images.SetKeyName(21, "1383959910_application-xml.png")
        Me.LargeImage.Images.SetKeyName(22, "1383959951_ACP_PDF 2_file_document.png")
        Me.LargeImage.Images.SetKeyName(23, "1372127946_xmag.png")
        Me.LargeImage.Images.SetKeyName(24, "1372119855_interact.png")
        Me.LargeImage.Images.SetKeyName(25, "Excel.png")
        Me.LargeImage.Images.SetKeyName(26, "Printer.png")
        Me.LargeImage.Images.SetKeyName(27, "Search.png")
        Me.LargeImage.Images.SetKeyName(28, "guardata-01.png")
        Me.LargeImage.Images.SetKeyName(29, "ShowCancelled.png")
        '
        'GuardataParametersForm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(457, 579)
        Me.Name = "GuardataParametersForm"
        Me.Text = "Parámetros Guardata"
        CType(Me.RibbonControl, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ClientPanel, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ClientPanel.ResumeLayout(False)
        CType(Me.GeneralSmallImageCollection, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.RepositoryItemProgressBar1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PanelControl1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ParamGridControl, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ParametrosGridView, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.RepositoryItemCheckEdit1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LargeImage, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents RibbonPage1 As DevExpress.XtraBars.Ribbon.RibbonPage
    Friend WithEvents PanelControl1 As DevExpress.XtraEditors.PanelControl
    Friend WithEvents ParamGridControl As DevExpress.XtraGrid.GridControl
    Friend WithEvents ParametrosGridView As DevExpress.XtraGrid.Views.Grid.GridView
    Friend WithEvents ReenviarBarButtonItem As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents CancelarBarButtonItem As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents AceptarXMLBarButtonItem As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents ImprimirPDFBarButtonItem As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents BuscarBarButtonItem As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents VistaPreviaBarButtonItem As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents ExportarExcelBarButtonItem As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents RibbonPageGroup1 As DevExpress.XtraBars.Ribbon.RibbonPageGroup
    Friend WithEvents LargeImage As DevExpress.Utils.ImageCollection
    Friend WithEvents RepositoryItemCheckEdit1 As DevExpress.XtraEditors.Repository.RepositoryItemCheckEdit
    Friend WithEvents GC_Parametro As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents GC_Descripcion As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents BuscarBarButtonItem1 As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents ExportToExelBarButtonItem As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents ExportToPDFBarButtonItem As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents RibbonPageGroup2 As DevExpress.XtraBars.Ribbon.RibbonPageGroup
    Friend WithEvents VPreviaBarButtonItem As DevExpress.XtraBars.BarButtonItem
End Class
End Namespace
