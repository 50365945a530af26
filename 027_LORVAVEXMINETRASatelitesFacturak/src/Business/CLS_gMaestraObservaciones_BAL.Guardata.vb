Imports LORVAVEX.MINETRA.Satelites.Facturak.Entity
Imports LORVAVEX.EVRERA.DataAccess

Namespace Business

    ''' <summary>The members the Guardata program's database import calls, handed on to CLS_gMaestraObservaciones_DAL.</summary>
    Partial Public Class CLS_gMaestraObservaciones_BAL

        Public Function GetObservacionesId(ByVal UUID As String, ByVal Transaction As CLS_SqlCommandWithTransaction) As Integer
            Return dq.GetObservacionesId(UUID, Transaction)
        End Function

        ''' <summary>Inserts the remarks without an Id, else updates them; returns their Id.</summary>
        Public Function Save(ByVal EntityObject As CLS_gMaestraObservaciones_Info, ByVal Transaction As CLS_SqlCommandWithTransaction) As Integer
            If EntityObject.Id > 0 Then
                dq.Update(EntityObject, Transaction)
                Return EntityObject.Id
            End If
            Return dq.Insert(EntityObject, Transaction)
        End Function

    End Class

End Namespace
