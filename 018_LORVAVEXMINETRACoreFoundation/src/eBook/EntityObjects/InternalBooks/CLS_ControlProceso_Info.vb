Namespace eBOOK.EntityObjects.InternalBooks
    ''' <summary>
    ''' The control record of one process run (book ControlProceso), keyed by its execution key:
    ''' when it started and ended, and whether its notifications went out.
    ''' </summary>
    Public Class CLS_ControlProceso_Info
        Public Property Id As Integer
        Public Property ExecutionKey As String
        Public Property StartDate As Date
        Public Property EndDate As Date
        Public Property Finished As Boolean
        Public Property NotificationSent As Boolean
    End Class
End Namespace
