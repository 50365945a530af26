Imports LORVAVEX.MINETRA.Satelites.Facturak.Entity
Imports LORVAVEX.EVRERA.DataAccess

Namespace Business

    ''' <summary>The members the Guardata program's failed-import windows call, handed on to CLS_gImportFail_DAL.</summary>
    Partial Public Class CLS_gImportFail_BAL

        Public Function GetAll() As DataTable
            Return dq.GetAll()
        End Function

        ''' <summary>Inserts a failure without an Id, else updates it; returns its Id.</summary>
        Public Function Save(ByVal EntityObject As CLS_gImportFail_Info) As Integer
            If EntityObject.Id > 0 Then
                dq.Update(EntityObject)
                Return EntityObject.Id
            End If
            Return dq.Insert(EntityObject)
        End Function

        Public Function Delete(ByVal Id As Integer, ByVal Transaction As CLS_SqlCommandWithTransaction) As Integer
            Return dq.Delete(Id, Transaction)
        End Function

        Public Function DeleteByUUID(ByVal UUID As String, ByVal Transaction As CLS_SqlCommandWithTransaction) As Integer
            Return dq.DeleteByUUID(UUID, Transaction)
        End Function

    End Class

End Namespace
