Imports LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.InternalBooks

Namespace eBook.DataLayer.InternalBooks
    ''' <summary>The database triggers the books install, with their scripts (book iTriggersSQL).</summary>
    Public Class CLS_TriggersSQL_DAL
        Inherits CLS_BookDAL(Of CLS_TriggersSQL_Info)

        Protected Overrides ReadOnly Property BookName As String
            Get
                Return "iTriggersSQL"
            End Get
        End Property

        Public Function GetByName(ByVal Name As String) As CLS_TriggersSQL_Info
            Return Record(Column("Name") & " = @p0", Name)
        End Function
    End Class
End Namespace
