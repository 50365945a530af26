Imports LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.EntityObjects.InternalBooks

Namespace eBOOK.DataLayer.InternalBooks
    ''' <summary>The accounting systems (book AccountingSystem): the books each one works with.</summary>
    Public Class CLS_AccountingSystemDAL
        Inherits CLS_BookDAL(Of CLS_AccountingSystemInfo)

        Protected Overrides ReadOnly Property BookName As String
            Get
                Return eBook.BusinessLayer.InternalBooks.CLS_AccountingSystemBAL.m_BookName
            End Get
        End Property

        Public Function GetEntityObjects(ByVal Clave As String) As CLS_AccountingSystemInfo
            Return Record(Column("Clave") & " = @p0", Clave)
        End Function
    End Class
End Namespace
