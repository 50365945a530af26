<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class eBookGeneralRibbonForm
    Inherits DevExpress.XtraBars.Ribbon.RibbonForm

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso baseComponents IsNot Nothing Then
            baseComponents.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private baseComponents As System.ComponentModel.IContainer

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeBaseComponent()
        Me.baseComponents = New System.ComponentModel.Container()
        Me.RibbonControl = New DevExpress.XtraBars.Ribbon.RibbonControl()
        Me.FormNameBarStaticItem = New DevExpress.XtraBars.BarStaticItem()
        Me.UserNameBarStaticItem = New DevExpress.XtraBars.BarStaticItem()
        Me.ProgramMessageBarStaticItem = New DevExpress.XtraBars.BarStaticItem()
        Me.ExitBarButtonItem = New DevExpress.XtraBars.BarButtonItem()
        Me.RepositoryItemProgressBar1 = New DevExpress.XtraEditors.Repository.RepositoryItemProgressBar()
        Me.RibbonStatusBar = New DevExpress.XtraBars.Ribbon.RibbonStatusBar()
        Me.ClientPanel = New DevExpress.XtraEditors.PanelControl()
        Me.GeneralSmallImageCollection = New DevExpress.Utils.ImageCollection(Me.baseComponents)
        CType(Me.RibbonControl, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.RepositoryItemProgressBar1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ClientPanel, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.GeneralSmallImageCollection, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'RibbonControl
        '
        Me.RibbonControl.Items.AddRange(New DevExpress.XtraBars.BarItem() {Me.FormNameBarStaticItem, Me.UserNameBarStaticItem, Me.ProgramMessageBarStaticItem, Me.ExitBarButtonItem})
        Me.RibbonControl.Location = New System.Drawing.Point(0, 0)
        Me.RibbonControl.Name = "RibbonControl"
        Me.RibbonControl.RepositoryItems.Add(Me.RepositoryItemProgressBar1)
        Me.RibbonControl.StatusBar = Me.RibbonStatusBar
        Me.RibbonControl.Size = New System.Drawing.Size(600, 49)
        Me.RibbonControl.Toolbar.ItemLinks.Add(Me.ExitBarButtonItem)
        '
        'FormNameBarStaticItem
        '
        Me.FormNameBarStaticItem.Name = "FormNameBarStaticItem"
        '
        'UserNameBarStaticItem
        '
        Me.UserNameBarStaticItem.Name = "UserNameBarStaticItem"
        '
        'ProgramMessageBarStaticItem
        '
        Me.ProgramMessageBarStaticItem.Name = "ProgramMessageBarStaticItem"
        '
        'ExitBarButtonItem
        '
        Me.ExitBarButtonItem.Caption = "Salir"
        Me.ExitBarButtonItem.Name = "ExitBarButtonItem"
        '
        'RepositoryItemProgressBar1
        '
        Me.RepositoryItemProgressBar1.Name = "RepositoryItemProgressBar1"
        '
        'RibbonStatusBar
        '
        Me.RibbonStatusBar.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.RibbonStatusBar.ItemLinks.Add(Me.FormNameBarStaticItem)
        Me.RibbonStatusBar.ItemLinks.Add(Me.UserNameBarStaticItem)
        Me.RibbonStatusBar.ItemLinks.Add(Me.ProgramMessageBarStaticItem)
        Me.RibbonStatusBar.Name = "RibbonStatusBar"
        Me.RibbonStatusBar.Ribbon = Me.RibbonControl
        Me.RibbonStatusBar.Size = New System.Drawing.Size(600, 31)
        '
        'ClientPanel
        '
        Me.ClientPanel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ClientPanel.Location = New System.Drawing.Point(0, 49)
        Me.ClientPanel.Name = "ClientPanel"
        Me.ClientPanel.Size = New System.Drawing.Size(600, 320)
        '
        'GeneralSmallImageCollection
        '
        Me.GeneralSmallImageCollection.ImageSize = New System.Drawing.Size(16, 16)
        '
        'eBookGeneralRibbonForm
        '
        Me.ClientSize = New System.Drawing.Size(600, 400)
        Me.Controls.Add(Me.ClientPanel)
        Me.Controls.Add(Me.RibbonStatusBar)
        Me.Controls.Add(Me.RibbonControl)
        Me.KeyPreview = True
        Me.Name = "eBookGeneralRibbonForm"
        Me.Ribbon = Me.RibbonControl
        Me.StatusBar = Me.RibbonStatusBar
        CType(Me.RibbonControl, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.RepositoryItemProgressBar1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ClientPanel, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.GeneralSmallImageCollection, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Public WithEvents RibbonControl As DevExpress.XtraBars.Ribbon.RibbonControl
    Protected Friend WithEvents RibbonStatusBar As DevExpress.XtraBars.Ribbon.RibbonStatusBar
    Protected Friend WithEvents FormNameBarStaticItem As DevExpress.XtraBars.BarStaticItem
    Protected Friend WithEvents UserNameBarStaticItem As DevExpress.XtraBars.BarStaticItem
    Public WithEvents ProgramMessageBarStaticItem As DevExpress.XtraBars.BarStaticItem
    Protected Friend WithEvents ExitBarButtonItem As DevExpress.XtraBars.BarButtonItem
    Protected Friend WithEvents RepositoryItemProgressBar1 As DevExpress.XtraEditors.Repository.RepositoryItemProgressBar
    Protected Friend WithEvents ClientPanel As DevExpress.XtraEditors.PanelControl
    Protected Friend WithEvents GeneralSmallImageCollection As DevExpress.Utils.ImageCollection
End Class
