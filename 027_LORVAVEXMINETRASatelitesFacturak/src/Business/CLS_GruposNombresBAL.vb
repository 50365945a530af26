Imports LORVAVEX.MINETRA.Satelites.Facturak.Data
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer
Imports LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer
Imports LORVAVEX.EVRERA.DataAccess

Namespace Business

    ''' <summary>
    ''' Business side of the group names: each call is handed on to CLS_GruposNombresDAL.
    ''' </summary>
    Public Class CLS_GruposNombresBAL

        Private dq As New CLS_GruposNombresDAL

        Public Overloads Function GetEntityObjects() As List(Of Entity.CLS_GruposNombresInfo)
            Return dq.GetEntityObjects()
        End Function

        Public Overloads Function GetEntityObjects(Id As Integer) As Entity.CLS_GruposNombresInfo
            Return dq.GetEntityObjects(Id)
        End Function

        Public Overloads Function GetEntityObjects(Id As Integer, conn As String) As Entity.CLS_GruposNombresInfo
            Return dq.GetEntityObjects(Id, conn)
        End Function

        Public Overloads Function GetEntityObjects(MesGrupo As Integer, AnioGrupo As Integer) As List(Of Entity.CLS_GruposNombresInfo)
            Return dq.GetEntityObjects(MesGrupo, AnioGrupo)
        End Function

    End Class

End Namespace
