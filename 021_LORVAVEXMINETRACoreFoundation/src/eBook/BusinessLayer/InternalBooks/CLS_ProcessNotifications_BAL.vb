Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.InternalBooks
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.EntityObjects.InternalBooks

Namespace eBook.BusinessLayer.InternalBooks
    ''' <summary>The control records of the process runs, by execution key.</summary>
    Public Class CLS_ControlProceso_BAL
        Private ReadOnly m_DAL As New CLS_ControlProceso_DAL

        Public Property ConnectionString As String
            Get
                Return m_DAL.ConnectionString
            End Get
            Set(value As String)
                m_DAL.ConnectionString = value
            End Set
        End Property

        ''' <summary>The run's control record, or Nothing when the run never registered.</summary>
        Public Function GetEntityObject(ByVal ExecutionKey As String) As CLS_ControlProceso_Info
            Return m_DAL.GetByExecutionKey(ExecutionKey)
        End Function

        ''' <summary>Stores the record (a new one when its Id is 0) and returns its Id.</summary>
        Public Function Save(ByVal Info As CLS_ControlProceso_Info) As Integer
            If Info.Id = 0 Then Return m_DAL.InsertRecord(Info)
            m_DAL.UpdateRecord(Info)
            Return Info.Id
        End Function

        ''' <summary>Marks the run's notifications as sent.</summary>
        Public Function UpdateSend(ByVal Id As Integer) As Integer
            Return m_DAL.SetNotificationSent(Id)
        End Function
    End Class

    ''' <summary>The results of the process runs and their detail rows.</summary>
    Public Class CLS_ResultadoProceso_BAL
        Public Property ConnectionString As String = PROCNASA.GLOBAL.CONFIG?.SystemConnectionString

        ''' <summary>Stores the result and its detail rows; returns the result's Id.</summary>
        Public Function Save(ByVal Info As CLS_ResultadoProceso_Info) As Integer
            Return Save(Info, ConnectionString)
        End Function

        ''' <summary>Stores the result and its detail rows in the database of the connection string.</summary>
        Public Function Save(ByVal Info As CLS_ResultadoProceso_Info, ByVal ConnString As String) As Integer
            Info.Id = 0
            Dim Id As Integer = New CLS_ResultadoProceso_DAL With {.ConnectionString = ConnString}.InsertRecord(Info)
            If Info.FieldsRelations IsNot Nothing Then
                Dim Details As New CLS_ResultadoProcesoDetalle_DAL With {.ConnectionString = ConnString}
                For Each Detail As CLS_ResultadoProceso_Info.CLS_FieldRelation_Info In Info.FieldsRelations
                    Detail.Id = 0
                    Details.InsertRecord(Detail)
                Next
            End If
            Return Id
        End Function

        ''' <summary>The stored result of the run, one row per result, columns named as the result's fields.</summary>
        Public Function GetProcessResult(ByVal ExecutionKey As String) As DataTable
            Return New CLS_ResultadoProceso_DAL With {.ConnectionString = ConnectionString}.GetResultTable(ExecutionKey)
        End Function

        ''' <summary>The results of the run with their detail rows (the first NumberOfDetails of them when positive).</summary>
        Public Function GetProcessResultAndDetails(ByVal ExecutionKey As String, ByVal NumberOfDetails As Integer) As List(Of CLS_ResultadoProceso_Info)
            Dim Results As List(Of CLS_ResultadoProceso_Info) = New CLS_ResultadoProceso_DAL With {.ConnectionString = ConnectionString}.GetByExecutionKey(ExecutionKey)
            Dim Details As New CLS_ResultadoProcesoDetalle_DAL With {.ConnectionString = ConnectionString}
            For Each Result As CLS_ResultadoProceso_Info In Results
                Result.FieldsRelations = Details.GetByExecutionKey(Result.ExecutionKey, NumberOfDetails)
            Next
            Return Results
        End Function
    End Class

    ''' <summary>The notifications of the processes.</summary>
    Public Class CLS_Notificacion_BAL
        Private ReadOnly m_DAL As New CLS_Notificacion_DAL

        Public Property ConnectionString As String
            Get
                Return m_DAL.ConnectionString
            End Get
            Set(value As String)
                m_DAL.ConnectionString = value
            End Set
        End Property

        ''' <summary>The notification of a row of the notifications' table.</summary>
        Public Function GetEntityHeader(ByVal Row As DataRow) As CLS_Notificacion_Info
            Return m_DAL.FromRow(Row)
        End Function

        ''' <summary>The notification with this code, or Nothing.</summary>
        Public Function GetEntityObject(ByVal NotificationCode As String) As CLS_Notificacion_Info
            Return m_DAL.GetByCode(NotificationCode)
        End Function

        ''' <summary>Stores the notification (a new one when its Id is 0) and returns its Id.</summary>
        Public Function Save(ByVal Info As CLS_Notificacion_Info) As Integer
            If Info.Id = 0 Then Return m_DAL.InsertRecord(Info)
            m_DAL.UpdateRecord(Info)
            Return Info.Id
        End Function
    End Class

    ''' <summary>The receivers of the notifications.</summary>
    Public Class CLS_DestinatariosNotificacion_BAL
        Private ReadOnly m_DAL As New CLS_DestinatariosNotificacion_DAL

        ''' <summary>The receiver of a row of the receivers' table.</summary>
        Public Function GetEntityHeader(ByVal Row As DataRow) As CLS_DestinatariosNotificacion_Info
            Return m_DAL.FromRow(Row)
        End Function
    End Class
End Namespace
