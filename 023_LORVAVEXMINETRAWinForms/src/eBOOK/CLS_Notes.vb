Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer

Namespace eBOOK

    ''' <summary>
    ''' The note on a whole document of a book: a field note of the document with no field name,
    ''' kept with the other field notes.
    ''' </summary>
    Public Class CLS_Notes

        Private m_FieldNote As CLS_FIELDNOTES

        Public Property TableName As String
        Public Property Num_Doc As Integer
        Public Property Note As String = String.Empty

        Public Sub New()
        End Sub

        ''' <summary>
        ''' Loads the note of the document of the book whose header table is TableName.
        ''' </summary>
        Public Sub New(ByVal TableName As String, ByVal Num_Doc As Integer)
            Me.TableName = TableName
            Me.Num_Doc = Num_Doc
            Dim search As New CLS_FIELDNOTES With {.BookId = New CLS_Book().GetBookId(TableName), .NumDoc = Num_Doc}
            Dim notes() As CLS_FIELDNOTES = CLS_FIELDNOTES.FindBy(search)
            If notes IsNot Nothing Then
                m_FieldNote = notes.FirstOrDefault(Function(n) String.IsNullOrEmpty(n.FieldName))
                If m_FieldNote IsNot Nothing Then Note = m_FieldNote.Note
            End If
        End Sub

        ''' <summary>
        ''' Inserts or updates the note; returns what the data layer returns.
        ''' </summary>
        Public Function Save() As Integer
            If m_FieldNote Is Nothing Then
                m_FieldNote = New CLS_FIELDNOTES With {.BookId = New CLS_Book().GetBookId(TableName), .NumDoc = Num_Doc}
            End If
            m_FieldNote.Note = Note
            Return m_FieldNote.Save()
        End Function

    End Class

End Namespace
