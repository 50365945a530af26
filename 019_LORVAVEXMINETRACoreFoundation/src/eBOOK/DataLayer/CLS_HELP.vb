Imports LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects

Namespace eBook.DataLayer
    ''' <summary>
    ''' Help look-ups (table TabEst of the book database): a help shows up to six fields of a table,
    ''' and the first field is the value it gives back.
    ''' </summary>
    Public Class CLS_HELP
        Inherits CLS_TAB_EST

        Public Function GetHelp(ByVal HelpId As Integer) As CLS_TabEstInfo
            Return FirstOrNothing(Of CLS_TabEstInfo)(GetTable(ConnectionString, String.Format("SELECT * FROM [{0}] WHERE [{1}] = @p0", TableName, CLS_TabEstInfo.FieldName.Id), HelpId))
        End Function

        ''' <summary>The Id of the help with this code (0 when none).</summary>
        Public Function GetHelpId(ByVal HelpName As String) As Integer
            Return Convert.ToInt32(GetValue(ConnectionString, String.Format("SELECT [{1}] FROM [{0}] WHERE [{2}] = @p0", TableName, CLS_TabEstInfo.FieldName.Id, CLS_TabEstInfo.FieldName.Code), HelpName))
        End Function

        Public Function Update(ByVal HelpInfo As CLS_TabEstInfo) As Integer
            UpdateEntity(ConnectionString, TableName, HelpInfo, "Id")
            Return HelpInfo.Id
        End Function

        ''' <summary>Marks the help inactive.</summary>
        Public Function DeleteLogic(ByVal HelpId As Integer) As Integer
            Return Execute(ConnectionString, String.Format("UPDATE [{0}] SET [{2}] = @p1 WHERE [{1}] = @p0", TableName, CLS_TabEstInfo.FieldName.Id, CLS_TabEstInfo.FieldName.Status), HelpId, CInt(CLS_TabEstInfo.eStatus.Inactive))
        End Function

        Public Function FindBy(ByVal Help As CLS_TabEstInfo) As List(Of CLS_TabEstInfo)
            Return ModDataHelper.FindBy(ConnectionString, TableName, Help)
        End Function

        Public Function GetSimpleHelpTable() As DataTable
            Return GetTable(ConnectionString, String.Format("SELECT [{1}] AS [Id], [{2}] AS [Clave], [{3}] AS [Descripcion] FROM [{0}] WHERE [{4}] = @p0 ORDER BY [{2}]",
                                                            TableName, CLS_TabEstInfo.FieldName.Id, CLS_TabEstInfo.FieldName.Code, CLS_TabEstInfo.FieldName.Description, CLS_TabEstInfo.FieldName.Status), CInt(CLS_TabEstInfo.eStatus.Active))
        End Function

        ''' <summary>The columns the help shows, in order.</summary>
        Private Shared Function Fields(ByVal Help As CLS_TabEstInfo) As String
            Dim Names As IEnumerable(Of String) = {Help.Field1, Help.Field2, Help.Field3, Help.Field4, Help.Field5, Help.Field6}.Where(Function(f) Not String.IsNullOrWhiteSpace(f))
            Return String.Join(", ", Names.Select(Function(f) "[" & f.Trim() & "]"))
        End Function

        Private Shared Function Where(ByVal Filter As String) As String
            Return If(String.IsNullOrWhiteSpace(Filter), String.Empty, " WHERE " & Filter)
        End Function

        ''' <summary>Whether the value stands in the first field of the help's table.</summary>
        Public Function ChkifExistsinHelp(ByVal HelpInfo As CLS_TabEstInfo, ByVal sOption As String) As Boolean
            Return Convert.ToInt32(GetValue(ConnectionString, String.Format("SELECT COUNT(*) FROM [{0}] WHERE [{1}] = @p0", HelpInfo.TableName, HelpInfo.Field1.Trim()), sOption)) > 0
        End Function

        ''' <summary>The help's rows meeting the filter.</summary>
        Public Function GetHelpTable(ByVal HelpInfo As CLS_TabEstInfo, ByVal Filter As String) As DataTable
            Return GetTable(ConnectionString, String.Format("SELECT {1} FROM [{0}]{2}", HelpInfo.TableName, Fields(HelpInfo), Where(Filter)))
        End Function

        Public Function GetHelpTableLength(ByVal HelpInfo As CLS_TabEstInfo, ByVal Filter As String) As Integer
            Return Convert.ToInt32(GetValue(ConnectionString, String.Format("SELECT COUNT(*) FROM [{0}]{1}", HelpInfo.TableName, Where(Filter))))
        End Function

        ''' <summary>The help's columns, without rows.</summary>
        Public Function GetHelpTableSchema(ByVal HelpInfo As CLS_TabEstInfo) As DataTable
            Return GetTable(ConnectionString, String.Format("SELECT {1} FROM [{0}] WHERE 1 = 0", HelpInfo.TableName, Fields(HelpInfo)))
        End Function

        Public Function GetTop10HelpTable(ByVal HelpInfo As CLS_TabEstInfo) As DataTable
            Return GetTable(ConnectionString, String.Format("SELECT TOP 10 {1} FROM [{0}]", HelpInfo.TableName, Fields(HelpInfo)))
        End Function

        ''' <summary>The helps that read from several books.</summary>
        Public Function GetBookRelations() As DataTable
            Return GetTable(ConnectionString, String.Format("SELECT * FROM [{0}] WHERE COALESCE([{1}], 0) > 0", TableName, CLS_TabEstInfo.FieldName.MultipleBookId))
        End Function

        Public Function GetBookRelations(ByVal MasterBookId As Integer) As DataTable
            Return GetTable(ConnectionString, String.Format("SELECT * FROM [{0}] WHERE [{1}] = @p0", TableName, CLS_TabEstInfo.FieldName.MultipleBookId), MasterBookId)
        End Function
    End Class
End Namespace
