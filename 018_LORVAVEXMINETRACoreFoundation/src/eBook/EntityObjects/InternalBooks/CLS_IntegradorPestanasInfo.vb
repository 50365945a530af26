' Holds one page record belonging to a book, with a nested class of constants that give the
' database column name for each property.
Namespace eBook.EntityObjects.InternalBooks
Public Class CLS_IntegradorPestanasInfo
#Region " Field Names properties"
    Public Class FieldName
        ''' <summary>
        ''' The column is "num_doc", not "Id", so code must read this constant rather than reuse the
        ''' property name.
        ''' </summary>
        Public Const Id As String = "num_doc"
        Public Const BookId As String = "BookId"
        Public Const PageName As String = "PageName"
        Public Const PageDescription As String = "PageDescription"
        Public Const RelationType As String = "RelationType"
        ''' <summary>
        ''' Maps to column "RelationField", not the property's name.
        ''' </summary>
        Public Const RelationFieldName As String = "RelationField"
        Public Const IdConfiguracion As String = "IdConfiguracion"
        Public Const ViewId As String = "ViewId"
        Public Const OrderIndex As String = "OrderIndex"
        Public Const CampoPadreRelacional As String = "CampoPadreRelacional"
    End Class
#End Region
    ''' <summary>
    ''' Explicit values 0 and 1 let a stored integer convert straight to this enum.
    ''' </summary>
    Public Enum eRelationType
        OneToOne = 0
        OneToMany = 1
    End Enum
    Public Property Id As Integer
    Public Property BookId As Integer
    Public Property PageName() As String = String.Empty
    Public Property PageDescription() As String = String.Empty
    Public Property RelationType() As eRelationType
    Public Property RelationFieldName() As String = String.Empty
    Public Property IdConfiguracion() As Integer
    Public Property ViewId() As Integer
    Public Property OrderIndex() As Integer
    ''' <summary>
    ''' Starts as Nothing, unlike the other string properties, which start as String.Empty.
    ''' </summary>
    Public Property CampoPadreRelacional() As String
End Class
End Namespace
