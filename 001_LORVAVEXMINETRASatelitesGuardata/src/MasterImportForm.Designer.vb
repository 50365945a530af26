<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class MasterImportForm
    Inherits LORVAVEX.MINETRA.WinForms.eBookGeneralRibbonForm

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
    Dim SuperToolTip1 As DevExpress.Utils.SuperToolTip = New DevExpress.Utils.SuperToolTip()
    Dim ToolTipTitleItem6 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem()
    Dim ToolTipItem3 As DevExpress.Utils.ToolTipItem = New DevExpress.Utils.ToolTipItem()
    Dim ToolTipTitleItem7 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem()
    Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(MasterImportForm))
    Dim SuperToolTip2 As DevExpress.Utils.SuperToolTip = New DevExpress.Utils.SuperToolTip()
    Dim ToolTipTitleItem1 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem()
    Dim ToolTipItem2 As DevExpress.Utils.ToolTipItem = New DevExpress.Utils.ToolTipItem()
    Dim ToolTipTitleItem2 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem()
    Me.uCtrl_cnxMenuLayout = New DevExpress.XtraLayout.LayoutControl()
    Me.uCtrl_cnxMenuLayout_UnloadAllData_CheckEdit = New DevExpress.XtraEditors.CheckEdit()
    Me.uCtrl_cnxMenuLayout_Cancel2_SimpleButton = New DevExpress.XtraEditors.SimpleButton()
    Me.uCtrl_cnxMenuLayout_OK2_SimpleButton = New DevExpress.XtraEditors.SimpleButton()
    Me.uCtrl_cnxMenuLayout_UnloadSIAP_CheckEdit = New DevExpress.XtraEditors.CheckEdit()
    Me.uCtrl_cnxMenuLayout_Month2_ComboBoxEdit = New DevExpress.XtraEditors.ComboBoxEdit()
    Me.uCtrl_cnxMenuLayout_Year2_SpinEdit = New DevExpress.XtraEditors.SpinEdit()
    Me.LayoutControlGroup1 = New DevExpress.XtraLayout.LayoutControlGroup()
    Me.LayoutControlItem1 = New DevExpress.XtraLayout.LayoutControlItem()
    Me.LayoutControlItem2 = New DevExpress.XtraLayout.LayoutControlItem()
    Me.LayoutControlItem3 = New DevExpress.XtraLayout.LayoutControlItem()
    Me.LayoutControlItem4 = New DevExpress.XtraLayout.LayoutControlItem()
    Me.EmptySpaceItem2 = New DevExpress.XtraLayout.EmptySpaceItem()
    Me.EmptySpaceItem1 = New DevExpress.XtraLayout.EmptySpaceItem()
    Me.LayoutControlItem5 = New DevExpress.XtraLayout.LayoutControlItem()
    Me.LayoutControlItem6 = New DevExpress.XtraLayout.LayoutControlItem()
    CType(Me.RibbonControl, System.ComponentModel.ISupportInitialize).BeginInit()
    CType(Me.ClientPanel, System.ComponentModel.ISupportInitialize).BeginInit()
    Me.ClientPanel.SuspendLayout()
    CType(Me.GeneralSmallImageCollection, System.ComponentModel.ISupportInitialize).BeginInit()
    CType(Me.RepositoryItemProgressBar1, System.ComponentModel.ISupportInitialize).BeginInit()
    CType(Me.uCtrl_cnxMenuLayout, System.ComponentModel.ISupportInitialize).BeginInit()
    Me.uCtrl_cnxMenuLayout.SuspendLayout()
    CType(Me.uCtrl_cnxMenuLayout_UnloadAllData_CheckEdit.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
    CType(Me.uCtrl_cnxMenuLayout_UnloadSIAP_CheckEdit.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
    CType(Me.uCtrl_cnxMenuLayout_Month2_ComboBoxEdit.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
    CType(Me.uCtrl_cnxMenuLayout_Year2_SpinEdit.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
    CType(Me.LayoutControlGroup1, System.ComponentModel.ISupportInitialize).BeginInit()
    CType(Me.LayoutControlItem1, System.ComponentModel.ISupportInitialize).BeginInit()
    CType(Me.LayoutControlItem2, System.ComponentModel.ISupportInitialize).BeginInit()
    CType(Me.LayoutControlItem3, System.ComponentModel.ISupportInitialize).BeginInit()
    CType(Me.LayoutControlItem4, System.ComponentModel.ISupportInitialize).BeginInit()
    CType(Me.EmptySpaceItem2, System.ComponentModel.ISupportInitialize).BeginInit()
    CType(Me.EmptySpaceItem1, System.ComponentModel.ISupportInitialize).BeginInit()
    CType(Me.LayoutControlItem5, System.ComponentModel.ISupportInitialize).BeginInit()
    CType(Me.LayoutControlItem6, System.ComponentModel.ISupportInitialize).BeginInit()
    Me.SuspendLayout()
    '
    'RibbonControl
    '
    Me.RibbonControl.ExpandCollapseItem.Id = 0
    Me.RibbonControl.Size = New System.Drawing.Size(390, 49)
    Me.RibbonControl.Toolbar.ShowCustomizeItem = False
    '
    'ClientPanel
    '
    Me.ClientPanel.Controls.Add(Me.uCtrl_cnxMenuLayout)
    Me.ClientPanel.Location = New System.Drawing.Point(0, 49)
    Me.ClientPanel.Size = New System.Drawing.Size(390, 149)
    '
    'GeneralSmallImageCollection
    '
    Me.GeneralSmallImageCollection.ImageStream = CType(resources.GetObject("GeneralSmallImageCollection.ImageStream"), DevExpress.Utils.ImageCollectionStreamer)
    Me.GeneralSmallImageCollection.Images.SetKeyName(0, "Clear2.ICO")
    Me.GeneralSmallImageCollection.Images.SetKeyName(1, "Clear.ICO")
    Me.GeneralSmallImageCollection.Images.SetKeyName(2, "Verify.ICO")
    Me.GeneralSmallImageCollection.Images.SetKeyName(3, "AUTHENTI.ICO")
    Me.GeneralSmallImageCollection.Images.SetKeyName(4, "Logic.ICO")
    '
    'uCtrl_cnxMenuLayout
    '
    Me.uCtrl_cnxMenuLayout.Controls.Add(Me.uCtrl_cnxMenuLayout_UnloadAllData_CheckEdit)
    Me.uCtrl_cnxMenuLayout.Controls.Add(Me.uCtrl_cnxMenuLayout_Cancel2_SimpleButton)
    Me.uCtrl_cnxMenuLayout.Controls.Add(Me.uCtrl_cnxMenuLayout_OK2_SimpleButton)
    Me.uCtrl_cnxMenuLayout.Controls.Add(Me.uCtrl_cnxMenuLayout_UnloadSIAP_CheckEdit)
    Me.uCtrl_cnxMenuLayout.Controls.Add(Me.uCtrl_cnxMenuLayout_Month2_ComboBoxEdit)
    Me.uCtrl_cnxMenuLayout.Controls.Add(Me.uCtrl_cnxMenuLayout_Year2_SpinEdit)
    Me.uCtrl_cnxMenuLayout.Dock = System.Windows.Forms.DockStyle.Fill
    Me.uCtrl_cnxMenuLayout.Location = New System.Drawing.Point(0, 0)
    Me.uCtrl_cnxMenuLayout.Name = "uCtrl_cnxMenuLayout"
    Me.uCtrl_cnxMenuLayout.OptionsView.UseDefaultDragAndDropRendering = False
    Me.uCtrl_cnxMenuLayout.Root = Me.LayoutControlGroup1
    Me.uCtrl_cnxMenuLayout.Size = New System.Drawing.Size(390, 149)
    Me.uCtrl_cnxMenuLayout.TabIndex = 0
    Me.uCtrl_cnxMenuLayout.Text = "uCtrl_cnxMenuLayout"
    '
    'uCtrl_cnxMenuLayout_UnloadAllData_CheckEdit
    '
    Me.uCtrl_cnxMenuLayout_UnloadAllData_CheckEdit.Location = New System.Drawing.Point(12, 115)
    Me.uCtrl_cnxMenuLayout_UnloadAllData_CheckEdit.MenuManager = Me.RibbonControl
    Me.uCtrl_cnxMenuLayout_UnloadAllData_CheckEdit.Name = "uCtrl_cnxMenuLayout_UnloadAllData_CheckEdit"
    Me.uCtrl_cnxMenuLayout_UnloadAllData_CheckEdit.Properties.Caption = "Forzar descarga completa de Catalogos hasta lo filtrado"
    Me.uCtrl_cnxMenuLayout_UnloadAllData_CheckEdit.Size = New System.Drawing.Size(193, 19)
    Me.uCtrl_cnxMenuLayout_UnloadAllData_CheckEdit.StyleController = Me.uCtrl_cnxMenuLayout
    ToolTipTitleItem6.Text = "Forzar descarga completa de Catalogos hasta lo filtrado"
    ToolTipItem3.LeftIndent = 6
    ToolTipItem3.Text = "En caso de que deseemos bajar tambien el catlogos completo, bajando todos los cam" &
    "bios que nunca nos hayamos descargado"
    ToolTipTitleItem7.LeftIndent = 6
    ToolTipTitleItem7.Text = "Es todo una consideracion..."
    SuperToolTip1.Items.Add(ToolTipTitleItem6)
    SuperToolTip1.Items.Add(ToolTipItem3)
    SuperToolTip1.Items.Add(ToolTipTitleItem7)
    Me.uCtrl_cnxMenuLayout_UnloadAllData_CheckEdit.SuperTip = SuperToolTip1
    Me.uCtrl_cnxMenuLayout_UnloadAllData_CheckEdit.TabIndex = 9
    Me.uCtrl_cnxMenuLayout_UnloadAllData_CheckEdit.Enabled = False
    '
    'uCtrl_cnxMenuLayout_Cancel2_SimpleButton
    '
    Me.uCtrl_cnxMenuLayout_Cancel2_SimpleButton.ImageOptions.Image = CType(resources.GetObject("uCtrl_cnxMenuLayout_Cancel2_SimpleButton.ImageOptions.Image"), System.Drawing.Image)
    Me.uCtrl_cnxMenuLayout_Cancel2_SimpleButton.Location = New System.Drawing.Point(292, 115)
    Me.uCtrl_cnxMenuLayout_Cancel2_SimpleButton.Name = "uCtrl_cnxMenuLayout_Cancel2_SimpleButton"
    Me.uCtrl_cnxMenuLayout_Cancel2_SimpleButton.Size = New System.Drawing.Size(86, 22)
    Me.uCtrl_cnxMenuLayout_Cancel2_SimpleButton.StyleController = Me.uCtrl_cnxMenuLayout
    Me.uCtrl_cnxMenuLayout_Cancel2_SimpleButton.TabIndex = 8
    Me.uCtrl_cnxMenuLayout_Cancel2_SimpleButton.Text = "Cancelar"
    '
    'uCtrl_cnxMenuLayout_OK2_SimpleButton
    '
    Me.uCtrl_cnxMenuLayout_OK2_SimpleButton.ImageOptions.Image = CType(resources.GetObject("uCtrl_cnxMenuLayout_OK2_SimpleButton.ImageOptions.Image"), System.Drawing.Image)
    Me.uCtrl_cnxMenuLayout_OK2_SimpleButton.Location = New System.Drawing.Point(209, 115)
    Me.uCtrl_cnxMenuLayout_OK2_SimpleButton.Name = "uCtrl_cnxMenuLayout_OK2_SimpleButton"
    Me.uCtrl_cnxMenuLayout_OK2_SimpleButton.Size = New System.Drawing.Size(79, 22)
    Me.uCtrl_cnxMenuLayout_OK2_SimpleButton.StyleController = Me.uCtrl_cnxMenuLayout
    Me.uCtrl_cnxMenuLayout_OK2_SimpleButton.TabIndex = 7
    Me.uCtrl_cnxMenuLayout_OK2_SimpleButton.Text = "Aceptar"
    '
    'uCtrl_cnxMenuLayout_UnloadSIAP_CheckEdit
    '
    Me.uCtrl_cnxMenuLayout_UnloadSIAP_CheckEdit.Location = New System.Drawing.Point(12, 92)
    Me.uCtrl_cnxMenuLayout_UnloadSIAP_CheckEdit.MenuManager = Me.RibbonControl
    Me.uCtrl_cnxMenuLayout_UnloadSIAP_CheckEdit.Name = "uCtrl_cnxMenuLayout_UnloadSIAP_CheckEdit"
    Me.uCtrl_cnxMenuLayout_UnloadSIAP_CheckEdit.Properties.Caption = "Tambien Descargar las Pruebas Aleatorias de la Auditoria Transaccional y Banca E"& _ 
    "lectronica"
    Me.uCtrl_cnxMenuLayout_UnloadSIAP_CheckEdit.Size = New System.Drawing.Size(366, 19)
    Me.uCtrl_cnxMenuLayout_UnloadSIAP_CheckEdit.StyleController = Me.uCtrl_cnxMenuLayout
    ToolTipTitleItem1.Text = "Tambien Descargar las Pruebas Aleatorias de la Auditoria Transaccional y Banca El" & _ 
    "ectronica"
    ToolTipItem2.LeftIndent = 6
    ToolTipItem2.Text = "Porque a pesar de que las pruebas no se cargan a fondos del SIAP, algunas veces s" & _
    "i es necesario tenerlas al Menos participantes como base."
    ToolTipTitleItem2.LeftIndent = 6
    ToolTipTitleItem2.Text = "Es todo una consideracion..."
    SuperToolTip2.Items.Add(ToolTipTitleItem1)
    SuperToolTip2.Items.Add(ToolTipItem2)
    SuperToolTip2.Items.Add(ToolTipTitleItem2)
    Me.uCtrl_cnxMenuLayout_UnloadSIAP_CheckEdit.SuperTip = SuperToolTip2
    Me.uCtrl_cnxMenuLayout_UnloadSIAP_CheckEdit.TabIndex = 6
    '
    'uCtrl_cnxMenuLayout_Month2_ComboBoxEdit
    '
    Me.uCtrl_cnxMenuLayout_Month2_ComboBoxEdit.EditValue = "Enero"
    Me.uCtrl_cnxMenuLayout_Month2_ComboBoxEdit.Location = New System.Drawing.Point(186, 32)
    Me.uCtrl_cnxMenuLayout_Month2_ComboBoxEdit.MenuManager = Me.RibbonControl
    Me.uCtrl_cnxMenuLayout_Month2_ComboBoxEdit.Name = "uCtrl_cnxMenuLayout_Month2_ComboBoxEdit"
    Me.uCtrl_cnxMenuLayout_Month2_ComboBoxEdit.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)})
    Me.uCtrl_cnxMenuLayout_Month2_ComboBoxEdit.Properties.Items.AddRange(New Object() {"Enero", "Febrero", "Marzo", "Abril", "Mayo", "Junio", "Julio", "Agosto", "Septiembre", "Octubre", "Noviembre", "Diciembre"})
    Me.uCtrl_cnxMenuLayout_Month2_ComboBoxEdit.Properties.TextEditStyle = DevExpress.XtraEditors.Controls.TextEditStyles.HideTextEditor
    Me.uCtrl_cnxMenuLayout_Month2_ComboBoxEdit.Size = New System.Drawing.Size(192, 20)
    Me.uCtrl_cnxMenuLayout_Month2_ComboBoxEdit.StyleController = Me.uCtrl_cnxMenuLayout
    Me.uCtrl_cnxMenuLayout_Month2_ComboBoxEdit.TabIndex = 5
    '
    'uCtrl_cnxMenuLayout_Year2_SpinEdit
    '
    Me.uCtrl_cnxMenuLayout_Year2_SpinEdit.EditValue = New Decimal(New Integer() {2019, 0, 0, 0})
    Me.uCtrl_cnxMenuLayout_Year2_SpinEdit.Location = New System.Drawing.Point(38, 32)
    Me.uCtrl_cnxMenuLayout_Year2_SpinEdit.MenuManager = Me.RibbonControl
    Me.uCtrl_cnxMenuLayout_Year2_SpinEdit.Name = "uCtrl_cnxMenuLayout_Year2_SpinEdit"
    Me.uCtrl_cnxMenuLayout_Year2_SpinEdit.Properties.Appearance.Options.UseTextOptions = True
    Me.uCtrl_cnxMenuLayout_Year2_SpinEdit.Properties.Appearance.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Near
    Me.uCtrl_cnxMenuLayout_Year2_SpinEdit.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)})
    Me.uCtrl_cnxMenuLayout_Year2_SpinEdit.Properties.IsFloatValue = False
    Me.uCtrl_cnxMenuLayout_Year2_SpinEdit.Properties.Mask.EditMask = "N00"
    Me.uCtrl_cnxMenuLayout_Year2_SpinEdit.Properties.MaxValue = New Decimal(New Integer() {2099, 0, 0, 0})
    Me.uCtrl_cnxMenuLayout_Year2_SpinEdit.Properties.MinValue = New Decimal(New Integer() {2011, 0, 0, 0})
    Me.uCtrl_cnxMenuLayout_Year2_SpinEdit.Size = New System.Drawing.Size(118, 20)
    Me.uCtrl_cnxMenuLayout_Year2_SpinEdit.StyleController = Me.uCtrl_cnxMenuLayout
    Me.uCtrl_cnxMenuLayout_Year2_SpinEdit.TabIndex = 4
    '
    'LayoutControlGroup1
    '
    Me.LayoutControlGroup1.EnableIndentsWithoutBorders = DevExpress.Utils.DefaultBoolean.[True]
    Me.LayoutControlGroup1.GroupBordersVisible = False
    Me.LayoutControlGroup1.Items.AddRange(New DevExpress.XtraLayout.BaseLayoutItem() {Me.LayoutControlItem1, Me.LayoutControlItem2, Me.LayoutControlItem3, Me.LayoutControlItem4, Me.EmptySpaceItem2, Me.EmptySpaceItem1, Me.LayoutControlItem5, Me.LayoutControlItem6})
    Me.LayoutControlGroup1.Name = "LayoutControlGroup1"
    Me.LayoutControlGroup1.Size = New System.Drawing.Size(390, 149)
    Me.LayoutControlGroup1.TextVisible = False
    '
    'LayoutControlItem1
    '
    Me.LayoutControlItem1.Control = Me.uCtrl_cnxMenuLayout_Year2_SpinEdit
    Me.LayoutControlItem1.Location = New System.Drawing.Point(0, 20)
    Me.LayoutControlItem1.Name = "LayoutControlItem1"
    Me.LayoutControlItem1.Size = New System.Drawing.Size(148, 24)
    Me.LayoutControlItem1.Text = "Año"
    Me.LayoutControlItem1.TextSize = New System.Drawing.Size(23, 13)
    '
    'LayoutControlItem2
    '
    Me.LayoutControlItem2.Control = Me.uCtrl_cnxMenuLayout_Month2_ComboBoxEdit
    Me.LayoutControlItem2.Location = New System.Drawing.Point(148, 20)
    Me.LayoutControlItem2.Name = "LayoutControlItem2"
    Me.LayoutControlItem2.Size = New System.Drawing.Size(222, 24)
    Me.LayoutControlItem2.Text = "Mes"
    Me.LayoutControlItem2.TextSize = New System.Drawing.Size(23, 13)
    '
    'LayoutControlItem3
    '
    Me.LayoutControlItem3.Control = Me.uCtrl_cnxMenuLayout_OK2_SimpleButton
    Me.LayoutControlItem3.Location = New System.Drawing.Point(197, 103)
    Me.LayoutControlItem3.Name = "LayoutControlItem3"
    Me.LayoutControlItem3.Size = New System.Drawing.Size(83, 26)
    Me.LayoutControlItem3.TextSize = New System.Drawing.Size(0, 0)
    Me.LayoutControlItem3.TextVisible = False
    '
    'LayoutControlItem4
    '
    Me.LayoutControlItem4.Control = Me.uCtrl_cnxMenuLayout_Cancel2_SimpleButton
    Me.LayoutControlItem4.Location = New System.Drawing.Point(280, 103)
    Me.LayoutControlItem4.Name = "LayoutControlItem4"
    Me.LayoutControlItem4.Size = New System.Drawing.Size(90, 26)
    Me.LayoutControlItem4.TextSize = New System.Drawing.Size(0, 0)
    Me.LayoutControlItem4.TextVisible = False
    '
    'EmptySpaceItem2
    '
    Me.EmptySpaceItem2.AllowHotTrack = False
    Me.EmptySpaceItem2.Location = New System.Drawing.Point(0, 44)
    Me.EmptySpaceItem2.Name = "EmptySpaceItem2"
    Me.EmptySpaceItem2.Size = New System.Drawing.Size(370, 36)
    Me.EmptySpaceItem2.TextSize = New System.Drawing.Size(0, 0)
    '
    'EmptySpaceItem1
    '
    Me.EmptySpaceItem1.AllowHotTrack = False
    Me.EmptySpaceItem1.Location = New System.Drawing.Point(0, 0)
    Me.EmptySpaceItem1.Name = "EmptySpaceItem1"
    Me.EmptySpaceItem1.Size = New System.Drawing.Size(370, 20)
    Me.EmptySpaceItem1.TextSize = New System.Drawing.Size(0, 0)
    '
    'LayoutControlItem5
    '
    Me.LayoutControlItem5.Control = Me.uCtrl_cnxMenuLayout_UnloadAllData_CheckEdit
    Me.LayoutControlItem5.Location = New System.Drawing.Point(0, 103)
    Me.LayoutControlItem5.Name = "LayoutControlItem5"
    Me.LayoutControlItem5.Size = New System.Drawing.Size(197, 26)
    Me.LayoutControlItem5.TextSize = New System.Drawing.Size(0, 0)
    Me.LayoutControlItem5.TextVisible = False
    '
    'LayoutControlItem6
    '
    Me.LayoutControlItem6.Control = Me.uCtrl_cnxMenuLayout_UnloadSIAP_CheckEdit
    Me.LayoutControlItem6.Location = New System.Drawing.Point(0, 80)
    Me.LayoutControlItem6.Name = "LayoutControlItem6"
    Me.LayoutControlItem6.Size = New System.Drawing.Size(370, 23)
    Me.LayoutControlItem6.TextSize = New System.Drawing.Size(0, 0)
    Me.LayoutControlItem6.TextVisible = False
    '
    'MasterImportForm
    '
    Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
    Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
    Me.ClientSize = New System.Drawing.Size(390, 229)
    Me.DescripcionFormulario = resources.GetString("$this.DescripcionFormulario")
    Me.FechaCreacionFormulario = New Date(2019, 5, 27, 17, 54, 45, 0)
    Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
    Me.KeyPreview = True
    Me.MaximizeBox = False
    Me.Name = "MasterImportForm"
    Me.ProgramadorAutor = "C. Sup. Pablo Ibarra"
    Me.Text = "Eliminar Datos Importados de Guardata"
    CType(Me.RibbonControl, System.ComponentModel.ISupportInitialize).EndInit()
    CType(Me.ClientPanel, System.ComponentModel.ISupportInitialize).EndInit()
    Me.ClientPanel.ResumeLayout(False)
    CType(Me.GeneralSmallImageCollection, System.ComponentModel.ISupportInitialize).EndInit()
    CType(Me.RepositoryItemProgressBar1, System.ComponentModel.ISupportInitialize).EndInit()
    CType(Me.uCtrl_cnxMenuLayout, System.ComponentModel.ISupportInitialize).EndInit()
    Me.uCtrl_cnxMenuLayout.ResumeLayout(False)
    CType(Me.uCtrl_cnxMenuLayout_UnloadAllData_CheckEdit.Properties, System.ComponentModel.ISupportInitialize).EndInit()
    CType(Me.uCtrl_cnxMenuLayout_UnloadSIAP_CheckEdit.Properties, System.ComponentModel.ISupportInitialize).EndInit()
    CType(Me.uCtrl_cnxMenuLayout_Month2_ComboBoxEdit.Properties, System.ComponentModel.ISupportInitialize).EndInit()
    CType(Me.uCtrl_cnxMenuLayout_Year2_SpinEdit.Properties, System.ComponentModel.ISupportInitialize).EndInit()
    CType(Me.LayoutControlGroup1, System.ComponentModel.ISupportInitialize).EndInit()
    CType(Me.LayoutControlItem1, System.ComponentModel.ISupportInitialize).EndInit()
    CType(Me.LayoutControlItem2, System.ComponentModel.ISupportInitialize).EndInit()
    CType(Me.LayoutControlItem3, System.ComponentModel.ISupportInitialize).EndInit()
    CType(Me.LayoutControlItem4, System.ComponentModel.ISupportInitialize).EndInit()
    CType(Me.EmptySpaceItem2, System.ComponentModel.ISupportInitialize).EndInit()
    CType(Me.EmptySpaceItem1, System.ComponentModel.ISupportInitialize).EndInit()
    CType(Me.LayoutControlItem5, System.ComponentModel.ISupportInitialize).EndInit()
    CType(Me.LayoutControlItem6, System.ComponentModel.ISupportInitialize).EndInit()
    Me.ResumeLayout(False)
    Me.PerformLayout()

    End Sub
    Friend WithEvents uCtrl_cnxMenuLayout As DevExpress.XtraLayout.LayoutControl
    Friend WithEvents uCtrl_cnxMenuLayout_UnloadAllData_CheckEdit As DevExpress.XtraEditors.CheckEdit
    Friend WithEvents uCtrl_cnxMenuLayout_Month2_ComboBoxEdit As DevExpress.XtraEditors.ComboBoxEdit
    Friend WithEvents uCtrl_cnxMenuLayout_Year2_SpinEdit As DevExpress.XtraEditors.SpinEdit
    Friend WithEvents LayoutControlGroup1 As DevExpress.XtraLayout.LayoutControlGroup
    Friend WithEvents LayoutControlItem1 As DevExpress.XtraLayout.LayoutControlItem
    Friend WithEvents LayoutControlItem2 As DevExpress.XtraLayout.LayoutControlItem
    Friend WithEvents LayoutControlItem3 As DevExpress.XtraLayout.LayoutControlItem
    Friend WithEvents LayoutControlItem4 As DevExpress.XtraLayout.LayoutControlItem
    Friend WithEvents EmptySpaceItem2 As DevExpress.XtraLayout.EmptySpaceItem
    Friend WithEvents uCtrl_cnxMenuLayout_Cancel2_SimpleButton As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents LayoutControlItem5 As DevExpress.XtraLayout.LayoutControlItem
    Friend WithEvents uCtrl_cnxMenuLayout_OK2_SimpleButton As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents EmptySpaceItem1 As DevExpress.XtraLayout.EmptySpaceItem
    Friend WithEvents uCtrl_cnxMenuLayout_UnloadSIAP_CheckEdit As DevExpress.XtraEditors.CheckEdit
    Friend WithEvents LayoutControlItem6 As DevExpress.XtraLayout.LayoutControlItem
End Class
