Imports LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer
Imports LORVAVEX.MINETRA.CoreFoundation.Estuder.EntityObjects

Namespace Estuder.DataLayer
    ''' <summary>
    ''' Variables a module declares (table MODULE_VARS), identified by module and variable name.
    ''' </summary>
    Public Class CLS_ModuleVariablesDAL
        Public Const TableName As String = "MODULE_VARS"

        Public Property ConnectionString As String = PROCNASA.GLOBAL.CONFIG?.EstuderConnectionString

        Public Function Insert(ByVal ModuleVariablesInfo As CLS_ModuleVariablesInfo) As Integer
            InsertEntity(ConnectionString, TableName, ModuleVariablesInfo, Nothing)
            Return 1
        End Function

        Public Function Update(ByVal ModuleVariablesInfo As CLS_ModuleVariablesInfo) As Integer
            With ModuleVariablesInfo
                Return Execute(ConnectionString, String.Format("UPDATE [{0}] SET [{1}] = @p2, [{2}] = @p3, [{3}] = @p4 WHERE [{4}] = @p0 AND [{5}] = @p1", TableName,
                                                               CLS_ModuleVariablesInfo.FieldName.Description, CLS_ModuleVariablesInfo.FieldName.Type, CLS_ModuleVariablesInfo.FieldName.Mode,
                                                               CLS_ModuleVariablesInfo.FieldName.ModuleName, CLS_ModuleVariablesInfo.FieldName.VariableName),
                               .ModuleName, .VariableName, .Description, .Type, .Mode)
            End With
        End Function

        Public Function Delete(ByVal ModuleVariablesInfo As CLS_ModuleVariablesInfo) As Integer
            Return Execute(ConnectionString, String.Format("DELETE FROM [{0}] WHERE [{1}] = @p0 AND [{2}] = @p1", TableName, CLS_ModuleVariablesInfo.FieldName.ModuleName, CLS_ModuleVariablesInfo.FieldName.VariableName),
                           ModuleVariablesInfo.ModuleName, ModuleVariablesInfo.VariableName)
        End Function

        Public Function findBy(ByVal Var As CLS_ModuleVariablesInfo) As CLS_ModuleVariablesInfo()
            Return ModDataHelper.FindBy(ConnectionString, TableName, Var).ToArray()
        End Function

        Public Function GetSimpleHelpTable() As DataTable
            Return GetTable(ConnectionString, String.Format("SELECT * FROM [{0}] ORDER BY [{1}], [{2}]", TableName, CLS_ModuleVariablesInfo.FieldName.ModuleName, CLS_ModuleVariablesInfo.FieldName.VariableName))
        End Function

        ''' <summary>The variables of one module.</summary>
        Public Function GetSimpleHelpTable(ByVal OptionType As String) As DataTable
            Return GetTable(ConnectionString, String.Format("SELECT * FROM [{0}] WHERE [{1}] = @p0 ORDER BY [{2}]", TableName, CLS_ModuleVariablesInfo.FieldName.ModuleName, CLS_ModuleVariablesInfo.FieldName.VariableName), OptionType)
        End Function
    End Class
End Namespace
