' Describes one semaphore configuration as a plain record. The properties hold one row's values,
' and the nested FieldName class gives the matching column names as constants so code can refer to
' columns without literals. Green, yellow and red each get a filter id, a report id and a
' description, alongside a principal report and a schedule. The class has no logic, so no call
' order is needed.
Imports LORVAVEX.MINETRA.FrameWork.Maintenance
Namespace eBook.EntityObjects.InternalBooks

    Public Class CLS_SemaphoreConfigInfo
        Public Class FieldName 'Lista de nombres de las columnas de la tabla 

            ''' <summary>
            ''' Id, Code, Name and Description map to columns with different names (NUM_DOC, Codigo,
            ''' Nombre, Descripcion); every other constant equals its property name.
            ''' </summary>
            Public Const Id As String = "NUM_DOC"
            Public Const Code As String = "Codigo"
            Public Const Name As String = "Nombre"
            Public Const Description As String = "Descripcion"
            Public Const WorkspaceId As String = "WorkspaceId"
            Public Const ScheduleId As String = "ScheduleId"
            Public Const GreenFilterId As String = "GreenFilterId"
            Public Const YellowFilterId As String = "YellowFilterId"
            Public Const RedFilterId As String = "RedFilterId"
            Public Const ReportGreenId As String = "ReportGreenId"
            Public Const ReportYellowId As String = "ReportYellowId"
            Public Const ReportRedId As String = "ReportRedId"
            Public Const PrincipalReportId As String = "PrincipalReportId"
            Public Const DescriptionGreen As String = "DescriptionGreen"
            Public Const DescriptionYellow As String = "DescriptionYellow"
            Public Const DescriptionRed As String = "DescriptionRed"
            Public Const UsarAgenda As String = "UsarAgenda"
        End Class

#Region " Propiedades "

        ''' <summary>
        ''' Unset Integer ids stay 0 and unset strings stay Nothing; nothing here validates them.
        ''' </summary>
        Public Property Id As Integer
        Public Property Code As String
        Public Property Name As String
        Public Property Description As String
        Public Property WorkspaceId As Integer
        Public Property ScheduleId As Integer
        Public Property GreenFilterId As Integer
        Public Property YellowFilterId As Integer
        Public Property RedFilterId As Integer
        Public Property ReportGreenId As Integer
        Public Property ReportYellowId As Integer
        Public Property ReportRedId As Integer
        Public Property PrincipalReportId As Integer
        Public Property DescriptionGreen As String
        Public Property DescriptionYellow As String
        Public Property DescriptionRed As String
        Public Property UsarAgenda As Boolean


#End Region


    End Class
End Namespace
