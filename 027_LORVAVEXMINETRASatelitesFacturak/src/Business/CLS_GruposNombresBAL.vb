Imports LORVAVEX.MINETRA.Satelites.Facturak.Data
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer
Imports LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer
Imports LORVAVEX.EVRERA.DataAccess

Namespace Business

    ''' <summary>
    ''' Business side of the group names: each call is handed on to CLS_GruposNombresDAL.
    ''' </summary>
    Public Class CLS_GruposNombresBAL

        Protected dq As New CLS_GruposNombresDAL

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

        Public Const BookTemplateVersion As String = "1.0.0.0"

        ''' <summary>The book CLS_GruposNombresDAL reads and writes, with a template of its fields.</summary>
        Public Function GetBookStructure(ByVal AssemblyName As String) As CoreFoundation.eBook.BusinessLayer.CLS_BookStructure
            Return CoreFoundation.eBook.BusinessLayer.DefaultBooks.DefaultBookStructure.Build(AssemblyName, CLS_GruposNombresDAL.m_BookName, CLS_GruposNombresDAL.m_BookName, BookTemplateVersion, CLS_GruposNombresDAL.m_BookName, {
                ("Nombre", "Nombre", CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields.TYPE_String, 250, False),
                ("Descripcion", "Descripcion", CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields.TYPE_String, 250, False),
                ("MesGrupo", "MesGrupo", CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields.TYPE_String, 250, False),
                ("AnioGrupo", "AnioGrupo", CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields.TYPE_String, 250, False)})
        End Function

        ''' <summary>Stores the group's name in the database of that connection: updated when it has an Id, else inserted. Returns its Id.</summary>
        Public Function Save(ByVal GruposNombresInfo As Entity.CLS_GruposNombresInfo, ByVal ConnectionString As String) As Integer
            If GruposNombresInfo.Id > 0 Then
                dq.Update(GruposNombresInfo, ConnectionString)
                Return GruposNombresInfo.Id
            End If
            Return dq.Insert(GruposNombresInfo, ConnectionString)
        End Function

    End Class

End Namespace
