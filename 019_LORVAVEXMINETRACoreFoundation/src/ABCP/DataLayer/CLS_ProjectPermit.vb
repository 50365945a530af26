Imports LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer
Imports LORVAVEX.MINETRA.CoreFoundation.CORP.EntityObjects

Namespace ABCP.DataLayer
    ''' <summary>
    ''' Which projects each user (by initials) may open: table PROJECT_PERMISSIONS of the Pass
    ''' database, whose project key is the project's Id.
    ''' </summary>
    Public Class CLS_ProjectPermit
        Public Const TableName As String = "PROJECT_PERMISSIONS"

        Public Property ConnectionString As String = PROCNASA.GLOBAL.CONFIG?.PassConnectionString

        ''' <summary>Project Id (Integer) to whether the user may open it.</summary>
        Public Function GetProjectPermitions(ByVal Iniciales As String) As Hashtable
            Dim Result As New Hashtable
            For Each Permission As CLS_ProjectPermission_Info In ModDataHelper.FindBy(ConnectionString, TableName, New CLS_ProjectPermission_Info With {.Iniciales = Iniciales})
                Dim ProjectId As Integer
                If Integer.TryParse(Permission.ProjectKey, ProjectId) Then Result(ProjectId) = Permission.Permit
            Next
            Return Result
        End Function

        ''' <summary>Replaces the user's permissions with the given ones (project Id to Boolean).</summary>
        Public Function SaveProjectPermitions(ByVal Iniciales As String, ByVal ProjectPermitions As Hashtable) As Boolean
            Execute(ConnectionString, String.Format("DELETE FROM [{0}] WHERE [{1}] = @p0", TableName, CLS_ProjectPermission_Info.FieldName.Iniciales), Iniciales)
            For Each Key As Object In ProjectPermitions.Keys
                InsertEntity(ConnectionString, TableName, New CLS_ProjectPermission_Info With {.Iniciales = Iniciales, .ProjectKey = Key.ToString(), .Permit = CBool(ProjectPermitions(Key)),
                                                                                              .License = PROCNASA.GLOBAL.CONFIG?.LicenseSerial}, "Id")
            Next
            Return True
        End Function

        ''' <summary>Every project of the corporate registry, and whether the user may open it.</summary>
        Public Function GetProjectPermitionsDbMinetra(ByVal Iniciales As String) As List(Of (ProjectKey As String, Selected As Boolean, ProjectId As Integer))
            Dim Permitions As Hashtable = GetProjectPermitions(Iniciales)
            Dim Result As New List(Of (ProjectKey As String, Selected As Boolean, ProjectId As Integer))
            For Each Row As DataRow In GetTable(PROCNASA.GLOBAL.CONFIG_CORP.DbMinetraConnectionString, String.Format("SELECT [RealID_Project], [ConfigName] FROM [{0}]", CHK_NET.DataLayer.CLS_Project.ProjectsTable)).Rows
                Dim ProjectId As Integer = CInt(Row("RealID_Project"))
                Result.Add((CStr(Row("ConfigName")), Permitions.ContainsKey(ProjectId) AndAlso CBool(Permitions(ProjectId)), ProjectId))
            Next
            Return Result
        End Function
    End Class
End Namespace
