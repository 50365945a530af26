Imports LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.DefaultBooks

Namespace eBOOK.DataLayer.DefaultBooks
    ''' <summary>The products (book eProduct, or another book of products: per supplier, per worker).</summary>
    Public Class CLS_ProductDAO
        Inherits CLS_BookDAL(Of CLS_ProductInfo)

        Private ReadOnly m_BookName As String

        Public Sub New(Optional ByVal BookName As String = eBook.BusinessLayer.DefaultBooks.CLS_ProductBAL.BookName)
            m_BookName = BookName
        End Sub

        Protected Overrides ReadOnly Property BookName As String
            Get
                Return m_BookName
            End Get
        End Property

        ''' <summary>The product with this key, or Nothing.</summary>
        Public Function GetEntityObject(ByVal Code As String) As CLS_ProductInfo
            Return Record(String.Format("{0} = @p0", Column("Code")), Code)
        End Function

        ''' <summary>Gives the book's table the columns of every product property it lacks.</summary>
        Public Sub VerifyColumns()
            Table()
        End Sub

        ''' <summary>The products whose key is one of the codes.</summary>
        Public Function GetByCodes(ByVal Codes As IEnumerable(Of String)) As List(Of CLS_ProductInfo)
            Dim Values As Object() = Codes.Distinct().Cast(Of Object)().ToArray()
            If Values.Length = 0 Then Return New List(Of CLS_ProductInfo)
            Return Records(String.Format("{0} IN ({1})", Column("Code"), String.Join(", ", Values.Select(Function(v, i) "@p" & i))), Nothing, Values)
        End Function

        ''' <summary>The index over the document number and the key, when the table has none of that name.</summary>
        Public Sub CreateIndexNumDocAndCode(ByVal IndexName As String)
            Dim Name As String = Table()
            If CInt(GetTable(ConnectionString, "SELECT COUNT(*) FROM sys.indexes WHERE name = @p0", IndexName).Rows(0)(0)) > 0 Then Return
            Execute(ConnectionString, String.Format("CREATE INDEX [{0}] ON [{1}] ([{2}], {3})", IndexName, Name, Functions.DocumentNumberField, Column("Code")))
        End Sub
    End Class
End Namespace
