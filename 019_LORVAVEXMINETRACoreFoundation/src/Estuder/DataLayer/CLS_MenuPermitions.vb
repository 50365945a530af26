Imports LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer

Namespace Estuder.DataLayer
    ''' <summary>
    ''' Who may open each menu item (table PERMISOSMENU): grants and denials per user initials,
    ''' position code or group code. A user's own setting wins over the position's, which wins
    ''' over the group's.
    ''' </summary>
    Public Class CLS_MenuPermitions
        Public Const TableName As String = "PERMISOSMENU"
        Public Const Granted As String = "Concedido"
        Public Const Denied As String = "Negado"
        Public Const Undefined As String = "Sin definir"

        Private Const ByUser As String = "U"
        Private Const ByPosition As String = "P"
        Private Const ByGroup As String = "G"

        Public Property ConnectionString As String = PROCNASA.GLOBAL.CONFIG?.EstuderConnectionString

        Private Function Save(ByVal OwnerType As String, ByVal OwnerCode As String, ByVal ItemId As Integer, ByVal Permition As Boolean) As Boolean
            Execute(ConnectionString, String.Format("DELETE FROM [{0}] WHERE [OwnerType] = @p0 AND [OwnerCode] = @p1 AND [NivMen00Id] = @p2", TableName), OwnerType, OwnerCode, ItemId)
            Return Execute(ConnectionString, String.Format("INSERT INTO [{0}] ([OwnerType], [OwnerCode], [NivMen00Id], [Permition]) VALUES (@p0, @p1, @p2, @p3)", TableName), OwnerType, OwnerCode, ItemId, Permition) > 0
        End Function

        Private Function GetBy(ByVal OwnerType As String, ByVal OwnerCode As String) As DataTable
            Return GetTable(ConnectionString, String.Format("SELECT [NivMen00Id], CASE WHEN [Permition] = 1 THEN '{1}' ELSE '{2}' END AS [MenuPermitionType] FROM [{0}] WHERE [OwnerType] = @p0 AND [OwnerCode] = @p1", TableName, Granted, Denied), OwnerType, OwnerCode)
        End Function

        Public Function SaveMenuPermition(ByVal Initials As String, ByVal ItemId As Integer, ByVal Permition As Boolean) As Boolean
            Return Save(ByUser, Initials, ItemId, Permition)
        End Function

        Public Function SavePositionMenuPermition(ByVal PositionCode As String, ByVal ItemId As Integer, ByVal Permition As Boolean) As Boolean
            Return Save(ByPosition, PositionCode, ItemId, Permition)
        End Function

        Public Function SaveGroupMenuPermition(ByVal GroupCode As String, ByVal ItemId As Integer, ByVal Permition As Boolean) As Boolean
            Return Save(ByGroup, GroupCode, ItemId, Permition)
        End Function

        Public Function GetMenuPermitionsByUser(ByVal Initials As String) As DataTable
            Return GetBy(ByUser, Initials)
        End Function

        Public Function GetMenuPermitionByPositionCode(ByVal PositionCode As String) As DataTable
            Return GetBy(ByPosition, PositionCode)
        End Function

        Public Function GetMenuPermitionByGroupCode(ByVal GroupCode As String) As DataTable
            Return GetBy(ByGroup, GroupCode)
        End Function

        ''' <summary>
        ''' One row per menu item (NivMen00Id, MenuPermitionType) with the setting that applies to
        ''' the user: Concedido, Negado, or Sin definir when no level says anything.
        ''' </summary>
        Public Function GetAllUserPermitions(ByVal Initials As String, ByVal PositionCode As String, ByVal GroupCode As String) As DataTable
            Dim Levels As DataTable() = {GetBy(ByUser, Initials), GetBy(ByPosition, PositionCode), GetBy(ByGroup, GroupCode)}
            Dim Result As New DataTable("Permitions")
            Result.Columns.Add("NivMen00Id", GetType(Integer))
            Result.Columns.Add("MenuPermitionType", GetType(String))
            For Each Item As DataRow In GetTable(ConnectionString, String.Format("SELECT [Id] FROM [{0}]", CLS_NIVMEN00.TableName)).Rows
                Dim ItemId As Integer = CInt(Item("Id"))
                Dim Setting As String = Undefined
                For Each Level As DataTable In Levels
                    Dim Rows() As DataRow = Level.Select(String.Format("NivMen00Id = {0}", ItemId))
                    If Rows.Length > 0 Then
                        Setting = CStr(Rows(0)("MenuPermitionType"))
                        Exit For
                    End If
                Next
                Result.Rows.Add(ItemId, Setting)
            Next
            Return Result
        End Function

        ''' <summary>Grants the user every item of the menu.</summary>
        Public Function ActivateMenuForUser(ByVal Initials As String) As Boolean
            For Each Item As DataRow In GetTable(ConnectionString, String.Format("SELECT [Id] FROM [{0}]", CLS_NIVMEN00.TableName)).Rows
                Save(ByUser, Initials, CInt(Item("Id")), True)
            Next
            Return True
        End Function
    End Class
End Namespace
