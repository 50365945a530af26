Imports LORVAVEX.MINETRA.Satelites.Facturak.DataLayer

Namespace BusinessLayer

    Partial Class CLS_DocumentoRelacionBAL

        ''' <summary>The related documents of an operation (its book and id), handed on to the data class.</summary>
        Public Function GetDocumentoRelacionTable(ByVal OperationBookId As Integer, ByVal OperationId As Integer) As List(Of CLS_DocumentoRelacionInfo)
            Return dq.GetDocumentosRelacionTable(OperationBookId, OperationId)
        End Function

    End Class

End Namespace
