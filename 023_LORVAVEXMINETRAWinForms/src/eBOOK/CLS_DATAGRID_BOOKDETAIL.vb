Namespace eBOOK

    ''' <summary>
    ''' Grid of the detail rows of a book document.
    ''' </summary>
    Public Class CLS_DATAGRID_BOOKDETAIL
        Inherits DataGrid

        ''' <summary>
        ''' Whether the user may sort the rows by clicking a column header.
        ''' </summary>
        Public Property AllowUserToOrderColumns As Boolean
            Get
                Return AllowSorting
            End Get
            Set(value As Boolean)
                AllowSorting = value
            End Set
        End Property

    End Class

End Namespace
