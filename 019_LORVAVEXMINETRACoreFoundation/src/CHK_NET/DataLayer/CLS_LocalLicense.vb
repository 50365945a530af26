Imports LORVAVEX.MINETRA.CoreFoundation.CHK_NET.EntityObjects
Imports LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer

Namespace CHK_NET.DataLayer
    ''' <summary>
    ''' The licence record kept in the project's book database: a single row of the LicenciaLocal
    ''' table, whose columns are named FIELD01 to FIELD15 (CLS_LocalLicenseInfo.FieldName). It is
    ''' also copied into the corporate DbMinetra database.
    ''' </summary>
    Public Class CLS_LocalLicense
        Public Const TableName As String = "LicenciaLocal"
        Public Const DbMinetraTableName As String = "tbl_License"

        Public Property ConnectionString As String = PROCNASA.GLOBAL.CONFIG?.SystemConnectionString

        ''' <summary>The stored licence, or Nothing when none has been saved.</summary>
        Public Function GetEntityObject() As CLS_LocalLicenseInfo
            Return FirstOrNothing(Of CLS_LocalLicenseInfo)(GetTable(ConnectionString, String.Format("SELECT * FROM [{0}]", TableName)))
        End Function

        ''' <summary>Replaces the stored licence with this one.</summary>
        Public Function Save(ByVal LocalLicenseInfo As CLS_LocalLicenseInfo) As Integer
            Execute(ConnectionString, String.Format("DELETE FROM [{0}]", TableName))
            InsertEntity(ConnectionString, TableName, LocalLicenseInfo, Nothing)
            Return 1
        End Function

        ''' <summary>Writes the licence's values over the stored one; returns the rows changed.</summary>
        Public Function Update(ByVal LocalLicenseInfo As CLS_LocalLicenseInfo) As Integer
            Return UpdateEntity(ConnectionString, TableName, LocalLicenseInfo, "LicenseId")
        End Function

        ''' <summary>Stores the licence in the corporate DbMinetra database, replacing the row with its serial.</summary>
        Public Function SaveDbMinetraLocal(ByVal LicenseInfo As CLS_LicenseInfo) As Integer
            Dim DbMinetra As String = PROCNASA.GLOBAL.CONFIG_CORP.DbMinetraConnectionString
            Execute(DbMinetra, String.Format("DELETE FROM [{0}] WHERE [SerialKey] = @p0", DbMinetraTableName), LicenseInfo.SerialKey)
            Return InsertEntity(DbMinetra, DbMinetraTableName, LicenseInfo, "Id")
        End Function
    End Class
End Namespace
