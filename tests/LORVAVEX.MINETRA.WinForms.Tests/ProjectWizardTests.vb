Imports System.IO
Imports LORVAVEX.MINETRA.CoreFoundation.CHK_NET.EntityObjects

''' <summary>
''' The project wizard the programs open when they have no usable project: it lists the
''' projects of this computer (Projects.sys in the working folder) and tests their connection.
''' </summary>
Public Class ProjectWizardTests

    Private Shared Function Find(ByVal Window As Form, ByVal Name As String) As Control
        Return Window.Controls.Find(Name, True).Single()
    End Function

    <Fact>
    Public Sub WizardListsTheProjectsAndReportsAFailedConnection()
        Dim folder As String = Path.Combine(Path.GetTempPath(), "wizard-" & Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(folder)
        Dim previous As String = Environment.CurrentDirectory
        Try
            Environment.CurrentDirectory = folder
            Dim project As New CLS_ProjectInfo With {.Id = 7, .ProjectKey = "7", .ConfigurationName = "Contabilidad 2024", .EbookServer = "127.0.0.1,1", .EbookDatabase = "ebookdoc", .EbookUser = "sa", .EbookPassword = "x", .PasswordServer = "127.0.0.1,1", .PasswordDatabase = "pass", .PasswordUser = "sa", .PasswordPassword = "x", .EstuderServer = "127.0.0.1,1", .EstuderDatabase = "estuder", .EstuderUser = "sa", .EstuderPassword = "x", .LicenseSerial = "S", .LicenseObjectId = "1"}
            Assert.True(New LORVAVEX.MINETRA.CoreFoundation.Chk_Net.BusinessLayer.CLS_Project().SerializeProjects(New List(Of CLS_ProjectInfo) From {project}))

            Using wizard As New LORVAVEX.MINETRA.WinForms.Chk_Net.Forms.ProjectWizardForm()
                wizard.Show()
                Dim grid = CType(Find(wizard, "ProjectsGrid"), DataGridView)
                Assert.Equal(1, grid.Rows.Count)
                Assert.Equal("Contabilidad 2024", grid.Rows(0).Cells(1).Value)

                ' Nothing listens at the project's server: the wizard says so and keeps its list.
                CType(Find(wizard, "TestButton"), Button).PerformClick()
                Assert.StartsWith("Error al intentar verificar la conexión", Find(wizard, "StatusLabel").Text)
                wizard.Close()
            End Using
        Finally
            Environment.CurrentDirectory = previous
            Directory.Delete(folder, True)
        End Try
    End Sub

    <Fact>
    Public Sub WizardWithoutProjectsOffersNothingToAccept()
        Dim folder As String = Path.Combine(Path.GetTempPath(), "wizard-" & Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(folder)
        Dim previous As String = Environment.CurrentDirectory
        Try
            Environment.CurrentDirectory = folder
            Using wizard As New LORVAVEX.MINETRA.WinForms.Chk_Net.Forms.ProjectWizardForm()
                wizard.Show()
                Assert.False(Find(wizard, "AcceptButtonControl").Enabled)
                Assert.Equal("No hay proyectos registrados en este equipo.", Find(wizard, "StatusLabel").Text)
                wizard.Close()
            End Using
        Finally
            Environment.CurrentDirectory = previous
            Directory.Delete(folder, True)
        End Try
    End Sub

    <Fact>
    Public Sub AcceptChecksTheProjectAndSavesTheConfigurationTheProgramReads()
        Dim folder As String = Path.Combine(Path.GetTempPath(), "wizard-" & Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(folder)
        Dim previous As String = Environment.CurrentDirectory
        Try
            Using server As New SqlServerStandIn()
                Environment.CurrentDirectory = folder
                Dim address As String = "127.0.0.1," & server.Port
                Dim project As New CLS_ProjectInfo With {.Id = 1, .ProjectKey = "1", .ConfigurationName = "Demo", .EbookServer = address, .EbookDatabase = "System", .EbookUser = SqlServerStandIn.User, .EbookPassword = SqlServerStandIn.Password, .PasswordServer = address, .PasswordDatabase = "Pass", .PasswordUser = SqlServerStandIn.User, .PasswordPassword = SqlServerStandIn.Password, .EstuderServer = address, .EstuderDatabase = "Estuder", .EstuderUser = SqlServerStandIn.User, .EstuderPassword = SqlServerStandIn.Password}
                Assert.True(New LORVAVEX.MINETRA.CoreFoundation.Chk_Net.BusinessLayer.CLS_Project().SerializeProjects(New List(Of CLS_ProjectInfo) From {project}))
                ' As Estuder does before it opens the wizard: its configuration file, still empty.
                ' (CLS_Config99 puts a "\" after the folder: without MONO_IOMAP the file stays inside it.)
                Dim programConfig As New LORVAVEX.EVRERA.BusinessLayer.CLS_Config99("Estuder", folder & Path.DirectorySeparatorChar)
                programConfig.Read()
                LORVAVEX.EVRERA.[GLOBAL].CONFIG = programConfig

                Using wizard As New LORVAVEX.MINETRA.WinForms.Chk_Net.Forms.ProjectWizardForm()
                    wizard.Show()
                    CType(Find(wizard, "AcceptButtonControl"), Button).PerformClick()
                    Assert.Equal("Paso 14 de 14: Actualizando versión del producto", Find(wizard, "StatusLabel").Text)
                    Assert.Equal(DialogResult.OK, wizard.DialogResult)
                    wizard.Close()
                End Using

                Dim saved As New LORVAVEX.EVRERA.BusinessLayer.CLS_Config99("Estuder", folder & Path.DirectorySeparatorChar)
                saved.Read()
                Assert.Equal("Demo", saved.ProjectName)
                Assert.Equal(address, saved.Server)
                Assert.Equal("Pass", saved.DbPass)

                ' Steps 8 and 9 grant their systems' first right to every user, where the menus read it.
                Dim admin As Integer = LORVAVEX.EVRERA.Classes.CLS_USUARIO.GetUsuaurioByLogin_("admin").ID
                Dim systems As DataTable = LORVAVEX.EVRERA.Classes.CLS_SISTEMA.GetAllSistemas_()
                Assert.Equal(2, systems.Rows.Count)
                For Each system As DataRow In systems.Rows
                    Assert.True(LORVAVEX.EVRERA.Classes.CLS_PERMISOS.GetPermisosByUserAndSystem_(CInt(system("SISTEMAID")), admin)(0))
                Next
            End Using
        Finally
            LORVAVEX.EVRERA.[GLOBAL].CONFIG = Nothing
            LORVAVEX.EVRERA.[GLOBAL].gUsuario = Nothing
            Environment.CurrentDirectory = previous
            Directory.Delete(folder, True)
        End Try
    End Sub

End Class
