Namespace Business

    ''' <summary>The members the Guardata program's attached-files windows call, handed on to CLS_FilesAttechedDAL.</summary>
    Partial Public Class CLS_FilesAttachedBAL

        Public Function GetEntityObjects() As List(Of Entity.CLS_FilesAttechedInfo)
            Return dq.GetEntityObjects()
        End Function

        Public Function GetEntityObjectsBygMaestraId(ByVal ComprobanteId As Integer) As List(Of Entity.CLS_FilesAttechedInfo)
            Return dq.GetEntityObjectsBygMaestraId(ComprobanteId)
        End Function

        ''' <summary>Inserts a file without an Id, else updates it; returns its Id.</summary>
        Public Function Save(ByVal FilesAttachedInfo As Entity.CLS_FilesAttechedInfo) As Integer
            If FilesAttachedInfo.Id > 0 Then
                dq.Update(FilesAttachedInfo)
                Return FilesAttachedInfo.Id
            End If
            Return dq.Insert(FilesAttachedInfo)
        End Function

        Public Function Delete(ByVal Id As Integer) As Integer
            Return dq.Delete(Id)
        End Function

    End Class

End Namespace
