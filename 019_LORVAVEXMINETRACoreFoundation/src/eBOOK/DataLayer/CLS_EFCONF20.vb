Imports LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer

Namespace eBOOK.DataLayer
    ''' <summary>
    ''' A dashboard (table EFCONF20 of the book database): the book it sums, the procedure that
    ''' sums it, the table holding its rows of operations and the book of its detail.
    ''' </summary>
    Public Class CLS_EFCONF20
        Public Const TableName As String = "EFCONF20"

        Public Property ConnectionString As String = PROCNASA.GLOBAL.CONFIG?.SystemConnectionString

        Public Property Id As Integer
        Public Property Nombre20 As String = String.Empty
        Public Property Menu20 As Integer
        Public Property ForRep20 As String = String.Empty
        Public Property Cvebloq20 As Integer
        Public Property NomRep20 As String = String.Empty
        Public Property Procedure20 As String = String.Empty
        Public Property BloqDet20 As Integer
        Public Property VistaDet20 As Integer
        Public Property ColNumDoc20 As String = String.Empty
        Public Property RutaXls20 As String = String.Empty
        Public Property XlsFormateado20 As String = String.Empty
        Public Property AttachFormateado20 As Boolean
        Public Property Prompt20 As String = String.Empty
        Public Property Estatus As String = String.Empty
        Public Property AllowZeros As Boolean
        Public Property crystalReports As String = String.Empty
        Public Property maximoDetalleElnoroERP As Boolean
        Public Property idReportElnoroERP As Integer

        Public Sub New()
        End Sub

        ''' <summary>Loads the dashboard with this Id.</summary>
        Public Sub New(ByVal Id As Integer)
            Dim Table As DataTable = GetTable(ConnectionString, String.Format("SELECT * FROM [{0}] WHERE [Id] = @p0", TableName), Id)
            If Table.Rows.Count > 0 Then Fill(Me, Table.Rows(0))
        End Sub

        Public Shared Function FindBy(ByVal DashBoard As CLS_EFCONF20) As List(Of CLS_EFCONF20)
            Return ModDataHelper.FindBy(DashBoard.ConnectionString, TableName, DashBoard)
        End Function

        ''' <summary>The dashboard's rows of operations, read from its configuration table.</summary>
        Public Function GetOperationConfig() As List(Of CLS_DashBoardOperationConfig)
            If String.IsNullOrEmpty(NomRep20) Then Return New List(Of CLS_DashBoardOperationConfig)
            Return ToList(Of CLS_DashBoardOperationConfig)(GetTable(ConnectionString, String.Format("SELECT * FROM [{0}] ORDER BY [Renglon]", NomRep20)))
        End Function

        ''' <summary>
        ''' The sums of the dashboard: what its stored procedure returns. The levels are those the
        ''' dashboard groups by; the procedure itself holds the grouping.
        ''' </summary>
        Public Function LoadSummatoriesFromStoredProcedure(ByVal Levels As List(Of CLS_CONF_NIVEL)) As DataTable
            Return PROCNASA.DataAccess.SqlHelper.GetTableFromStoredProcedure(Procedure20, ConnectionString)
        End Function
    End Class
End Namespace
