Imports LORVAVEX.MINETRA.CoreFoundation.Chk_Net.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.CHK_NET.EntityObjects
Imports LORVAVEX.MINETRA.CoreFoundation.MinetraUpdaterCore.Business.Persistence
Imports LORVAVEX.MINETRA.CoreFoundation.MinetraUpdaterCore.Entities

''' <summary>Jobs that need no server: the project file and the updater's installations.</summary>
Public Class LocalJobTests
    Implements IDisposable

    Private ReadOnly Folder As String = Path.Combine(Path.GetTempPath(), "corefoundation-" & Guid.NewGuid().ToString("N"))

    Public Sub New()
        Directory.CreateDirectory(Folder)
    End Sub

    ''' <summary>The projects written to Projects.sys come back; the file does not hold them readably.</summary>
    <Fact>
    Public Sub ProjectsFileKeepsTheProjectsEncrypted()
        Dim Project As New CLS_Project(Folder)
        Dim Written As New CLS_ProjectInfo With {.Id = 7, .ConfigurationName = "Contabilidad", .EbookDatabase = "System", .EbookServer = "srv01",
                                                 .EbookUser = "sa", .EbookPassword = "clave", .LicenseSerial = "SERIAL-0001"}
        Assert.True(Project.SerializeProjects(New List(Of CLS_ProjectInfo) From {Written}))

        Dim Read As CLS_ProjectInfo = Project.DeserializeProjects().Single()
        Assert.Equal("System", Read.EbookDatabase)
        Assert.Equal("clave", Read.EbookPassword)
        Assert.Equal(7, Project.GetProjectFromSys(7).Id)
        Dim Text As String = File.ReadAllText(Directory.GetFiles(Folder).Single())
        Assert.DoesNotContain("srv01", Text)
    End Sub

    ''' <summary>The updater keeps the installations of a licence and reads them back.</summary>
    <Fact>
    Public Sub UpdaterKeepsTheInstallationsOfALicence()
        Dim License As String = "TEST-" & Guid.NewGuid().ToString("N")
        Dim Store As New Instances(License)
        Try
            Store.Save(New List(Of Instance) From {New Instance With {.License = License, .NameInstallation = "Default", .FolderPathInstallation = Folder}})

            Dim Read As Instance = Store.Deserialize().Single()
            Assert.Equal("Default", Read.NameInstallation)
            Assert.Equal(Folder, Read.FolderPathInstallation)
        Finally
            For Each Saved As String In {Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData), "Minetra", "Updater", "Installations", License & "-Default.xml"),
                                         Path.Combine(Directory.GetCurrentDirectory(), "Updater", "Installations", License & "-Default.xml")}
                If File.Exists(Saved) Then File.Delete(Saved)
            Next
        End Try
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Try
            Directory.Delete(Folder, True)
        Catch ex As IOException
        End Try
    End Sub
End Class
