Imports LORVAVEX.MINETRA.Satelites.Facturak.Entity

Namespace Business

    ''' <summary>The members the Guardata program's grouping windows call, handed on to CLS_AgrupacionesDAL.</summary>
    Partial Public Class CLS_AgrupacionesBAL

        Public Overloads Function GetEntityObjects() As List(Of CLS_AgrupacionesInfo)
            Return dq.GetEntityObjects()
        End Function

        Public Overloads Function GetEntityObjects(ByVal Id As Integer) As CLS_AgrupacionesInfo
            Return dq.GetEntityObjects(Id)
        End Function

        ''' <summary>Inserts a grouping without an Id, else updates it; returns its Id.</summary>
        Public Function Save(ByVal AgrupacionInfo As CLS_AgrupacionesInfo) As Integer
            If AgrupacionInfo.Id > 0 Then
                dq.Update(AgrupacionInfo)
                Return AgrupacionInfo.Id
            End If
            Return dq.Insert(AgrupacionInfo)
        End Function

        Public Function Delete(ByVal Id As Integer) As Integer
            Return dq.Delete(Id)
        End Function

    End Class

End Namespace
