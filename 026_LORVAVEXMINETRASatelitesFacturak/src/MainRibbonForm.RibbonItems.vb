' Declares one part of a partial DevExpress ribbon form: the fields for its ribbon page, page
' groups, buttons, sub-menu and popup menu. Each field is Friend WithEvents, so code in the same
' assembly can reach it, and any handler bound with a Handles clause moves to whatever object is
' later assigned to that field. Each field is Nothing until something assigns it an item.
Partial Public NotInheritable Class MainRibbonForm
    Inherits DevExpress.XtraBars.Ribbon.RibbonForm

    ''' <summary>
    ''' A BarButtonItem raises ItemClick when pressed, and that is the event a Handles clause on one
    ''' of these fields would use.
    ''' </summary>
    Friend WithEvents Button041 As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents RibbonGroup042 As DevExpress.XtraBars.Ribbon.RibbonPageGroup
    Friend WithEvents Button043 As DevExpress.XtraBars.BarButtonItem
    ''' <summary>
    ''' A BarSubItem opens a drop-down list of its own item links rather than running a command
    ''' itself.
    ''' </summary>
    Friend WithEvents SubMenu044 As DevExpress.XtraBars.BarSubItem
    ''' <summary>
    ''' A PopupMenu is not a bar item, so it never sits on the ribbon; code has to open it
    ''' explicitly, for example with ShowPopup.
    ''' </summary>
    Friend WithEvents ContextMenu045 As DevExpress.XtraBars.PopupMenu
    Friend WithEvents Button046 As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents Button047 As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents RibbonGroup048 As DevExpress.XtraBars.Ribbon.RibbonPageGroup
    Friend WithEvents Button049 As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents RibbonGroup050 As DevExpress.XtraBars.Ribbon.RibbonPageGroup
    Friend WithEvents Button051 As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents Button052 As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents Button053 As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents Button054 As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents Button055 As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents Button056 As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents Button057 As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents Button058 As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents RibbonGroup059 As DevExpress.XtraBars.Ribbon.RibbonPageGroup
    Friend WithEvents Button060 As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents Button061 As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents Button062 As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents Button063 As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents Button064 As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents Button065 As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents Button066 As DevExpress.XtraBars.BarButtonItem
    ''' <summary>
    ''' A RibbonPage is a tab that holds page groups, and each group holds the links to items such
    ''' as these buttons.
    ''' </summary>
    Friend WithEvents RibbonPage067 As DevExpress.XtraBars.Ribbon.RibbonPage
    Friend WithEvents RibbonGroup068 As DevExpress.XtraBars.Ribbon.RibbonPageGroup
    Friend WithEvents Button069 As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents Button070 As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents Button071 As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents Button072 As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents Button073 As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents Button074 As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents Button075 As DevExpress.XtraBars.BarButtonItem
End Class
