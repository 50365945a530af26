Imports Oracle.ManagedDataAccess.Client

Namespace BusinessLayer
''' <summary>
''' The TH (Oracle) views that the import from view reads (options CONFIGIMPORTTH and IMPORTTH): the
''' connection that THImportFromViewConfig.xml describes and the rows of its views.
''' </summary>
Public Class CLS_ImportTHFromView_BAL

    Public Shared Function GetConnectionString(ByVal Protocol As String, ByVal Host As String, ByVal Port As String, ByVal ServiceName As String, ByVal UserId As String, ByVal Password As String) As String
        Return String.Format("Data Source=(DESCRIPTION=(ADDRESS=(PROTOCOL={0})(HOST={1})(PORT={2}))(CONNECT_DATA=(SERVICE_NAME={3})));User Id={4};Password={5};",
                             Protocol, Host, Port, ServiceName, UserId, Password)
    End Function

    ''' <summary>True when the database answers; the driver's error reaches the caller otherwise.</summary>
    Public Function TestConnection(ByVal Protocol As String, ByVal Host As String, ByVal Port As String, ByVal ServiceName As String, ByVal UserId As String, ByVal Password As String) As Boolean
        Using Connection As New OracleConnection(GetConnectionString(Protocol, Host, Port, ServiceName, UserId, Password))
            Connection.Open()
            Return True
        End Using
    End Function

    ''' <summary>The rows of a view of the configuration (its name as the configuration gives it).</summary>
    Public Function GetViewRows(ByVal ConnectionString As String, ByVal ViewName As String) As DataTable
        Using Connection As New OracleConnection(ConnectionString)
            Dim Rows As New DataSet
            Call New OracleDataAdapter(New OracleCommand With {.Connection = Connection, .CommandText = "SELECT * FROM " & ViewName}).Fill(Rows, ViewName)
            Return Rows.Tables(ViewName)
        End Using
    End Function

End Class
End Namespace
