Imports LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.DefaultBooks

Namespace eBook.BusinessLayer.DefaultBooks
    ''' <summary>
    ''' The suppliers' users (book eSupplierUser, the contacts' structure under that name, see
    ''' CLS_SupplierBAL): each contact keeps its supplier's key in ClaveCliente.
    ''' </summary>
    Public Class EndUserSupplier
        Private ReadOnly m_DataLayer As New SupplierUserDAL

        Public Property ConnectionString As String
            Get
                Return m_DataLayer.ConnectionString
            End Get
            Set(value As String)
                m_DataLayer.ConnectionString = value
            End Set
        End Property

        ''' <summary>The contact of the supplier with that key, or Nothing.</summary>
        Public Function GetContactInfoByClaveSupplier(ByVal ClaveSupplier As Integer) As CLS_ContactUserInfo
            Return m_DataLayer.GetByClaveSupplier(ClaveSupplier)
        End Function

        Private Class SupplierUserDAL
            Inherits CLS_BookDAL(Of CLS_ContactUserInfo)

            Protected Overrides ReadOnly Property BookName As String
                Get
                    Return CLS_SupplierBAL.SupplierUsersBookName
                End Get
            End Property

            Public Function GetByClaveSupplier(ByVal ClaveSupplier As Integer) As CLS_ContactUserInfo
                Return Record(Column("ClaveCliente") & " = @p0", ClaveSupplier.ToString())
            End Function
        End Class
    End Class
End Namespace
