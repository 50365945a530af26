<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class MinetraMainMenuRibbonMDIForm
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
        Me.MainApplicationMenu = New DevExpress.XtraBars.Ribbon.ApplicationMenu(Me.baseComponents)
        Me.blblForma = New DevExpress.XtraBars.BarStaticItem()
        Me.blblVersion = New DevExpress.XtraBars.BarStaticItem()
        Me.blblUsuario = New DevExpress.XtraBars.BarStaticItem()
        Me.blblProyecto = New DevExpress.XtraBars.BarStaticItem()
        Me.ProgramMessageBarStaticItem = New DevExpress.XtraBars.BarStaticItem()
        Me.MailboxBarStaticItem = New DevExpress.XtraBars.BarStaticItem()
        Me.FlagsBarStaticItem = New DevExpress.XtraBars.BarStaticItem()
        Me.ProgressBarEditItem = New DevExpress.XtraBars.BarEditItem()
        Me.ProgressRepositoryItem = New DevExpress.XtraEditors.Repository.RepositoryItemProgressBar()
        Me.AlertBarStaticItem = New DevExpress.XtraBars.BarStaticItem()
        Me.ActualTimeBarStaticItem = New DevExpress.XtraBars.BarStaticItem()
        Me.RibbonStatusBar = New DevExpress.XtraBars.Ribbon.RibbonStatusBar()
        Me.LargeImage = New DevExpress.Utils.ImageCollection(Me.baseComponents)
        Me.SmallImageStatus = New DevExpress.Utils.ImageCollection(Me.baseComponents)
        Me.MainAlertControl = New DevExpress.XtraBars.Alerter.AlertControl(Me.baseComponents)
        Me.MainDefaultLookAndFeel = New DevExpress.LookAndFeel.DefaultLookAndFeel(Me.baseComponents)
        Me.XtraMinetraToolBar1 = New XtraMinetraToolBar()
        Me.ClockTimer = New System.Windows.Forms.Timer(Me.baseComponents)
        CType(Me.RibbonControl, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.MainApplicationMenu, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ProgressRepositoryItem, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LargeImage, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.SmallImageStatus, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'RibbonControl
        '
        Me.RibbonControl.Items.AddRange(New DevExpress.XtraBars.BarItem() {Me.blblForma, Me.blblVersion, Me.blblUsuario, Me.blblProyecto, Me.ProgramMessageBarStaticItem, Me.MailboxBarStaticItem, Me.FlagsBarStaticItem, Me.ProgressBarEditItem, Me.AlertBarStaticItem, Me.ActualTimeBarStaticItem})
        Me.RibbonControl.LargeImages = Me.LargeImage
        Me.RibbonControl.Location = New System.Drawing.Point(0, 0)
        Me.RibbonControl.Name = "RibbonControl"
        Me.RibbonControl.RepositoryItems.Add(Me.ProgressRepositoryItem)
        Me.RibbonControl.StatusBar = Me.RibbonStatusBar
        Me.RibbonControl.Size = New System.Drawing.Size(900, 58)
        '
        'MainApplicationMenu
        '
        Me.MainApplicationMenu.Name = "MainApplicationMenu"
        Me.MainApplicationMenu.Ribbon = Me.RibbonControl
        '
        'blblForma
        '
        Me.blblForma.Name = "blblForma"
        '
        'blblVersion
        '
        Me.blblVersion.Name = "blblVersion"
        '
        'blblUsuario
        '
        Me.blblUsuario.Name = "blblUsuario"
        '
        'blblProyecto
        '
        Me.blblProyecto.Name = "blblProyecto"
        '
        'ProgramMessageBarStaticItem
        '
        Me.ProgramMessageBarStaticItem.Name = "ProgramMessageBarStaticItem"
        '
        'MailboxBarStaticItem
        '
        Me.MailboxBarStaticItem.Name = "MailboxBarStaticItem"
        '
        'FlagsBarStaticItem
        '
        Me.FlagsBarStaticItem.Name = "FlagsBarStaticItem"
        '
        'ProgressBarEditItem
        '
        Me.ProgressBarEditItem.Edit = Me.ProgressRepositoryItem
        Me.ProgressBarEditItem.Name = "ProgressBarEditItem"
        Me.ProgressBarEditItem.Visibility = DevExpress.XtraBars.BarItemVisibility.Never
        '
        'ProgressRepositoryItem
        '
        Me.ProgressRepositoryItem.Name = "ProgressRepositoryItem"
        '
        'AlertBarStaticItem
        '
        Me.AlertBarStaticItem.Caption = "Alertas"
        Me.AlertBarStaticItem.Name = "AlertBarStaticItem"
        Me.AlertBarStaticItem.Visibility = DevExpress.XtraBars.BarItemVisibility.Never
        '
        'ActualTimeBarStaticItem
        '
        Me.ActualTimeBarStaticItem.Name = "ActualTimeBarStaticItem"
        '
        'RibbonStatusBar
        '
        Me.RibbonStatusBar.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.RibbonStatusBar.ItemLinks.Add(Me.blblForma)
        Me.RibbonStatusBar.ItemLinks.Add(Me.blblVersion)
        Me.RibbonStatusBar.ItemLinks.Add(Me.blblUsuario)
        Me.RibbonStatusBar.ItemLinks.Add(Me.blblProyecto)
        Me.RibbonStatusBar.ItemLinks.Add(Me.ProgramMessageBarStaticItem)
        Me.RibbonStatusBar.ItemLinks.Add(Me.MailboxBarStaticItem)
        Me.RibbonStatusBar.ItemLinks.Add(Me.FlagsBarStaticItem)
        Me.RibbonStatusBar.ItemLinks.Add(Me.ProgressBarEditItem)
        Me.RibbonStatusBar.ItemLinks.Add(Me.AlertBarStaticItem)
        Me.RibbonStatusBar.ItemLinks.Add(Me.ActualTimeBarStaticItem)
        Me.RibbonStatusBar.Name = "RibbonStatusBar"
        Me.RibbonStatusBar.Ribbon = Me.RibbonControl
        Me.RibbonStatusBar.Size = New System.Drawing.Size(900, 31)
        '
        'LargeImage
        '
        Me.LargeImage.ImageSize = New System.Drawing.Size(32, 32)
        '
        'SmallImageStatus
        '
        Me.SmallImageStatus.ImageSize = New System.Drawing.Size(16, 16)
        '
        'XtraMinetraToolBar1
        '
        Me.XtraMinetraToolBar1.Dock = System.Windows.Forms.DockStyle.Right
        Me.XtraMinetraToolBar1.Location = New System.Drawing.Point(853, 58)
        Me.XtraMinetraToolBar1.Name = "XtraMinetraToolBar1"
        Me.XtraMinetraToolBar1.Size = New System.Drawing.Size(47, 311)
        '
        'ClockTimer
        '
        Me.ClockTimer.Interval = 1000
        '
        'MinetraMainMenuRibbonMDIForm
        '
        Me.ClientSize = New System.Drawing.Size(900, 400)
        Me.Controls.Add(Me.XtraMinetraToolBar1)
        Me.Controls.Add(Me.RibbonStatusBar)
        Me.Controls.Add(Me.RibbonControl)
        Me.IsMdiContainer = True
        Me.KeyPreview = True
        Me.Name = "MinetraMainMenuRibbonMDIForm"
        Me.Ribbon = Me.RibbonControl
        Me.StatusBar = Me.RibbonStatusBar
        Me.WindowState = System.Windows.Forms.FormWindowState.Maximized
        CType(Me.RibbonControl, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.MainApplicationMenu, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ProgressRepositoryItem, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LargeImage, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.SmallImageStatus, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Protected Friend WithEvents RibbonControl As DevExpress.XtraBars.Ribbon.RibbonControl
    Protected Friend WithEvents MainApplicationMenu As DevExpress.XtraBars.Ribbon.ApplicationMenu
    Protected Friend WithEvents RibbonStatusBar As DevExpress.XtraBars.Ribbon.RibbonStatusBar
    Protected Friend WithEvents blblForma As DevExpress.XtraBars.BarStaticItem
    Protected Friend WithEvents blblVersion As DevExpress.XtraBars.BarStaticItem
    Protected Friend WithEvents blblUsuario As DevExpress.XtraBars.BarStaticItem
    Protected Friend WithEvents blblProyecto As DevExpress.XtraBars.BarStaticItem
    Protected Friend WithEvents ProgramMessageBarStaticItem As DevExpress.XtraBars.BarStaticItem
    Protected Friend WithEvents MailboxBarStaticItem As DevExpress.XtraBars.BarStaticItem
    Protected Friend WithEvents FlagsBarStaticItem As DevExpress.XtraBars.BarStaticItem
    Protected Friend WithEvents ProgressBarEditItem As DevExpress.XtraBars.BarEditItem
    Protected Friend WithEvents ProgressRepositoryItem As DevExpress.XtraEditors.Repository.RepositoryItemProgressBar
    Protected Friend WithEvents AlertBarStaticItem As DevExpress.XtraBars.BarStaticItem
    Protected Friend WithEvents ActualTimeBarStaticItem As DevExpress.XtraBars.BarStaticItem
    Protected Friend WithEvents LargeImage As DevExpress.Utils.ImageCollection
    Protected Friend WithEvents SmallImageStatus As DevExpress.Utils.ImageCollection
    Protected Friend WithEvents MainAlertControl As DevExpress.XtraBars.Alerter.AlertControl
    Protected Friend WithEvents MainDefaultLookAndFeel As DevExpress.LookAndFeel.DefaultLookAndFeel
    Protected Friend WithEvents XtraMinetraToolBar1 As XtraMinetraToolBar
    Private WithEvents ClockTimer As System.Windows.Forms.Timer
End Class
