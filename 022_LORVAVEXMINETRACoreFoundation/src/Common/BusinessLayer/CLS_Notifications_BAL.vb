Imports System.Text.RegularExpressions
Imports LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.EntityObjects.InternalBooks
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.InternalBooks

Namespace Common.BusinessLayer
    ''' <summary>
    ''' The runs of a process that notifies: StartProcess registers a run under a new execution key,
    ''' EndProcess stores its result and closes it. The satellites' notification classes derive
    ''' from it and override the four-argument EndProcess to mail the notifications configured for
    ''' the process.
    ''' </summary>
    Public Class CLS_Notifications_BAL
        Protected m_Notifications_DAL As New CLS_Notifications_DAL

        Public Property ConnectionString As String
            Get
                Return m_Notifications_DAL.ConnectionString
            End Get
            Set(value As String)
                m_Notifications_DAL.ConnectionString = value
            End Set
        End Property

        ''' <summary>Registers a new run under a new execution key.</summary>
        Public Function StartProcess() As CLS_StartProcess_Info
            Return StartProcess(Guid.NewGuid().ToString(), True)
        End Function

        ''' <summary>Registers the run of this execution key (kept when already registered).</summary>
        Public Function StartProcess(ByVal ExecutionKey As String, ByVal IsNew As Boolean) As CLS_StartProcess_Info
            Dim Control As New CLS_ControlProceso_BAL With {.ConnectionString = ConnectionString}
            Dim Info As CLS_ControlProceso_Info = Control.GetEntityObject(ExecutionKey)
            If Info Is Nothing Then
                Info = New CLS_ControlProceso_Info With {.ExecutionKey = ExecutionKey, .StartDate = Date.Now}
                Info.Id = Control.Save(Info)
            End If
            Return New CLS_StartProcess_Info With {.Id = Info.Id, .ExecutionKey = ExecutionKey, .IsNew = IsNew}
        End Function

        ''' <summary>Ends the run, notifying the receivers configured for its process.</summary>
        Public Sub EndProcess(ByVal start_info As CLS_StartProcess_Info, ByVal result_info As CLS_ResultadoProceso_Info)
            EndProcess(start_info, result_info, New List(Of String), True)
        End Sub

        ''' <summary>Stores the run's result and marks its control record finished.</summary>
        Public Overridable Sub EndProcess(ByVal start_info As CLS_StartProcess_Info, ByVal result_info As CLS_ResultadoProceso_Info, ByVal Emails As List(Of String), ByVal AddReceivers As Boolean)
            If result_info.EndDate = Date.MinValue Then result_info.EndDate = Date.Now
            result_info.ExecutionKey = start_info.ExecutionKey
            For Each Detail As CLS_ResultadoProceso_Info.CLS_FieldRelation_Info In If(result_info.FieldsRelations, New List(Of CLS_ResultadoProceso_Info.CLS_FieldRelation_Info))
                If String.IsNullOrWhiteSpace(Detail.DetExecutionKey) Then Detail.DetExecutionKey = result_info.ExecutionKey
            Next
            Call New CLS_ResultadoProceso_BAL With {.ConnectionString = ConnectionString}.Save(result_info)

            Dim Control As New CLS_ControlProceso_BAL With {.ConnectionString = ConnectionString}
            Dim Info As CLS_ControlProceso_Info = If(Control.GetEntityObject(start_info.ExecutionKey), New CLS_ControlProceso_Info With {.ExecutionKey = start_info.ExecutionKey, .StartDate = result_info.StartDate})
            Info.EndDate = result_info.EndDate
            Info.Finished = True
            Control.Save(Info)
        End Sub

        ''' <summary>
        ''' Keeps or drops the conditional sections of a template, [IF:COLUMN]...[/IF:COLUMN]: a
        ''' section is kept (without its markers) when the column of the result's first row holds a
        ''' true, non-empty value other than 0, and removed otherwise.
        ''' </summary>
        Protected Sub ReplaceTemplateDataConditional(ByVal dt As DataTable, ByRef Text As String)
            If String.IsNullOrEmpty(Text) OrElse dt Is Nothing OrElse dt.Rows.Count = 0 Then Return
            For Each Column As DataColumn In dt.Columns
                Dim Value As String = Convert.ToString(dt.Rows(0)(Column)).Trim()
                Dim Keep As Boolean = Value <> String.Empty AndAlso Value <> "0" AndAlso Not Value.Equals("False", StringComparison.OrdinalIgnoreCase)
                Dim Name As String = Regex.Escape(Column.ColumnName.ToUpper())
                Text = Regex.Replace(Text, "\[IF:" & Name & "\](.*?)\[/IF:" & Name & "\]", If(Keep, "$1", String.Empty), RegexOptions.Singleline)
            Next
        End Sub
    End Class
End Namespace
