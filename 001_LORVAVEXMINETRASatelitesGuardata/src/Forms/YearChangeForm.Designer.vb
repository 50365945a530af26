Namespace Forms
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class YearChangeForm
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(YearChangeForm))
        Me.MonthComboBoxEdit = New DevExpress.XtraEditors.ComboBoxEdit()
        Me.LabelControl2 = New DevExpress.XtraEditors.LabelControl()
        Me.LabelControl1 = New DevExpress.XtraEditors.LabelControl()
        Me.AnioSpinEdit = New DevExpress.XtraEditors.SpinEdit()
        Me.AceptSimpleButton = New DevExpress.XtraEditors.SimpleButton()
        Me.CancelSimpleButton = New DevExpress.XtraEditors.SimpleButton()
        CType(Me.RibbonControl, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ClientPanel, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.ClientPanel.SuspendLayout()
        CType(Me.GeneralSmallImageCollection, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.RepositoryItemProgressBar1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.MonthComboBoxEdit.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.AnioSpinEdit.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'RibbonControl
        '
        '
        'YearChangeForm.RibbonControl.ExpandCollapseItem
        '
        Me.RibbonControl.ExpandCollapseItem.Id = 0
        Me.RibbonControl.Size = New System.Drawing.Size(469, 49)
        Me.RibbonControl.Toolbar.ShowCustomizeItem = False
        '
        'ClientPanel
        '
        Me.ClientPanel.Controls.Add(Me.CancelSimpleButton)
        Me.ClientPanel.Controls.Add(Me.AceptSimpleButton)
        Me.ClientPanel.Controls.Add(Me.MonthComboBoxEdit)
        Me.ClientPanel.Controls.Add(Me.LabelControl2)
        Me.ClientPanel.Controls.Add(Me.LabelControl1)
        Me.ClientPanel.Controls.Add(Me.AnioSpinEdit)
        Me.ClientPanel.Location = New System.Drawing.Point(0, 49)
        Me.ClientPanel.Size = New System.Drawing.Size(469, 220)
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
        'MonthComboBoxEdit
        '
        Me.MonthComboBoxEdit.Location = New System.Drawing.Point(120, 72)
        Me.MonthComboBoxEdit.MenuManager = Me.RibbonControl
        Me.MonthComboBoxEdit.Name = "MonthComboBoxEdit"
        Me.MonthComboBoxEdit.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)})
        Me.MonthComboBoxEdit.Properties.Items.AddRange(New Object() {"Enero", "Febrero", "Marzo", "Abril", "Mayo", "Junio", "Julio", "Agosto", "Septiembre", "Octubre", "Noviembre", "Diciembre"})
        Me.MonthComboBoxEdit.Size = New System.Drawing.Size(100, 20)
        Me.MonthComboBoxEdit.TabIndex = 16
        '
        'LabelControl2
        '
        Me.LabelControl2.Location = New System.Drawing.Point(91, 75)
        Me.LabelControl2.Name = "LabelControl2"
        Me.LabelControl2.Size = New System.Drawing.Size(23, 13)
        Me.LabelControl2.TabIndex = 15
        Me.LabelControl2.Text = "Mes:"
        '
        'LabelControl1
        '
        Me.LabelControl1.Location = New System.Drawing.Point(234, 75)
        Me.LabelControl1.Name = "LabelControl1"
        Me.LabelControl1.Size = New System.Drawing.Size(23, 13)
        Me.LabelControl1.TabIndex = 14
        Me.LabelControl1.Text = "Año:"
        '
        'AnioSpinEdit
        '
        Me.AnioSpinEdit.EditValue = New Decimal(New Integer() {0, 0, 0, 0})
        Me.AnioSpinEdit.Location = New System.Drawing.Point(266, 72)
        Me.AnioSpinEdit.MenuManager = Me.RibbonControl
        Me.AnioSpinEdit.Name = "AnioSpinEdit"
        Me.AnioSpinEdit.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton()})
        Me.AnioSpinEdit.Properties.DisplayFormat.FormatString = "F0"
        Me.AnioSpinEdit.Properties.DisplayFormat.FormatType = DevExpress.Utils.FormatType.Numeric
        Me.AnioSpinEdit.Properties.IsFloatValue = False
        Me.AnioSpinEdit.Properties.Mask.EditMask = "F00"
        Me.AnioSpinEdit.Size = New System.Drawing.Size(100, 20)
        Me.AnioSpinEdit.TabIndex = 13
        '
        'AceptSimpleButton
        '
        Me.AceptSimpleButton.Image = My.Resources.Resources.Symbol_Check
        Me.AceptSimpleButton.Location = New System.Drawing.Point(151, 152)
        Me.AceptSimpleButton.Name = "AceptSimpleButton"
        Me.AceptSimpleButton.Size = New System.Drawing.Size(75, 23)
        Me.AceptSimpleButton.TabIndex = 17
        Me.AceptSimpleButton.Text = "Aceptar"
        '
        'CancelSimpleButton
        '
        Me.CancelSimpleButton.Image = My.Resources.Resources.Symbol_Delete_12x12
        Me.CancelSimpleButton.Location = New System.Drawing.Point(240, 152)
        Me.CancelSimpleButton.Name = "CancelSimpleButton"
        Me.CancelSimpleButton.Size = New System.Drawing.Size(75, 23)
        Me.CancelSimpleButton.TabIndex = 17
        Me.CancelSimpleButton.Text = "Cancelar"
        '
        'YearChangeForm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(469, 300)
        Me.MaximumSize = New System.Drawing.Size(479, 301)
        Me.MinimumSize = New System.Drawing.Size(479, 301)
        Me.Name = "YearChangeForm"
        Me.Text = "Seleccionar Mes y Año"
        CType(Me.RibbonControl, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ClientPanel, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ClientPanel.ResumeLayout(False)
        Me.ClientPanel.PerformLayout()
        CType(Me.GeneralSmallImageCollection, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.RepositoryItemProgressBar1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.MonthComboBoxEdit.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.AnioSpinEdit.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents MonthComboBoxEdit As DevExpress.XtraEditors.ComboBoxEdit
    Friend WithEvents LabelControl2 As DevExpress.XtraEditors.LabelControl
    Friend WithEvents LabelControl1 As DevExpress.XtraEditors.LabelControl
    Friend WithEvents AnioSpinEdit As DevExpress.XtraEditors.SpinEdit
    Friend WithEvents CancelSimpleButton As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents AceptSimpleButton As DevExpress.XtraEditors.SimpleButton
End Class
End Namespace
