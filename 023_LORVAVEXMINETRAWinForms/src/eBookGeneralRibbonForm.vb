''' <summary>
''' Base of the programs' ribbon windows: a ribbon on top, the form's own controls in ClientPanel
''' and a status bar with the form name, the user and the program message. The subclasses guard
''' their handlers with bEnableEvents and run their first-load code once through bStart.
''' </summary>
Public Class eBookGeneralRibbonForm

    ''' <summary>
    ''' Cleared by a handler while it runs, so that events raised meanwhile are ignored.
    ''' </summary>
    Public bEnableEvents As Boolean = True

    ''' <summary>
    ''' True until the subclass has run its first-load code.
    ''' </summary>
    Public bStart As Boolean = True

    ''' <summary>
    ''' Form data that the designer of each subclass records.
    ''' </summary>
    Public Property ProgramadorAutor As String
    Public Property DescripcionFormulario As String
    Public Property FechaCreacionFormulario As Date
    Public Property ProgramadorUltimaModificación As String
    Public Property FechaModificacionFormulario As Date

    ''' <summary>
    ''' Address of the form's documentation, opened with F1.
    ''' </summary>
    Public Property UrlDocumentation As String

    Public Sub New()
        InitializeBaseComponent()
    End Sub

    ''' <summary>
    ''' Shows the message in the status bar and repaints it at once, so that it is seen while a
    ''' long task runs on the window's thread.
    ''' </summary>
    Public Sub SetProgramMessage(Optional ByVal Message As String = "")
        ProgramMessageBarStaticItem.Caption = Message
        RibbonStatusBar.Refresh()
    End Sub

    ''' <summary>
    ''' Posted rather than run, so that a subclass's own handler of the button still runs first.
    ''' </summary>
    Private Sub ExitBarButtonItem_ItemClick(ByVal sender As Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs) Handles ExitBarButtonItem.ItemClick
        BeginInvoke(New MethodInvoker(AddressOf Close))
    End Sub

    Private Sub eBookGeneralRibbonForm_KeyDown(ByVal sender As Object, ByVal e As KeyEventArgs) Handles Me.KeyDown
        If e.KeyCode = Keys.F1 AndAlso Not String.IsNullOrWhiteSpace(UrlDocumentation) Then
            Process.Start(UrlDocumentation)
            e.Handled = True
        End If
    End Sub

End Class
