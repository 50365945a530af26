' Holds one record tying an eLayoutConfigId to a book id and a book name, with FieldNames giving
' each column.
Namespace eBook.EntityObjects.InternalBooks
Public Class CLS_eLayoutBookConfig_Info


    ''' <summary>
    ''' Indicates the control's id assigned in database.
    ''' </summary>
    Public Property Id() As Integer


    Public Property eLayoutConfigId As Integer

    Public Property BookId As Integer


    Public Property BookName As String

    Public Class FieldNames

        ''' <summary>
        ''' Id is stored under NUM_DOC rather than under a column called Id.
        ''' </summary>
        Public Const Id As String = "NUM_DOC"
        Public Const eLayoutConfigId As String = "eLayoutConfigId"
        Public Const BookId As String = "BookId"
        Public Const BookName As String = "BookName"
    End Class
End Class
End Namespace
