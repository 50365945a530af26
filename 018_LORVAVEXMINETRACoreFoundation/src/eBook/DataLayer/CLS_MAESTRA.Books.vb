Namespace eBOOK.DataLayer
    Partial Public Class CLS_MAESTRA
        ''' <summary>The book of the payments' related documents (the invoices each payment settles).</summary>
        Public Const Detalles_Transaccion As String = "RecepcionPagosDoctoRelacionado"
    End Class
End Namespace
