Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.InternalBooks
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.EntityObjects.InternalBooks

Namespace eBOOK.BusinessLayer.InternalBooks
    ''' <summary>
    ''' The notices of the risk centre: one stays open per risk until the risk no longer occurs,
    ''' then it is marked as solved by the system.
    ''' </summary>
    Public Class CLS_RisksNotifications_BAL
        Private ReadOnly m_DAL As New CLS_RisksNotifications_DAL

        Public Property ConnectionString As String
            Get
                Return m_DAL.ConnectionString
            End Get
            Set(value As String)
                m_DAL.ConnectionString = value
            End Set
        End Property

        ''' <summary>The open notice of the risk (0 when there is none).</summary>
        Public Function GetId(ByVal RiskKey As String) As Integer
            Return m_DAL.GetOpenId(RiskKey)
        End Function

        ''' <summary>Stores a new notice, or writes over the one with the same number; returns its number.</summary>
        Public Function Save(ByVal NotificationInfo As CLS_RisksNotifications_Info) As Integer
            If NotificationInfo.Id = 0 Then Return m_DAL.InsertRecord(NotificationInfo)
            m_DAL.UpdateRecord(NotificationInfo)
            Return NotificationInfo.Id
        End Function

        ''' <summary>Closes the notice: the risk no longer occurs.</summary>
        Public Function MarkAsResolved(ByVal NotificationId As Integer, ByVal RiskKey As String) As Boolean
            Dim Notice As CLS_RisksNotifications_Info = m_DAL.GetById(NotificationId)
            If Notice Is Nothing OrElse Not String.Equals(Notice.RiskKey, RiskKey, StringComparison.OrdinalIgnoreCase) Then Return False
            Notice.Solved = True
            Notice.ResolutionDate = Now
            Notice.WhoSolved = "Sistema"
            m_DAL.UpdateRecord(Notice)
            Return True
        End Function
    End Class
End Namespace
