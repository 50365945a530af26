' Launches the XML exporter as a separate process of the same application, and limits a
' DataTable's default view to the grouping codes assigned to the logged-in user. The click handler
' uses the shared bEnableEvents flag to ignore clicks while it runs. Its Finally block restores
' the flag, cursor and status message whatever happens. The filter method builds a DataView
' RowFilter expression from the user's grouping rows.
Imports LORVAVEX.MINETRA.WinForms
Imports LORVAVEX.MINETRA.Satelites.Facturak.DataAccessLayer
Imports LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer
Imports DevExpress.XtraEditors
Imports DevExpress.XtraGrid.Views.Base
Imports DevExpress.XtraBars
Imports DevExpress.XtraSplashScreen
Imports Core = LORVAVEX.eFacturas.Domain.Core
Imports LORVAVEX.ValidaNETCore.Domain.Core
Imports LORVAVEX.eFacturas.WinForms.UserControls
Imports DevExpress.XtraEditors.Controls
Imports LORVAVEX.ValidaNETCore.Services.BusinessRules

Partial Public NotInheritable Class CfdiRibbonForm
    Inherits eBookGeneralRibbonForm

    Private Sub btnExportacionXML_ItemClick(ByVal sender As System.Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs)
        ' Nested or repeated event calls return at once while the flag is cleared; the Finally
        ' block sets it back to True.
        If (Not bEnableEvents) Then Return
        bEnableEvents = False

        Me.Cursor = Cursors.WaitCursor

        Dim splashScreenManager As New SplashScreenManager(Me, GetType(WaitForm1), True, False)

        Try
            splashScreenManager.ShowWaitForm()
            splashScreenManager.SetWaitFormCaption("Facturak")
            splashScreenManager.SetWaitFormDescription("Cargando el exportador de XML. Un momento por favor...")
            Me.SetProgramMessage("Cargando el exportador de XML. Un momento por favor...")

            ' The wait form is closed before the process starts, so it only shows during setup;
            ' the check in Finally covers the case where an earlier step threw first.
            If splashScreenManager.IsSplashFormVisible Then
                splashScreenManager.CloseWaitForm()
            End If

            ' Starts a new instance of this same executable, passing the current login, password
            ' and a literal 1 as space-separated arguments; the returned Process is not used
            ' further.
            Dim oProccess = System.Diagnostics.Process.Start(My.Application.Info.AssemblyName, String.Format(" {0} {1} {2}", LORVAVEX.EVRERA.GLOBAL.gUsuario.Login, LORVAVEX.EVRERA.GLOBAL.gUsuario.Password, 1))

        Catch ex As Exception
            MessageBox.Show(String.Format("Error al crear exportador xml: {0}", ex.Message), "ValidaNET", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
        Finally
            If splashScreenManager.IsSplashFormVisible Then
                splashScreenManager.CloseWaitForm()
            End If
            Me.SetProgramMessage(String.Empty)
            Me.Cursor = Cursors.Default
            bEnableEvents = True
        End Try
    End Sub

    Private Sub asignarFiltrosPorAgrupacion(ByRef views As DataTable)
        Try
            If views IsNot Nothing AndAlso views.Rows.Count > 0 Then
                Dim gp As DataTable = New CLS_UsuarioAgrupacion_BAL().getGroupByUser(LORVAVEX.EVRERA.GLOBAL.gUsuario.Login)
                ' If the user has no groupings, the view's existing filter is left unchanged.
                If gp IsNot Nothing AndAlso gp.Rows.Count > 0 Then
                    Dim codigosAgrupacion As String = String.Empty
                    For Each item As DataRow In gp.Rows
                        ' Each code is wrapped in single quotes and any inner quotes are doubled,
                        ' as the DataView expression syntax requires; codes A and O'B give
                        ' 'A','O''B',.
                        codigosAgrupacion &= String.Format("'{0}',", Convert.ToString(item(constantesValidaNET.campoCodigoAgrupacion)).Replace("'", "''"))
                    Next
                    ' Drops the trailing comma; the list is never empty here because gp has at
                    ' least one row.
                    codigosAgrupacion = codigosAgrupacion.Substring(0, codigosAgrupacion.Length - 1)
                    views.DefaultView.RowFilter = String.Format(constantesValidaNET.campoCodigoAgrupacion & " IN ({0})", codigosAgrupacion)
                End If

            End If
        Catch ex As Exception
            If views IsNot Nothing Then
                ' A filter that is always false hides every row, so a failure shows no data rather
                ' than unfiltered data.
                views.DefaultView.RowFilter = "1 = 0"
            End If
            MessageBox.Show(String.Format("Error al asignar filtros por agrupación: {0}", ex.Message), "ValidaNET", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
        End Try

    End Sub

End Class
