Imports LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer
Imports LORVAVEX.MINETRA.CoreFoundation.Estuder.EntityObjects

Namespace Estuder.DataLayer
    ''' <summary>
    ''' The options of the Estuder menu (table DBDBFILE01): what a menu item runs, with its icon
    ''' and, when asked for, the file it carries.
    ''' </summary>
    Public Class CLS_FILE01
        Public Const TableName As String = "DBDBFILE01"

        Public Property ConnectionString As String = PROCNASA.GLOBAL.CONFIG?.EstuderConnectionString

        Public Sub New()
        End Sub

        Public Sub New(ByVal ConnectionString As String)
            Me.ConnectionString = ConnectionString
        End Sub

        Private Shared Function WithoutFile(ByVal Options As List(Of CLS_MenuOptionInfo), ByVal IncludeFile As Boolean) As List(Of CLS_MenuOptionInfo)
            If Not IncludeFile Then Options.ForEach(Sub(o) o.FileData = Nothing)
            Return Options
        End Function

        Public Function GetEntityObject(ByVal Id As Integer, ByVal IncludeFile As Boolean) As CLS_MenuOptionInfo
            Return WithoutFile(ToList(Of CLS_MenuOptionInfo)(GetTable(ConnectionString, String.Format("SELECT * FROM [{0}] WHERE [Id] = @p0", TableName), Id)), IncludeFile).FirstOrDefault()
        End Function

        Public Function FindBy(ByVal ItemConfig As CLS_MenuOptionInfo, ByVal IncludeFile As Boolean) As List(Of CLS_MenuOptionInfo)
            Return WithoutFile(ModDataHelper.FindBy(ConnectionString, TableName, ItemConfig), IncludeFile)
        End Function

        Public Function Insert(ByVal ItemConfig As CLS_MenuOptionInfo) As Integer
            ItemConfig.Id = InsertEntity(ConnectionString, TableName, ItemConfig, "Id")
            Return ItemConfig.Id
        End Function

        Public Function CreateMenuOption(ByVal OptionInfo As CLS_MenuOptionInfo) As Integer
            Return Insert(OptionInfo)
        End Function

        Public Function Update(ByVal ItemConfig As CLS_MenuOptionInfo) As Integer
            Return UpdateEntity(ConnectionString, TableName, ItemConfig, "Id")
        End Function

        ''' <summary>Every option, without the files they carry.</summary>
        Public Function GetOptionTable() As DataTable
            Return GetOptionTable(False)
        End Function

        Public Function GetOptionTable(ByVal IncludeFileData As Boolean) As DataTable
            Dim Table As DataTable = GetTable(ConnectionString, String.Format("SELECT * FROM [{0}] ORDER BY [Id]", TableName))
            If Not IncludeFileData AndAlso Table.Columns.Contains("FileData") Then Table.Columns.Remove("FileData")
            Return Table
        End Function
    End Class
End Namespace
