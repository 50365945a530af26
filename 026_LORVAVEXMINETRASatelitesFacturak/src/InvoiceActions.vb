' Dispatches a requested action on an invoice receipt: only "C" is handled, which shows a
' cancellation editor dialog unless the receipt is already cancelled or the user declines, and
' returns True only when that dialog closes with OK.
Imports LORVAVEX.MINETRA.Satelites.Facturak.eFacturasWinForms

Public NotInheritable Class InvoiceActions

    ''' <summary>
    ''' The action is trimmed and upper-cased, so " c " matches "C"; any other code, or any
    ''' exception shown in a message box, yields False.
    ''' </summary>
    Public Shared Function ProcessIfRequested(action As String, comprobante As CLS_ComprobanteInfo) As Boolean
        Try
            Select Case action.Trim.ToUpper
                Case "C"
                    Return CancelInvoice(comprobante)
            End Select
        Catch ex As Exception
            MessageBox.Show(String.Format("Ha ocurrido un error en el proceso: {0}", ex.Message))
        End Try
        Return False
    End Function

    Private Shared Function CancelInvoice(comprobante As CLS_ComprobanteInfo) As Boolean
        Try
            ' Cancelled receipts stop here; sent ones need a Yes before the editor opens, while
            ' unsent ones go straight to it.
            If comprobante.IsCancelled Then
                MessageBox.Show("El comprobante ya se encuentra cancelado.")
                Return False
            ElseIf comprobante.IsSent Then
                If MessageBox.Show("El comprobante ha sido enviado al SAT. Para poder hacer la cancelación es necesario hacer un proceso previo de autorización de cancelación desde esta herramienta." & vbNewLine & vbNewLine & "¿Desea continuar con el proceso?",
                                   "Cancelación de CFDI",
                                   MessageBoxButtons.YesNo,
                                   MessageBoxIcon.Question) = DialogResult.No Then Return False
            End If
            Using editor As New InvoiceEditorForm
                editor.Comprobante = comprobante
                ' Any result other than OK falls through to False, and Using disposes the form
                ' either way.
                If (editor.ShowDialog = DialogResult.OK) Then Return True
            End Using
        Catch ex As Exception
            MessageBox.Show(String.Format("No se pudo mostrar el formulario de cancelación: {0}", ex.Message))
        End Try
        Return False
    End Function
End Class
