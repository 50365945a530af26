' Click handlers for the ribbon's sales menu. Each handler either opens a modal dialog or forwards
' to a shared AppActions member, mostly passing Nothing instead of a form, and ignores both the
' sender and the event arguments.
Imports DevExpress.Data
Imports DevExpress.Utils
Imports DevExpress.XtraBars
Imports DevExpress.XtraEditors

Partial Public NotInheritable Class MainRibbonForm
    Inherits DevExpress.XtraBars.Ribbon.RibbonForm


#Region "Click Handlers Menu Ventas"

    ''' <summary>
    ''' ShowDialog blocks until the user closes the form. A form shown modally is not disposed on
    ''' close, so Dispose releases it explicitly.
    ''' </summary>
    Private Sub ShowFec790010Dialog(sender As Object, e As ItemClickEventArgs)
        Dim formFacturar As New LORVAVEX.MINETRA.Satelites.Facturak.eFacturasWinForms.xFEC790010
        formFacturar.ShowDialog()
        formFacturar.Dispose()
    End Sub

    Private Sub ApplyToThisForm(sender As Object, e As ItemClickEventArgs)
        ' Passes the ribbon form itself to AppActions.g.
        AppActions.g(Me)
    End Sub

    Private Sub RunStartupAction(sender As Object, e As ItemClickEventArgs)
        AppActions.s()
    End Sub

    ''' <summary>
    ''' Has an empty body, so clicking its item does nothing.
    ''' </summary>
    Private Sub OnEmptyItemClick(sender As Object, e As ItemClickEventArgs)
    End Sub

    Private Sub RunOnNullFormA(sender As Object, e As ItemClickEventArgs)
        AppActions.n(Nothing)
    End Sub

    Private Sub RunOnNullFormB(sender As Object, e As ItemClickEventArgs)
        AppActions.d(Nothing)
    End Sub

    Private Sub RunOnNullFormC(sender As Object, e As ItemClickEventArgs)
        AppActions.ew(Nothing)
    End Sub

    Private Sub RunLookupActionWithForm(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs)
        ' The second argument is a string fetched from StringResources by a fixed key.
        AppActions.b(Nothing, StringResources.a(-254451087))
    End Sub

    Private Sub RunOnNullFormD(sender As Object, e As ItemClickEventArgs)
        AppActions.k(Nothing)
    End Sub

    Private Sub RunOnNullFormE(sender As Object, e As ItemClickEventArgs)
        AppActions.j(Nothing)
    End Sub

    Private Sub RunOnNullFormF(sender As Object, e As ItemClickEventArgs)
        AppActions.m(Nothing)
    End Sub

    Private Sub RunOnNullFormG(sender As Object, e As ItemClickEventArgs)
        AppActions.o(Nothing)
    End Sub

    Private Sub ShowConfigurationDialog(sender As Object, e As ItemClickEventArgs)
        Dim formConfiguracion As New ConfigurationForm
        formConfiguracion.ShowDialog()
        formConfiguracion.Dispose()
    End Sub

    Private Sub ShowSearchDialog(sender As Object, e As ItemClickEventArgs)
        Dim formOpciones As New OptionsDialog
        formOpciones.ShowDialog()
    End Sub

    Private Sub ShowReportDialog(sender As Object, e As ItemClickEventArgs)
        Dim formListado As New ListDialog
        formListado.ShowDialog()
    End Sub

    Private Sub ShowTypeSourceDialog(sender As Object, e As ItemClickEventArgs)
        ' The Using block disposes the dialog on every exit path. SourceDataFrom is set in the
        ' initializer, so it already holds Database before ShowDialog runs.
        Using formTipo As New LORVAVEX.MINETRA.Satelites.Facturak.eFacturasWinForms.xFEC820110() With {.SourceDataFrom = LORVAVEX.MINETRA.Satelites.Facturak.eFacturasWinForms.xFEC820110.TypeSource.Database}
            Dim result As DialogResult = formTipo.ShowDialog()
        End Using
    End Sub

    Private Sub ShowOptionsDialog(sender As Object, e As ItemClickEventArgs)
        Dim formExportar As New ExportDialog
        ' The export mode is chosen through a before the dialog is shown.
        formExportar.a(ExportDialog.ExportMode.Excel)
        Dim result As DialogResult = formExportar.ShowDialog()
        formExportar.Dispose()
    End Sub

    Private Sub RunShutdownAction(sender As Object, e As ItemClickEventArgs)
        ' Calls the parameterless o, the same call RunRefreshAction makes, not the o(Nothing) call
        ' used by RunOnNullFormG.
        AppActions.o()
    End Sub

    Private Sub RunLookupAction(sender As Object, e As ItemClickEventArgs)
        AppActions.c(StringResources.a(-254448655))
    End Sub

    Private Sub RunOnNullFormH(sender As Object, e As ItemClickEventArgs)
        ' Calls s with Nothing as its argument, unlike RunStartupAction, which calls s with no
        ' arguments.
        AppActions.s(Nothing)
    End Sub

    Private Sub RunRefreshAction(sender As Object, e As ItemClickEventArgs)
        AppActions.o()
    End Sub

#End Region
End Class
