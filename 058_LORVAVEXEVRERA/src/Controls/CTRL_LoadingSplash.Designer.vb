Namespace Controls
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class CTRL_LoadingSplash
    Inherits System.Windows.Forms.UserControl

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.ContainerPrincipal = New DevExpress.XtraLayout.LayoutControl()
        Me.LabelDescription = New DevExpress.XtraEditors.LabelControl()
        Me.LabelCaption = New DevExpress.XtraEditors.LabelControl()
        Me.ProgressPanel = New DevExpress.XtraWaitForm.ProgressPanel()
        Me.MarqueeProgressBar = New DevExpress.XtraEditors.MarqueeProgressBarControl()
        Me.ProgressBarControl = New DevExpress.XtraEditors.ProgressBarControl()
        Me.LayoutControlGroup = New DevExpress.XtraLayout.LayoutControlGroup()
        Me.EmptySpaceItemTop = New DevExpress.XtraLayout.EmptySpaceItem()
        Me.LayoutControlProgress = New DevExpress.XtraLayout.LayoutControlItem()
        Me.LayoutControlMarquee = New DevExpress.XtraLayout.LayoutControlItem()
        Me.LayoutControlItemPanel = New DevExpress.XtraLayout.LayoutControlItem()
        Me.EmptySpaceItemBottom = New DevExpress.XtraLayout.EmptySpaceItem()
        Me.LayoutControlItemText = New DevExpress.XtraLayout.LayoutControlItem()
        Me.LayoutControlItem1 = New DevExpress.XtraLayout.LayoutControlItem()
        CType(Me.ContainerPrincipal, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.ContainerPrincipal.SuspendLayout()
        CType(Me.MarqueeProgressBar.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ProgressBarControl.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LayoutControlGroup, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.EmptySpaceItemTop, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LayoutControlProgress, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LayoutControlMarquee, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LayoutControlItemPanel, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.EmptySpaceItemBottom, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LayoutControlItemText, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LayoutControlItem1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'ContainerPrincipal
        '
        Me.ContainerPrincipal.AutoScroll = False
        Me.ContainerPrincipal.BackColor = System.Drawing.Color.Transparent
        Me.ContainerPrincipal.Controls.Add(Me.LabelDescription)
        Me.ContainerPrincipal.Controls.Add(Me.LabelCaption)
        Me.ContainerPrincipal.Controls.Add(Me.ProgressPanel)
        Me.ContainerPrincipal.Controls.Add(Me.MarqueeProgressBar)
        Me.ContainerPrincipal.Controls.Add(Me.ProgressBarControl)
        Me.ContainerPrincipal.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ContainerPrincipal.Location = New System.Drawing.Point(0, 0)
        Me.ContainerPrincipal.Name = ""
        Me.ContainerPrincipal.OptionsView.ItemBorderColor = System.Drawing.Color.Transparent
        Me.ContainerPrincipal.OptionsView.UseDefaultDragAndDropRendering = False
        Me.ContainerPrincipal.Root = Me.LayoutControlGroup
        Me.ContainerPrincipal.Size = New System.Drawing.Size(300, 80)
        Me.ContainerPrincipal.TabIndex = 0
        Me.ContainerPrincipal.Text = ""
        '
        'LabelDescription
        '
        Me.LabelDescription.AutoEllipsis = True
        Me.LabelDescription.AutoSizeMode = DevExpress.XtraEditors.LabelAutoSizeMode.None
        Me.LabelDescription.Location = New System.Drawing.Point(60, 41)
        Me.LabelDescription.Name = ""
        Me.LabelDescription.ShowToolTips = False
        Me.LabelDescription.Size = New System.Drawing.Size(232, 13)
        Me.LabelDescription.StyleController = Me.ContainerPrincipal
        Me.LabelDescription.TabIndex = 9
        Me.LabelDescription.Text = ""
        '
        'LabelCaption
        '
        Me.LabelCaption.Appearance.Font = New System.Drawing.Font("", 12.0!)
        Me.LabelCaption.Appearance.Options.UseFont = True
        Me.LabelCaption.AutoEllipsis = True
        Me.LabelCaption.AutoSizeMode = DevExpress.XtraEditors.LabelAutoSizeMode.None
        Me.LabelCaption.Location = New System.Drawing.Point(60, 18)
        Me.LabelCaption.Name = ""
        Me.LabelCaption.ShowToolTips = False
        Me.LabelCaption.Size = New System.Drawing.Size(232, 19)
        Me.LabelCaption.StyleController = Me.ContainerPrincipal
        Me.LabelCaption.TabIndex = 8
        Me.LabelCaption.Text = ""
        '
        'ProgressPanel
        '
        Me.ProgressPanel.Appearance.BackColor = System.Drawing.Color.Transparent
        Me.ProgressPanel.Appearance.Options.UseBackColor = True
        Me.ProgressPanel.AutoHeight = True
        Me.ProgressPanel.BarAnimationElementThickness = 2
        Me.ProgressPanel.Location = New System.Drawing.Point(7, 22)
        Me.ProgressPanel.Name = ""
        Me.ProgressPanel.ShowCaption = False
        Me.ProgressPanel.ShowDescription = False
        Me.ProgressPanel.ShowToolTips = False
        Me.ProgressPanel.Size = New System.Drawing.Size(50, 35)
        Me.ProgressPanel.StyleController = Me.ContainerPrincipal
        Me.ProgressPanel.TabIndex = 7
        Me.ProgressPanel.Text = ""
        '
        'MarqueeProgressBar
        '
        Me.MarqueeProgressBar.EditValue = 0
        Me.MarqueeProgressBar.Location = New System.Drawing.Point(60, 88)
        Me.MarqueeProgressBar.Name = ""
        Me.MarqueeProgressBar.ShowToolTips = False
        Me.MarqueeProgressBar.Size = New System.Drawing.Size(232, 14)
        Me.MarqueeProgressBar.StyleController = Me.ContainerPrincipal
        Me.MarqueeProgressBar.TabIndex = 6
        '
        'ProgressBarControl
        '
        Me.ProgressBarControl.Location = New System.Drawing.Point(60, 68)
        Me.ProgressBarControl.Name = ""
        Me.ProgressBarControl.Properties.ShowTitle = True
        Me.ProgressBarControl.ShowToolTips = False
        Me.ProgressBarControl.Size = New System.Drawing.Size(232, 16)
        Me.ProgressBarControl.StyleController = Me.ContainerPrincipal
        Me.ProgressBarControl.TabIndex = 5
        '
        'LayoutControlGroup
        '
        Me.LayoutControlGroup.Items.AddRange(New DevExpress.XtraLayout.BaseLayoutItem() {Me.EmptySpaceItemTop, Me.LayoutControlProgress, Me.LayoutControlMarquee, Me.LayoutControlItemPanel, Me.EmptySpaceItemBottom, Me.LayoutControlItemText, Me.LayoutControlItem1})
        Me.LayoutControlGroup.Name = ""
        Me.LayoutControlGroup.Padding = New DevExpress.XtraLayout.Utils.Padding(5, 5, 5, 5)
        Me.LayoutControlGroup.Size = New System.Drawing.Size(300, 110)
        Me.LayoutControlGroup.TextVisible = False
        '
        'EmptySpaceItemTop
        '
        Me.EmptySpaceItemTop.AllowHotTrack = False
        Me.EmptySpaceItemTop.Location = New System.Drawing.Point(52, 0)
        Me.EmptySpaceItemTop.MinSize = New System.Drawing.Size(10, 10)
        Me.EmptySpaceItemTop.Name = ""
        Me.EmptySpaceItemTop.Size = New System.Drawing.Size(236, 10)
        Me.EmptySpaceItemTop.SizeConstraintsType = DevExpress.XtraLayout.SizeConstraintsType.Custom
        Me.EmptySpaceItemTop.TextSize = New System.Drawing.Size(0, 0)
        '
        'LayoutControlProgress
        '
        Me.LayoutControlProgress.Control = Me.ProgressBarControl
        Me.LayoutControlProgress.Location = New System.Drawing.Point(52, 60)
        Me.LayoutControlProgress.Name = ""
        Me.LayoutControlProgress.Size = New System.Drawing.Size(236, 20)
        Me.LayoutControlProgress.TextSize = New System.Drawing.Size(0, 0)
        Me.LayoutControlProgress.TextVisible = False
        Me.LayoutControlProgress.Visibility = DevExpress.XtraLayout.Utils.LayoutVisibility.Never
        '
        'LayoutControlMarquee
        '
        Me.LayoutControlMarquee.Control = Me.MarqueeProgressBar
        Me.LayoutControlMarquee.Location = New System.Drawing.Point(52, 80)
        Me.LayoutControlMarquee.Name = ""
        Me.LayoutControlMarquee.Size = New System.Drawing.Size(236, 18)
        Me.LayoutControlMarquee.TextSize = New System.Drawing.Size(0, 0)
        Me.LayoutControlMarquee.TextVisible = False
        Me.LayoutControlMarquee.Visibility = DevExpress.XtraLayout.Utils.LayoutVisibility.Never
        '
        'LayoutControlItemPanel
        '
        Me.LayoutControlItemPanel.Control = Me.ProgressPanel
        Me.LayoutControlItemPanel.Location = New System.Drawing.Point(0, 0)
        Me.LayoutControlItemPanel.Name = ""
        Me.LayoutControlItemPanel.Padding = New DevExpress.XtraLayout.Utils.Padding(1, 1, 16, 1)
        Me.LayoutControlItemPanel.Size = New System.Drawing.Size(52, 98)
        Me.LayoutControlItemPanel.TextSize = New System.Drawing.Size(0, 0)
        Me.LayoutControlItemPanel.TextVisible = False
        '
        'EmptySpaceItemBottom
        '
        Me.EmptySpaceItemBottom.AllowHotTrack = False
        Me.EmptySpaceItemBottom.Location = New System.Drawing.Point(52, 50)
        Me.EmptySpaceItemBottom.Name = ""
        Me.EmptySpaceItemBottom.Size = New System.Drawing.Size(236, 10)
        Me.EmptySpaceItemBottom.TextSize = New System.Drawing.Size(0, 0)
        '
        'LayoutControlItemText
        '
        Me.LayoutControlItemText.Control = Me.LabelCaption
        Me.LayoutControlItemText.Location = New System.Drawing.Point(52, 10)
        Me.LayoutControlItemText.Name = ""
        Me.LayoutControlItemText.Size = New System.Drawing.Size(236, 23)
        Me.LayoutControlItemText.TextSize = New System.Drawing.Size(0, 0)
        Me.LayoutControlItemText.TextVisible = False
        '
        'LayoutControlItem1
        '
        Me.LayoutControlItem1.Control = Me.LabelDescription
        Me.LayoutControlItem1.Location = New System.Drawing.Point(52, 33)
        Me.LayoutControlItem1.Name = ""
        Me.LayoutControlItem1.Size = New System.Drawing.Size(236, 17)
        Me.LayoutControlItem1.TextSize = New System.Drawing.Size(0, 0)
        Me.LayoutControlItem1.TextVisible = False
        '
        'CTRL_LoadingSplash
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.FromArgb(200, 200, 255)
        Me.Controls.Add(Me.ContainerPrincipal)
        Me.Name = ""
        Me.Size = New System.Drawing.Size(300, 80)
        CType(Me.ContainerPrincipal, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ContainerPrincipal.ResumeLayout(False)
        CType(Me.MarqueeProgressBar.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ProgressBarControl.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LayoutControlGroup, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.EmptySpaceItemTop, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LayoutControlProgress, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LayoutControlMarquee, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LayoutControlItemPanel, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.EmptySpaceItemBottom, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LayoutControlItemText, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LayoutControlItem1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

    Private WithEvents ProgressPanel As DevExpress.XtraWaitForm.ProgressPanel
    Private WithEvents LayoutControlGroup As DevExpress.XtraLayout.LayoutControlGroup
    Private WithEvents EmptySpaceItemTop As DevExpress.XtraLayout.EmptySpaceItem
    Private WithEvents EmptySpaceItemBottom As DevExpress.XtraLayout.EmptySpaceItem
    Private WithEvents MarqueeProgressBar As DevExpress.XtraEditors.MarqueeProgressBarControl
    Private WithEvents LayoutControlProgress As DevExpress.XtraLayout.LayoutControlItem
    Private WithEvents ContainerPrincipal As DevExpress.XtraLayout.LayoutControl
    Private WithEvents LayoutControlItemPanel As DevExpress.XtraLayout.LayoutControlItem
    Private WithEvents LayoutControlMarquee As DevExpress.XtraLayout.LayoutControlItem
    Private WithEvents LayoutControlItemText As DevExpress.XtraLayout.LayoutControlItem
    Private WithEvents LayoutControlItem1 As DevExpress.XtraLayout.LayoutControlItem
    Private WithEvents LabelDescription As DevExpress.XtraEditors.LabelControl
    Private WithEvents LabelCaption As DevExpress.XtraEditors.LabelControl
    Private WithEvents ProgressBarControl As DevExpress.XtraEditors.ProgressBarControl
End Class
End Namespace
