Imports LORVAVEX.MINETRA.CoreFoundation.ABCP.EntityObjects
Imports LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer

Namespace ABCP.DataLayer
    ''' <summary>
    ''' Internal mail between users (table MENSAJES77 of the Pass database): messages and flags,
    ''' each New until its addressee reads it.
    ''' </summary>
    Public Class CLS_Message
        Public Const TableName As String = "MENSAJES77"

        Public Property ConnectionString As String = PROCNASA.GLOBAL.CONFIG?.PassConnectionString

        Private ReadOnly Property ColType As String
            Get
                Return CLS_MessageInfo.FieldName.Type
            End Get
        End Property

        Private Function Count(ByVal UserId As Integer, ByVal MessageType As CLS_MessageInfo.eMessageType) As Integer
            Return Convert.ToInt32(GetValue(ConnectionString, String.Format("SELECT COUNT(*) FROM [{0}] WHERE [{1}] = @p0 AND [{2}] = @p1 AND [{3}] = @p2",
                                                                            TableName, CLS_MessageInfo.FieldName.DestinationId, "MessageType", CLS_MessageInfo.FieldName.Status),
                                            UserId, CInt(MessageType), CInt(CLS_MessageInfo.eStatus.New)))
        End Function

        Private Function ByUser(ByVal Column As String, ByVal UserId As Integer, ByVal MessageType As CLS_MessageInfo.eMessageType) As DataTable
            Return GetTable(ConnectionString, String.Format("SELECT * FROM [{0}] WHERE [{1}] = @p0 AND [MessageType] = @p1 ORDER BY [{2}] DESC, [{3}] DESC",
                                                            TableName, Column, CLS_MessageInfo.FieldName.CreationDate, CLS_MessageInfo.FieldName.Id), UserId, CInt(MessageType))
        End Function

        Public Function GetNewMessageCount(ByVal UserId As Integer) As Integer
            Return Count(UserId, CLS_MessageInfo.eMessageType.Message)
        End Function

        Public Function GetNewFlagsCount(ByVal UserId As Integer) As Integer
            Return Count(UserId, CLS_MessageInfo.eMessageType.Flag)
        End Function

        Public Function GetNewFlags(ByVal UserId As Integer) As List(Of CLS_MessageInfo)
            Return ToList(Of CLS_MessageInfo)(ByUser(CLS_MessageInfo.FieldName.DestinationId, UserId, CLS_MessageInfo.eMessageType.Flag)).
                FindAll(Function(m) m.Status = CLS_MessageInfo.eStatus.New)
        End Function

        Public Function GetFlagsByUser(ByVal UserId As Integer) As List(Of CLS_MessageInfo)
            Return ToList(Of CLS_MessageInfo)(ByUser(CLS_MessageInfo.FieldName.DestinationId, UserId, CLS_MessageInfo.eMessageType.Flag))
        End Function

        Public Function GetAllMessageByUser(ByVal UserId As Integer) As DataTable
            Return ByUser(CLS_MessageInfo.FieldName.DestinationId, UserId, CLS_MessageInfo.eMessageType.Message)
        End Function

        Public Function GetAllFlagsByUser(ByVal UserId As Integer) As DataTable
            Return ByUser(CLS_MessageInfo.FieldName.DestinationId, UserId, CLS_MessageInfo.eMessageType.Flag)
        End Function

        Public Function GetAllSendedMessageByUser(ByVal SenderId As Integer) As DataTable
            Return ByUser(CLS_MessageInfo.FieldName.SenderId, SenderId, CLS_MessageInfo.eMessageType.Message)
        End Function

        ''' <summary>The message, marked as read.</summary>
        Public Function GetMessage(ByVal Id As Integer) As CLS_MessageInfo
            Dim Message As CLS_MessageInfo = FirstOrNothing(Of CLS_MessageInfo)(GetTable(ConnectionString, String.Format("SELECT * FROM [{0}] WHERE [{1}] = @p0", TableName, CLS_MessageInfo.FieldName.Id), Id))
            If Message IsNot Nothing AndAlso Message.Status = CLS_MessageInfo.eStatus.New Then
                Execute(ConnectionString, String.Format("UPDATE [{0}] SET [{1}] = @p1 WHERE [{2}] = @p0", TableName, CLS_MessageInfo.FieldName.Status, CLS_MessageInfo.FieldName.Id), Id, CInt(CLS_MessageInfo.eStatus.Read))
            End If
            Return Message
        End Function

        Public Function SetNotReaded(ByVal Id As Integer) As Integer
            Return Execute(ConnectionString, String.Format("UPDATE [{0}] SET [{1}] = @p1 WHERE [{2}] = @p0", TableName, CLS_MessageInfo.FieldName.Status, CLS_MessageInfo.FieldName.Id), Id, CInt(CLS_MessageInfo.eStatus.New))
        End Function

        Public Function FindBy(ByVal MessageInfo As CLS_MessageInfo) As List(Of CLS_MessageInfo)
            Return ModDataHelper.FindBy(ConnectionString, TableName, MessageInfo)
        End Function

        Public Function Insert(ByVal MessageInfo As CLS_MessageInfo) As Integer
            MessageInfo.Id = InsertEntity(ConnectionString, TableName, MessageInfo, "Id")
            Return MessageInfo.Id
        End Function

        Public Function Update(ByVal MessageInfo As CLS_MessageInfo) As Integer
            Return UpdateEntity(ConnectionString, TableName, MessageInfo, "Id")
        End Function

        Public Function Delete(ByVal MessageId As Integer) As Integer
            Return Execute(ConnectionString, String.Format("DELETE FROM [{0}] WHERE [{1}] = @p0", TableName, CLS_MessageInfo.FieldName.Id), MessageId)
        End Function

        Public Function DeleteSendedMail(ByVal Id As Integer) As Integer
            Return Delete(Id)
        End Function

        ''' <summary>Removes every message addressed to the signed-in user.</summary>
        Public Sub DeleteAllMessage()
            Execute(ConnectionString, String.Format("DELETE FROM [{0}] WHERE [{1}] = @p0", TableName, CLS_MessageInfo.FieldName.DestinationId), PROCNASA.GLOBAL.gUsuario.ID)
        End Sub
    End Class
End Namespace
