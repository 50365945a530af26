Imports LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.InternalBooks

Namespace eBook.DataLayer.InternalBooks
    ''' <summary>The graphic dashboards and their XML definition (book Dashboards).</summary>
    Public Class CLS_DashboardDAL
        Inherits CLS_BookDAL(Of CLS_DashboardInfo)

        Protected Overrides ReadOnly Property BookName As String
            Get
                Return "Dashboards"
            End Get
        End Property

        Public Sub New()
        End Sub

        Public Sub New(ByVal ConnectionString As String)
            If Not String.IsNullOrEmpty(ConnectionString) Then Me.ConnectionString = ConnectionString
        End Sub

        Public Function GetEntityObject(ByVal Id As Integer) As CLS_DashboardInfo
            Return GetById(Id)
        End Function

        Public Function Insert(ByVal DashboardCfg As CLS_DashboardInfo) As Integer
            Return InsertRecord(DashboardCfg)
        End Function

        Public Function Update(ByVal DashboardCfg As CLS_DashboardInfo) As Integer
            Return UpdateRecord(DashboardCfg)
        End Function

        Public Function Delete(ByVal Id As Integer) As Boolean
            Return DeleteRecord(Id) > 0
        End Function

        Public Function FindBy(ByVal DashboardCfgInfo As CLS_DashboardInfo) As List(Of CLS_DashboardInfo)
            Return Search(DashboardCfgInfo)
        End Function

        Public Function GetSimpleHelpTable() As DataTable
            Return HelpTable("Name", "Description")
        End Function

        Public Function GetId(ByVal DashboardName As String) As Integer
            Dim Dashboard As CLS_DashboardInfo = Record(Column("Name") & " = @p0", DashboardName)
            Return If(Dashboard Is Nothing, 0, Dashboard.Id)
        End Function
    End Class
End Namespace
