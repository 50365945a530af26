Imports LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer
Imports LORVAVEX.MINETRA.CoreFoundation.Estuder.EntityObjects

Namespace Estuder.DataLayer
    ''' <summary>
    ''' The items of the Estuder menu (table DBNIVMEN00): a tree by ParentId, each item optionally
    ''' running one option of DBDBFILE01.
    ''' </summary>
    Public Class CLS_NIVMEN00
        Public Const TableName As String = "DBNIVMEN00"

        Public Property ConnectionString As String = PROCNASA.GLOBAL.CONFIG?.EstuderConnectionString

        Public Sub New()
        End Sub

        Public Sub New(ByVal ConnectionString As String)
            Me.ConnectionString = ConnectionString
        End Sub

        Private ReadOnly Property Options As CLS_FILE01
            Get
                Return New CLS_FILE01(ConnectionString)
            End Get
        End Property

        Public Function GetEntityObject(ByVal Id As Integer) As CLS_MenuInfo
            Return FirstOrNothing(Of CLS_MenuInfo)(GetTable(ConnectionString, String.Format("SELECT * FROM [{0}] WHERE [Id] = @p0", TableName), Id))
        End Function

        ''' <summary>The Id of the first item matching the given one (0 when none does).</summary>
        Public Function GetEntityObject(ByVal MenuInfo As CLS_MenuInfo) As Integer
            Dim Found As List(Of CLS_MenuInfo) = FindBy(MenuInfo)
            Return If(Found.Count > 0, Found(0).Id, 0)
        End Function

        Public Function FindBy(ByVal Menu As CLS_MenuInfo) As List(Of CLS_MenuInfo)
            Return ModDataHelper.FindBy(ConnectionString, TableName, Menu)
        End Function

        ''' <summary>The items with the option each runs.</summary>
        Public Function GetSimpleMenuTable() As DataTable
            Return GetTable(ConnectionString, String.Format("SELECT M.*, F.[Id] AS [OptionId], F.[ItemType], F.[{2}] AS [Parameters] FROM [{0}] M LEFT JOIN [{1}] F ON F.[{3}] = M.[Id] ORDER BY M.[{4}], M.[Id]",
                                                            TableName, CLS_FILE01.TableName, CLS_MenuOptionInfo.FieldName.Parameters, CLS_MenuOptionInfo.FieldName.MenuId, CLS_MenuInfo.FieldName.ParentId))
        End Function

        ''' <summary>Id, parent and caption of every item, for a tree.</summary>
        Public Function GetTreeMenuTable() As DataTable
            Return GetTable(ConnectionString, String.Format("SELECT [Id], [{1}] AS [ParentId], [{2}] AS [Caption], [{3}] AS [IsActive] FROM [{0}] ORDER BY [{1}], [Id]",
                                                            TableName, CLS_MenuInfo.FieldName.ParentId, CLS_MenuInfo.FieldName.OptionName, CLS_MenuInfo.FieldName.IsActive))
        End Function

        ''' <summary>Adds the item and, when given, its option; returns the item's Id.</summary>
        Public Function CreateMenuItem(ByVal MenuConfig As CLS_MenuInfo, ByVal OptionConfig As CLS_MenuOptionInfo) As Integer
            MenuConfig.Id = InsertEntity(ConnectionString, TableName, MenuConfig, "Id")
            If OptionConfig IsNot Nothing Then
                OptionConfig.MenuId = MenuConfig.Id
                Options.Insert(OptionConfig)
            End If
            Return MenuConfig.Id
        End Function

        Public Function Update(ByVal MenuInfo As CLS_MenuInfo) As Integer
            Return UpdateEntity(ConnectionString, TableName, MenuInfo, "Id")
        End Function

        ''' <summary>Removes the item with its option.</summary>
        Public Function Delete(ByVal Id As Integer) As Boolean
            Execute(ConnectionString, String.Format("DELETE FROM [{0}] WHERE [{1}] = @p0", CLS_FILE01.TableName, CLS_MenuOptionInfo.FieldName.MenuId), Id)
            Return Execute(ConnectionString, String.Format("DELETE FROM [{0}] WHERE [Id] = @p0", TableName), Id) > 0
        End Function

        ''' <summary>Removes every item of a satellite program with its options.</summary>
        Public Function DeleteSatelliteMenu(ByVal ProgramCode As String) As Boolean
            For Each Item As CLS_MenuInfo In FindBy(New CLS_MenuInfo With {.ProgramCode = ProgramCode})
                Delete(Item.Id)
            Next
            Return True
        End Function

        ''' <summary>The item that runs the option (0 when none does).</summary>
        Public Function GetIdNIVMEN00(ByVal OptionTypeId As Object) As Integer
            Return Convert.ToInt32(GetValue(ConnectionString, String.Format("SELECT [{1}] FROM [{0}] WHERE [Id] = @p0", CLS_FILE01.TableName, CLS_MenuOptionInfo.FieldName.MenuId), OptionTypeId))
        End Function

        Public Function FindProgramCodeItem(ByVal ItemId As Integer) As String
            Return Convert.ToString(GetValue(ConnectionString, String.Format("SELECT [{1}] FROM [{0}] WHERE [Id] = @p0", TableName, CLS_MenuInfo.FieldName.ProgramCode), ItemId))
        End Function

        ''' <summary>How many items the program has in the menu.</summary>
        Public Function ExistProgramCode(ByVal ProgramCode As String) As Integer
            Return Convert.ToInt32(GetValue(ConnectionString, String.Format("SELECT COUNT(*) FROM [{0}] WHERE [{1}] = @p0", TableName, CLS_MenuInfo.FieldName.ProgramCode), ProgramCode))
        End Function

        ''' <summary>Removes the items whose Id is not in the list.</summary>
        Public Sub RemoveMissingItem(ByVal ListMenu As List(Of Integer))
            For Each Row As DataRow In GetTable(ConnectionString, String.Format("SELECT [Id] FROM [{0}]", TableName)).Rows
                If Not ListMenu.Contains(CInt(Row("Id"))) Then Delete(CInt(Row("Id")))
            Next
        End Sub

        ''' <summary>Removes the program's items whose Id is not in the list.</summary>
        Public Sub RemoveMissingItem(ByVal ProgramCode As String, ByVal ListMenu As List(Of Integer))
            For Each Item As CLS_MenuInfo In FindBy(New CLS_MenuInfo With {.ProgramCode = ProgramCode})
                If Not ListMenu.Contains(Item.Id) Then Delete(Item.Id)
            Next
        End Sub
    End Class
End Namespace
