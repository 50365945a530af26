Imports LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.DefaultBooks

Namespace eBOOK.DataLayer.DefaultBooks
    ''' <summary>The chart of accounts (book eCuentas).</summary>
    Public Class CLS_CuentaContableDAL
        Inherits CLS_BookDAL(Of CLS_CuentaContableInfo)

        Protected Overrides ReadOnly Property BookName As String
            Get
                Return eBook.BusinessLayer.DefaultBooks.CLS_CuentaContableBAL.BookName
            End Get
        End Property

        ''' <summary>The account with this key, or Nothing.</summary>
        Public Function GetByClave(ByVal Clave As String) As CLS_CuentaContableInfo
            Return Record(String.Format("{0} = @p0", Column("CveCtaContable")), Clave)
        End Function

        ''' <summary>The accounts that hang from the account with this key.</summary>
        Public Function GetSubcuentas(ByVal CtaPadre As String) As List(Of CLS_CuentaContableInfo)
            Return Records(String.Format("{0} = @p0", Column("CtaPadre")), Column("CveCtaContable"), {CtaPadre})
        End Function

        ''' <summary>The accounts whose key and description match the patterns (LIKE; empty matches all), by key.</summary>
        Public Function GetCuentas(ByVal Clave As String, ByVal Descripcion As String) As DataTable
            Return GetTable(ConnectionString, String.Format("SELECT * FROM [{0}] WHERE COALESCE([{1}], 0) = 0 AND {2} LIKE @p0 AND {3} LIKE @p1 ORDER BY {2}",
                                                Table(), Functions.StatusField, Column("CveCtaContable"), Column("Descripcion")),
                            If(String.IsNullOrEmpty(Clave), "%", Clave), If(String.IsNullOrEmpty(Descripcion), "%", Descripcion))
        End Function
    End Class
End Namespace
