Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.InternalBooks

Namespace eBook.BusinessLayer
    ''' <summary>
    ''' Base of the built-in books. It implements IInternalBook, so a book that re-implements only
    ''' some members keeps these for the rest: a book with no template of its own has no fields,
    ''' and its help table is the whole header table of the book.
    ''' </summary>
    Public Class CLS_InternalBook
        Implements IInternalBook

        ''' <summary>
        ''' Field types written into the templates of the built-in books.
        ''' </summary>
        Public Const m_FDString As String = "TEXTO"
        Public Const m_FDInteger As String = "NUMERO"

        Public Overridable Property ConnectionString As String Implements IInternalBook.ConnectionString

        Public Overridable ReadOnly Property BookName As String Implements IInternalBook.BookName
            Get
                Return String.Empty
            End Get
        End Property

        Public Overridable ReadOnly Property BookDescription As String Implements IInternalBook.BookDescription
            Get
                Return String.Empty
            End Get
        End Property

        Public Overridable ReadOnly Property Version As String Implements IInternalBook.Version
            Get
                Return String.Empty
            End Get
        End Property

        Public Overridable ReadOnly Property FixedHeaderTable As Boolean Implements IInternalBook.FixedHeaderTable
            Get
                Return False
            End Get
        End Property

        Public Overridable Function GetTemplateFieldStruct() As CLS_Template_Field_Collection Implements IInternalBook.GetTemplateFieldStruct
            Return New CLS_Template_Field_Collection
        End Function

        Public Overridable Function GetSimpleHelpTable() As DataTable Implements IInternalBook.GetSimpleHelpTable
            Dim Connection As String = If(String.IsNullOrEmpty(ConnectionString), PROCNASA.GLOBAL.CONFIG.SystemConnectionString, ConnectionString)
            Dim Maestra As New eBOOK.DataLayer.CLS_MAESTRA With {.ConnectionString = Connection}
            Dim TableName As String = Maestra.GetHeaderTableName(BookName)
            Return Common.DataLayer.DataAccess.SQL.SQLDisconectedSchema.ExecuteDatatable(String.Format("SELECT * FROM [{0}]", TableName), Connection)
        End Function

    End Class
End Namespace
