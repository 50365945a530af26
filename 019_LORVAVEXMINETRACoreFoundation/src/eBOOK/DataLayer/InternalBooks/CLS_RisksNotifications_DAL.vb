Imports LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.EntityObjects.InternalBooks

Namespace eBOOK.DataLayer.InternalBooks
    ''' <summary>The notices the risk centre raises when a risk occurs (book RisksNotifications).</summary>
    Public Class CLS_RisksNotifications_DAL
        Inherits CLS_BookDAL(Of CLS_RisksNotifications_Info)

        Protected Overrides ReadOnly Property BookName As String
            Get
                Return "RisksNotifications"
            End Get
        End Property

        ''' <summary>The number of the risk's notice still unsolved (0 when none).</summary>
        Public Function GetOpenId(ByVal RiskKey As String) As Integer
            Dim Notice As CLS_RisksNotifications_Info = Record(String.Format("{0} = @p0 AND COALESCE({1}, 0) = 0", Column("RiskKey"), Column("Solved")), RiskKey)
            Return If(Notice Is Nothing, 0, Notice.Id)
        End Function
    End Class
End Namespace
