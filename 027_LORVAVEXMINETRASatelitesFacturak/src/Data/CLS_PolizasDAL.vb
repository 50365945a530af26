Namespace Data
    ''' <summary>The accounting policies of the invoices (report of invoice policies).</summary>
    Public Class CLS_PolizasDAL
    End Class
End Namespace
