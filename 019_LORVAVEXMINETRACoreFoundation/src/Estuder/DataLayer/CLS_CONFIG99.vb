Imports LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer
Imports LORVAVEX.MINETRA.CoreFoundation.Estuder.EntityObjects

Namespace Estuder.DataLayer
    ''' <summary>
    ''' The client configuration of the Estuder database (table dbCONFIG99): one general row, whose
    ''' UserName is empty, and optionally one row per user.
    ''' </summary>
    Public Class CLS_CONFIG99
        Public Const TableName As String = "dbCONFIG99"

        Public Property ConnectionString As String = PROCNASA.GLOBAL.CONFIG?.EstuderConnectionString

        ''' <summary>The general configuration.</summary>
        Public Function GetConfig() As CLS_EstuderConfigurationInfo
            Return GetConfig(String.Empty)
        End Function

        ''' <summary>The configuration of the user (the general one for an empty name), or Nothing.</summary>
        Public Function GetConfig(ByVal UserName As String) As CLS_EstuderConfigurationInfo
            Return FirstOrNothing(Of CLS_EstuderConfigurationInfo)(GetTable(ConnectionString, String.Format("SELECT * FROM [{0}] WHERE COALESCE([{1}], '') = @p0", TableName, CLS_EstuderConfigurationInfo.FieldName.UserName), If(UserName, String.Empty)))
        End Function

        ''' <summary>The general configuration kept in the corporate DbMinetra database.</summary>
        Public Function GetConfigDbMinetra() As CLS_EstuderConfigurationInfo
            Return FirstOrNothing(Of CLS_EstuderConfigurationInfo)(GetTable(PROCNASA.GLOBAL.CONFIG_CORP.DbMinetraConnectionString, String.Format("SELECT * FROM [{0}] WHERE COALESCE([{1}], '') = ''", TableName, CLS_EstuderConfigurationInfo.FieldName.UserName)))
        End Function

        Public Function Insert(ByVal ConfigInfo As CLS_EstuderConfigurationInfo) As Integer
            Return InsertEntity(ConnectionString, TableName, ConfigInfo, "Id")
        End Function

        Public Function Update(ByVal ConfigInfo As CLS_EstuderConfigurationInfo) As Integer
            Return UpdateEntity(ConnectionString, TableName, ConfigInfo, "Id")
        End Function

        ''' <summary>The background image of the general configuration.</summary>
        Public Function GetImageData() As Byte()
            Return TryCast(GetValue(ConnectionString, String.Format("SELECT [Image] FROM [{0}] WHERE COALESCE([{1}], '') = ''", TableName, CLS_EstuderConfigurationInfo.FieldName.UserName)), Byte())
        End Function

        ''' <summary>The logo of the general configuration.</summary>
        Public Function GetLogoFileData() As Byte()
            Return TryCast(GetValue(ConnectionString, String.Format("SELECT [{1}] FROM [{0}] WHERE COALESCE([{2}], '') = ''", TableName, CLS_EstuderConfigurationInfo.FieldName.LogoFileData, CLS_EstuderConfigurationInfo.FieldName.UserName)), Byte())
        End Function

        ''' <summary>Marks the project as a training project, remembering the production project to return to.</summary>
        Public Function UpdateTrainingProject(ByVal LastProductionProjectId As Integer) As Boolean
            Return Execute(ConnectionString, String.Format("UPDATE [{0}] SET [{1}] = 1, [{2}] = @p0", TableName, CLS_EstuderConfigurationInfo.FieldName.IsTraining, CLS_EstuderConfigurationInfo.FieldName.LastProductionProjectId), LastProductionProjectId) > 0
        End Function

        ''' <summary>The menu option run at start-up (0 when there is none).</summary>
        Public Function GetOptionType() As Integer
            Return Convert.ToInt32(GetValue(ConnectionString, String.Format("SELECT [{1}] FROM [{0}] WHERE COALESCE([{2}], '') = ''", TableName, CLS_EstuderConfigurationInfo.FieldName.OptionTypeId, CLS_EstuderConfigurationInfo.FieldName.UserName)))
        End Function

        ''' <summary>Clears the start-up option once it has been handed on; returns the rows changed.</summary>
        Public Function UpdateOptionTypeId() As Integer
            Return Execute(ConnectionString, String.Format("UPDATE [{0}] SET [{1}] = 0", TableName, CLS_EstuderConfigurationInfo.FieldName.OptionTypeId))
        End Function
    End Class
End Namespace
