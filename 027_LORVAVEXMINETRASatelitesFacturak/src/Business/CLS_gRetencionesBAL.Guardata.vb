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

        ''' <summary>Saves the tax on this object's connection (the Guardata program's imports set it).</summary>
        Public Function Save(ByVal gRetencionesInfo As Entity.CLS_gRetencionesInfo) As Integer
            Return Save(gRetencionesInfo, dq.ConnectionString)
        End Function

    End Class

End Namespace
