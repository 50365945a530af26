Imports LORVAVEX.MINETRA.Satelites.Facturak.Data

Namespace Business

    Partial Public Class CLS_gRetencionesBAL

        Public Property ConnectionString As String
            Get
                Return dq.ConnectionString
            End Get
            Set(value As String)
                dq.ConnectionString = value
            End Set
        End Property

    End Class

End Namespace
