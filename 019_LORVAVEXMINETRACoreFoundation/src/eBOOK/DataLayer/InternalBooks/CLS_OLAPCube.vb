Imports LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.EntityObjects.InternalBooks

Namespace eBOOK.DataLayer.InternalBooks
    ''' <summary>The OLAP data cubes (book eOLAPCube_Sist).</summary>
    Public Class CLS_OLAPCube
        Inherits CLS_BookDAL(Of CLS_OLAPCubeInfo)

        Protected Overrides ReadOnly Property BookName As String
            Get
                Return eBook.BusinessLayer.InternalBooks.CLS_OLAPCube.m_BookName
            End Get
        End Property
    End Class
End Namespace
