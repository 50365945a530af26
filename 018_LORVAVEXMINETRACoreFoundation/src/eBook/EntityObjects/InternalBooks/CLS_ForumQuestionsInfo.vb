' Holds a forum question with its topic, subject and description, plus an author and comments. The
' column names come in two constant groups.
Namespace eBook.EntityObjects.InternalBooks
Public Class CLS_ForumQuestionsInfo

    ''' <summary>
    ''' For example: description, name, description, etc.
    ''' </summary>
    Public Class DataBaseDetailFieldsNames
        ''' <summary>
        ''' Author and Comments are named here rather than in DataBaseFieldNames, so mapping code
        ''' must look them up in this class.
        ''' </summary>
        Public Const Author As String = "Author"
        Public Const Comments As String = "Comments"
    End Class

    ''' <summary>
    ''' For example: description, name, description, etc.
    ''' </summary>
    Public Class DataBaseFieldNames
        Public Const Id As String = "Id"
        Public Const Topic As String = "Topic"
        Public Const Description As String = "Description"
        Public Const Subject As String = "Subject"
    End Class


    ''' <summary>
    ''' Id's column name is the literal "Id", unlike the "NUM_DOC" or "num_doc" used by the other
    ''' entities.
    ''' </summary>
    Public Property Id As Integer

    Public Property Topic As String

    Public Property Description As String

    Public Property Author As String

    Public Property Subject As String

    Public Property Comments As String

End Class
End Namespace
