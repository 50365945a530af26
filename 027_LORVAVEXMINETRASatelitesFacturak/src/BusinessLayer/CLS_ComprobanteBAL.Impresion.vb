Imports System.Globalization

Namespace BusinessLayer
    Partial Public Class CLS_ComprobanteBAL

        ''' <summary>Columns of the comprobantes' tables (GetComprobantesTables): the header table, the detail table and the statement that puts back the book's folios.</summary>
        Public Const cheader As String = "tab_enc"
        Public Const cdetail As String = "tab_det"
        Public Const cserie As String = "cserie"

        ''' <summary>
        ''' Adds to the Comprobante table the IVA rate the invoice transfers, in percent (16 for a
        ''' TasaOCuota of 0.160000 or a tasa of 16.00): column IvaTasaReal, 0 when it transfers no IVA.
        ''' </summary>
        Private Function SetIvaTasaReal(ByVal DataSource As DataSet) As DataSet
            If Not DataSource.Tables.Contains("Comprobante") Then Return DataSource
            Dim Tasa As Decimal = 0
            Dim Traslados As DataTable = DataSource.Tables("Traslado")
            If Traslados IsNot Nothing Then
                For Each Traslado As DataRow In Traslados.Rows
                    Dim Impuesto As String = If(Traslados.Columns.Contains("Impuesto"), Traslado("Impuesto").ToString(), String.Empty)
                    If Impuesto <> "002" AndAlso Not Impuesto.Equals("IVA", StringComparison.OrdinalIgnoreCase) Then Continue For
                    If Traslados.Columns.Contains("TasaOCuota") AndAlso Not IsDBNull(Traslado("TasaOCuota")) Then
                        Tasa = Decimal.Parse(Traslado("TasaOCuota").ToString(), CultureInfo.InvariantCulture) * 100
                    ElseIf Traslados.Columns.Contains("tasa") AndAlso Not IsDBNull(Traslado("tasa")) Then
                        Tasa = Decimal.Parse(Traslado("tasa").ToString(), CultureInfo.InvariantCulture)
                    End If
                    Exit For
                Next
            End If
            Dim Comprobante As DataTable = DataSource.Tables("Comprobante")
            If Not Comprobante.Columns.Contains("IvaTasaReal") Then Comprobante.Columns.Add("IvaTasaReal", GetType(Decimal))
            For Each Row As DataRow In Comprobante.Rows
                Row("IvaTasaReal") = Tasa
            Next
            Return DataSource
        End Function

    End Class
End Namespace
