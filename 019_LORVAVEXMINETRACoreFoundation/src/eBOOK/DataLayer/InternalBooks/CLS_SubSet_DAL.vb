Imports LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.InternalBooks

Namespace eBOOK.DataLayer.InternalBooks
    ''' <summary>The subsets' configuration (book Subsets), one record per subset code.</summary>
    Public Class CLS_SubSet_DAL
        Inherits CLS_BookDAL(Of CLS_SubsetInfo)

        Protected Overrides ReadOnly Property BookName As String
            Get
                Return "Subsets"
            End Get
        End Property

        Public Function GetByCode(ByVal Code As String) As CLS_SubsetInfo
            Return Record(String.Format("{0} = @p0", Column("Code")), Code)
        End Function
    End Class
End Namespace
