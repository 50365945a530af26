Namespace Forms.Generic
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class xFrmSimpleNumericEditor
    Inherits DevExpress.XtraEditors.XtraForm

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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(xFrmSimpleNumericEditor))
        Me.LabelControl = New DevExpress.XtraEditors.LabelControl()
        Me.InstructionsLabelControl = New DevExpress.XtraEditors.LabelControl()
        Me.btnAceptar = New DevExpress.XtraEditors.SimpleButton()
        Me.ImageCollection1 = New DevExpress.Utils.ImageCollection()
        Me.btnCancelar = New DevExpress.XtraEditors.SimpleButton()
        Me.EditorSpinEdit = New DevExpress.XtraEditors.SpinEdit()
        CType(Me.ImageCollection1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.EditorSpinEdit.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'LabelControl
        '
        Me.LabelControl.Appearance.Font = New System.Drawing.Font(p.a(-154763402), 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelControl.Location = New System.Drawing.Point(20, 85)
        Me.LabelControl.Name = p.a(-154777568)
        Me.LabelControl.Size = New System.Drawing.Size(78, 19)
        Me.LabelControl.TabIndex = 19
        Me.LabelControl.Text = p.a(-154777579)
        '
        'InstructionsLabelControl
        '
        Me.InstructionsLabelControl.Appearance.Font = New System.Drawing.Font(p.a(-154763402), 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.InstructionsLabelControl.Appearance.TextOptions.VAlignment = DevExpress.Utils.VertAlignment.Top
        Me.InstructionsLabelControl.Appearance.TextOptions.WordWrap = DevExpress.Utils.WordWrap.NoWrap
        Me.InstructionsLabelControl.AutoSizeMode = DevExpress.XtraEditors.LabelAutoSizeMode.None
        Me.InstructionsLabelControl.Location = New System.Drawing.Point(12, 12)
        Me.InstructionsLabelControl.Name = p.a(-154777598)
        Me.InstructionsLabelControl.Size = New System.Drawing.Size(283, 61)
        Me.InstructionsLabelControl.TabIndex = 16
        Me.InstructionsLabelControl.Text = p.a(-154777501)
        '
        'btnAceptar
        '
        Me.btnAceptar.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnAceptar.ImageIndex = 1
        Me.btnAceptar.ImageList = Me.ImageCollection1
        Me.btnAceptar.Location = New System.Drawing.Point(200, 124)
        Me.btnAceptar.Name = p.a(-154777362)
        Me.btnAceptar.Size = New System.Drawing.Size(86, 28)
        Me.btnAceptar.TabIndex = 18
        Me.btnAceptar.Text = p.a(-154778165)
        '
        'ImageCollection1
        '
        Me.ImageCollection1.ImageStream = CType(resources.GetObject(p.a(-154777399)), DevExpress.Utils.ImageCollectionStreamer)
        Me.ImageCollection1.Images.SetKeyName(0, p.a(-154781906))
        Me.ImageCollection1.Images.SetKeyName(1, p.a(-154781943))
        '
        'btnCancelar
        '
        Me.btnCancelar.ImageIndex = 0
        Me.btnCancelar.ImageList = Me.ImageCollection1
        Me.btnCancelar.Location = New System.Drawing.Point(108, 124)
        Me.btnCancelar.Name = p.a(-154781837)
        Me.btnCancelar.Size = New System.Drawing.Size(86, 28)
        Me.btnCancelar.TabIndex = 17
        Me.btnCancelar.Text = p.a(-154778581)
        '
        'EditorSpinEdit
        '
        Me.EditorSpinEdit.EditValue = New Decimal(New Integer() {0, 0, 0, 0})
        Me.EditorSpinEdit.Location = New System.Drawing.Point(108, 85)
        Me.EditorSpinEdit.Name = p.a(-154782023)
        Me.EditorSpinEdit.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton()})
        Me.EditorSpinEdit.Size = New System.Drawing.Size(178, 20)
        Me.EditorSpinEdit.TabIndex = 20
        '
        'xFrmSimpleNumericEditor
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(316, 170)
        Me.Controls.Add(Me.EditorSpinEdit)
        Me.Controls.Add(Me.LabelControl)
        Me.Controls.Add(Me.InstructionsLabelControl)
        Me.Controls.Add(Me.btnAceptar)
        Me.Controls.Add(Me.btnCancelar)
        Me.Icon = CType(resources.GetObject(p.a(-154777853)), System.Drawing.Icon)
        Me.Name = p.a(-154782036)
        Me.Text = p.a(-154781783)
        CType(Me.ImageCollection1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.EditorSpinEdit.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents btnAceptar As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents btnCancelar As DevExpress.XtraEditors.SimpleButton
    Public WithEvents LabelControl As DevExpress.XtraEditors.LabelControl
    Public WithEvents InstructionsLabelControl As DevExpress.XtraEditors.LabelControl
    Friend WithEvents ImageCollection1 As DevExpress.Utils.ImageCollection
    Public WithEvents EditorSpinEdit As DevExpress.XtraEditors.SpinEdit
End Class
End Namespace
