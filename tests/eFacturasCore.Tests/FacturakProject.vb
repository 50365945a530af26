Imports LORVAVEX.EVRERA

''' <summary>
''' A project whose databases are the SQL Server stand-in's, checked as the satellite installer
''' checks a new project, with the books of eFacturas' installer (CLS_eFacturacion) made twice by
''' CoreFoundation's base install. (CLS_eFacturacion run whole stops at the clients' accounts column: see
''' WholeInstallerTests and the README.)
''' </summary>
Public Class FacturakProject
    Implements IDisposable

    Public ReadOnly Sql As New SqlServerStandIn()
    Public ReadOnly InstallerResults As New List(Of Integer)

    Public Sub New()
        Dim Address As String = "127.0.0.1," & Sql.Port
        Dim Project As New LORVAVEX.MINETRA.CoreFoundation.CHK_NET.EntityObjects.CLS_ProjectInfo With {
            .Id = 1, .ProjectKey = "1", .ConfigurationName = "Demo",
            .EbookServer = Address, .EbookDatabase = "System", .EbookUser = SqlServerStandIn.User, .EbookPassword = SqlServerStandIn.Password,
            .PasswordServer = Address, .PasswordDatabase = "Pass", .PasswordUser = SqlServerStandIn.User, .PasswordPassword = SqlServerStandIn.Password,
            .EstuderServer = Address, .EstuderDatabase = "Estuder", .EstuderUser = SqlServerStandIn.User, .EstuderPassword = SqlServerStandIn.Password}
        If Not New LORVAVEX.MINETRA.Chk_Net.BusinessLayer.CLS_Project().VerifyProjectDatabases(Project) Then Throw New InvalidOperationException("The project's databases were not made.")
        [GLOBAL].gUsuario = Classes.CLS_USUARIO.GetUsuaurioByLogin_("admin")
        For Run As Integer = 1 To 2
            InstallerResults.Add(New InstallerBooks(New LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer.AssemblyStructures.CLS_eFacturacion()).ExecuteAssemblyBookStructure())
        Next
    End Sub

    Public ReadOnly Property ConnectionString As String
        Get
            Return [GLOBAL].CONFIG.SystemConnectionString
        End Get
    End Property

    Public Function Scalar(ByVal Query As String) As Object
        Return DataAccess.SqlHelper.ExecuteScalar(Query, ConnectionString)
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        [GLOBAL].CONFIG = Nothing
        [GLOBAL].gUsuario = Nothing
        Sql.Dispose()
    End Sub
End Class

''' <summary>The books of a satellite's installer, as CoreFoundation's base install (CLS_AssemblyStructure) creates them.</summary>
Public NotInheritable Class InstallerBooks
    Inherits LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.CLS_AssemblyStructure

    Private ReadOnly Installer As LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.CLS_AssemblyStructure

    Public Sub New(ByVal Installer As LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.CLS_AssemblyStructure)
        Me.Installer = Installer
    End Sub

    Public Overrides Function GetAssemblyName() As String
        Return Installer.GetAssemblyName()
    End Function

    Public Overrides Function GetDefaultBookStruct() As List(Of LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.CLS_BookStructure)
        Return Installer.GetDefaultBookStruct()
    End Function
End Class
