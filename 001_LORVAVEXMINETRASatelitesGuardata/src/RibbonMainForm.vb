''' <summary>
''' Routes ribbon button clicks to application options. Most handlers pass a fixed option code to
''' ExecuteOption, which wraps it in a Classes.CLS_MenuOption bound to this form and calls
''' PerformOption. The print format assignment handler opens its dialog directly instead.
''' ExecuteOption uses the bEnableEvents flag as a guard: while it is False, a call is dropped
''' rather than queued. The flag, cursor and program message are restored in a Finally block whether
''' the option succeeds or throws.
''' </summary>
Public Class RibbonMainForm

#Region "   START UP OPTIONS"

    Private Sub CHKBarButtonItem_ItemClick(ByVal sender As System.Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs) Handles CHKBarButtonItem.ItemClick
        ExecuteOption("GAA")
    End Sub

#End Region

#Region "   GENERAL OPTIONS"

    Private Sub GeneralImportBarButtonItem_ItemClick(ByVal sender As System.Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs) Handles GeneralImportBarButtonItem.ItemClick
        ExecuteOption("GJZ")
    End Sub

    Private Sub BarButtonItem1_ItemClick(ByVal sender As System.Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs) Handles BarButtonItem1.ItemClick
        ExecuteOption("GAC")
    End Sub

    Private Sub AdjunrarRPTBarButtonItem_ItemClick(ByVal sender As System.Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs) Handles AdjunrarRPTBarButtonItem.ItemClick
        ' Opens the print format assignment form modally without going through ExecuteOption, so
        ' the bEnableEvents guard and the program message reset do not apply here. Using disposes
        ' the form once ShowDialog returns.
        Using frm As New Forms.PrintFormatAssignForm
            frm.ShowDialog()
        End Using
    End Sub

    Private Sub gMaestraBarButtonItem_ItemClick(ByVal sender As System.Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs) Handles gMaestraBarButtonItem.ItemClick
        ExecuteOption("GAS")
    End Sub

#End Region

#Region "   CONFIGURATION"

    Private Sub ConfiguracionGeneralBarButtonItem_ItemClick(ByVal sender As System.Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs) Handles ConfiguracionGeneralBarButtonItem.ItemClick
        ExecuteOption("GAI")
    End Sub

    Private Sub BitacoraBarButtonItem_ItemClick(ByVal sender As System.Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs) Handles BitacoraBarButtonItem.ItemClick
        ExecuteOption("GAJ")
    End Sub

    Private Sub nComprobantesBarButtonItem_ItemClick(ByVal sender As System.Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs) Handles nComprobantesBarButtonItem.ItemClick
        ExecuteOption("GAD")
    End Sub

    Private Sub CatalogoAgrucacionBarButtonItem_ItemClick(ByVal sender As System.Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs) Handles CatalogoAgrucacionBarButtonItem.ItemClick
        ExecuteOption("GAE")
    End Sub

    Private Sub ResumenBarButtonItem_ItemClick(ByVal sender As System.Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs) Handles ResumenBarButtonItem.ItemClick
        ExecuteOption("GAK")
    End Sub

    Private Sub BarButtonItem2_ItemClick(ByVal sender As System.Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs)
        Using frm As New Forms.GuardataImportForm
            frm.ShowDialog()
        End Using
    End Sub
#End Region

#Region "    CUENTA CONTABLE"

    Private Sub ClientesBarButtonItem_ItemClick(ByVal sender As System.Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs) Handles ClientesBarButtonItem.ItemClick
        ExecuteOption("GAL")
    End Sub

    Private Sub eSupplierBarButtonItem_ItemClick(ByVal sender As System.Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs) Handles eSupplierBarButtonItem.ItemClick
        ExecuteOption("GAM")
    End Sub

    Private Sub ProductBarButtonItem_ItemClick(ByVal sender As System.Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs) Handles ProductBarButtonItem.ItemClick
        ExecuteOption("GAN")
    End Sub

    Private Sub ProductSupplierBarButtonItem_ItemClick(ByVal sender As System.Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs) Handles ProductSupplierBarButtonItem.ItemClick
        ExecuteOption("GAO")
    End Sub

    Private Sub TrabajadorBarButtonItem_ItemClick(ByVal sender As System.Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs) Handles TrabajadorBarButtonItem.ItemClick
        ExecuteOption("GAP")
    End Sub

    Private Sub ProductosTrabajadorBarButtonItem_ItemClick(ByVal sender As System.Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs) Handles ProductosTrabajadorBarButtonItem.ItemClick
        ExecuteOption("GAQ")
    End Sub
#End Region

#Region "   CHK PROCESS"

    Private Sub FillBarButtonItem_ItemClick(ByVal sender As System.Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs) Handles FillBarButtonItem.ItemClick
        Try
            ' The wait cursor is set before ExecuteOption runs. ExecuteOption resets the cursor to
            ' Default in its own Finally, and the Finally below sets Default again after that.
            Me.Cursor = Cursors.WaitCursor
            ExecuteOption("GAR")
        Catch ex As Exception
            MessageBox.Show(ex.Message)

        Finally
            Me.Cursor = Cursors.Default
        End Try
    End Sub
    Private Sub GroupComprobantesBarButtonItem_ItemClick(ByVal sender As System.Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs) Handles GroupComprobantesBarButtonItem.ItemClick
        ExecuteOption("GAT")
    End Sub
    Private Sub NoAccountingBarButtonItem_ItemClick(ByVal sender As System.Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs) Handles NoAccountingBarButtonItem.ItemClick
        ExecuteOption("GAU")
    End Sub

#End Region

  
#Region "   RESTRICCIONES"
    Private Sub RestriccionesBarButtonItem_ItemClick(ByVal sender As System.Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs) Handles RestriccionesBarButtonItem.ItemClick
        ' This longer code is passed unchanged, just like the three-letter codes. ExecuteOption
        ' does not check the format of the code it receives.
        ExecuteOption("xANC220010")
    End Sub
#End Region

    'Esa sub rutina solo sirve para realizar la invocacion de los SubMenus.
    Private Sub ExecuteOption(ByVal OptionName As String)
        ' If bEnableEvents is False, the call returns without doing anything. No option runs, no
        ' cursor changes and no message is shown.
        If bEnableEvents Then
            ' The flag is cleared before any work starts. A second call that arrives during
            ' PerformOption, for example from a nested event, then fails the check above and is
            ' ignored.
            bEnableEvents = False
            Cursor = Cursors.WaitCursor
            Try
                ' The option name is handed to CLS_MenuOption exactly as received. No lookup or
                ' validation of the code happens in this form.
                Dim mnuOption As New Classes.CLS_MenuOption(OptionName)
                ' ParentForm is assigned before PerformOption, so the option already has this form
                ' available when it runs.
                mnuOption.ParentForm = Me
                mnuOption.PerformOption()
            Catch ex As Exception
                ' Failures are shown as the message and the stack trace, separated by CR/LF. The
                ' exception is not rethrown, so the clicking handler never sees it.
                MessageBox.Show(String.Format("{0}{1}{2}", ex.Message, vbCrLf, ex.StackTrace))
            Finally
                ' This runs on success and failure alike: the status message is cleared and the
                ' flag is re-enabled. Without resetting bEnableEvents here, one failing option
                ' would leave every later ExecuteOption call ignored.
                Call SetProgramMessage("")
                bEnableEvents = True
                Cursor = Cursors.Default
            End Try
        End If
    End Sub

    Private Sub ImpoertTXTBarButtonItem_ItemClick(sender As System.Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles ImpoertTXTBarButtonItem.ItemClick
        ExecuteOption("GAV")
    End Sub

    Private Sub BarButtonItem2_ItemClick_1(sender As System.Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles BarButtonItem2.ItemClick
        ExecuteOption("GAZ")
    End Sub

    Private Sub BarButtonItem4_ItemClick_1(sender As System.Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles BarButtonItem4.ItemClick
        ExecuteOption("GAG")
    End Sub

    Private Sub BarButtonItem11_ItemClick(sender As System.Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles BarButtonItem11.ItemClick
        ' "HELP" goes through the same ExecuteOption path as the other codes, so it is subject to
        ' the same guard and error display.
        ExecuteOption("HELP")
    End Sub
End Class
