Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.InternalBooks
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.InternalBooks

Namespace eBook.BusinessLayer.InternalBooks
    ''' <summary>The subsets' configuration, found by their code.</summary>
    Public Class CLS_SubSet
        Private ReadOnly m_DAL As New CLS_SubSet_DAL

        Public Property ConnectionString As String
            Get
                Return m_DAL.ConnectionString
            End Get
            Set(value As String)
                m_DAL.ConnectionString = value
            End Set
        End Property

        ''' <summary>The subset with this code, or Nothing.</summary>
        Public Function GetSubSetConfiguration(ByVal Code As String) As CLS_SubsetInfo
            Return m_DAL.GetByCode(Code)
        End Function

        ''' <summary>Stores the subset (a new one when its Id is 0) and returns its Id.</summary>
        Public Function Save(ByVal SubSet As CLS_SubsetInfo) As Integer
            If SubSet.Id = 0 Then Return m_DAL.InsertRecord(SubSet)
            m_DAL.UpdateRecord(SubSet)
            Return SubSet.Id
        End Function
    End Class
End Namespace
