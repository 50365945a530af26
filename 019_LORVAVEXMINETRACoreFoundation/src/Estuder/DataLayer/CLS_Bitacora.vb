' Records and queries audit entries in the Bitacora table through the shared data-layer helpers,
' each call using the instance's ConnectionString. Queries build table and column names into the
' SQL text, while dates, type, user and message go in as values matched in order to @p0, @p1 and
' onward.
Imports LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer
Imports LORVAVEX.MINETRA.CoreFoundation.Estuder.EntityObjects

Namespace Estuder.DataLayer
    ''' <summary>
    ''' The audit log of the Estuder database (table Bitacora, columns of CLS_BitacoraInfo.FieldName).
    ''' </summary>
    Public Class CLS_Bitacora
        Public Const TableName As String = "Bitacora"

        ''' <summary>
        ''' Read once per instance when it is created; if CONFIG is Nothing the connection string is
        ''' Nothing.
        ''' </summary>
        Public Property ConnectionString As String = PROCNASA.GLOBAL.CONFIG?.EstuderConnectionString

        ''' <summary>Logs an entry dated now and returns its Id.</summary>
        Public Function PushBitacora(ByVal UserId As Integer, ByVal LogType As CLS_BitacoraInfo.eType, ByVal LogMessage As String, ByVal StationName As String) As Integer
            ' Now is local machine time, so report ranges must use local time too.
            Dim Entry As New CLS_BitacoraInfo With {.UserId = UserId, .CreationDate = Now, .LogType = LogType, .Message = LogMessage, .Station = StationName}
            Return InsertEntity(ConnectionString, TableName, Entry, "Id")
        End Function

        ''' <summary>The entries between the two dates, newest first.</summary>
        Public Function GetSimpleReport(ByVal InitialDate As Date, ByVal FinalDate As Date) As DataTable
            ' BETWEEN includes both ends, so a FinalDate at midnight leaves out later entries of
            ' that final day.
            Return GetTable(ConnectionString, String.Format("SELECT * FROM [{0}] WHERE [{1}] BETWEEN @p0 AND @p1 ORDER BY [{1}] DESC", TableName, CLS_BitacoraInfo.FieldName.CreationDate), InitialDate, FinalDate)
        End Function

        ''' <summary>
        ''' Same as the two-date report, narrowed to entries whose UserId column equals the given
        ''' value.
        ''' </summary>
        Public Function GetSimpleReport(ByVal InitialDate As Date, ByVal FinalDate As Date, ByVal UserId As String) As DataTable
            Return GetTable(ConnectionString, String.Format("SELECT * FROM [{0}] WHERE [{1}] BETWEEN @p0 AND @p1 AND [{2}] = @p2 ORDER BY [{1}] DESC", TableName, CLS_BitacoraInfo.FieldName.CreationDate, CLS_BitacoraInfo.FieldName.UserId), InitialDate, FinalDate, UserId)
        End Function

        Public Function ExisteEnBitacora(ByVal InitialDate As Date, ByVal FinalDate As Date, ByVal TipoBitacora As CLS_BitacoraInfo.eType) As Boolean
            ' The enum is passed as its Integer value so it matches the stored LogType number.
            Dim Count As Object = GetValue(ConnectionString, String.Format("SELECT COUNT(*) FROM [{0}] WHERE [{1}] BETWEEN @p0 AND @p1 AND [{2}] = @p2", TableName, CLS_BitacoraInfo.FieldName.CreationDate, CLS_BitacoraInfo.FieldName.LogType), InitialDate, FinalDate, CInt(TipoBitacora))
            ' A Nothing result converts to 0 and gives False.
            Return Convert.ToInt32(Count) > 0
        End Function

        ''' <summary>The entries of one kind and message between the two dates.</summary>
        Public Function GetBitacora(ByVal InitialDate As Date, ByVal FinalDate As Date, ByVal TipoBitacora As CLS_BitacoraInfo.eType, ByVal Mensaje As String) As List(Of CLS_BitacoraInfo)
            ' The message must match exactly, and with no ORDER BY the list order is left to the
            ' database.
            Return ToList(Of CLS_BitacoraInfo)(GetTable(ConnectionString, String.Format("SELECT * FROM [{0}] WHERE [{1}] BETWEEN @p0 AND @p1 AND [{2}] = @p2 AND [{3}] = @p3", TableName, CLS_BitacoraInfo.FieldName.CreationDate, CLS_BitacoraInfo.FieldName.LogType, CLS_BitacoraInfo.FieldName.Message), InitialDate, FinalDate, CInt(TipoBitacora), Mensaje))
        End Function
    End Class
End Namespace
