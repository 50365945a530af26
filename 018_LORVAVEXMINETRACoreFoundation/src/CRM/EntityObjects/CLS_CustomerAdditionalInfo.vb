' Plain data record that describes a named page tied to a BookId, with a relation type, a relation
' field name and a view id. FieldName gives each property's stored name.
Namespace CRM.EntityObjects
Public Class CLS_CustomerAdditionalInfo
    Public Property Id As Integer
    Public Property BookId As Integer
    Public Property PageName As String = String.Empty
    Public Property PageDescription As String = String.Empty
    Public Property RelationType As eRelationType
    Public Property RelationFieldName As String = String.Empty
    Public Property ViewId As Integer

    ''' <summary>
    ''' OneToOne is the first member and so has value 0, which makes it what RelationType holds
    ''' until it is set.
    ''' </summary>
    Public Enum eRelationType
        OneToOne
        OneToMany
    End Enum
    Public Class FieldName
        Public Const Id As String = "num_doc"
        Public Const BookId As String = "BookId"
        Public Const PageName As String = "PageName"
        Public Const PageDescription As String = "PageDescription"
        Public Const RelationType As String = "RelationType"
        ''' <summary>
        ''' The stored name is RelationField, which is shorter than the property name.
        ''' </summary>
        Public Const RelationFieldName As String = "RelationField"
        Public Const ViewId As String = "ViewId"
    End Class

End Class
End Namespace
