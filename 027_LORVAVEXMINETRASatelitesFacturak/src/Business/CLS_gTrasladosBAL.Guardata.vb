Imports LORVAVEX.MINETRA.Satelites.Facturak.Data

Namespace Business

    Partial Public Class CLS_gTrasladosBAL

        Public Property ConnectionString As String
            Get
                Return dq.ConnectionString
            End Get
            Set(value As String)
                dq.ConnectionString = value
            End Set
        End Property

        ''' <summary>Saves the tax on this object's connection (the Guardata program's imports set it).</summary>
        Public Function Save(ByVal gTrasladosInfo As Entity.CLS_gTrasladosInfo) As Integer
            Return Save(gTrasladosInfo, dq.ConnectionString)
        End Function

        ''' <summary>The first tax of the book that the filter (a WHERE condition of the caller) finds, on the connection given.</summary>
        Public Function GetEntityObjects(ByVal Filtro As String, ByVal conn As String) As Entity.CLS_gTrasladosInfo
            Return dq.GetEntityObjects(Filtro, conn)
        End Function

    End Class

End Namespace
