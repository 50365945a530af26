Imports System.Data.SqlClient
Imports LORVAVEX.EVRERA.Components
Imports LORVAVEX.EVRERA.DataAccess
Imports LORVAVEX.MINETRA.CoreFoundation.CHK_NET.EntityObjects
Imports LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer

Namespace CHK_NET.DataLayer
    ''' <summary>
    ''' Creation and checking of a project's databases from the scripts of ModGlobal, and the
    ''' project registry (tbl_Projects) of the corporate DbMinetra database.
    ''' </summary>
    Public Class CLS_Project
        Public Const ProjectsTable As String = "tbl_Projects"

#Region "Database creation"
        ''' <summary>Creates the database on the server and runs the script in it.</summary>
        Public Function CreateProjectDatabase(ByVal Server As String, ByVal Database As String, ByVal UserName As String, ByVal Password As String, ByVal Script As String) As Boolean
            If Not SqlHelper.CreateDatabase(Server, UserName, Password, Database) Then Throw New Exception(String.Format("No fue posible crear la base de datos {0}", Database))
            RunScript(SqlHelper.BuildSQLConnectionString(Server, UserName, Password, Database), Script, False)
            Return True
        End Function

        Public Function CreateProjectDatabaseWithWindowsAuth(ByVal Server As String, ByVal Database As String, ByVal Script As String) As Boolean
            Dim Builder As New SqlConnectionStringBuilder With {.DataSource = Server, .InitialCatalog = "master", .IntegratedSecurity = True}
            Using Connection As New SqlConnection(Builder.ConnectionString)
                Connection.Open()
                Using Command As New SqlCommand(String.Format("CREATE DATABASE [{0}]", Database.Replace("]", "]]")), Connection)
                    Command.ExecuteNonQuery()
                End Using
            End Using
            Builder.InitialCatalog = Database
            RunScript(Builder.ConnectionString, Script, False)
            Return True
        End Function
#End Region

#Region "Database verification"
        ''' <summary>Creates the tables of the eBook script that the database lacks.</summary>
        Public Function EbookVerificationScript(ByVal ConnectionString As String) As Boolean
            Return RunScript(ConnectionString, ModGlobal.eBookCreateDatabaseScript, True)
        End Function

        Public Function EbookVerificationScript(ByVal Server As String, ByVal Database As String, ByVal UserName As String, ByVal Password As String) As Boolean
            Return EbookVerificationScript(SqlHelper.BuildSQLConnectionString(Server, UserName, Password, Database))
        End Function

        Public Function EstuderVerificationScript(ByVal ConnectionString As String) As Boolean
            Return RunScript(ConnectionString, ModGlobal.EstuderCreateDatabaseScript, True)
        End Function

        Public Function EstuderVerificationScript(ByVal Server As String, ByVal Database As String, ByVal UserName As String, ByVal Password As String) As Boolean
            Return EstuderVerificationScript(SqlHelper.BuildSQLConnectionString(Server, UserName, Password, Database))
        End Function

        Public Function PassVerificationScript(ByVal ConnectionString As String) As Boolean
            Return RunScript(ConnectionString, ModGlobal.PassCreateDatabaseScript, True)
        End Function

        Public Function PassVerificationScript(ByVal Server As String, ByVal Database As String, ByVal UserName As String, ByVal Password As String) As Boolean
            Return PassVerificationScript(SqlHelper.BuildSQLConnectionString(Server, UserName, Password, Database))
        End Function

        ''' <summary>
        ''' Last step of the book structure: every book of the catalogue gets the header and detail
        ''' tables it still lacks.
        ''' </summary>
        Public Function FinaleBookVerificationStruct(ByVal ConnectionString As String) As Boolean
            Dim Maestra As New eBOOK.DataLayer.CLS_MAESTRA With {.ConnectionString = ConnectionString}
            For Each Row As DataRow In GetTable(ConnectionString, String.Format("SELECT [Id] FROM [{0}]", eBOOK.DataLayer.CLS_Conf_Bloq.TableName)).Rows
                Maestra.CreateBookTablesOnlyFixedFields(CInt(Row("Id")))
            Next
            Return True
        End Function

        Public Function FinaleBookVerificationStruct(ByVal Server As String, ByVal Database As String, ByVal UserName As String, ByVal Password As String) As Boolean
            Return FinaleBookVerificationStruct(SqlHelper.BuildSQLConnectionString(Server, UserName, Password, Database))
        End Function

        ''' <summary>
        ''' Runs the statements of a script. With OnlyMissingTables, a CREATE TABLE runs only when
        ''' its table does not exist yet.
        ''' </summary>
        Private Function RunScript(ByVal ConnectionString As String, ByVal Script As String, ByVal OnlyMissingTables As Boolean) As Boolean
            For Each Batch As String In ModGlobal.Batches(Script)
                Dim Table As String = ModGlobal.CreatedTable(Batch)
                If OnlyMissingTables AndAlso (Table Is Nothing OrElse SqlHelper.TableExists(Table, ConnectionString)) Then Continue For
                Execute(ConnectionString, Batch)
            Next
            Return True
        End Function
#End Region

#Region "Project registry"
        ''' <summary>A project of tbl_Projects; its connection data is stored encrypted.</summary>
        Public Function GetEntityObject(ByVal Row As DataRow) As CLS_ProjectInfo
            Dim Text As Func(Of String, String) = Function(Column) If(IsDBNull(Row(Column)), String.Empty, CStr(Row(Column)))
            Return New CLS_ProjectInfo With {
                .Id = CInt(Row("RealID_Project")),
                .ProjectKey = Text("Project_Minetra"),
                .ConfigurationName = Text("ConfigName"),
                .EbookDatabase = CLS_AES.Decrypt(Text("Ebook_DBName")),
                .EbookPassword = CLS_AES.Decrypt(Text("Ebook_DBPass")),
                .EbookServer = CLS_AES.Decrypt(Text("Ebook_sysServer")),
                .EbookUser = CLS_AES.Decrypt(Text("Ebook_User")),
                .EstuderDatabase = CLS_AES.Decrypt(Text("Estuder_DBName")),
                .EstuderPassword = CLS_AES.Decrypt(Text("Estuder_DBPass")),
                .EstuderServer = CLS_AES.Decrypt(Text("Estuder_sysServer")),
                .EstuderUser = CLS_AES.Decrypt(Text("Estuder_User")),
                .PasswordDatabase = CLS_AES.Decrypt(Text("Pass_DBName")),
                .PasswordPassword = CLS_AES.Decrypt(Text("Pass_DBPass")),
                .PasswordServer = CLS_AES.Decrypt(Text("Pass_sysServer")),
                .PasswordUser = CLS_AES.Decrypt(Text("Pass_User")),
                .MinetraDatabase = CLS_AES.Decrypt(Text("MinetraDB")),
                .MinetraPassword = CLS_AES.Decrypt(Text("MinetraDBPass")),
                .MinetraServer = CLS_AES.Decrypt(Text("MinetraDBServer")),
                .MinetraUser = CLS_AES.Decrypt(Text("MinetraUser")),
                .LicenseObjectId = Text("License_Object_Id"),
                .LicenseSerial = Text("License_Serial"),
                .Exe_Version = Text("exe_Version"),
                .Consecutivo = If(IsDBNull(Row("Consecutivo")), 0, CInt(Row("Consecutivo")))}
        End Function

        ''' <summary>The projects registered under a licence serial.</summary>
        Public Function GetProjects(ByVal SerialKey As String) As List(Of CLS_ProjectInfo)
            Dim Table As DataTable = GetTable(PROCNASA.GLOBAL.CONFIG_CORP.DbMinetraConnectionString,
                                              String.Format("SELECT * FROM [{0}] WHERE [License_Serial] = @p0 ORDER BY [Consecutivo]", ProjectsTable), SerialKey)
            Return (From Row As DataRow In Table.Rows Select GetEntityObject(Row)).ToList()
        End Function

        Public Function UpdateVersion(ByVal ProjectId As Integer, ByVal Version As String) As Integer
            Return Execute(PROCNASA.GLOBAL.CONFIG_CORP.DbMinetraConnectionString,
                           String.Format("UPDATE [{0}] SET [exe_Version] = @p1 WHERE [RealID_Project] = @p0", ProjectsTable), ProjectId.ToString(), Version)
        End Function
#End Region

    End Class
End Namespace
