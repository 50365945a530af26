Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.InternalBooks
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.EntityObjects.InternalBooks

Namespace Common.DataLayer
    ''' <summary>The notifications configured for a process run or a notification process key.</summary>
    Public Class CLS_Notifications_DAL
        Public Property ConnectionString As String = PROCNASA.GLOBAL.CONFIG?.SystemConnectionString

        ''' <summary>
        ''' The notifications of the key (a process code, or the execution key of a stored result,
        ''' whose process code is then used) in table "Notificaciones", and their receivers in table
        ''' "Destinatarios".
        ''' </summary>
        Public Function GetNotifications(ByVal ExecutionKey As String) As DataSet
            Dim Codes As New List(Of String) From {ExecutionKey}
            For Each Stored As CLS_ResultadoProceso_Info In New CLS_ResultadoProceso_DAL With {.ConnectionString = ConnectionString}.GetByExecutionKey(ExecutionKey)
                If Not String.IsNullOrEmpty(Stored.ProcessCode) AndAlso Not Codes.Contains(Stored.ProcessCode) Then Codes.Add(Stored.ProcessCode)
            Next
            Dim Notifications As DataTable = New CLS_Notificacion_DAL With {.ConnectionString = ConnectionString}.GetTableByProcessCodes(Codes)
            Notifications.TableName = "Notificaciones"
            Dim NotificationCodes As List(Of String) = (From Row As DataRow In Notifications.Rows Select Convert.ToString(Row("NotificationCode"))).ToList()
            Dim Receivers As DataTable = New CLS_DestinatariosNotificacion_DAL With {.ConnectionString = ConnectionString}.GetTableByNotificationCodes(NotificationCodes)
            Receivers.TableName = "Destinatarios"
            Dim Result As New DataSet
            Result.Tables.Add(Notifications)
            Result.Tables.Add(Receivers)
            Return Result
        End Function
    End Class
End Namespace
