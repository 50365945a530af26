Namespace BusinessLayer
    Partial Public Class CLS_gMaestraBAL

        ''' <summary>One page of the SAT receipts of a date range and origin (the Guardata program's report viewer).</summary>
        Public Function Comprobantes_Sat_Paginado(ByVal Numero_pagina As String, ByVal TamañoPagina As String, ByVal Count As Integer,
                                                  ByVal Fecha_inicial As DateTime, ByVal fecha_final As DateTime, ByVal origen As String) As DataTable
            Return m_gMaestraDAL.Comprobantes_Sat_Paginado(Numero_pagina, TamañoPagina, Count, Fecha_inicial, fecha_final, origen)
        End Function

    End Class
End Namespace
