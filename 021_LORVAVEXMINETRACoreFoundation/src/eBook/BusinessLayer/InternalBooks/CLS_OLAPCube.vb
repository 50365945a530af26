Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.InternalBooks

Namespace eBook.BusinessLayer.InternalBooks
    ''' <summary>
    ''' The OLAP data cubes: a name, the report whose rows they cross and the layout of their fields (book
    ''' eOLAPCubeField_Sist). The first commit lacks this class; written from the satellites' callers.
    ''' </summary>
    Public Class CLS_OLAPCube
        Public Const m_BookName As String = "eOLAPCube_Sist"

        Private ReadOnly dq As New eBOOK.DataLayer.InternalBooks.CLS_OLAPCube

        Public Function GetEntityObject(ByVal Id As Integer) As CLS_OLAPCubeInfo
            Return dq.GetById(Id)
        End Function

        ''' <summary>The cubes whose set properties (e.g. the name) match those of the filter.</summary>
        Public Function FindBy(ByVal Cube As CLS_OLAPCubeInfo) As List(Of CLS_OLAPCubeInfo)
            Return dq.Search(Cube)
        End Function

        ''' <summary>Inserts the cube when it has no Id, else updates it; returns its Id.</summary>
        Public Function Save(ByVal Cube As CLS_OLAPCubeInfo) As Integer
            If Cube.Id > 0 Then
                dq.UpdateRecord(Cube)
                Return Cube.Id
            End If
            Cube.Id = dq.InsertRecord(Cube)
            Return Cube.Id
        End Function
    End Class
End Namespace
