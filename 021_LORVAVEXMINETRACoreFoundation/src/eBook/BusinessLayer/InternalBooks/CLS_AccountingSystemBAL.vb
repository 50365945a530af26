Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.InternalBooks
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.DataLayer.InternalBooks

Namespace eBook.BusinessLayer.InternalBooks
    ''' <summary>Reads the accounting systems by number or by key (e.g. "SINF").</summary>
    Public Class CLS_AccountingSystemBAL
        Public Const m_BookName As String = "AccountingSystem"

        Private ReadOnly m_dal As New CLS_AccountingSystemDAL()

        Public Property ConnectionString As String
            Get
                Return m_dal.ConnectionString
            End Get
            Set(ByVal value As String)
                m_dal.ConnectionString = value
            End Set
        End Property

        Public Function GetEntityObjects(ByVal Id As Integer) As CLS_AccountingSystemInfo
            Return m_dal.GetById(Id)
        End Function

        Public Function GetEntityObjects(ByVal Clave As String) As CLS_AccountingSystemInfo
            Return m_dal.GetEntityObjects(Clave)
        End Function
    End Class
End Namespace
