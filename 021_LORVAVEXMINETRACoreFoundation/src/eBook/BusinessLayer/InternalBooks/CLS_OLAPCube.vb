Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.InternalBooks

Namespace eBook.BusinessLayer.InternalBooks
    ''' <summary>
    ''' The data cubes (internal book eOLAPCube_Sist, beside the cubes' fields eOLAPCubeField_Sist):
    ''' their records, and the id of a cube by its name, as the menu options of kind OLAPCUBE take it.
    ''' </summary>
    Public Class CLS_OLAPCube
        Inherits Common.DataLayer.CLS_BookDAL(Of CLS_OLAPCubeInfo)

        Public Const m_BookName As String = "eOLAPCube_Sist"

        Protected Overrides ReadOnly Property BookName As String
            Get
                Return m_BookName
            End Get
        End Property

        ''' <summary>The cubes whose set fields match the filter's (its name, for the satellites).</summary>
        Public Function FindBy(ByVal Filter As CLS_OLAPCubeInfo) As List(Of CLS_OLAPCubeInfo)
            Return Search(Filter)
        End Function

        ''' <summary>Stores a new cube (Id 0) or writes over the stored one; returns its id.</summary>
        Public Function Save(ByVal Cube As CLS_OLAPCubeInfo) As Integer
            If Cube.Id > 0 Then
                UpdateRecord(Cube)
                Return Cube.Id
            End If
            Return InsertRecord(Cube)
        End Function

        ''' <summary>The cube's id, or 0 when no cube has that name.</summary>
        Public Function GetId(ByVal Name As String) As Integer
            Dim Found As List(Of CLS_OLAPCubeInfo) = Search(New CLS_OLAPCubeInfo With {.Name = Name})
            Return If(Found.Count > 0, Found(0).Id, 0)
        End Function
    End Class
End Namespace
