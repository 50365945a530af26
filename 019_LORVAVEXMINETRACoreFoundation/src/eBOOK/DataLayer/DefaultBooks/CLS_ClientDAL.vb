Imports LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.DefaultBooks

Namespace eBOOK.DataLayer.DefaultBooks
    ''' <summary>The clients (book eClient).</summary>
    Public Class CLS_ClientDAL
        Inherits CLS_BookDAL(Of CLS_ClientInfo)

        Protected Overrides ReadOnly Property BookName As String
            Get
                Return eBook.BusinessLayer.DefaultBooks.Client.BookName
            End Get
        End Property

        ''' <summary>The client with this RFC, or Nothing.</summary>
        Public Function GetByRfc(ByVal Rfc As String) As CLS_ClientInfo
            Return Record(String.Format("{0} = @p0", Column("RFC")), Rfc)
        End Function
    End Class
End Namespace
