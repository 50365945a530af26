' Handles ribbon item clicks for the main form: each handler either forwards to a FormLauncher
' method or builds one of the xFEC or import/export dialogs and shows it modally. The longer
' handlers share one pattern built on the _isIdle field and the form cursor. They run only when
' the form is idle, mark it busy and show a wait cursor, then make the FormLauncher call. Any
' exception is reported in a message box, and Finally restores both the idle flag and the cursor.
' The short handlers have no guard, no cursor change and no catch, so their exceptions leave the
' handler, and handlers pass this form as owner, pass Nothing, or hand over the shared CachedText
' and SecondaryText values.
Imports DevExpress.XtraBars
Imports DevExpress.XtraBars.Ribbon
Imports LORVAVEX.MINETRA.Satelites.Facturak.eFacturasWinForms

Partial Public NotInheritable Class MainRibbonForm
    Inherits RibbonForm

    ''' <summary>
    ''' Calls VerifySeriesBookStructures with this form inside the busy guard that every handler in
    ''' this file touching _isIdle uses. A click that arrives while a guarded call is still running
    ''' (for example through the nested message loop of a dialog the call opens) finds the flag
    ''' False and is ignored instead of starting a second call.
    ''' </summary>
    Private Sub RunFirstAction(ByVal sender As Object, ByVal e As ItemClickEventArgs)
        If Me._isIdle Then
            ' The flag is cleared before the call so the guard covers all of it; within this
            ' handler only the Finally below sets it back to True.
            Me._isIdle = False
            Me.Cursor = Cursors.WaitCursor
            Try
                FormLauncher.VerifySeriesBookStructures(Me)
            Catch ex As System.Exception
                ' The exception message is the single value formatted into the string looked up
                ' for this handler's id; this box has no caption or icon, unlike the one in
                ' OpenProcessWithErrorDialog.
                System.Windows.Forms.MessageBox.Show(String.Format(StringTable.a(-371915419), ex.Message))
            Finally
                ' Finally runs on success and on failure alike. Without it, a thrown exception
                ' would leave _isIdle False and every guarded handler on this form would silently
                ' ignore clicks from then on.
                Me._isIdle = True
                Me.Cursor = Cursors.Default
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Same guarded pattern as RunFirstAction, calling ShowAddendaSelector with this form and using
    ''' its own message id for errors.
    ''' </summary>
    Private Sub RunSecondAction(ByVal sender As Object, ByVal e As ItemClickEventArgs)
        If Me._isIdle Then
            Me._isIdle = False
            Me.Cursor = Cursors.WaitCursor
            Try
                FormLauncher.ShowAddendaSelector(Me)
            Catch ex As System.Exception
                System.Windows.Forms.MessageBox.Show(String.Format(StringTable.a(-371916148), ex.Message))
            Finally
                Me._isIdle = True
                Me.Cursor = Cursors.Default
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Guarded like the others, but FormLauncher.w is called with no arguments, so no owner form is
    ''' passed.
    ''' </summary>
    Private Sub RunParameterlessAction(ByVal sender As Object, ByVal e As ItemClickEventArgs)
        If Me._isIdle Then
            Me._isIdle = False
            Me.Cursor = Cursors.WaitCursor
            Try
                FormLauncher.w()
            Catch ex As System.Exception
                System.Windows.Forms.MessageBox.Show(String.Format(StringTable.a(-371916070), ex.Message))
            Finally
                Me._isIdle = True
                Me.Cursor = Cursors.Default
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Guarded call to SelectDirectionAndImport with this form; RunNullFormActionPa calls the same
    ''' method with Nothing and without the guard, wait cursor or catch.
    ''' </summary>
    Private Sub RunThirdAction(ByVal sender As Object, ByVal e As ItemClickEventArgs)
        If Me._isIdle Then
            Me._isIdle = False
            Me.Cursor = Cursors.WaitCursor
            Try
                FormLauncher.SelectDirectionAndImport(Me)
            Catch ex As System.Exception
                System.Windows.Forms.MessageBox.Show(String.Format(StringTable.a(-371916056), ex.Message))
            Finally
                Me._isIdle = True
                Me.Cursor = Cursors.Default
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Guarded call to OpenBookFromArchive, which takes no owner form.
    ''' </summary>
    Private Sub RunDefaultAction(ByVal sender As Object, ByVal e As ItemClickEventArgs)
        If Me._isIdle Then
            Me._isIdle = False
            Me.Cursor = Cursors.WaitCursor
            Try
                FormLauncher.OpenBookFromArchive()
            Catch ex As System.Exception
                System.Windows.Forms.MessageBox.Show(String.Format(StringTable.a(-371916236), ex.Message))
            Finally
                Me._isIdle = True
                Me.Cursor = Cursors.Default
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Guarded call to ShowCreditNoteList with this form as owner.
    ''' </summary>
    Private Sub RunFourthAction(ByVal sender As Object, ByVal e As ItemClickEventArgs)
        If Me._isIdle Then
            Me._isIdle = False
            Me.Cursor = Cursors.WaitCursor
            Try
                FormLauncher.ShowCreditNoteList(Me)
            Catch ex As System.Exception
                System.Windows.Forms.MessageBox.Show(String.Format(StringTable.a(-371916236), ex.Message))
            Finally
                Me._isIdle = True
                Me.Cursor = Cursors.Default
            End Try
        End If
    End Sub

    ''' <summary>
    ''' The Using block disposes the dialog once ShowDialog returns, because WinForms only hides a
    ''' modally shown form when it closes.
    ''' </summary>
    Private Sub ShowFec650010Dialog(ByVal sender As Object, ByVal e As ItemClickEventArgs)
        Using form As New xFEC650010
            form.ShowDialog()
        End Using
    End Sub

    ''' <summary>
    ''' Guarded call to ShowFec710010 with this form; RunNullFormActionQa reaches the same method
    ''' with Nothing and no guard.
    ''' </summary>
    Private Sub RunFifthAction(ByVal sender As Object, ByVal e As ItemClickEventArgs)
        If Me._isIdle Then
            Me._isIdle = False
            Me.Cursor = Cursors.WaitCursor
            Try
                FormLauncher.ShowFec710010(Me)
            Catch ex As System.Exception
                System.Windows.Forms.MessageBox.Show(String.Format(StringTable.a(-371916200), ex.Message))
            Finally
                Me._isIdle = True
                Me.Cursor = Cursors.Default
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Guarded call to ShowInvoiceDetail with this form as owner.
    ''' </summary>
    Private Sub RunSixthAction(ByVal sender As Object, ByVal e As ItemClickEventArgs)
        If Me._isIdle Then
            Me._isIdle = False
            Me.Cursor = Cursors.WaitCursor
            Try
                FormLauncher.ShowInvoiceDetail(Me)
            Catch ex As System.Exception
                System.Windows.Forms.MessageBox.Show(String.Format(StringTable.a(-371916181), ex.Message))
            Finally
                Me._isIdle = True
                Me.Cursor = Cursors.Default
            End Try
        End If
    End Sub

    Private Sub RunSeventhAction(ByVal sender As Object, ByVal e As ItemClickEventArgs)
        If Me._isIdle Then
            Me._isIdle = False
            Me.Cursor = Cursors.WaitCursor
            Try
                FormLauncher.NoOp(Me)
            Catch ex As System.Exception
                System.Windows.Forms.MessageBox.Show(String.Format(StringTable.a(-371915845), ex.Message))
            Finally
                Me._isIdle = True
                Me.Cursor = Cursors.Default
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Unguarded: there is no _isIdle check, wait cursor or catch, so this call is not blocked by
    ''' the busy flag and any exception from OpenBookFromCatalog propagates out of the click
    ''' handler.
    ''' </summary>
    Private Sub RunEighthAction(ByVal sender As Object, ByVal e As ItemClickEventArgs)
        FormLauncher.OpenBookFromCatalog()
    End Sub

    ''' <summary>
    ''' Guarded call to FormLauncher.z, which takes no arguments.
    ''' </summary>
    Private Sub RunNinthAction(ByVal sender As Object, ByVal e As ItemClickEventArgs)
        If Me._isIdle Then
            Me._isIdle = False
            Me.Cursor = Cursors.WaitCursor
            Try
                FormLauncher.z()
            Catch ex As System.Exception
                System.Windows.Forms.MessageBox.Show(String.Format(StringTable.a(-371915832), ex.Message))
            Finally
                Me._isIdle = True
                Me.Cursor = Cursors.Default
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Guarded call to ShowProductList with this form.
    ''' </summary>
    Private Sub RunTenthAction(ByVal sender As Object, ByVal e As ItemClickEventArgs)
        If Me._isIdle Then
            Me._isIdle = False
            Me.Cursor = Cursors.WaitCursor
            Try
                FormLauncher.ShowProductList(Me)
            Catch ex As System.Exception
                System.Windows.Forms.MessageBox.Show(String.Format(StringTable.a(-371916012), ex.Message))
            Finally
                Me._isIdle = True
                Me.Cursor = Cursors.Default
            End Try
        End If
    End Sub

    Private Sub RunEleventhAction(ByVal sender As Object, ByVal e As ItemClickEventArgs)
        FormLauncher.OpenConcentratorBook()
    End Sub

    ''' <summary>
    ''' From here on most handlers are single unguarded forwards to FormLauncher, with the same
    ''' exception behaviour as RunEighthAction.
    ''' </summary>
    Private Sub RunFormActionJ(ByVal sender As Object, ByVal e As ItemClickEventArgs)
        FormLauncher.ShowPaymentList(Me)
    End Sub

    Private Sub RunEmptyStringsAction(ByVal sender As Object, ByVal e As ItemClickEventArgs)
        FormLauncher.ShowDocumentForm(Me, String.Empty, String.Empty)
    End Sub

    Private Sub RunFormActionL(ByVal sender As Object, ByVal e As ItemClickEventArgs)
        FormLauncher.ShowClientForm(Me)
    End Sub

    ''' <summary>
    ''' Shows xFEC790010 modally with default settings; ShowReciboDialog shows the same form after
    ''' setting IsReciboNET to True.
    ''' </summary>
    Private Sub ShowFec790010Dialog(ByVal sender As Object, ByVal e As ItemClickEventArgs)
        Dim xFEC790010 As New xFEC790010()
        xFEC790010.ShowDialog()
    End Sub

    Private Sub RunTwelfthAction(ByVal sender As Object, ByVal e As ItemClickEventArgs)
        FormLauncher.A()
    End Sub

    Private Sub RunFormActionO(ByVal sender As Object, ByVal e As ItemClickEventArgs)
        FormLauncher.ShowSeriesForm(Me)
    End Sub

    Private Sub RunFormActionP(ByVal sender As Object, ByVal e As ItemClickEventArgs)
        FormLauncher.ShowAuxiliaryForm(Me)
    End Sub

    Private Sub RunFormActionQ(ByVal sender As Object, ByVal e As ItemClickEventArgs)
        FormLauncher.ShowCustomerForm(Me)
    End Sub

    Private Sub RunThirteenthAction(ByVal sender As Object, ByVal e As ItemClickEventArgs)
        FormLauncher.C()
    End Sub

    Private Sub RunFourteenthAction(ByVal sender As Object, ByVal e As ItemClickEventArgs)
        FormLauncher.D()
    End Sub

    ''' <summary>
    ''' The Using block disposes the dialog after it closes, as in ShowFec650010Dialog.
    ''' </summary>
    Private Sub ShowFec860010Dialog(ByVal sender As Object, ByVal e As ItemClickEventArgs)
        Using xFEC860010 As New xFEC860010
            xFEC860010.ShowDialog()
        End Using
    End Sub

    Private Sub RunFifteenthAction(ByVal sender As Object, ByVal e As ItemClickEventArgs)
        FormLauncher.E()
    End Sub

    Private Sub RunSixteenthAction(ByVal sender As Object, ByVal e As ItemClickEventArgs)
        FormLauncher.H()
    End Sub

    ''' <summary>
    ''' Passes Nothing as the only argument, where most other launchers receive this form.
    ''' </summary>
    Private Sub RunStartupAction(ByVal sender As Object, ByVal e As ItemClickEventArgs)
        FormLauncher.LaunchWarehouseViewer(Nothing)
    End Sub

    Private Sub RunFormActionX(ByVal sender As Object, ByVal e As ItemClickEventArgs)
        FormLauncher.NoOpFormHandler(Me)
    End Sub

    Private Sub RunFormActionY(ByVal sender As Object, ByVal e As ItemClickEventArgs)
        FormLauncher.RunDailyCloseDateSelection(Me)
    End Sub

    Private Sub RunFormActionZ(ByVal sender As Object, ByVal e As ItemClickEventArgs)
        FormLauncher.ShowRemissionList(Me)
    End Sub

    ''' <summary>
    ''' This is the only guarded handler among the later entries; it uses the same busy-flag,
    ''' wait-cursor and message-box pattern as RunFirstAction, around FormLauncher.M.
    ''' </summary>
    Private Sub RunSeventeenthAction(ByVal sender As Object, ByVal e As ItemClickEventArgs)
        If Me._isIdle Then
            Me._isIdle = False
            Me.Cursor = Cursors.WaitCursor
            Try
                FormLauncher.M(Me)
            Catch ex As System.Exception
                System.Windows.Forms.MessageBox.Show(String.Format(StringTable.a(-371915986), ex.Message))
            Finally
                Me._isIdle = True
                Me.Cursor = Cursors.Default
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Passes this form as the first argument and Nothing as the second.
    ''' </summary>
    Private Sub RunStartupFormAction(ByVal sender As Object, ByVal e As ItemClickEventArgs)
        FormLauncher.OpenCfdInvoiceForm(Me, Nothing)
    End Sub

    Private Sub RunEighteenthAction(ByVal sender As Object, ByVal e As ItemClickEventArgs)
        FormLauncher.F()
    End Sub

    Private Sub RunNineteenthAction(ByVal sender As Object, ByVal e As ItemClickEventArgs)
        FormLauncher.K()
    End Sub

    ''' <summary>
    ''' Passes this form and two empty strings to d; RunActionWithSelection calls d with Nothing and
    ''' the shared CachedText and SecondaryText instead.
    ''' </summary>
    Private Sub RunFormEmptyAction(ByVal sender As Object, ByVal e As ItemClickEventArgs)
        FormLauncher.d(Me, String.Empty, String.Empty)
    End Sub

    ''' <summary>
    ''' This handler and each later RunNullFormAction handler pass Nothing as their single argument
    ''' where other handlers pass this form.
    ''' </summary>
    Private Sub RunNullFormActionFa(ByVal sender As Object, ByVal e As ItemClickEventArgs)
        FormLauncher.ShowInvoiceEntry(Nothing)
    End Sub

    Private Sub RunNullFormActionGa(ByVal sender As Object, ByVal e As ItemClickEventArgs)
        FormLauncher.ShowInvoiceReport(Nothing)
    End Sub

    Private Sub RunNullFormActionHa(ByVal sender As Object, ByVal e As ItemClickEventArgs)
        FormLauncher.ShowInvoiceSummary(Nothing)
    End Sub

    Private Sub RunNullFormActionIa(ByVal sender As Object, ByVal e As ItemClickEventArgs)
        FormLauncher.ShowFec101010(Nothing)
    End Sub

    Private Sub RunNullFormActionJa(ByVal sender As Object, ByVal e As ItemClickEventArgs)
        FormLauncher.ShowRecibonetInvoice(Nothing)
    End Sub

    Private Sub ShowReciboDialog(ByVal sender As Object, ByVal e As ItemClickEventArgs)
        Dim xFEC790010 As New xFEC790010
        ' Must be set before ShowDialog, because that call blocks until the dialog closes and a
        ' value assigned afterwards would arrive too late; this flag is the only difference from
        ' ShowFec790010Dialog.
        xFEC790010.IsReciboNET = True
        Dim result As DialogResult = xFEC790010.ShowDialog
    End Sub

    Private Sub RunTwentiethAction(ByVal sender As Object, ByVal e As ItemClickEventArgs)
        FormLauncher.B()
    End Sub

    Private Sub RunNullFormActionMa(ByVal sender As Object, ByVal e As ItemClickEventArgs)
        FormLauncher.ShowReciboNet(Nothing)
    End Sub

    Private Sub RunNullFormActionNa(ByVal sender As Object, ByVal e As ItemClickEventArgs)
        FormLauncher.ShowStandardForm(Nothing)
    End Sub

    Private Sub RunNullObjectAction(ByVal sender As Object, ByVal e As ItemClickEventArgs)
        FormLauncher.a(Nothing)
    End Sub

    ''' <summary>
    ''' Calls the same method as RunThirdAction, but with Nothing instead of this form and outside
    ''' the busy guard.
    ''' </summary>
    Private Sub RunNullFormActionPa(ByVal sender As Object, ByVal e As ItemClickEventArgs)
        FormLauncher.SelectDirectionAndImport(Nothing)
    End Sub

    Private Sub RunNullFormActionQa(ByVal sender As Object, ByVal e As ItemClickEventArgs)
        FormLauncher.ShowFec710010(Nothing)
    End Sub

    Private Sub RunNullFormActionRa(ByVal sender As Object, ByVal e As ItemClickEventArgs)
        FormLauncher.ShowUtilityForm(Nothing)
    End Sub

    Private Sub HandleEmptySa(ByVal sender As Object, ByVal e As ItemClickEventArgs)
    End Sub

    Private Sub HandleEmptyTa(ByVal sender As Object, ByVal e As ItemClickEventArgs)

    End Sub

    ''' <summary>
    ''' The dialogs from here to OpenAboutDialog are each constructed fresh on every click and shown
    ''' modally; the result of ShowDialog is not read.
    ''' </summary>
    Private Sub OpenImportDialog(ByVal sender As Object, ByVal e As ItemClickEventArgs)
        Dim dialog As New ImportDialog
        dialog.ShowDialog()
    End Sub

    Private Sub OpenExportDialog(ByVal sender As Object, ByVal e As ItemClickEventArgs)
        Dim dialog As New ExportDialog
        dialog.ShowDialog()
    End Sub

    Private Sub OpenSearchDialog(ByVal sender As Object, ByVal e As ItemClickEventArgs)
        Dim dialog As New ConfigForm
        dialog.ShowDialog()
    End Sub

    Private Sub OpenPrintDialog(ByVal sender As Object, ByVal e As ItemClickEventArgs)
        Dim dialog As New ClientImportForm
        dialog.ShowDialog()
    End Sub

    Private Sub OpenSettingsDialog(ByVal sender As Object, ByVal e As ItemClickEventArgs)
        Dim dialog As New ExcelImportForm
        dialog.ShowDialog()
    End Sub

    Private Sub OpenReportDialog(ByVal sender As Object, ByVal e As ItemClickEventArgs)
        Dim dialog As New InvoiceImportForm
        dialog.ShowDialog()
    End Sub

    Private Sub OpenAboutDialog(ByVal sender As Object, ByVal e As ItemClickEventArgs)
        Dim dialog As New AboutDialog
        dialog.ShowDialog()
    End Sub

    Private Sub ShowFec500011Dialog(ByVal sender As Object, ByVal e As ItemClickEventArgs)
        Dim xFEC500011 As New xFEC500011

        xFEC500011.ShowDialog()

    End Sub

    Private Sub ShowFec500210Dialog(ByVal sender As Object, ByVal e As ItemClickEventArgs)
        Dim xFEC500210 As New xFEC500210
        ' Both values come from this form's shared CachedText and SecondaryText. They are assigned
        ' before ShowDialog because that call blocks until the dialog closes;
        ' RunActionWithSelection passes the same pair to FormLauncher.d.
        xFEC500210.ViewOperation = CachedText
        xFEC500210.ViewSeries = SecondaryText
        xFEC500210.ShowDialog()

    End Sub

    Private Sub ShowFec500213Dialog(ByVal sender As Object, ByVal e As ItemClickEventArgs)
        Dim xFEC500213 As New xFEC500213
        xFEC500213.ShowDialog()

    End Sub

    Private Sub ShowFec500510Dialog(ByVal sender As Object, ByVal e As ItemClickEventArgs)
        Dim xFEC500510 As New xFEC500510
        xFEC500510.ShowDialog()

    End Sub

    Private Sub HandleEmptyFa(ByVal sender As Object, ByVal e As ItemClickEventArgs)
    End Sub

    ''' <summary>
    ''' The three ShowFec820110Source handlers differ only in the TypeSource value given to
    ''' SourceDataFrom before the dialog opens: Datos, Archivos or Internet.
    ''' </summary>
    Private Sub ShowFec820110SourceZero(ByVal sender As Object, ByVal e As ItemClickEventArgs)

        Dim xFEC820110 As New xFEC820110
        ' Must be assigned before ShowDialog, which blocks until the dialog closes.
        xFEC820110.SourceDataFrom = LORVAVEX.MINETRA.Satelites.Facturak.eFacturasWinForms.xFEC820110.TypeSource.Datos
        Dim result As DialogResult = xFEC820110.ShowDialog
    End Sub

    Private Sub ShowFec820110SourceOne(ByVal sender As Object, ByVal e As ItemClickEventArgs)

        Dim xFEC820110 As New xFEC820110
        xFEC820110.SourceDataFrom = LORVAVEX.MINETRA.Satelites.Facturak.eFacturasWinForms.xFEC820110.TypeSource.Archivos
        Dim result As DialogResult = xFEC820110.ShowDialog
    End Sub

    Private Sub ShowFec820110SourceTwo(ByVal sender As Object, ByVal e As ItemClickEventArgs)
        Dim xFEC820110 As New xFEC820110
        xFEC820110.SourceDataFrom = LORVAVEX.MINETRA.Satelites.Facturak.eFacturasWinForms.xFEC820110.TypeSource.Internet
        Dim result As DialogResult = xFEC820110.ShowDialog
    End Sub

    Private Sub HandleEmptyJa(ByVal sender As Object, ByVal e As ItemClickEventArgs)
    End Sub

    Private Sub RunNullFormActionKa(ByVal sender As Object, ByVal e As ItemClickEventArgs)
        FormLauncher.ShowExtraForm(Nothing)
    End Sub

    Private Sub RunActionLa(ByVal sender As Object, ByVal e As ItemClickEventArgs)
        FormLauncher.ConfirmAndDownloadCertificates()
    End Sub

    Private Sub RunActionMa(ByVal sender As Object, ByVal e As ItemClickEventArgs)
        FormLauncher.ShowReportDialog()
    End Sub

    Private Sub RunActionNa(ByVal sender As Object, ByVal e As ItemClickEventArgs)
        FormLauncher.y()
    End Sub

    ''' <summary>
    ''' Hands this form's current CachedText and SecondaryText to d with no owner. The values are
    ''' read at click time, so any change to them between clicks is seen here.
    ''' </summary>
    Private Sub RunActionWithSelection(ByVal sender As Object, ByVal e As ItemClickEventArgs)
        FormLauncher.d(Nothing, CachedText, SecondaryText)
    End Sub

    Private Sub ShowFec760010Dialog(ByVal sender As Object, ByVal e As ItemClickEventArgs)

        Dim xFEC760010 As New xFEC760010

        xFEC760010.ShowDialog()


    End Sub

    Private Sub RunActionWithResourceName(ByVal sender As Object, ByVal e As ItemClickEventArgs)
        FormLauncher.ShowXmlDataTable(StringTable.a(-371851977))
    End Sub

    Private Sub HandleEmptyRa(ByVal sender As Object, ByVal e As ItemClickEventArgs)

    End Sub

    Private Sub RunNullFormActionSa(ByVal sender As Object, ByVal e As ItemClickEventArgs)
        FormLauncher.OpenFacturasForm(Nothing)
    End Sub

    ''' <summary>
    ''' Starts an external process from two StringTable values, passed as file name and arguments by
    ''' the two-string overload of Process.Start. A failure such as a missing executable raises an
    ''' exception that is shown here instead of leaving the handler.
    ''' </summary>
    Private Sub OpenProcessWithErrorDialog(ByVal sender As Object, ByVal e As ItemClickEventArgs)
        Try
            System.Diagnostics.Process.Start(StringTable.a(-371915925), StringTable.a(-371916641))
        Catch ex As System.Exception
            ' Unlike the busy-guard handlers, this box has a caption, an OK button and an
            ' exclamation icon; the handler sets no _isIdle guard and no wait cursor.
            System.Windows.Forms.MessageBox.Show(String.Format(StringTable.a(-371916622), ex.Message), StringTable.a(-371860034), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
        End Try
    End Sub

    Private Sub RunActionP(ByVal sender As Object, ByVal e As ItemClickEventArgs)
        FormLauncher.ShowFec1140Form()
    End Sub

    ''' <summary>
    ''' Passes this form as owner, like every other RunFormAction handler.
    ''' </summary>
    Private Sub RunFormActionVa(ByVal sender As Object, ByVal e As ItemClickEventArgs)
        FormLauncher.OpenChildForm(Me)
    End Sub
End Class
