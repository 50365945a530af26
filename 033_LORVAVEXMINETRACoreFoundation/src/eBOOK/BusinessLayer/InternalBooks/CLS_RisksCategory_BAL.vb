Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.InternalBooks
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.EntityObjects.InternalBooks

Namespace eBOOK.BusinessLayer.InternalBooks
    ''' <summary>The categories of the risk centre.</summary>
    Public Class CLS_RisksCategory_BAL
        Private ReadOnly m_DAL As New CLS_RisksCategory_DAL

        Public Property ConnectionString As String
            Get
                Return m_DAL.ConnectionString
            End Get
            Set(value As String)
                m_DAL.ConnectionString = value
            End Set
        End Property

        Public Function GetEntityObject(ByVal Id As Integer) As CLS_RisksCategory_Info
            Return m_DAL.GetById(Id)
        End Function
    End Class
End Namespace
