' Declares the main window as a DevExpress ribbon form whose fields hold the ribbon control with
' its pages, page groups, buttons and drop-down submenus, a status bar with static text items, two
' image collections and a default look-and-feel component. The constructor hands all setup to
' InitializeComponent, so none of these fields point at live objects until that call returns.
' Disposal releases the Components container first and then lets the base form clean up. Three
' further private fields hold a Boolean flag that starts True and two strings that start empty.
Imports System.ComponentModel
Imports DevExpress.XtraBars
Imports DevExpress.XtraBars.Ribbon
Imports DevExpress.LookAndFeel
Imports DevExpress.Utils

<Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Public NotInheritable Class MainRibbonForm
    Inherits DevExpress.XtraBars.Ribbon.RibbonForm

    ''' <summary>
    ''' Holds non-visual components owned by the form. Dispose releases everything in it, and the
    ''' Nothing check lets disposal proceed when no container was ever created.
    ''' </summary>
    Private Components As IContainer
    ''' <summary>
    ''' Root ribbon control. In the DevExpress model, RibbonPage fields are tabs, RibbonPageGroup
    ''' fields are sections inside a tab, and BarButtonItem and BarSubItem fields are the commands
    ''' and drop-down menus placed in those sections.
    ''' </summary>
    Private MainRibbon As DevExpress.XtraBars.Ribbon.RibbonControl
    Private RibbonPage003 As DevExpress.XtraBars.Ribbon.RibbonPage
    Private RibbonGroup004 As DevExpress.XtraBars.Ribbon.RibbonPageGroup
    ''' <summary>
    ''' A ribbon status bar along the bottom of the form. The BarStaticItem fields declared below
    ''' show text that cannot be clicked.
    ''' </summary>
    Private StatusBar005 As DevExpress.XtraBars.Ribbon.RibbonStatusBar
    ''' <summary>
    ''' A DefaultLookAndFeel component sets skin and style defaults that DevExpress controls in the
    ''' application share, not just this form's controls.
    ''' </summary>
    Private LookAndFeel006 As DevExpress.LookAndFeel.DefaultLookAndFeel
    Private RibbonPage007 As DevExpress.XtraBars.Ribbon.RibbonPage
    Private RibbonGroup008 As DevExpress.XtraBars.Ribbon.RibbonPageGroup
    Private RibbonGroup009 As DevExpress.XtraBars.Ribbon.RibbonPageGroup
    ''' <summary>
    ''' Bar items refer to images in an ImageCollection by position index. Inserting or removing an
    ''' image shifts the icon shown by every item whose index comes after it.
    ''' </summary>
    Private SmallImages010 As DevExpress.Utils.ImageCollection
    Private Button011 As DevExpress.XtraBars.BarButtonItem
    Private Button012 As DevExpress.XtraBars.BarButtonItem
    Private Button013 As DevExpress.XtraBars.BarButtonItem
    Private Button014 As DevExpress.XtraBars.BarButtonItem
    Private Button015 As DevExpress.XtraBars.BarButtonItem
    Private RibbonGroup016 As DevExpress.XtraBars.Ribbon.RibbonPageGroup
    Private Button017 As DevExpress.XtraBars.BarButtonItem
    Private Button018 As DevExpress.XtraBars.BarButtonItem
    Private RibbonPage019 As DevExpress.XtraBars.Ribbon.RibbonPage
    Private RibbonGroup020 As DevExpress.XtraBars.Ribbon.RibbonPageGroup
    Private Button021 As DevExpress.XtraBars.BarButtonItem
    Private Button022 As DevExpress.XtraBars.BarButtonItem
    Private Button023 As DevExpress.XtraBars.BarButtonItem
    Private Button024 As DevExpress.XtraBars.BarButtonItem
    Private Button025 As DevExpress.XtraBars.BarButtonItem
    Private Button026 As DevExpress.XtraBars.BarButtonItem
    Private Button027 As DevExpress.XtraBars.BarButtonItem
    Private Button028 As DevExpress.XtraBars.BarButtonItem
    Private RibbonGroup029 As DevExpress.XtraBars.Ribbon.RibbonPageGroup
    Private Button030 As DevExpress.XtraBars.BarButtonItem
    Private Button031 As DevExpress.XtraBars.BarButtonItem
    Private RibbonGroup032 As DevExpress.XtraBars.Ribbon.RibbonPageGroup
    Private Button033 As DevExpress.XtraBars.BarButtonItem
    Private RibbonGroup034 As DevExpress.XtraBars.Ribbon.RibbonPageGroup
    Private StatusItem035 As DevExpress.XtraBars.BarStaticItem
    Private StatusItem036 As DevExpress.XtraBars.BarStaticItem
    Private LargeImages037 As DevExpress.Utils.ImageCollection
    Private StatusItem038 As DevExpress.XtraBars.BarStaticItem
    Private StatusItem039 As DevExpress.XtraBars.BarStaticItem
    Private RibbonPage040 As DevExpress.XtraBars.Ribbon.RibbonPage
    Private Button076 As DevExpress.XtraBars.BarButtonItem
    Private Button077 As DevExpress.XtraBars.BarButtonItem
    Private Button078 As DevExpress.XtraBars.BarButtonItem
    Private Button079 As DevExpress.XtraBars.BarButtonItem
    Private Button080 As DevExpress.XtraBars.BarButtonItem
    Private Button081 As DevExpress.XtraBars.BarButtonItem
    Private Button082 As DevExpress.XtraBars.BarButtonItem
    Private Button083 As DevExpress.XtraBars.BarButtonItem
    Private Button084 As DevExpress.XtraBars.BarButtonItem
    Private Button085 As DevExpress.XtraBars.BarButtonItem
    Private Button086 As DevExpress.XtraBars.BarButtonItem
    Private Button087 As DevExpress.XtraBars.BarButtonItem
    ''' <summary>
    ''' A BarSubItem opens a drop-down whose entries are links to other bar items, so one button can
    ''' appear in several submenus while sharing a single click handler.
    ''' </summary>
    Private SubMenu088 As DevExpress.XtraBars.BarSubItem
    Private Button089 As DevExpress.XtraBars.BarButtonItem
    Private SubMenu090 As DevExpress.XtraBars.BarSubItem
    Private SubMenu091 As DevExpress.XtraBars.BarSubItem
    Private SubMenu092 As DevExpress.XtraBars.BarSubItem
    Private SubMenu093 As DevExpress.XtraBars.BarSubItem
    Private SubMenu094 As DevExpress.XtraBars.BarSubItem
    Private SubMenu095 As DevExpress.XtraBars.BarSubItem
    Private SubMenu096 As DevExpress.XtraBars.BarSubItem
    Private Button097 As DevExpress.XtraBars.BarButtonItem
    Private SubMenu098 As DevExpress.XtraBars.BarSubItem
    Private SubMenu099 As DevExpress.XtraBars.BarSubItem
    Private Button100 As DevExpress.XtraBars.BarButtonItem
    Private Button101 As DevExpress.XtraBars.BarButtonItem
    Private Button102 As DevExpress.XtraBars.BarButtonItem
    Private Button103 As DevExpress.XtraBars.BarButtonItem
    Private Button104 As DevExpress.XtraBars.BarButtonItem
    Private Button105 As DevExpress.XtraBars.BarButtonItem
    Private Button106 As DevExpress.XtraBars.BarButtonItem
    Private Button107 As DevExpress.XtraBars.BarButtonItem
    Private Button108 As DevExpress.XtraBars.BarButtonItem
    Private Button109 As DevExpress.XtraBars.BarButtonItem
    Private Button110 As DevExpress.XtraBars.BarButtonItem
    Private Button111 As DevExpress.XtraBars.BarButtonItem
    Private Button112 As DevExpress.XtraBars.BarButtonItem
    Private Button113 As DevExpress.XtraBars.BarButtonItem
    Private SubMenu150 As DevExpress.XtraBars.BarSubItem
    Private SubMenu151 As DevExpress.XtraBars.BarSubItem
    Private SubMenu152 As DevExpress.XtraBars.BarSubItem
    ''' <summary>
    ''' These descriptively named fields are the same DevExpress types as the numbered ones above:
    ''' one ribbon page followed by drop-down submenus.
    ''' </summary>
    Private MainPage As DevExpress.XtraBars.Ribbon.RibbonPage
    Private ReportsMenu As DevExpress.XtraBars.BarSubItem
    Private ConfigMenu As DevExpress.XtraBars.BarSubItem
    Private SubMenu157 As DevExpress.XtraBars.BarSubItem
    Private SessionMenu As DevExpress.XtraBars.BarSubItem
    Private ExportMenu As DevExpress.XtraBars.BarSubItem
    Private ImportMenu As DevExpress.XtraBars.BarSubItem
    Private SubMenu161 As DevExpress.XtraBars.BarSubItem
    Private HelpMenu As DevExpress.XtraBars.BarSubItem
    Private AdminMenu As DevExpress.XtraBars.BarSubItem
    Private ShortcutsMenu As DevExpress.XtraBars.BarSubItem
    Private Button165 As DevExpress.XtraBars.BarButtonItem
    Private Button166 As DevExpress.XtraBars.BarButtonItem
    Private Button167 As DevExpress.XtraBars.BarButtonItem
    Private Button168 As DevExpress.XtraBars.BarButtonItem
    Private Button169 As DevExpress.XtraBars.BarButtonItem
    Private RibbonPage170 As DevExpress.XtraBars.Ribbon.RibbonPage
    Private RibbonGroup171 As DevExpress.XtraBars.Ribbon.RibbonPageGroup
    Private Button172 As DevExpress.XtraBars.BarButtonItem
    Private Button173 As DevExpress.XtraBars.BarButtonItem
    Private Button174 As DevExpress.XtraBars.BarButtonItem
    Private Button175 As DevExpress.XtraBars.BarButtonItem
    Private Button176 As DevExpress.XtraBars.BarButtonItem
    ''' <summary>
    ''' Starts True. CachedText and SecondaryText start as String.Empty rather than Nothing, so
    ''' string members can be called on them before anything else is assigned.
    ''' </summary>
    Private _isIdle As Boolean = True
    Private CachedText As String = String.Empty
    Private SecondaryText As String = String.Empty

    ''' <summary>
    ''' All component creation, property setup and event wiring happen inside InitializeComponent.
    ''' Code that touches the ribbon fields must run after this call.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
    End Sub

    ''' <summary>
    ''' With Just My Code enabled, the debugger steps over this method instead of stopping inside
    ''' it.
    ''' </summary>
    <System.Diagnostics.DebuggerNonUserCode()>
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' disposing is True only for an explicit Dispose call, so the component container is
        ' released on that path and not during finalization.
        If disposing AndAlso Components IsNot Nothing Then
            Components.Dispose()
        End If
        ' Runs on both the explicit and finalizer paths so the base form always gets to free its
        ' window handle and child controls.
        MyBase.Dispose(disposing)
    End Sub

End Class
