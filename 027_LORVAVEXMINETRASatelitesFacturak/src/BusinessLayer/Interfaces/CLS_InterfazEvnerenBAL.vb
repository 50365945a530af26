' Fetches received vouchers for a date range through the data layer, and writes a DataTable of
' them to a text file as one pipe-delimited line per row, ordered by UUID. The report method reads
' the columns rfc, fecha_factura, PROVEEDOR, FOLIO, Subtotal, TOTAL_FACTURA, iva16, PORC_IVA16,
' MONEDA, tc and UUID, so any table passed to it must carry them.
Imports System
Imports System.IO
Imports System.Text.StringBuilder
Imports System.Text
Imports System.Math
Imports LORVAVEX.MINETRA.Satelites.Facturak.DataLayer.Interfaces
Imports System.Data.SqlClient


Namespace BusinessLayer.Interfaces
Public Class CLS_InterfazEvnerenBAL

    ''' <summary>
    ''' Replaced by a new DAO on every call to GetComprobantesReceived.
    ''' </summary>
    Private _InterfazEvnerenDao As CLS_InterfazEvnerenDAO

    Public Function GetComprobantesReceived(ByVal FechaInicial As DateTime, ByVal FechaFinal As DateTime) As DataTable
        _InterfazEvnerenDao = New CLS_InterfazEvnerenDAO

        Return _InterfazEvnerenDao.GetComprobantesReceived(FechaInicial, FechaFinal)
    End Function


    Function CreateInterfazSapReport(ByVal Data As DataTable, ByVal fileName As String)
        Dim w As IO.StreamWriter = Nothing
        Try
            w = New IO.StreamWriter(fileName)

            ' Only the table's default view is sorted, and it stays sorted after this method
            ' returns.
            Data.DefaultView.Sort = "UUID ASC"

            Dim Linea As String

            Dim cadena As StringBuilder
            Dim cadena1 As StringBuilder
            Dim Cabecera As StringBuilder

            Dim row As DataRowView
            For Each row In Data.DefaultView
                cadena = New StringBuilder
                cadena1 = New StringBuilder
                Cabecera = New StringBuilder


                Dim RFC As String = ParseRfcString(row("rfc").ToString.Trim)

                Dim Fecha As Date = CDate(row("fecha_factura"))


                Cabecera.Append("|")
                Cabecera.Append(row("PROVEEDOR").ToString)
                Cabecera.Append("|")
                Cabecera.Append(row("rfc").ToString)
                Cabecera.Append("|")


                ' The date is written as day.month.year, with the day and month padded to two
                ' digits and the year to four. For example, day 5 and month 3 give "05.03.".
                cadena1.Append(row("fecha_factura").Day.ToString.PadLeft(2, "0"c))
                cadena1.Append(".")
                cadena1.Append(row("fecha_factura").Month.ToString.PadLeft(2, "0"c))
                cadena1.Append(".")
                cadena1.Append(row("fecha_factura").Year.ToString.PadLeft(4, "0"c))
                cadena1.Append("|")

                ' fecha' 

                cadena.Append("|")
                cadena.Append(row("FOLIO").ToString)
                cadena.Append("|")
                ' With "00.00", 5.5 becomes "05.50"; iva16 below uses "0.00", so 5.5 becomes
                ' "5.50".
                cadena.Append(Format(row("Subtotal"), "00.00"))
                cadena.Append("|")
                cadena.Append(row("TOTAL_FACTURA").ToString)
                cadena.Append("|")
                cadena.Append(Format(row("iva16"), "0.00"))
                cadena.Append("|")

                cadena.Append(Format(row("PORC_IVA16"), "00.00"))

                cadena.Append("|")
                cadena.Append(row("MONEDA").ToString)
                cadena.Append("|")
                cadena.Append(row("rfc").ToString)
                cadena.Append("|")
                cadena.Append(row("tc").ToString)
                cadena.Append("|")
                cadena.Append(row("UUID").ToString)
                cadena.Append("|")


                ' Cabecera and cadena1 both end in "|" and cadena starts with one, so the line
                ' holds an empty field between the date and FOLIO.
                Linea = (Cabecera.ToString & cadena1.ToString & cadena.ToString)

                w.WriteLine(Linea)


            Next

            ' Closing flushes the file. The writer that is returned is already closed.
            w.Close()
            Return w
        Catch ex As Exception
            ' The file is released even when a row fails partway through the write.
            If w IsNot Nothing Then w.Close()



            Throw ex
        End Try

    End Function


End Class
End Namespace
