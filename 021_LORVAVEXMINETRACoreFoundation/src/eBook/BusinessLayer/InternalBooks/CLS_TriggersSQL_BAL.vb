Imports LORVAVEX.MINETRA.CoreFoundation.eBook.DataLayer.InternalBooks
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.InternalBooks

Namespace eBook.BusinessLayer.InternalBooks
    ''' <summary>Registers the triggers of the books and installs them in the database.</summary>
    Public Class CLS_TriggersSQL_BAL
        Private ReadOnly m_DAL As New CLS_TriggersSQL_DAL

        Public Property ConnectionString As String
            Get
                Return m_DAL.ConnectionString
            End Get
            Set(value As String)
                m_DAL.ConnectionString = value
            End Set
        End Property

        ''' <summary>Stores the trigger (a new one when its Id is 0); returns its Id.</summary>
        Public Function Save(ByVal TriggerInfo As CLS_TriggersSQL_Info) As Integer
            If TriggerInfo.Id = 0 Then Return m_DAL.InsertRecord(TriggerInfo)
            m_DAL.UpdateRecord(TriggerInfo)
            Return TriggerInfo.Id
        End Function

        Public Function GetEntityObjects(ByVal Id As Integer) As CLS_TriggersSQL_Info
            Return m_DAL.GetById(Id)
        End Function

        ''' <summary>Creates the trigger in the database from its script, replacing one of the same name.</summary>
        Public Function UpdateSQLBDD_Trigger(ByVal TriggerInfo As CLS_TriggersSQL_Info) As Boolean
            If String.IsNullOrWhiteSpace(TriggerInfo.TriggerScript) Then Return False
            Dim Query As New System.Data.SqlClient.SqlCommand("SELECT COUNT(*) FROM sysobjects WHERE name = @name AND xtype = 'TR'")
            Query.Parameters.AddWithValue("@name", TriggerInfo.Name)
            Dim Exists As Boolean = Convert.ToInt32(PROCNASA.DataAccess.SqlHelper.ExecuteScalar(Query, ConnectionString)) > 0
            If Exists Then PROCNASA.DataAccess.SqlHelper.ExecuteNonQuery(String.Format("DROP TRIGGER [{0}]", TriggerInfo.Name), ConnectionString)
            PROCNASA.DataAccess.SqlHelper.ExecuteNonQuery(TriggerInfo.TriggerScript, ConnectionString)
            Return True
        End Function
    End Class

    ''' <summary>
    ''' The SQL scripts of the serial-of-initials triggers of the signatures book. The scripts were
    ''' a resource of the program and are not part of the code, so each is empty and the trigger
    ''' is registered without being installed.
    ''' </summary>
    Friend NotInheritable Class NET_PublicCashWdg_iPCW_My_Data_SQLScript
        Friend Shared Function TriggerSerialInicialesBIU() As String
            Return String.Empty
        End Function

        Friend Shared Function TriggerSerialInicialesD() As String
            Return String.Empty
        End Function
    End Class
End Namespace
