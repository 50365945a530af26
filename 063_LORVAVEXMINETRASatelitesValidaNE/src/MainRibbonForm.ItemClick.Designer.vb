Partial NotInheritable Class MainRibbonForm
    Inherits DevExpress.XtraBars.Ribbon.RibbonForm

    Friend WithEvents _ribbonControl As DevExpress.XtraBars.Ribbon.RibbonControl
    Friend WithEvents _ribbonPageMain As DevExpress.XtraBars.Ribbon.RibbonPage
    Friend WithEvents _ribbonPageGroupMain As DevExpress.XtraBars.Ribbon.RibbonPageGroup
    Friend WithEvents _ribbonStatusBar As DevExpress.XtraBars.Ribbon.RibbonStatusBar
    Friend WithEvents _defaultLookAndFeel As DevExpress.LookAndFeel.DefaultLookAndFeel
    Friend WithEvents _ribbonPageSecond As DevExpress.XtraBars.Ribbon.RibbonPage
    Friend WithEvents _ribbonPageGroupSecond As DevExpress.XtraBars.Ribbon.RibbonPageGroup
    Friend WithEvents _imageCollectionSmall As DevExpress.Utils.ImageCollection
    Friend WithEvents _ribbonPageThird As DevExpress.XtraBars.Ribbon.RibbonPage
    Friend WithEvents _barButtonItemNew As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents _barButtonItemOpen As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents _barButtonItemSave As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents _barButtonItemSaveAs As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents _ribbonPageGroupEdit As DevExpress.XtraBars.Ribbon.RibbonPageGroup
    Friend WithEvents _barButtonItemCut As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents _barButtonItemCopy As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents _ribbonPageGroupView As DevExpress.XtraBars.Ribbon.RibbonPageGroup
    Friend WithEvents _barButtonItemZoom As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents _ribbonPageGroupTools As DevExpress.XtraBars.Ribbon.RibbonPageGroup
    Friend WithEvents _barStaticItemStatus As DevExpress.XtraBars.BarStaticItem
    Friend WithEvents _barStaticItemUser As DevExpress.XtraBars.BarStaticItem
    Friend WithEvents _imageCollectionLarge As DevExpress.Utils.ImageCollection
    Friend WithEvents _barStaticItemTime As DevExpress.XtraBars.BarStaticItem
    Friend WithEvents _barStaticItemDate As DevExpress.XtraBars.BarStaticItem
    Friend WithEvents _ribbonPageHelp As DevExpress.XtraBars.Ribbon.RibbonPage
    Friend WithEvents _ribbonPageGroupHelp As DevExpress.XtraBars.Ribbon.RibbonPageGroup
    Friend WithEvents _barSubItemExport As DevExpress.XtraBars.BarSubItem
    Friend WithEvents _popupMenuContext As DevExpress.XtraBars.PopupMenu
    Friend WithEvents _barButtonItemPrint As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents _ribbonPageGroupPrint As DevExpress.XtraBars.Ribbon.RibbonPageGroup
    Friend WithEvents _barButtonItemPreview As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents _barButtonItemExit As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents _barButtonItemAbout As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents _barButtonItemOptions As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents _ribbonPageGroupSettings As DevExpress.XtraBars.Ribbon.RibbonPageGroup
    Friend WithEvents _barButtonItemLogin As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents _ribbonPageGroupAccount As DevExpress.XtraBars.Ribbon.RibbonPageGroup
    Friend WithEvents _ribbonPageAccount As DevExpress.XtraBars.Ribbon.RibbonPage
    Friend WithEvents _ribbonPageGroupReports As DevExpress.XtraBars.Ribbon.RibbonPageGroup
    Friend WithEvents _barButtonItemReportDaily As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents _barButtonItemReportWeekly As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents _barButtonItemReportMonthly As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents _barButtonItemReportYearly As DevExpress.XtraBars.BarButtonItem
End Class
