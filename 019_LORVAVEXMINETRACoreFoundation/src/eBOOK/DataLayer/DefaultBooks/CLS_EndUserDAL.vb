Imports LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.DefaultBooks

Namespace eBOOK.DataLayer.DefaultBooks
    ''' <summary>The contacts of the clients (end-user book).</summary>
    Public Class CLS_EndUserDAL
        Inherits CLS_BookDAL(Of CLS_ContactUserInfo)

        Protected Overrides ReadOnly Property BookName As String
            Get
                Return eBook.BusinessLayer.DefaultBooks.EndUser.BookName
            End Get
        End Property

        ''' <summary>The contact whose client key is that one, or Nothing.</summary>
        Public Function GetContactInfoByClaveCliente(ByVal ClaveCliente As Integer) As CLS_ContactUserInfo
            Return Record(Column("ClaveCliente") & " = @p0", ClaveCliente.ToString())
        End Function
    End Class
End Namespace
