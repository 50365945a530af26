' Routes the main form's ribbon button clicks to one dispatcher, MainProcessToAction, which builds
' a PrincipalMenuOptions object from an action string, binds it to this form and runs it. The
' bEnableEvents flag stops a second action from starting while one is still running. Whether the
' action succeeds or fails, the dispatcher resets that flag, the wait cursor and the program
' message. RestoreButton and ShowInvoiceList instead open a modal form directly and skip the
' guard.
Imports LORVAVEX.MINETRA.WinForms

Partial Public NotInheritable Class MainRibbonForm

#Region " Windows Form Designer generated code "

    ''' <summary>
    ''' Calls the base constructor and then InitializeComponent, which creates the designer
    ''' controls, so any code that touches the ribbon items has to come after that call.
    ''' </summary>
    Public Sub New()
        MyBase.New()

        'Llamada necesaria para el Diseñador de Windows Forms.
        InitializeComponent()

        'Agregue cualquier inicialización después de la llamada a InitializeComponent()

    End Sub

#End Region

#Region " Main Menu Bar Methods "

    Private Sub FileButton_ItemClick(ByVal sender As Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs) Handles FileButton.ItemClick
        ' Each dispatching handler passes the result of StringLookup.a with its own fixed key to
        ' MainProcessToAction, so the action a button runs depends only on that key.
        MainProcessToAction(StringLookup.a(1663634055))
    End Sub

    Private Sub ToolsButton_ItemClick(ByVal sender As Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs) Handles ToolsButton.ItemClick
        MainProcessToAction(StringLookup.a(1663632967))
    End Sub

    Private Sub ExportButton_ItemClick(ByVal sender As Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs) Handles ExportButton.ItemClick
        MainProcessToAction(StringLookup.a(1663634085))
    End Sub

    Private Sub RestoreButton_ItemClick(ByVal sender As Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs) Handles RestoreButton.ItemClick
        ' Opens LaForm modally outside MainProcessToAction, so bEnableEvents does not block this
        ' click and no handler here catches its exceptions; Using disposes the form once
        ' ShowDialog returns.
        Using frm As New LaForm()
            frm.ShowDialog()
        End Using
    End Sub

    Private Sub MaximizeButton_ItemClick(ByVal sender As Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs) Handles MaximizeButton.ItemClick
        MainProcessToAction(StringLookup.a(1663634250))
    End Sub

    Private Sub PrintPreviewButton_ItemClick(ByVal sender As Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs) Handles PrintPreviewButton.ItemClick
        MainProcessToAction(StringLookup.a(1663634173))
    End Sub

    Private Sub AboutButton_ItemClick(ByVal sender As Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs) Handles AboutButton.ItemClick
        MainProcessToAction(StringLookup.a(1663634167))
    End Sub

    Private Sub LogoutButton_ItemClick(ByVal sender As Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs) Handles LogoutButton.ItemClick
        MainProcessToAction(StringLookup.a(1663634143))
    End Sub

    Private Sub BackupButton_ItemClick(ByVal sender As Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs) Handles BackupButton.ItemClick
        MainProcessToAction(StringLookup.a(1663634121))
    End Sub

    Private Sub LoginButton_ItemClick(ByVal sender As Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs) Handles LoginButton.ItemClick
        MainProcessToAction(StringLookup.a(1663634145))
    End Sub

    ''' <summary>
    ''' Has no Handles clause, so it runs only when attached to an event some other way; it shows
    ''' InvoiceListForm modally and disposes it afterwards.
    ''' </summary>
    Private Sub ShowInvoiceList(ByVal sender As Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs)
        Using frm As New InvoiceListForm()
            frm.ShowDialog()
        End Using
    End Sub

    Private Sub UserButton_ItemClick(ByVal sender As Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs) Handles UserButton.ItemClick
        MainProcessToAction(StringLookup.a(1663634203))
    End Sub

    Private Sub CascadeButton_ItemClick(ByVal sender As Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs) Handles CascadeButton.ItemClick
        MainProcessToAction(StringLookup.a(1663634197))
    End Sub

    Private Sub TileButton_ItemClick(ByVal sender As Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs) Handles TileButton.ItemClick
        MainProcessToAction(StringLookup.a(1663634191))
    End Sub

    Private Sub CloseButton_ItemClick(ByVal sender As Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs) Handles CloseButton.ItemClick
        MainProcessToAction(StringLookup.a(1663634233))
    End Sub

    Private Sub CloseAllButton_ItemClick(ByVal sender As Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs) Handles CloseAllButton.ItemClick
        MainProcessToAction(StringLookup.a(1663634227))
    End Sub

    Private Sub NextWindowButton_ItemClick(ByVal sender As Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs) Handles NextWindowButton.ItemClick
        MainProcessToAction(StringLookup.a(1663634221))
    End Sub

    Private Sub ArrangeButton_ItemClick(ByVal sender As Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs) Handles ArrangeButton.ItemClick
        ' MainProcessToAction already catches failures of the action itself. This Catch only sees
        ' exceptions raised outside that Try, such as while evaluating the argument or in its
        ' Finally block, and this Finally restores the cursor even then.
        Try
            Me.Cursor = Cursors.WaitCursor
            MainProcessToAction(StringLookup.a(1663634215))
        Catch ex As Exception
            MessageBox.Show(ex.Message)
        Finally
            Me.Cursor = Cursors.Default
        End Try
    End Sub

    Private Sub MinimizeButton_ItemClick(ByVal sender As Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs) Handles MinimizeButton.ItemClick
        MainProcessToAction(StringLookup.a(1663634244))
    End Sub

    Private Sub RestoreWindowButton_ItemClick(ByVal sender As Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs) Handles RestoreWindowButton.ItemClick
        MainProcessToAction(StringLookup.a(1663634302))
    End Sub

    Private Sub ToggleButton_ItemClick(ByVal sender As Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs) Handles ToggleButton.ItemClick
        MainProcessToAction(StringLookup.a(1663598309))
    End Sub

    ''' <summary>
    ''' Common path for the ribbon handlers; Accion is the action string handed on to
    ''' PrincipalMenuOptions.
    ''' </summary>
    Private Sub MainProcessToAction(ByVal Accion As String)
        ' Re-entrancy guard: while an action runs the flag is False, so a click that arrives
        ' before the action finishes returns at once instead of starting a second one.
        If Not bEnableEvents Then Exit Sub
        ' The Finally block sets the flag back to True whether the action succeeds or throws.
        bEnableEvents = False
        Me.Cursor = Cursors.WaitCursor
        Try
            ' A new option object is built for every click and given this form as ParentForm
            ' before PerformOption runs it.
            Dim oActionAndEvent As New PrincipalMenuOptions(Accion)
            oActionAndEvent.ParentForm = Me
            oActionAndEvent.PerformOption()
        Catch ex As Exception
            ' The format text and the second argument both come from StringLookup.a; the exception
            ' message and stack trace fill the first and third places, and the failure is reported
            ' here rather than rethrown.
            MessageBox.Show(String.Format(StringLookup.a(1663666623), ex.Message, StringLookup.a(1663633607), ex.StackTrace))
        Finally
            ' Calls SetProgramMessage with an empty string and re-enables clicks on success and on
            ' failure alike.
            SetProgramMessage(String.Empty)
            bEnableEvents = True
            Me.Cursor = Cursors.Default
        End Try
    End Sub

    Private Sub ContentsButton_ItemClick(ByVal sender As Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs) Handles ContentsButton.ItemClick
        ' The help-menu handlers use the same dispatch as the other buttons, each with its own
        ' key.
        MainProcessToAction(StringLookup.a(1663634331))
    End Sub

    Private Sub IndexButton_ItemClick(ByVal sender As Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs) Handles IndexButton.ItemClick
        MainProcessToAction(StringLookup.a(1663634368))
    End Sub

    Private Sub AboutLinkButton_ItemClick(ByVal sender As Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs) Handles AboutLinkButton.ItemClick
        MainProcessToAction(StringLookup.a(1663634115))
    End Sub

    Private Sub SupportButton_ItemClick(ByVal sender As Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs) Handles SupportButton.ItemClick
        MainProcessToAction(StringLookup.a(1663634257))
    End Sub

#End Region

End Class
