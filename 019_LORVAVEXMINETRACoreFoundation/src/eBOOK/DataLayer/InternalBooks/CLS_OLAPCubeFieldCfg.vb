Imports LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.EntityObjects.InternalBooks

Namespace eBOOK.DataLayer.InternalBooks
    ''' <summary>The fields of the OLAP data cubes (book eOLAPCubeField_Sist).</summary>
    Public Class CLS_OLAPCubeFieldCfg
        Inherits CLS_BookDAL(Of CLS_OLAPCubeFieldsCfgInfo)

        Protected Overrides ReadOnly Property BookName As String
            Get
                Return eBook.BusinessLayer.InternalBooks.CLS_OLAPCubeFieldCfg.m_BookName
            End Get
        End Property

        Public Shared Function GetEntityObject(ByVal Id As Integer) As CLS_OLAPCubeFieldsCfgInfo
            Return New CLS_OLAPCubeFieldCfg().GetById(Id)
        End Function

        Public Shared Function Insert(ByVal Field As CLS_OLAPCubeFieldsCfgInfo) As Integer
            Return New CLS_OLAPCubeFieldCfg().InsertRecord(Field)
        End Function

        Public Shared Function Update(ByVal Field As CLS_OLAPCubeFieldsCfgInfo) As Integer
            Return New CLS_OLAPCubeFieldCfg().UpdateRecord(Field)
        End Function

        Public Shared Function FindBy(ByVal Field As CLS_OLAPCubeFieldsCfgInfo) As List(Of CLS_OLAPCubeFieldsCfgInfo)
            Return New CLS_OLAPCubeFieldCfg().Search(Field)
        End Function
    End Class
End Namespace
