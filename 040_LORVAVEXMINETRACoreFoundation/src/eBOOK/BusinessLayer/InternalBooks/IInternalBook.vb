' Declares the contract for internal books: read-only descriptive metadata, a settable connection
' string, and methods returning the template field structure and a help table.
Namespace eBook.BusinessLayer.InternalBooks
    Public Interface IInternalBook

#Region " Properties "

        ReadOnly Property BookName() As String

        ''' <summary>
        ''' The only writable member, so callers can assign it after the book is created.
        ''' </summary>
        Property ConnectionString() As String

        ReadOnly Property BookDescription() As String

        ReadOnly Property Version() As String

        ReadOnly Property FixedHeaderTable() As Boolean

#End Region

#Region " Methods "

        Function GetTemplateFieldStruct() As CLS_Template_Field_Collection

        Function GetSimpleHelpTable() As DataTable

#End Region

    End Interface
End Namespace
