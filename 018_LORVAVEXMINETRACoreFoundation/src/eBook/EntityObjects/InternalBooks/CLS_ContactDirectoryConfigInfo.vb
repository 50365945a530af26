' Holds one contact directory configuration tied to a book by BookId, with a public flag.
' FieldName gives the column name each property is stored under.
Namespace eBook.EntityObjects.InternalBooks
Public Class CLS_ContactDirectoryConfigInfo

    Public Property Id As Integer

    Public Property Code As String
    Public Property Name As String
    Public Property Description As String

    Public Property BookId As Integer
    Public Property IsPublic As Boolean

    Public Class FieldName
        ''' <summary>
        ''' Id is stored under "NUM_DOC", while the other constants repeat their property names.
        ''' </summary>
        Public Const Id As String = "NUM_DOC"
        Public Const Code As String = "Code"
        Public Const Name As String = "Name"
        Public Const Description As String = "Description"
        Public Const BookId As String = "BookId"
        Public Const IsPublic As String = "IsPublic"
    End Class
End Class
End Namespace
