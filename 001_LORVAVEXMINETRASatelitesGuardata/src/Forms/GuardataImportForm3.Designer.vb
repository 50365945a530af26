Namespace Forms
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class GuardataImportForm3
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
        Dim SuperToolTip1 As DevExpress.Utils.SuperToolTip = New DevExpress.Utils.SuperToolTip()
        Dim ToolTipTitleItem1 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem()
        Dim ToolTipItem1 As DevExpress.Utils.ToolTipItem = New DevExpress.Utils.ToolTipItem()
        Dim ToolTipTitleItem4 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(GuardataImportForm3))
        Dim SuperToolTip2 As DevExpress.Utils.SuperToolTip = New DevExpress.Utils.SuperToolTip()
        Dim ToolTipTitleItem2 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem()
        Dim ToolTipItem2 As DevExpress.Utils.ToolTipItem = New DevExpress.Utils.ToolTipItem()
        Dim ToolTipTitleItem3 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem()
        Me.LayoutControl1 = New DevExpress.XtraLayout.LayoutControl()
        Me.OverwriteCheckEdit = New DevExpress.XtraEditors.CheckEdit()
        Me.CancelarSimpleButton = New DevExpress.XtraEditors.SimpleButton()
        Me.ImportarSimpleButton = New DevExpress.XtraEditors.SimpleButton()
        Me.BorrarOrigenCheckEdit = New DevExpress.XtraEditors.CheckEdit()
        Me.MesComboBoxEdit = New DevExpress.XtraEditors.ComboBoxEdit()
        Me.AnioSpinEdit = New DevExpress.XtraEditors.SpinEdit()
        Me.LayoutControlGroup1 = New DevExpress.XtraLayout.LayoutControlGroup()
        Me.LayoutControlItem1 = New DevExpress.XtraLayout.LayoutControlItem()
        Me.LayoutControlItem2 = New DevExpress.XtraLayout.LayoutControlItem()
        Me.LayoutControlItem4 = New DevExpress.XtraLayout.LayoutControlItem()
        Me.LayoutControlItem5 = New DevExpress.XtraLayout.LayoutControlItem()
        Me.EmptySpaceItem2 = New DevExpress.XtraLayout.EmptySpaceItem()
        Me.EmptySpaceItem1 = New DevExpress.XtraLayout.EmptySpaceItem()
        Me.OverwriteLayoutControlItem = New DevExpress.XtraLayout.LayoutControlItem()
        Me.LayoutControlItem3 = New DevExpress.XtraLayout.LayoutControlItem()
        CType(Me.RibbonControl, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ClientPanel, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.ClientPanel.SuspendLayout()
        CType(Me.GeneralSmallImageCollection, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.RepositoryItemProgressBar1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LayoutControl1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.LayoutControl1.SuspendLayout()
        CType(Me.OverwriteCheckEdit.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.BorrarOrigenCheckEdit.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.MesComboBoxEdit.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.AnioSpinEdit.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LayoutControlGroup1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LayoutControlItem1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LayoutControlItem2, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LayoutControlItem4, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LayoutControlItem5, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.EmptySpaceItem2, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.EmptySpaceItem1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.OverwriteLayoutControlItem, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LayoutControlItem3, System.ComponentModel.ISupportInitialize).BeginInit()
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
        Me.ClientPanel.Controls.Add(Me.LayoutControl1)
        Me.ClientPanel.Location = New System.Drawing.Point(0, 49)
        Me.ClientPanel.Size = New System.Drawing.Size(390, 149)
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
        'LayoutControl1
        '
        Me.LayoutControl1.Controls.Add(Me.OverwriteCheckEdit)
        Me.LayoutControl1.Controls.Add(Me.CancelarSimpleButton)
        Me.LayoutControl1.Controls.Add(Me.ImportarSimpleButton)
        Me.LayoutControl1.Controls.Add(Me.BorrarOrigenCheckEdit)
        Me.LayoutControl1.Controls.Add(Me.MesComboBoxEdit)
        Me.LayoutControl1.Controls.Add(Me.AnioSpinEdit)
        Me.LayoutControl1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.LayoutControl1.Location = New System.Drawing.Point(0, 0)
        Me.LayoutControl1.Name = "LayoutControl1"
        Me.LayoutControl1.OptionsView.UseDefaultDragAndDropRendering = False
        Me.LayoutControl1.Root = Me.LayoutControlGroup1
        Me.LayoutControl1.Size = New System.Drawing.Size(390, 149)
        Me.LayoutControl1.TabIndex = 0
        Me.LayoutControl1.Text = "LayoutControl1"
        '
        'OverwriteCheckEdit
        '
        Me.OverwriteCheckEdit.Location = New System.Drawing.Point(12, 115)
        Me.OverwriteCheckEdit.MenuManager = Me.RibbonControl
        Me.OverwriteCheckEdit.Name = "OverwriteCheckEdit"
        Me.OverwriteCheckEdit.Properties.Caption = "Sobrescribir comprobantes"
        Me.OverwriteCheckEdit.Size = New System.Drawing.Size(193, 19)
        Me.OverwriteCheckEdit.StyleController = Me.LayoutControl1
        ToolTipTitleItem1.Text = "Sobrescribir comprobantes"
        ToolTipItem1.LeftIndent = 6
        ToolTipItem1.Text = "Si selecciona esta opción, al realizar la importación de comprobantes se sobrescr" &
    "ibirán los existentes."
        ToolTipTitleItem4.LeftIndent = 6
        ToolTipTitleItem4.Text = "RalleNia"
        SuperToolTip1.Items.Add(ToolTipTitleItem1)
        SuperToolTip1.Items.Add(ToolTipItem1)
        SuperToolTip1.Items.Add(ToolTipTitleItem4)
        Me.OverwriteCheckEdit.SuperTip = SuperToolTip1
        Me.OverwriteCheckEdit.TabIndex = 9
        '
        'CancelarSimpleButton
        '
        Me.CancelarSimpleButton.Enabled = False
        Me.CancelarSimpleButton.ImageOptions.Image = CType(resources.GetObject("CancelarSimpleButton.ImageOptions.Image"), System.Drawing.Image)
        Me.CancelarSimpleButton.Location = New System.Drawing.Point(292, 115)
        Me.CancelarSimpleButton.Name = "CancelarSimpleButton"
        Me.CancelarSimpleButton.Size = New System.Drawing.Size(86, 22)
        Me.CancelarSimpleButton.StyleController = Me.LayoutControl1
        Me.CancelarSimpleButton.TabIndex = 8
        Me.CancelarSimpleButton.Text = "Cancelar"
        '
        'ImportarSimpleButton
        '
        Me.ImportarSimpleButton.ImageOptions.Image = CType(resources.GetObject("ImportarSimpleButton.ImageOptions.Image"), System.Drawing.Image)
        Me.ImportarSimpleButton.Location = New System.Drawing.Point(209, 115)
        Me.ImportarSimpleButton.Name = "ImportarSimpleButton"
        Me.ImportarSimpleButton.Size = New System.Drawing.Size(79, 22)
        Me.ImportarSimpleButton.StyleController = Me.LayoutControl1
        Me.ImportarSimpleButton.TabIndex = 7
        Me.ImportarSimpleButton.Text = "Importar"
        '
        'BorrarOrigenCheckEdit
        '
        Me.BorrarOrigenCheckEdit.Location = New System.Drawing.Point(12, 92)
        Me.BorrarOrigenCheckEdit.MenuManager = Me.RibbonControl
        Me.BorrarOrigenCheckEdit.Name = "BorrarOrigenCheckEdit"
        Me.BorrarOrigenCheckEdit.Properties.Caption = "Borrar del origen"
        Me.BorrarOrigenCheckEdit.Size = New System.Drawing.Size(366, 19)
        Me.BorrarOrigenCheckEdit.StyleController = Me.LayoutControl1
        ToolTipTitleItem2.Text = "Borrar del origen"
        ToolTipItem2.LeftIndent = 6
        ToolTipItem2.Text = "Si marca esta opción se borrará el contenido del mes y año seleccionado de la bas" &
    "e de datos intermedia."
        ToolTipTitleItem3.LeftIndent = 6
        ToolTipTitleItem3.Text = "RalleNia"
        SuperToolTip2.Items.Add(ToolTipTitleItem2)
        SuperToolTip2.Items.Add(ToolTipItem2)
        SuperToolTip2.Items.Add(ToolTipTitleItem3)
        Me.BorrarOrigenCheckEdit.SuperTip = SuperToolTip2
        Me.BorrarOrigenCheckEdit.TabIndex = 6
        '
        'MesComboBoxEdit
        '
        Me.MesComboBoxEdit.EditValue = "Enero"
        Me.MesComboBoxEdit.Location = New System.Drawing.Point(186, 32)
        Me.MesComboBoxEdit.MenuManager = Me.RibbonControl
        Me.MesComboBoxEdit.Name = "MesComboBoxEdit"
        Me.MesComboBoxEdit.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)})
        Me.MesComboBoxEdit.Properties.Items.AddRange(New Object() {"Enero", "Febrero", "Marzo", "Abril", "Mayo", "Junio", "Julio", "Agosto", "Septiembre", "Octubre", "Noviembre", "Diciembre"})
        Me.MesComboBoxEdit.Properties.TextEditStyle = DevExpress.XtraEditors.Controls.TextEditStyles.HideTextEditor
        Me.MesComboBoxEdit.Size = New System.Drawing.Size(192, 20)
        Me.MesComboBoxEdit.StyleController = Me.LayoutControl1
        Me.MesComboBoxEdit.TabIndex = 5
        '
        'AnioSpinEdit
        '
        Me.AnioSpinEdit.EditValue = New Decimal(New Integer() {2019, 0, 0, 0})
        Me.AnioSpinEdit.Location = New System.Drawing.Point(38, 32)
        Me.AnioSpinEdit.MenuManager = Me.RibbonControl
        Me.AnioSpinEdit.Name = "AnioSpinEdit"
        Me.AnioSpinEdit.Properties.Appearance.Options.UseTextOptions = True
        Me.AnioSpinEdit.Properties.Appearance.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Near
        Me.AnioSpinEdit.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)})
        Me.AnioSpinEdit.Properties.IsFloatValue = False
        Me.AnioSpinEdit.Properties.Mask.EditMask = "d"
        Me.AnioSpinEdit.Properties.MaxValue = New Decimal(New Integer() {2099, 0, 0, 0})
        Me.AnioSpinEdit.Properties.MinValue = New Decimal(New Integer() {2011, 0, 0, 0})
        Me.AnioSpinEdit.Size = New System.Drawing.Size(118, 20)
        Me.AnioSpinEdit.StyleController = Me.LayoutControl1
        Me.AnioSpinEdit.TabIndex = 4
        '
        'LayoutControlGroup1
        '
        Me.LayoutControlGroup1.EnableIndentsWithoutBorders = DevExpress.Utils.DefaultBoolean.[True]
        Me.LayoutControlGroup1.GroupBordersVisible = False
        Me.LayoutControlGroup1.Items.AddRange(New DevExpress.XtraLayout.BaseLayoutItem() {Me.LayoutControlItem1, Me.LayoutControlItem2, Me.LayoutControlItem4, Me.LayoutControlItem5, Me.EmptySpaceItem2, Me.EmptySpaceItem1, Me.OverwriteLayoutControlItem, Me.LayoutControlItem3})
        Me.LayoutControlGroup1.Name = "LayoutControlGroup1"
        Me.LayoutControlGroup1.Size = New System.Drawing.Size(390, 149)
        Me.LayoutControlGroup1.TextVisible = False
        '
        'LayoutControlItem1
        '
        Me.LayoutControlItem1.Control = Me.AnioSpinEdit
        Me.LayoutControlItem1.Location = New System.Drawing.Point(0, 20)
        Me.LayoutControlItem1.Name = "LayoutControlItem1"
        Me.LayoutControlItem1.Size = New System.Drawing.Size(148, 24)
        Me.LayoutControlItem1.Text = "Año:"
        Me.LayoutControlItem1.TextSize = New System.Drawing.Size(23, 13)
        '
        'LayoutControlItem2
        '
        Me.LayoutControlItem2.Control = Me.MesComboBoxEdit
        Me.LayoutControlItem2.Location = New System.Drawing.Point(148, 20)
        Me.LayoutControlItem2.Name = "LayoutControlItem2"
        Me.LayoutControlItem2.Size = New System.Drawing.Size(222, 24)
        Me.LayoutControlItem2.Text = "Mes:"
        Me.LayoutControlItem2.TextSize = New System.Drawing.Size(23, 13)
        '
        'LayoutControlItem4
        '
        Me.LayoutControlItem4.Control = Me.ImportarSimpleButton
        Me.LayoutControlItem4.Location = New System.Drawing.Point(197, 103)
        Me.LayoutControlItem4.Name = "LayoutControlItem4"
        Me.LayoutControlItem4.Size = New System.Drawing.Size(83, 26)
        Me.LayoutControlItem4.TextSize = New System.Drawing.Size(0, 0)
        Me.LayoutControlItem4.TextVisible = False
        '
        'LayoutControlItem5
        '
        Me.LayoutControlItem5.Control = Me.CancelarSimpleButton
        Me.LayoutControlItem5.Location = New System.Drawing.Point(280, 103)
        Me.LayoutControlItem5.Name = "LayoutControlItem5"
        Me.LayoutControlItem5.Size = New System.Drawing.Size(90, 26)
        Me.LayoutControlItem5.TextSize = New System.Drawing.Size(0, 0)
        Me.LayoutControlItem5.TextVisible = False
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
        'OverwriteLayoutControlItem
        '
        Me.OverwriteLayoutControlItem.Control = Me.OverwriteCheckEdit
        Me.OverwriteLayoutControlItem.Location = New System.Drawing.Point(0, 103)
        Me.OverwriteLayoutControlItem.Name = "OverwriteLayoutControlItem"
        Me.OverwriteLayoutControlItem.Size = New System.Drawing.Size(197, 26)
        Me.OverwriteLayoutControlItem.TextSize = New System.Drawing.Size(0, 0)
        Me.OverwriteLayoutControlItem.TextVisible = False
        '
        'LayoutControlItem3
        '
        Me.LayoutControlItem3.Control = Me.BorrarOrigenCheckEdit
        Me.LayoutControlItem3.Location = New System.Drawing.Point(0, 80)
        Me.LayoutControlItem3.Name = "LayoutControlItem3"
        Me.LayoutControlItem3.Size = New System.Drawing.Size(370, 23)
        Me.LayoutControlItem3.TextSize = New System.Drawing.Size(0, 0)
        Me.LayoutControlItem3.TextVisible = False
        '
        'GuardataImportForm3
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(390, 229)
        Me.DescripcionFormulario = resources.GetString("$this.DescripcionFormulario")
        Me.FechaCreacionFormulario = New Date(2019, 5, 27, 17, 54, 45, 0)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.KeyPreview = True
        Me.MaximizeBox = False
        Me.Name = "xSYSALIX430010"
        Me.ProgramadorAutor = "Ing. Juan Pérez López"
        Me.Text = "IMPORTACIÓN A GUARDATA"
        CType(Me.RibbonControl, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ClientPanel, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ClientPanel.ResumeLayout(False)
        CType(Me.GeneralSmallImageCollection, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.RepositoryItemProgressBar1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LayoutControl1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.LayoutControl1.ResumeLayout(False)
        CType(Me.OverwriteCheckEdit.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.BorrarOrigenCheckEdit.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.MesComboBoxEdit.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.AnioSpinEdit.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LayoutControlGroup1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LayoutControlItem1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LayoutControlItem2, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LayoutControlItem4, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LayoutControlItem5, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.EmptySpaceItem2, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.EmptySpaceItem1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.OverwriteLayoutControlItem, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LayoutControlItem3, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents LayoutControl1 As DevExpress.XtraLayout.LayoutControl
    Friend WithEvents BorrarOrigenCheckEdit As DevExpress.XtraEditors.CheckEdit
    Friend WithEvents MesComboBoxEdit As DevExpress.XtraEditors.ComboBoxEdit
    Friend WithEvents AnioSpinEdit As DevExpress.XtraEditors.SpinEdit
    Friend WithEvents LayoutControlGroup1 As DevExpress.XtraLayout.LayoutControlGroup
    Friend WithEvents LayoutControlItem1 As DevExpress.XtraLayout.LayoutControlItem
    Friend WithEvents LayoutControlItem3 As DevExpress.XtraLayout.LayoutControlItem
    Friend WithEvents LayoutControlItem2 As DevExpress.XtraLayout.LayoutControlItem
    Friend WithEvents EmptySpaceItem1 As DevExpress.XtraLayout.EmptySpaceItem
    Friend WithEvents ImportarSimpleButton As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents LayoutControlItem4 As DevExpress.XtraLayout.LayoutControlItem
    Friend WithEvents CancelarSimpleButton As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents LayoutControlItem5 As DevExpress.XtraLayout.LayoutControlItem
    Friend WithEvents EmptySpaceItem2 As DevExpress.XtraLayout.EmptySpaceItem
    Friend WithEvents OverwriteCheckEdit As DevExpress.XtraEditors.CheckEdit
    Friend WithEvents OverwriteLayoutControlItem As DevExpress.XtraLayout.LayoutControlItem
End Class
End Namespace
