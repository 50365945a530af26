Namespace Data
    ''' <summary>The accounting policies of the invoices (report of invoice policies).</summary>
    Public Class CLS_PolizasDAL

        Public Property ConnectionString As String

        ''' <summary>The SQL statement of the invoice policies report, as the resources hold it.</summary>
        Public Function GatPolizaFacturaString() As String
            Return My.Resources.PolizaFactura
        End Function
    End Class
End Namespace
