' Lets the user pick a report from a table supplied by the caller, name it, and close with an OK
' dialog result. On load, the lookup is bound to dtReports, with column 0 as the value and column
' 1 as the display text, and ReportId is preselected. Accept calls FormIsValid, which reports
' problems by throwing; the click handler shows that message and keeps the form open. Both
' handlers clear the shared bEnableEvents flag while they work and restore it in Finally, so
' events raised meanwhile are ignored.
Namespace Forms
Public Class ReportSelectionForm

    Public Property dtReports As DataTable
    Public Property ReportId As Decimal

    Private Sub ReportSelectionForm_Load(sender As Object, e As EventArgs) Handles Me.Load
        ' bStart is cleared on the first pass, so the binding below does not run again on a later
        ' Load.
        If bStart Then
            bStart = False
            If bEnableEvents Then
                bEnableEvents = False
                Try
                    Me.Cursor = Cursors.WaitCursor
                    Me.FormNameBarStaticItem.Caption = Me.Name
                    If dtReports IsNot Nothing Then
                        Me.ReportLookUpEdit.Properties.DisplayMember = Me.dtReports.Columns(1).ColumnName
                        Me.ReportLookUpEdit.Properties.ValueMember = Me.dtReports.Columns(0).ColumnName
                        Me.ReportLookUpEdit.Properties.DataSource = Me.dtReports
                    End If
                    ' A ReportId of zero or less leaves the lookup with no selection.
                    If Me.ReportId > 0 Then
                        Me.ReportLookUpEdit.EditValue = Me.ReportId
                    End If
                Catch ex As Exception
                    MessageBox.Show(ex.Message, "Informacion", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Finally
                    Me.Cursor = Cursors.Default
                    bEnableEvents = True
                    Me.SetProgramMessage("")
                End Try
            End If
        End If
    End Sub

    Private Sub AcceptSimpleButton_Click(sender As Object, e As EventArgs) Handles AcceptSimpleButton.Click
        If bEnableEvents Then
            bEnableEvents = False
            Try
                Me.Cursor = Cursors.WaitCursor
                ' FormIsValid never returns False, so a missing name or report reaches the Catch
                ' instead and the dialog stays open.
                If FormIsValid() Then
                    Me.DialogResult = DialogResult.OK
                    Me.Close()
                End If
            Catch ex As Exception
                MessageBox.Show(String.Format("AcceptSimpleButton_Click: {0}", ex.Message))
            Finally
                Me.SetProgramMessage("")
                Me.Cursor = Cursors.Default
                bEnableEvents = True
            End Try
        End If
    End Sub

    ''' <summary>
    ''' The name is checked before the report, so when both are missing only the name message is
    ''' shown.
    ''' </summary>
    Private Function FormIsValid() As Boolean
        If Me.ButtonNameTextEdit.Text.Trim = String.Empty Then
            Throw New Exception("Debe especificar el nombre del reporte")
        End If
        If Me.ReportLookUpEdit.EditValue Is Nothing Then
            Throw New Exception("Debe especificar el reporte a utilizar.")
        End If
        Return True
    End Function

End Class
End Namespace
