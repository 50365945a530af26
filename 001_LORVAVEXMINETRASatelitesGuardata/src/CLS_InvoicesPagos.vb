' Fetches the sub-payment report for one issuer RFC and the year and month of a date, asks for an
' Excel file name, saves the table there and opens it. An empty result or any exception is shown
' in a message box instead.
Imports System.Data.SqlClient
Imports DevExpress.XtraEditors
Imports DevExpress.XtraBars
Imports DevExpress.XtraPivotGrid
Imports LORVAVEX.MINETRA.Satelites.Guardata.Core.BusinessLayer
Imports LORVAVEX.MINETRA.Satelites.Guardata.Core
Imports LORVAVEX.MINETRA.WinForms.Common.Classes
Imports LORVAVEX.EVRERA.BusinessLayer
Imports LORVAVEX.EVRERA.BusinessLogicLayer
Imports System.Data
Public Class CLS_InvoicesPagos

    Public Sub ExportToExcelLinealGuardata(ByVal FechaAlta As Date, RFCEMISOR As String)
        Try
            Dim BPagos As New Core.BusinessLayer.Complementos.CLS_RecepcionPagosBAL
            Dim dtSubPagos As DataTable

            ' Year and month are unpadded strings, e.g. 5 March 2024 gives "2024" and "3"; the day
            ' is ignored.
            Dim Ano As String = FechaAlta.Year.ToString
            Dim Mes As String = FechaAlta.Month.ToString

            dtSubPagos = BPagos.GetRepSubPagosAntgGuardata(Ano, Mes, RFCEMISOR)
            If dtSubPagos IsNot Nothing AndAlso dtSubPagos.Rows.Count > 0 Then
                Dim filename As String = ""
                ' Above 65000 rows the second save-dialog helper is used; exactly 65000 still uses
                ' the first.
                If dtSubPagos.Rows.Count > 65000 Then
                    filename = WinForms.Common.Classes.CLS_Excel.AskForExcelFileNameToSave2()
                Else
                    filename = WinForms.Common.Classes.CLS_Excel.AskForExcelFileNameToSave

                End If

                ' A blank name from the dialog skips both saving and opening.
                If Not String.IsNullOrEmpty(filename) Then
                    PROCNASA.BusinessLayer.CLS_Excel.Save2ExcelFile(dtSubPagos, filename)
                    PROCNASA.BusinessLayer.CLS_Excel.OpenExcelFile(filename)
                End If

            Else

                MessageBox.Show("No se pudo obtener información", "Error", MessageBoxButtons.OK,
                                MessageBoxIcon.Error)
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message)
        End Try
    End Sub

End Class
