Namespace eBOOK.DataLayer
    ''' <summary>One column a dashboard groups or sums by, as its procedure takes it.</summary>
    Public Class CLS_CONF_NIVEL
        Public Property ColumnName As String = String.Empty
        Public Property Description As String = String.Empty
        Public Property ColumnType As Integer
    End Class
End Namespace
