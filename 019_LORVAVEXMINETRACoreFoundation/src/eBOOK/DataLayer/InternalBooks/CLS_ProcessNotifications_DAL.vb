Imports LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.EntityObjects.InternalBooks

Namespace eBOOK.DataLayer.InternalBooks
    ''' <summary>The control records of the process runs (book ControlProceso).</summary>
    Public Class CLS_ControlProceso_DAL
        Inherits CLS_BookDAL(Of CLS_ControlProceso_Info)

        Protected Overrides ReadOnly Property BookName As String
            Get
                Return "ControlProceso"
            End Get
        End Property

        Public Function GetByExecutionKey(ByVal ExecutionKey As String) As CLS_ControlProceso_Info
            Return Record(String.Format("{0} = @p0", Column("ExecutionKey")), ExecutionKey)
        End Function

        Public Function SetNotificationSent(ByVal Id As Integer) As Integer
            Return Execute(ConnectionString, String.Format("UPDATE [{0}] SET {1} = 1 WHERE [{2}] = @p0", Table(), Column("NotificationSent"), Functions.DocumentNumberField), Id)
        End Function
    End Class

    ''' <summary>The results of the process runs (book ResultadoProceso), one record per execution key.</summary>
    Public Class CLS_ResultadoProceso_DAL
        Inherits CLS_BookDAL(Of CLS_ResultadoProceso_Info)

        Protected Overrides ReadOnly Property BookName As String
            Get
                Return "ResultadoProceso"
            End Get
        End Property

        ''' <summary>The stored results of the run, with the result's columns under their field names.</summary>
        Public Function GetResultTable(ByVal ExecutionKey As String) As DataTable
            Dim Fields As String() = {"ExecutionKey", "ProcessCode", "StartDate", "EndDate", "Caption", "Description", "SuccessExecution", "AttachedFiles",
                                      "Data0", "Data1", "Data2", "Data3", "Data4", "Data5", "Data6", "Data7", "Data8", "Data9", "ProjectId"}
            Return GetTable(ConnectionString, String.Format("SELECT {1} FROM [{0}] WHERE COALESCE([{2}], 0) = 0 AND {3} = @p0 ORDER BY [{4}]",
                                                            Table(), String.Join(", ", Fields.Select(Function(f) String.Format("{0} AS [{1}]", Column(f), f))),
                                                            Functions.StatusField, Column("ExecutionKey"), Functions.DocumentNumberField), ExecutionKey)
        End Function

        Public Function GetByExecutionKey(ByVal ExecutionKey As String) As List(Of CLS_ResultadoProceso_Info)
            Return Records(String.Format("{0} = @p0", Column("ExecutionKey")), Nothing, {ExecutionKey})
        End Function
    End Class

    ''' <summary>The detail rows of the process results (book ResultadoProcesoDetalle), tied to a run by DetExecutionKey.</summary>
    Public Class CLS_ResultadoProcesoDetalle_DAL
        Inherits CLS_BookDAL(Of CLS_ResultadoProceso_Info.CLS_FieldRelation_Info)

        Protected Overrides ReadOnly Property BookName As String
            Get
                Return "ResultadoProcesoDetalle"
            End Get
        End Property

        ''' <summary>The run's detail rows in the order stored, the first Count of them when Count is positive.</summary>
        Public Function GetByExecutionKey(ByVal ExecutionKey As String, ByVal Count As Integer) As List(Of CLS_ResultadoProceso_Info.CLS_FieldRelation_Info)
            Dim Rows As List(Of CLS_ResultadoProceso_Info.CLS_FieldRelation_Info) = Records(String.Format("{0} = @p0", Column("DetExecutionKey")), Nothing, {ExecutionKey})
            Return If(Count > 0, Rows.Take(Count).ToList(), Rows)
        End Function
    End Class

    ''' <summary>The notifications (book Notificaciones).</summary>
    Public Class CLS_Notificacion_DAL
        Inherits CLS_BookDAL(Of CLS_Notificacion_Info)

        Protected Overrides ReadOnly Property BookName As String
            Get
                Return "Notificaciones"
            End Get
        End Property

        Public Function GetByCode(ByVal NotificationCode As String) As CLS_Notificacion_Info
            Return Record(String.Format("{0} = @p0", Column("NotificationCode")), NotificationCode)
        End Function

        ''' <summary>The live notifications of these processes, as rows.</summary>
        Public Function GetTableByProcessCodes(ByVal ProcessCodes As List(Of String)) As DataTable
            Dim Names As String = String.Join(", ", ProcessCodes.Select(Function(c, i) "@p" & i))
            Return GetTable(ConnectionString, String.Format("SELECT * FROM [{0}] WHERE COALESCE([{1}], 0) = 0 AND {2} IN ({3}) ORDER BY [{4}]",
                                                            Table(), Functions.StatusField, Column("ProcessCode"), Names, Functions.DocumentNumberField), ProcessCodes.Cast(Of Object).ToArray())
        End Function
    End Class

    ''' <summary>The receivers of the notifications (book DestinatariosNotificacion).</summary>
    Public Class CLS_DestinatariosNotificacion_DAL
        Inherits CLS_BookDAL(Of CLS_DestinatariosNotificacion_Info)

        Protected Overrides ReadOnly Property BookName As String
            Get
                Return "DestinatariosNotificacion"
            End Get
        End Property

        ''' <summary>The live receivers of these notifications, as rows.</summary>
        Public Function GetTableByNotificationCodes(ByVal NotificationCodes As List(Of String)) As DataTable
            If NotificationCodes.Count = 0 Then NotificationCodes = New List(Of String) From {String.Empty}
            Dim Names As String = String.Join(", ", NotificationCodes.Select(Function(c, i) "@p" & i))
            Return GetTable(ConnectionString, String.Format("SELECT * FROM [{0}] WHERE COALESCE([{1}], 0) = 0 AND {2} IN ({3}) ORDER BY [{4}]",
                                                            Table(), Functions.StatusField, Column("NotificationCode"), Names, Functions.DocumentNumberField), NotificationCodes.Cast(Of Object).ToArray())
        End Function
    End Class
End Namespace
