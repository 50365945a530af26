' A DevExpress ribbon main form that declares fields for ribbon buttons and submenus plus a
' readiness flag and status and file-path strings. The constructor calls InitializeComponent, and
' Dispose releases the component container before the base form.
<Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Public NotInheritable Class MainRibbonForm
    Inherits DevExpress.XtraBars.Ribbon.RibbonForm

    'Requerido por el Diseñador de Windows Forms
    Private _components As System.ComponentModel.IContainer

    ''' <summary>
    ''' These ribbon buttons stay Nothing until assigned, so touching one earlier raises
    ''' NullReferenceException.
    ''' </summary>
    Private _barButtonItemImport As DevExpress.XtraBars.BarButtonItem
    Private _barButtonItemExportExcel As DevExpress.XtraBars.BarButtonItem
    Private _barButtonItemSendMail As DevExpress.XtraBars.BarButtonItem
    Private _barButtonItemPageSetup As DevExpress.XtraBars.BarButtonItem
    Private _barSubItemEditMenu As DevExpress.XtraBars.BarSubItem
    Private _barSubItemInsertMenu As DevExpress.XtraBars.BarSubItem
    Private _barSubItemDataMenu As DevExpress.XtraBars.BarSubItem
    Private _barSubItemReviewMenu As DevExpress.XtraBars.BarSubItem
    Private _barSubItemSelection As DevExpress.XtraBars.BarSubItem
    Private _barSubItemClipboard As DevExpress.XtraBars.BarSubItem
    Private _barSubItemStyles As DevExpress.XtraBars.BarSubItem
    Private _barSubItemFonts As DevExpress.XtraBars.BarSubItem
    Private _barSubItemBorders As DevExpress.XtraBars.BarSubItem
    Private _barButtonItemPin As DevExpress.XtraBars.BarButtonItem
    Private _barButtonItemShare As DevExpress.XtraBars.BarButtonItem
    Private _barButtonItemTrash As DevExpress.XtraBars.BarButtonItem

    ''' <summary>
    ''' A class-level Dim is Private, and the form starts out ready.
    ''' </summary>
    Dim _isReady As Boolean = True
    ''' <summary>
    ''' Empty rather than Nothing, so string calls need no null check.
    ''' </summary>
    Private _statusMessage As String = String.Empty
    Private _currentFilePath As String = String.Empty

    ''' <summary>
    ''' The base RibbonForm constructor runs first, so InitializeComponent builds on an initialized
    ''' form.
    ''' </summary>
    Public Sub New()
        MyBase.New()

        'El Diseñador de Windows Forms requiere esta llamada.
        InitializeComponent()
    End Sub

    'Form reemplaza a Dispose para limpiar la lista de componentes.
    <System.Diagnostics.DebuggerNonUserCode()>
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' The Nothing check covers forms that never created a container.
        If disposing AndAlso Not (_components Is Nothing) Then
            _components.Dispose()
        End If
        ' The base is disposed last, after its own components, on both the explicit and finalizer
        ' paths.
        MyBase.Dispose(disposing)
    End Sub

End Class
