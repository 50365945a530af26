' Declares the ribbon form's menu entries as assembly-visible WithEvents fields, split between
' command buttons and dropdown submenus, so that any method of this partial class can react to
' their events through a Handles clause.
Partial Public NotInheritable Class MainRibbonForm
    Inherits DevExpress.XtraBars.Ribbon.RibbonForm

#Region "Declaraciones"

    ''' <summary>
    ''' Each field stays Nothing until an item is assigned to it; assigning a different item through
    ''' a WithEvents field unhooks Handles-bound methods from the old item and hooks them to the new
    ''' one.
    ''' </summary>
    Friend WithEvents Button114 As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents Button115 As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents Button116 As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents Button117 As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents Button118 As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents Button119 As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents Button120 As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents Button121 As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents Button122 As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents Button123 As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents Button124 As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents Button125 As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents Button126 As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents Button127 As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents Button128 As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents Button129 As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents Button130 As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents Button131 As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents Button132 As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents Button133 As DevExpress.XtraBars.BarButtonItem
    ''' <summary>
    ''' Any Handles clause that refers to this button must use this exact field name, so renaming
    ''' the field means updating those clauses as well.
    ''' </summary>
    Friend WithEvents AboutItem As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents Button135 As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents Button136 As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents Button137 As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents Button138 As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents Button139 As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents Button140 As DevExpress.XtraBars.BarButtonItem
    ''' <summary>
    ''' BarSubItem entries open a dropdown instead of running a command; their contents are item
    ''' links, so one button can be linked into more than one submenu.
    ''' </summary>
    Friend WithEvents SubMenu141 As DevExpress.XtraBars.BarSubItem
    Friend WithEvents SubMenu142 As DevExpress.XtraBars.BarSubItem
    Friend WithEvents SubMenu143 As DevExpress.XtraBars.BarSubItem
    Friend WithEvents SubMenu144 As DevExpress.XtraBars.BarSubItem
    Friend WithEvents SubMenu145 As DevExpress.XtraBars.BarSubItem
    Friend WithEvents SubMenu146 As DevExpress.XtraBars.BarSubItem
    Friend WithEvents SubMenu147 As DevExpress.XtraBars.BarSubItem

#End Region

End Class
