<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial NotInheritable Class MainForm2
    Inherits DevExpress.XtraEditors.XtraForm

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()>
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    Private components As System.ComponentModel.IContainer
    Friend WithEvents RibbonControl As DevExpress.XtraBars.Ribbon.RibbonControl
    Friend WithEvents RibbonPage As DevExpress.XtraBars.Ribbon.RibbonPage
    Friend WithEvents RibbonPageGroup As DevExpress.XtraBars.Ribbon.RibbonPageGroup
    Friend WithEvents BarManager As DevExpress.XtraBars.BarManager
    Friend WithEvents ToolBar As DevExpress.XtraBars.Bar
    Friend WithEvents MenuBar As DevExpress.XtraBars.Bar
    Friend WithEvents StatusBar As DevExpress.XtraBars.Bar
    Friend WithEvents TopDock As DevExpress.XtraBars.BarDockControl
    Friend WithEvents RightDock As DevExpress.XtraBars.BarDockControl
    Friend WithEvents BottomDock As DevExpress.XtraBars.BarDockControl
    Friend WithEvents LeftDock As DevExpress.XtraBars.BarDockControl
    Friend WithEvents ImageCollection As DevExpress.Utils.ImageCollection
    Friend WithEvents NavBarControl As DevExpress.XtraNavBar.NavBarControl
    Friend WithEvents NavBarGroup As DevExpress.XtraNavBar.NavBarGroup
    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(MainForm2))
        Me.RibbonControl = New DevExpress.XtraBars.Ribbon.RibbonControl()
        Me.RibbonPage = New DevExpress.XtraBars.Ribbon.RibbonPage()
        Me.RibbonPageGroup = New DevExpress.XtraBars.Ribbon.RibbonPageGroup()
        Me.BarManager = New DevExpress.XtraBars.BarManager(Me.components)
        Me.ToolBar = New DevExpress.XtraBars.Bar()
        Me.MenuBar = New DevExpress.XtraBars.Bar()
        Me.StatusBar = New DevExpress.XtraBars.Bar()
        Me.TopDock = New DevExpress.XtraBars.BarDockControl()
        Me.RightDock = New DevExpress.XtraBars.BarDockControl()
        Me.BottomDock = New DevExpress.XtraBars.BarDockControl()
        Me.LeftDock = New DevExpress.XtraBars.BarDockControl()
        Me.ImageCollection = New DevExpress.Utils.ImageCollection(Me.components)
        Me.NavBarControl = New DevExpress.XtraNavBar.NavBarControl()
        Me.NavBarGroup = New DevExpress.XtraNavBar.NavBarGroup()
        CType(Me.RibbonControl, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.BarManager, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ImageCollection, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.NavBarControl, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'confAction_RibbonControl_
        '
        Me.RibbonControl.ApplicationIcon = Nothing
        Me.RibbonControl.Location = New System.Drawing.Point(0, 49)
        Me.RibbonControl.Name = "confAction_RibbonControl_"
        Me.RibbonControl.Pages.AddRange(New DevExpress.XtraBars.Ribbon.RibbonPage() {Me.RibbonPage})
        Me.RibbonControl.SelectedPage = Me.RibbonPage
        Me.RibbonControl.Size = New System.Drawing.Size(284, 143)
        '
        'confAction_RibbonPage_
        '
        Me.RibbonPage.Groups.AddRange(New DevExpress.XtraBars.Ribbon.RibbonPageGroup() {Me.RibbonPageGroup})
        Me.RibbonPage.Name = "confAction_RibbonPage_"
        Me.RibbonPage.Text = "confAction_RibbonPage_"
        '
        'confAction_RibbonPageGroup_
        '
        Me.RibbonPageGroup.Name = "confAction_RibbonPageGroup_"
        Me.RibbonPageGroup.Text = "confAction_RibbonPageGroup_"
        '
        'confAction_BarManager_
        '
        Me.BarManager.Bars.AddRange(New DevExpress.XtraBars.Bar() {Me.ToolBar, Me.MenuBar, Me.StatusBar})
        Me.BarManager.DockControls.Add(Me.TopDock)
        Me.BarManager.DockControls.Add(Me.RightDock)
        Me.BarManager.DockControls.Add(Me.BottomDock)
        Me.BarManager.DockControls.Add(Me.LeftDock)
        Me.BarManager.Form = Me
        Me.BarManager.MainMenu = Me.MenuBar
        Me.BarManager.MaxItemId = 0
        Me.BarManager.StatusBar = Me.StatusBar
        '
        'confAction_toolBar1_
        '
        Me.ToolBar.BarName = "confAction_toolBar1_"
        Me.ToolBar.DockCol = 0
        Me.ToolBar.DockRow = 1
        Me.ToolBar.DockStyle = DevExpress.XtraBars.BarDockStyle.Top
        Me.ToolBar.Text = "confAction_toolBar1_"
        '
        'confAction_menuBar1_
        '
        Me.MenuBar.BarName = "confAction_menuBar1_"
        Me.MenuBar.DockCol = 0
        Me.MenuBar.DockRow = 0
        Me.MenuBar.DockStyle = DevExpress.XtraBars.BarDockStyle.Top
        Me.MenuBar.OptionsBar.MultiLine = True
        Me.MenuBar.OptionsBar.UseWholeRow = True
        Me.MenuBar.Text = "confAction_menuBar1_"
        '
        'confAction_statusBar1_
        '
        Me.StatusBar.BarName = "confAction_statusBar1_"
        Me.StatusBar.CanDockStyle = DevExpress.XtraBars.BarCanDockStyle.Bottom
        Me.StatusBar.DockCol = 0
        Me.StatusBar.DockRow = 0
        Me.StatusBar.DockStyle = DevExpress.XtraBars.BarDockStyle.Bottom
        Me.StatusBar.OptionsBar.AllowQuickCustomization = False
        Me.StatusBar.OptionsBar.DrawDragBorder = False
        Me.StatusBar.OptionsBar.UseWholeRow = True
        Me.StatusBar.Text = "confAction_statusBar1_"
        '
        'confAction_ImageCollection_
        '
        Me.ImageCollection.ImageStream = CType(resources.GetObject("confAction_ImageCollection_.ImageStream"), DevExpress.Utils.ImageCollectionStreamer)
        '
        'confAction_NavBarControl
        '
        Me.NavBarControl.ActiveGroup = Me.NavBarGroup
        Me.NavBarControl.ContentButtonHint = Nothing
        Me.NavBarControl.Groups.AddRange(New DevExpress.XtraNavBar.NavBarGroup() {Me.NavBarGroup})
        Me.NavBarControl.Location = New System.Drawing.Point(226, 148)
        Me.NavBarControl.Name = "confAction_NavBarControl"
        Me.NavBarControl.OptionsNavPane.ExpandedWidth = 140
        Me.NavBarControl.Size = New System.Drawing.Size(140, 300)
        Me.NavBarControl.TabIndex = 5
        Me.NavBarControl.Text = "confAction_NavBarControl"
        '
        'confAction_NavBarGroup_
        '
        Me.NavBarGroup.Caption = "confAction_NavBarGroup_"
        Me.NavBarGroup.Expanded = True
        Me.NavBarGroup.Name = "confAction_NavBarGroup_"
        '
        'TelaCertificado
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(284, 262)
        Me.Controls.Add(Me.NavBarControl)
        Me.Controls.Add(Me.RibbonControl)
        Me.Controls.Add(Me.BottomDock)
        Me.Controls.Add(Me.LeftDock)
        Me.Controls.Add(Me.RightDock)
        Me.Controls.Add(Me.TopDock)
        Me.Name = "TelaCertificado"
        Me.Text = "TelaCertificado"
        CType(Me.RibbonControl, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.BarManager, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ImageCollection, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.NavBarControl, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

End Class
