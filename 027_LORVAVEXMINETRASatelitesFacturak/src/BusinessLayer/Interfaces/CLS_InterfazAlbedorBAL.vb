' Exports a DataTable to a text file as comma-separated lines. Each row of the table's DefaultView
' becomes one line of fourteen columns, with no header. Commas inside values are replaced by
' spaces so that the column count stays fixed.
Imports System.Globalization
Imports System.IO
Imports System.Text
Imports LORVAVEX.MINETRA.Satelites.Facturak.DataLayer.Interfaces

Namespace BusinessLayer.Interfaces

    Public Class CLS_InterfazAlbedorBAL

        ''' <summary>
        ''' Rows are read through Data.DefaultView, so any sort or RowFilter on the view sets which
        ''' rows are written and in what order. The StreamWriter path constructor replaces an
        ''' existing file. With no As clause the function returns Object, here the already closed
        ''' writer.
        ''' </summary>
        Public Function CreateInterfazFileReport(Data As DataTable, fileName As String)
            Dim fileWriter As StreamWriter = Nothing
            Try
                fileWriter = New StreamWriter(fileName)
                For Each RowCliente As DataRowView In Data.DefaultView
                    Dim my_cadena As String
                    Dim tmp_cadena As StringBuilder = New StringBuilder
                    ' Both RFCs go through ParseRfcString before the line is built, and any return
                    ' value is ignored. If the call throws, the catch closes the writer, which
                    ' flushes the lines already written, and the exception reaches the caller.
                    ParseRfcString(RowCliente("RfcContribuyente").ToString.Trim)
                    ParseRfcString(RowCliente("RFCEmisor").ToString.Trim)
                    ' A DBNull or non-date value in InvoiceDate makes this conversion throw, which
                    ' ends the export at this row.
                    Dim InvoiceDate As Date = RowCliente("InvoiceDate")
                    tmp_cadena.Append(RowCliente("RfcContribuyente").ToString.Replace(",", " "))
                    tmp_cadena.Append(",")
                    tmp_cadena.Append(RowCliente("AccountName").ToString.Replace(",", " "))
                    tmp_cadena.Append(",")
                    tmp_cadena.Append(RowCliente("FolioSeries").ToString.Replace(",", " "))
                    tmp_cadena.Append(",")
                    ' In this pattern "/" is replaced by the current culture's date separator. So
                    ' 5 March 2024 is written as 05/03/2024 only where that separator is a slash.
                    tmp_cadena.Append(InvoiceDate.ToString("dd/MM/yyyy"))
                    tmp_cadena.Append(",")
                    ' IIf evaluates both branches, but a DBNull's ToString gives an empty string
                    ' and does not throw. A null FormaPago is written as "N/A" and a value such as
                    ' "01,02" as "01 02".
                    tmp_cadena.Append(IIf(IsDBNull(RowCliente("FormaPago")), "N/A", RowCliente("FormaPago").ToString.Replace(",", " ")))
                    tmp_cadena.Append(",")
                    tmp_cadena.Append(IIf(IsDBNull(RowCliente("MetodoPago")), "N/A", RowCliente("MetodoPago").ToString.Replace(",", " ")))
                    tmp_cadena.Append(",")
                    ' In the next five values commas also become spaces; Total is written
                    ' with the invariant culture so it never carries a decimal comma.
                    tmp_cadena.Append(RowCliente("FolioNumber").ToString.Replace(",", " "))
                    tmp_cadena.Append(",")
                    ' The eighth column is always the literal "Facturado", whatever the row
                    ' contains.
                    tmp_cadena.Append("Facturado")
                    tmp_cadena.Append(",")
                    tmp_cadena.Append(RowCliente("Servicio").ToString.Replace(",", " "))
                    tmp_cadena.Append(",")
                    tmp_cadena.Append(Convert.ToString(RowCliente("Total"), CultureInfo.InvariantCulture).Replace(",", " "))
                    tmp_cadena.Append(",")
                    tmp_cadena.Append(RowCliente("TipoServicio").ToString.Replace(",", " "))
                    tmp_cadena.Append(",")
                    tmp_cadena.Append(RowCliente("TipoUnidad").ToString.Replace(",", " "))
                    tmp_cadena.Append(",")
                    tmp_cadena.Append(RowCliente("RFCEmisor").ToString.Replace(",", " "))
                    tmp_cadena.Append(",")
                    ' AccountName is written a second time as the final, fourteenth column. The
                    ' line ends here with no trailing comma.
                    tmp_cadena.Append(RowCliente("AccountName").ToString.Replace(",", " "))
                    my_cadena = tmp_cadena.ToString()
                    fileWriter.WriteLine(my_cadena)
                Next
                fileWriter.Close()
                Return fileWriter
            Catch ex As Exception
                If fileWriter IsNot Nothing Then fileWriter.Close()
                Throw ex
            End Try
        End Function

    End Class
End Namespace
