Imports LORVAVEX.MINETRA.WinForms.eBook.Forms

Namespace eBook.Forms
    Partial Class EBookMainForm
        Inherits eBookGeneralRibbonForm

        'NOTE: The following procedure is required by the Windows Form Designer
        'It can be modified using the Windows Form Designer.  
        'Do not modify it using the code editor.
        <System.Diagnostics.DebuggerStepThrough()> _
        Private Sub InitializeComponent()
            Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(EBookMainForm))
            Dim SuperToolTip1 As DevExpress.Utils.SuperToolTip = New DevExpress.Utils.SuperToolTip()
            Dim ToolTipTitleItem3 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem()
            Dim ToolTipItem1 As DevExpress.Utils.ToolTipItem = New DevExpress.Utils.ToolTipItem()
            Dim ToolTipSeparatorItem1 As DevExpress.Utils.ToolTipSeparatorItem = New DevExpress.Utils.ToolTipSeparatorItem()
            Dim ToolTipTitleItem4 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem()
            Dim SuperToolTip2 As DevExpress.Utils.SuperToolTip = New DevExpress.Utils.SuperToolTip()
            Dim ToolTipTitleItem5 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem()
            Dim ToolTipItem3 As DevExpress.Utils.ToolTipItem = New DevExpress.Utils.ToolTipItem()
            Dim ToolTipSeparatorItem2 As DevExpress.Utils.ToolTipSeparatorItem = New DevExpress.Utils.ToolTipSeparatorItem()
            Dim ToolTipTitleItem2 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem()
            Me.ImageList1 = New System.Windows.Forms.ImageList()
            Me.ToolTip1 = New System.Windows.Forms.ToolTip()
            Me.BuscarButton = New DevExpress.XtraEditors.SimpleButton()
            Me.ContextMenu2 = New System.Windows.Forms.ContextMenu()
            Me.MenuItem1 = New System.Windows.Forms.MenuItem()
            Me.mnuObservacion = New System.Windows.Forms.MenuItem()
            Me.FiltrarButton1 = New DevExpress.XtraEditors.SimpleButton()
            Me.Panel3 = New System.Windows.Forms.Panel()
            Me.LimpiarButton = New DevExpress.XtraEditors.SimpleButton()
            Me.btnNewItem = New DevExpress.XtraEditors.SimpleButton()
            Me.RibbonPage1 = New DevExpress.XtraBars.Ribbon.RibbonPage()
            Me.RibbonPageGroup1 = New DevExpress.XtraBars.Ribbon.RibbonPageGroup()
            Me.ExportarBarButtonItem = New DevExpress.XtraBars.BarButtonItem()
            Me.ReordenarBarButtonItem = New DevExpress.XtraBars.BarButtonItem()
            Me.VerDetalleBarButtonItem = New DevExpress.XtraBars.BarButtonItem()
            Me.imprimirBarButtonItem = New DevExpress.XtraBars.BarButtonItem()
            Me.CerrarBarButtonItem = New DevExpress.XtraBars.BarButtonItem()
            Me.btnCerrarVigencia = New DevExpress.XtraBars.BarButtonItem()
            Me.btnReapertura = New DevExpress.XtraBars.BarButtonItem()
            Me.btnRevertirEjecucionBarButtonItem = New DevExpress.XtraBars.BarButtonItem()
            Me.btnConsultar = New DevExpress.XtraBars.BarButtonItem()
            Me.Panel4 = New System.Windows.Forms.Panel()
            Me.TextBox1 = New System.Windows.Forms.TextBox()
            Me.Label2 = New System.Windows.Forms.Label()
            Me.cmbMuni = New System.Windows.Forms.ComboBox()
            Me.Label1 = New System.Windows.Forms.Label()
            Me.GroupControl1 = New DevExpress.XtraEditors.GroupControl()
            Me.PB = New XtraProgressControl()
            Me.__CLS_DATAGRID_BOOKDETAIL = New CLS_DATAGRID_BOOKDETAIL()
            Me.SmallImageCollection = New DevExpress.Utils.ImageCollection()
            Me.btnCargarParcialmente = New DevExpress.XtraBars.BarButtonItem()
            Me.btnCargarTotalmente = New DevExpress.XtraBars.BarButtonItem()
            CType(Me.RibbonControl, System.ComponentModel.ISupportInitialize).BeginInit()
            CType(Me.ClientPanel, System.ComponentModel.ISupportInitialize).BeginInit()
            Me.ClientPanel.SuspendLayout()
            CType(Me.GeneralSmallImageCollection, System.ComponentModel.ISupportInitialize).BeginInit()
            CType(Me.RepositoryItemProgressBar1, System.ComponentModel.ISupportInitialize).BeginInit()
            Me.Panel4.SuspendLayout()
            CType(Me.GroupControl1, System.ComponentModel.ISupportInitialize).BeginInit()
            Me.GroupControl1.SuspendLayout()
            CType(Me.__CLS_DATAGRID_BOOKDETAIL, System.ComponentModel.ISupportInitialize).BeginInit()
            CType(Me.SmallImageCollection, System.ComponentModel.ISupportInitialize).BeginInit()
            Me.SuspendLayout()
            '
            'RibbonControl
            '
            Me.RibbonControl.ExpandCollapseItem.Id = 0
            Me.RibbonControl.Items.AddRange(New DevExpress.XtraBars.BarItem() {Me.ExportarBarButtonItem, Me.imprimirBarButtonItem, Me.CerrarBarButtonItem, Me.btnConsultar, Me.ReordenarBarButtonItem, Me.VerDetalleBarButtonItem, Me.btnReapertura, Me.btnCerrarVigencia, Me.btnRevertirEjecucionBarButtonItem, Me.btnCargarParcialmente, Me.btnCargarTotalmente})
            Me.RibbonControl.LargeImages = Me.SmallImageCollection
            Me.RibbonControl.MaxItemId = 19
            Me.RibbonControl.Pages.AddRange(New DevExpress.XtraBars.Ribbon.RibbonPage() {Me.RibbonPage1})
            Me.RibbonControl.Size = New System.Drawing.Size(774, 144)
            '
            'ClientPanel
            '
            Me.ClientPanel.Controls.Add(Me.GroupControl1)
            Me.ClientPanel.Controls.Add(Me.Panel4)
            Me.ClientPanel.Location = New System.Drawing.Point(0, 144)
            Me.ClientPanel.Size = New System.Drawing.Size(774, 369)
            '
            'GeneralSmallImageCollection
            '
            Me.GeneralSmallImageCollection.ImageStream = CType(resources.GetObject("GeneralSmallImageCollection.ImageStream"), DevExpress.Utils.ImageCollectionStreamer)
            Me.GeneralSmallImageCollection.Images.SetKeyName(0, "png_blue_16.ico")
            Me.GeneralSmallImageCollection.Images.SetKeyName(1, "file_extension_xml.ico")
            Me.GeneralSmallImageCollection.Images.SetKeyName(2, "file_extension_xlsx.ico")
            Me.GeneralSmallImageCollection.Images.SetKeyName(3, "file_extension_xls.ico")
            '
            'ImageList1
            '
            Me.ImageList1.ImageStream = CType(resources.GetObject("ImageList1.ImageStream"), System.Windows.Forms.ImageListStreamer)
            Me.ImageList1.TransparentColor = System.Drawing.Color.Transparent
            Me.ImageList1.Images.SetKeyName(0, "")
            Me.ImageList1.Images.SetKeyName(1, "")
            Me.ImageList1.Images.SetKeyName(2, "")
            Me.ImageList1.Images.SetKeyName(3, "")
            Me.ImageList1.Images.SetKeyName(4, "")
            Me.ImageList1.Images.SetKeyName(5, "")
            Me.ImageList1.Images.SetKeyName(6, "")
            Me.ImageList1.Images.SetKeyName(7, "")
            Me.ImageList1.Images.SetKeyName(8, "")
            Me.ImageList1.Images.SetKeyName(9, "")
            '
            'BuscarButton
            '
            Me.BuscarButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
            Me.BuscarButton.Image = CType(resources.GetObject("BuscarButton.Image"), System.Drawing.Image)
            Me.BuscarButton.Location = New System.Drawing.Point(732, 4)
            Me.BuscarButton.Name = "BuscarButton"
            Me.BuscarButton.Size = New System.Drawing.Size(28, 24)
            Me.BuscarButton.TabIndex = 4
            Me.ToolTip1.SetToolTip(Me.BuscarButton, "Buscar")
            '
            'ContextMenu2
            '
            Me.ContextMenu2.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.MenuItem1, Me.mnuObservacion})
            '
            'MenuItem1
            '
            Me.MenuItem1.Index = 0
            Me.MenuItem1.Text = "Ver detalle"
            '
            'mnuObservacion
            '
            Me.mnuObservacion.Index = 1
            Me.mnuObservacion.Text = "Observaciones"
            Me.mnuObservacion.Visible = False
            '
            'FiltrarButton1
            '
            Me.FiltrarButton1.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
            Me.FiltrarButton1.Appearance.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
            Me.FiltrarButton1.Appearance.Options.UseFont = True
            Me.FiltrarButton1.Image = CType(resources.GetObject("FiltrarButton1.Image"), System.Drawing.Image)
            Me.FiltrarButton1.Location = New System.Drawing.Point(536, 16)
            Me.FiltrarButton1.Name = "FiltrarButton1"
            Me.FiltrarButton1.Size = New System.Drawing.Size(104, 32)
            Me.FiltrarButton1.TabIndex = 1
            Me.FiltrarButton1.Text = "Filtrar"
            '
            'Panel3
            '
            Me.Panel3.Dock = System.Windows.Forms.DockStyle.Top
            Me.Panel3.Location = New System.Drawing.Point(3, 16)
            Me.Panel3.Name = "Panel3"
            Me.Panel3.Size = New System.Drawing.Size(754, 56)
            Me.Panel3.TabIndex = 7
            '
            'LimpiarButton
            '
            Me.LimpiarButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
            Me.LimpiarButton.Appearance.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
            Me.LimpiarButton.Appearance.Options.UseFont = True
            Me.LimpiarButton.Enabled = False
            Me.LimpiarButton.Location = New System.Drawing.Point(8, 16)
            Me.LimpiarButton.Name = "LimpiarButton"
            Me.LimpiarButton.Size = New System.Drawing.Size(104, 32)
            Me.LimpiarButton.TabIndex = 2
            Me.LimpiarButton.Text = "Quitar Filtro"
            '
            'btnNewItem
            '
            Me.btnNewItem.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
            Me.btnNewItem.Appearance.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
            Me.btnNewItem.Appearance.Options.UseFont = True
            Me.btnNewItem.Enabled = False
            Me.btnNewItem.Location = New System.Drawing.Point(115, 16)
            Me.btnNewItem.Name = "btnNewItem"
            Me.btnNewItem.Size = New System.Drawing.Size(121, 32)
            Me.btnNewItem.TabIndex = 3
            Me.btnNewItem.Text = "Nuevo Informe"
            '
            'RibbonPage1
            '
            Me.RibbonPage1.Groups.AddRange(New DevExpress.XtraBars.Ribbon.RibbonPageGroup() {Me.RibbonPageGroup1})
            Me.RibbonPage1.Name = "RibbonPage1"
            Me.RibbonPage1.Text = "Acciones"
            '
            'RibbonPageGroup1
            '
            Me.RibbonPageGroup1.ItemLinks.Add(Me.ExportarBarButtonItem)
            Me.RibbonPageGroup1.ItemLinks.Add(Me.ReordenarBarButtonItem)
            Me.RibbonPageGroup1.ItemLinks.Add(Me.VerDetalleBarButtonItem)
            Me.RibbonPageGroup1.ItemLinks.Add(Me.imprimirBarButtonItem)
            Me.RibbonPageGroup1.ItemLinks.Add(Me.CerrarBarButtonItem)
            Me.RibbonPageGroup1.ItemLinks.Add(Me.btnCerrarVigencia)
            Me.RibbonPageGroup1.ItemLinks.Add(Me.btnReapertura)
            Me.RibbonPageGroup1.ItemLinks.Add(Me.btnRevertirEjecucionBarButtonItem)
            Me.RibbonPageGroup1.ItemLinks.Add(Me.btnConsultar)
            Me.RibbonPageGroup1.ItemLinks.Add(Me.btnCargarParcialmente)
            Me.RibbonPageGroup1.ItemLinks.Add(Me.btnCargarTotalmente)
            Me.RibbonPageGroup1.Name = "RibbonPageGroup1"
            Me.RibbonPageGroup1.Text = "Acciones"
            '
            'ExportarBarButtonItem
            '
            Me.ExportarBarButtonItem.Caption = "Ver detalle XLS"
            Me.ExportarBarButtonItem.Id = 8
            Me.ExportarBarButtonItem.LargeImageIndex = 8
            Me.ExportarBarButtonItem.Name = "ExportarBarButtonItem"
            '
            'ReordenarBarButtonItem
            '
            Me.ReordenarBarButtonItem.Caption = "Ver detalle agrupado"
            Me.ReordenarBarButtonItem.Id = 12
            Me.ReordenarBarButtonItem.LargeImageIndex = 1
            Me.ReordenarBarButtonItem.Name = "ReordenarBarButtonItem"
            '
            'VerDetalleBarButtonItem
            '
            Me.VerDetalleBarButtonItem.Caption = "Rechazar detalle"
            Me.VerDetalleBarButtonItem.Enabled = False
            Me.VerDetalleBarButtonItem.Id = 13
            Me.VerDetalleBarButtonItem.LargeImageIndex = 0
            Me.VerDetalleBarButtonItem.Name = "VerDetalleBarButtonItem"
            '
            'imprimirBarButtonItem
            '
            Me.imprimirBarButtonItem.Caption = "Ver detalle PDF"
            Me.imprimirBarButtonItem.Id = 9
            Me.imprimirBarButtonItem.LargeImageIndex = 2
            Me.imprimirBarButtonItem.Name = "imprimirBarButtonItem"
            '
            'CerrarBarButtonItem
            '
            Me.CerrarBarButtonItem.Caption = "Cerrar informes"
            Me.CerrarBarButtonItem.Id = 10
            Me.CerrarBarButtonItem.LargeImageIndex = 3
            Me.CerrarBarButtonItem.Name = "CerrarBarButtonItem"
            '
            'btnCerrarVigencia
            '
            Me.btnCerrarVigencia.Caption = "Cerrar vigencia"
            Me.btnCerrarVigencia.Id = 15
            Me.btnCerrarVigencia.LargeImageIndex = 4
            Me.btnCerrarVigencia.Name = "btnCerrarVigencia"
            Me.btnCerrarVigencia.Visibility = DevExpress.XtraBars.BarItemVisibility.Never
            '
            'btnReapertura
            '
            Me.btnReapertura.Caption = "Reapertura"
            Me.btnReapertura.Id = 14
            Me.btnReapertura.LargeImageIndex = 5
            Me.btnReapertura.Name = "btnReapertura"
            '
            'btnRevertirEjecucionBarButtonItem
            '
            Me.btnRevertirEjecucionBarButtonItem.Caption = "Revertir ejecución"
            Me.btnRevertirEjecucionBarButtonItem.Id = 16
            Me.btnRevertirEjecucionBarButtonItem.LargeImageIndex = 6
            Me.btnRevertirEjecucionBarButtonItem.Name = "btnRevertirEjecucionBarButtonItem"
            '
            'btnConsultar
            '
            Me.btnConsultar.Caption = "Consultar"
            Me.btnConsultar.Id = 11
            Me.btnConsultar.LargeImageIndex = 7
            Me.btnConsultar.Name = "btnConsultar"
            '
            'Panel4
            '
            Me.Panel4.Controls.Add(Me.BuscarButton)
            Me.Panel4.Controls.Add(Me.TextBox1)
            Me.Panel4.Controls.Add(Me.Label2)
            Me.Panel4.Controls.Add(Me.cmbMuni)
            Me.Panel4.Controls.Add(Me.Label1)
            Me.Panel4.Dock = System.Windows.Forms.DockStyle.Top
            Me.Panel4.Location = New System.Drawing.Point(0, 0)
            Me.Panel4.Name = "Panel4"
            Me.Panel4.Size = New System.Drawing.Size(774, 32)
            Me.Panel4.TabIndex = 10
            '
            'TextBox1
            '
            Me.TextBox1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
            Me.TextBox1.Location = New System.Drawing.Point(296, 5)
            Me.TextBox1.Name = "TextBox1"
            Me.TextBox1.Size = New System.Drawing.Size(428, 21)
            Me.TextBox1.TabIndex = 3
            '
            'Label2
            '
            Me.Label2.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
            Me.Label2.Location = New System.Drawing.Point(256, 8)
            Me.Label2.Name = "Label2"
            Me.Label2.Size = New System.Drawing.Size(40, 16)
            Me.Label2.TabIndex = 2
            Me.Label2.Text = "Buscar:"
            '
            'cmbMuni
            '
            Me.cmbMuni.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
            Me.cmbMuni.Location = New System.Drawing.Point(88, 5)
            Me.cmbMuni.Name = "cmbMuni"
            Me.cmbMuni.Size = New System.Drawing.Size(136, 21)
            Me.cmbMuni.TabIndex = 1
            '
            'Label1
            '
            Me.Label1.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
            Me.Label1.Location = New System.Drawing.Point(24, 8)
            Me.Label1.Name = "Label1"
            Me.Label1.Size = New System.Drawing.Size(48, 16)
            Me.Label1.TabIndex = 0
            Me.Label1.Text = "Muni-Corp:"
            '
            'GroupControl1
            '
            Me.GroupControl1.Controls.Add(Me.PB)
            Me.GroupControl1.Controls.Add(Me.__CLS_DATAGRID_BOOKDETAIL)
            Me.GroupControl1.Dock = System.Windows.Forms.DockStyle.Fill
            Me.GroupControl1.Location = New System.Drawing.Point(0, 32)
            Me.GroupControl1.Name = "GroupControl1"
            Me.GroupControl1.Size = New System.Drawing.Size(774, 337)
            Me.GroupControl1.TabIndex = 11
            Me.GroupControl1.Text = "Municipios Asociados"
            '
            'PB
            '
            Me.PB.Anchor = System.Windows.Forms.AnchorStyles.Top
            Me.PB.Location = New System.Drawing.Point(325, 135)
            Me.PB.MaxValue = 100
            Me.PB.MinValue = 0
            Me.PB.Name = "PB"
            Me.PB.ShowPorcentage = False
            Me.PB.Size = New System.Drawing.Size(106, 93)
            Me.PB.Step = 0
            Me.PB.TabIndex = 15
            Me.PB.Value = 0
            Me.PB.Visible = False
            '
            '__CLS_DATAGRID_BOOKDETAIL
            '
            Me.__CLS_DATAGRID_BOOKDETAIL.AllowUserToOrderColumns = True
            Me.__CLS_DATAGRID_BOOKDETAIL.BackgroundColor = System.Drawing.Color.FromArgb(CType(CType(235, Byte), Integer), CType(CType(236, Byte), Integer), CType(CType(239, Byte), Integer))
            Me.__CLS_DATAGRID_BOOKDETAIL.CaptionVisible = False
            Me.__CLS_DATAGRID_BOOKDETAIL.DataMember = ""
            Me.__CLS_DATAGRID_BOOKDETAIL.Dock = System.Windows.Forms.DockStyle.Fill
            Me.__CLS_DATAGRID_BOOKDETAIL.HeaderForeColor = System.Drawing.SystemColors.ControlText
            Me.__CLS_DATAGRID_BOOKDETAIL.Location = New System.Drawing.Point(2, 21)
            Me.__CLS_DATAGRID_BOOKDETAIL.Name = "__CLS_DATAGRID_BOOKDETAIL"
            Me.__CLS_DATAGRID_BOOKDETAIL.Size = New System.Drawing.Size(770, 314)
            Me.__CLS_DATAGRID_BOOKDETAIL.TabIndex = 14
            '
            'SmallImageCollection
            '
            Me.SmallImageCollection.ImageSize = New System.Drawing.Size(32, 32)
            Me.SmallImageCollection.ImageStream = CType(resources.GetObject("SmallImageCollection.ImageStream"), DevExpress.Utils.ImageCollectionStreamer)
            Me.SmallImageCollection.Images.SetKeyName(0, "Add_16x16.png")
            Me.SmallImageCollection.Images.SetKeyName(1, "EditData_16x16.png")
            Me.SmallImageCollection.Images.SetKeyName(2, "NewDataSource_16x16.png")
            Me.SmallImageCollection.Images.SetKeyName(3, "display_data_16.png")
            Me.SmallImageCollection.Images.SetKeyName(4, "security.ico")
            Me.SmallImageCollection.Images.SetKeyName(5, "delete_16.png")
            Me.SmallImageCollection.Images.SetKeyName(6, "publish.ico")
            Me.SmallImageCollection.Images.SetKeyName(7, "png_blue_16.ico")
            Me.SmallImageCollection.Images.SetKeyName(8, "Data_32x32.png")
            '
            'btnCargarParcialmente
            '
            Me.btnCargarParcialmente.Caption = "Cargar a BD a nivel parcial"
            Me.btnCargarParcialmente.Id = 17
            Me.btnCargarParcialmente.LargeImageIndex = 8
            Me.btnCargarParcialmente.Name = "btnCargarParcialmente"
            ToolTipTitleItem3.Text = "Cargar a BD a nivel parcial"
            ToolTipItem1.LeftIndent = 6
            ToolTipItem1.Text = "Carga el proceso de aprobación del presupuesto a nivel parcial a la BD"
            ToolTipTitleItem4.LeftIndent = 6
            ToolTipTitleItem4.Text = "Execute or press F1 for more help."
            SuperToolTip1.Items.Add(ToolTipTitleItem3)
            SuperToolTip1.Items.Add(ToolTipItem1)
            SuperToolTip1.Items.Add(ToolTipSeparatorItem1)
            SuperToolTip1.Items.Add(ToolTipTitleItem4)
            Me.btnCargarParcialmente.SuperTip = SuperToolTip1
            '
            'btnCargarTotalmente
            '
            Me.btnCargarTotalmente.Caption = "Cargar a BD a nivel total"
            Me.btnCargarTotalmente.Id = 18
            Me.btnCargarTotalmente.LargeImageIndex = 8
            Me.btnCargarTotalmente.Name = "btnCargarTotalmente"
            ToolTipTitleItem5.Text = "Cargar a BD a nivel total"
            ToolTipItem3.LeftIndent = 6
            ToolTipItem3.Text = "Carga el proceso de aprobación del presupuesto a nivel total a la BD"
            ToolTipTitleItem2.LeftIndent = 6
            ToolTipTitleItem2.Text = "Execute or press F1 for more help."
            SuperToolTip2.Items.Add(ToolTipTitleItem5)
            SuperToolTip2.Items.Add(ToolTipItem3)
            SuperToolTip2.Items.Add(ToolTipSeparatorItem2)
            SuperToolTip2.Items.Add(ToolTipTitleItem2)
            Me.btnCargarTotalmente.SuperTip = SuperToolTip2
            '
            'EBookMainForm
            '
            Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
            Me.ClientSize = New System.Drawing.Size(774, 544)
            Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
            Me.Name = "xEBC140015"
            Me.Text = "xEBC140015"
            Me.WindowState = System.Windows.Forms.FormWindowState.Maximized
            CType(Me.RibbonControl, System.ComponentModel.ISupportInitialize).EndInit()
            CType(Me.ClientPanel, System.ComponentModel.ISupportInitialize).EndInit()
            Me.ClientPanel.ResumeLayout(False)
            CType(Me.GeneralSmallImageCollection, System.ComponentModel.ISupportInitialize).EndInit()
            CType(Me.RepositoryItemProgressBar1, System.ComponentModel.ISupportInitialize).EndInit()
            Me.Panel4.ResumeLayout(False)
            Me.Panel4.PerformLayout()
            CType(Me.GroupControl1, System.ComponentModel.ISupportInitialize).EndInit()
            Me.GroupControl1.ResumeLayout(False)
            CType(Me.__CLS_DATAGRID_BOOKDETAIL, System.ComponentModel.ISupportInitialize).EndInit()
            CType(Me.SmallImageCollection, System.ComponentModel.ISupportInitialize).EndInit()
            Me.ResumeLayout(False)

        End Sub

        Friend WithEvents ImageList1 As System.Windows.Forms.ImageList
        Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip
        Friend WithEvents BuscarButton As DevExpress.XtraEditors.SimpleButton
        Friend WithEvents ContextMenu2 As System.Windows.Forms.ContextMenu
        Friend WithEvents MenuItem1 As System.Windows.Forms.MenuItem
        Friend WithEvents mnuObservacion As System.Windows.Forms.MenuItem
        Friend WithEvents FiltrarButton1 As DevExpress.XtraEditors.SimpleButton
        Friend WithEvents Panel3 As System.Windows.Forms.Panel
        Friend WithEvents LimpiarButton As DevExpress.XtraEditors.SimpleButton
        Friend WithEvents btnNewItem As DevExpress.XtraEditors.SimpleButton
        Friend WithEvents RibbonPage1 As DevExpress.XtraBars.Ribbon.RibbonPage
        Friend WithEvents RibbonPageGroup1 As DevExpress.XtraBars.Ribbon.RibbonPageGroup
        Friend WithEvents ExportarBarButtonItem As DevExpress.XtraBars.BarButtonItem
        Friend WithEvents ReordenarBarButtonItem As DevExpress.XtraBars.BarButtonItem
        Friend WithEvents VerDetalleBarButtonItem As DevExpress.XtraBars.BarButtonItem
        Friend WithEvents imprimirBarButtonItem As DevExpress.XtraBars.BarButtonItem
        Friend WithEvents CerrarBarButtonItem As DevExpress.XtraBars.BarButtonItem
        Friend WithEvents btnCerrarVigencia As DevExpress.XtraBars.BarButtonItem
        Friend WithEvents btnReapertura As DevExpress.XtraBars.BarButtonItem
        Friend WithEvents btnRevertirEjecucionBarButtonItem As DevExpress.XtraBars.BarButtonItem
        Friend WithEvents btnConsultar As DevExpress.XtraBars.BarButtonItem
        Friend WithEvents Panel4 As System.Windows.Forms.Panel
        Friend WithEvents TextBox1 As System.Windows.Forms.TextBox
        Friend WithEvents Label2 As System.Windows.Forms.Label
        Friend WithEvents cmbMuni As System.Windows.Forms.ComboBox
        Friend WithEvents Label1 As System.Windows.Forms.Label
        Friend WithEvents GroupControl1 As DevExpress.XtraEditors.GroupControl
        Friend WithEvents PB As XtraProgressControl
        Friend WithEvents __CLS_DATAGRID_BOOKDETAIL As CLS_DATAGRID_BOOKDETAIL
        Friend WithEvents SmallImageCollection As DevExpress.Utils.ImageCollection
        Friend WithEvents btnCargarParcialmente As DevExpress.XtraBars.BarButtonItem
        Friend WithEvents btnCargarTotalmente As DevExpress.XtraBars.BarButtonItem
    End Class
End Namespace
