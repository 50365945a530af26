Imports LORVAVEX.EVRERA.DataAccess
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.InternalBooks
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.EntityObjects.InternalBooks

Namespace eBOOK.BusinessLayer.InternalBooks
    ''' <summary>Who may see each risk of the risk centre: users, positions or groups.</summary>
    Public Class CLS_RisksPermits_BAL
        Private ReadOnly m_DAL As New CLS_RisksPermits_DAL

        Public Function GetPermits(ByVal RiskKey As String, ByVal Transact As CLS_SqlCommandWithTransaction) As DataTable
            Return m_DAL.GetPermits(RiskKey, Transact)
        End Function

        Public Function Save(ByVal Permit As CLS_RisksPermits_Info) As Integer
            Return m_DAL.Save(Permit, Nothing)
        End Function

        Public Function Save(ByVal Permit As CLS_RisksPermits_Info, ByVal Transact As CLS_SqlCommandWithTransaction) As Integer
            Return m_DAL.Save(Permit, Transact)
        End Function

        Public Function Delete(ByVal NumDoc As String, ByVal Transact As CLS_SqlCommandWithTransaction) As Boolean
            Return m_DAL.Delete(NumDoc, Transact)
        End Function
    End Class
End Namespace
