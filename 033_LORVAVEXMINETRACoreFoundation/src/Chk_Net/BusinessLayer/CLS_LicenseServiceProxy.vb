Imports LORVAVEX.MINETRA.CoreFoundation.CHK_NET.EntityObjects
Imports Service = LORVAVEX.MINETRA.CoreFoundation.MinetraLicenseService

Namespace Chk_Net.BusinessLayer
    ''' <summary>
    ''' The programs' door to the licence service: each call goes to the MinetraLicenseService
    ''' client, whose address comes from the settings, and its replies are turned into the
    ''' CHK_NET entity objects the programs use. A reply of Nothing (no such licence, project or
    ''' serial) comes back as Nothing.
    ''' </summary>
    Public Class CLS_LicenseServiceProxy

        ''' <summary>
        ''' Ninguno is 0, the default value, so an unset ActiveService and a failed probe both read
        ''' as no service. StandBye is set by callers that query without probing first.
        ''' </summary>
        Public Enum eActiveService
            Ninguno = 0
            LicenseService = 1
            StandBye = 2
        End Enum

        Public Property ActiveService As eActiveService

        Private Shared Function NewClient() As Service.Service
            Return New Service.Service()
        End Function

        ''' <summary>
        ''' Asks the service whether it answers; records and returns the result (Ninguno when it
        ''' does not answer or answers empty).
        ''' </summary>
        Public Function LicenseServiceActive() As eActiveService
            Try
                Using Client As Service.Service = NewClient()
                    ActiveService = If(String.IsNullOrEmpty(Client.HelloWorld()), eActiveService.Ninguno, eActiveService.LicenseService)
                End Using
            Catch
                ActiveService = eActiveService.Ninguno
            End Try
            Return ActiveService
        End Function

#Region "Licences"
        Public Function GetLicense(ByVal SerialKey As String) As CLS_LicenseInfo
            Using Client As Service.Service = NewClient()
                Return ToEntity(Client.GetLicense(SerialKey))
            End Using
        End Function

        ''' <summary>A licence is valid while it is active and not expired.</summary>
        Public Function ValidateLicense(ByVal License As CLS_LicenseInfo) As Boolean
            Return License IsNot Nothing AndAlso License.Status = CLS_LicenseInfo.eStatus.Active AndAlso License.ExpirationDate.Date >= Today
        End Function

        ''' <summary>The service's word on the licence's expiry (it contains DESACTIVADA when the licence is off).</summary>
        Public Function VerifyLicenseExpiration(ByVal SerialKey As String) As String
            Using Client As Service.Service = NewClient()
                Return Client.VerifyLicenseExpiration(SerialKey)
            End Using
        End Function

        ''' <summary>The same for a satellite's serial; the service checks serials alike, whatever the program.</summary>
        Public Function VerifyLicenseExpiration(ByVal ProgramCode As String, ByVal SerialKey As String) As String
            Return VerifyLicenseExpiration(SerialKey)
        End Function

        Public Function GetSatelliteSerialKey(ByVal ProgramCode As String, ByVal SerialKey As String) As Chk_Net.EntityObjects.CLS_SatelliteSerialKeyInfo
            Using Client As Service.Service = NewClient()
                Dim Reply As Service.CLS_SatelliteSerialKeyInfo = Client.GetSatelliteSerialKey(ProgramCode, SerialKey)
                If Reply Is Nothing Then Return Nothing
                Return New Chk_Net.EntityObjects.CLS_SatelliteSerialKeyInfo With {
                    .ProgramCode = Reply.ProgramCode, .SerialKey = Reply.SerialKey, .CreationDate = Reply.CreationDate, .IsActive = Reply.IsActive,
                    .ExpirationDate = Reply.ExpirationDate, .SaleCode = Reply.SaleCode, .SaleQuantity = Reply.SaleQuantity}
            End Using
        End Function

        Public Function GetTrainingSatellites() As List(Of Chk_Net.EntityObjects.CLS_TrainingSatelliteInfo)
            Using Client As Service.Service = NewClient()
                Dim Reply As Service.CLS_SatelliteInfo() = Client.GetTrainingSatellites()
                If Reply Is Nothing Then Return New List(Of Chk_Net.EntityObjects.CLS_TrainingSatelliteInfo)
                Return Reply.Where(Function(s) s IsNot Nothing).Select(Function(s) New Chk_Net.EntityObjects.CLS_TrainingSatelliteInfo With {
                    .ProgramCode = s.ProgramCode, .Description = s.Description, .CreationDate = s.CreationDate.ToString(),
                    .TrainingProject = s.TrainingProject, .TrainingProjectVersion = s.TrainingProjectVersion, .UrlTrainingVideo = s.UrlTrainingVideo}).ToList()
            End Using
        End Function

        ''' <summary>The lists (black lists) the RFC appears in.</summary>
        Public Function ListasRFC(ByVal RFC As String) As List(Of String)
            Using Client As Service.Service = NewClient()
                Return New List(Of String)(If(Client.ListasRFC(RFC), New String() {}))
            End Using
        End Function
#End Region

#Region "Projects"
        Public Function GetProject(ByVal ProjectId As Integer) As CLS_ProjectInfo
            Using Client As Service.Service = NewClient()
                Return ToEntity(Client.GetProject(ProjectId))
            End Using
        End Function

        ''' <summary>The projects of the licence (an empty list when it has none).</summary>
        Public Function GetProjects(ByVal SerialKey As String) As List(Of CLS_ProjectInfo)
            Using Client As Service.Service = NewClient()
                Dim Reply As Service.CLS_ProjectInfo() = Client.GetProjects(SerialKey)
                If Reply Is Nothing Then Return New List(Of CLS_ProjectInfo)
                Return Reply.Where(Function(p) p IsNot Nothing).Select(Function(p) ToEntity(p)).ToList()
            End Using
        End Function

        ''' <summary>Registers the project with the service; returns the Id it gives the project.</summary>
        Public Function CreateProject(ByVal Project As CLS_ProjectInfo) As Integer
            Using Client As Service.Service = NewClient()
                Return Client.CreateProject(ToService(Project))
            End Using
        End Function

        Public Function DeleteProject(ByVal ProjectId As Integer) As Boolean
            Using Client As Service.Service = NewClient()
                Return Client.DeleteProject(ProjectId)
            End Using
        End Function

        Public Function UpdateProjectVersion(ByVal ProjectId As Integer, ByVal Version As String) As Boolean
            Using Client As Service.Service = NewClient()
                Return Client.UpdateProjectVersion(ProjectId, Version)
            End Using
        End Function
#End Region

#Region "Conversions"
        Private Shared Function ToEntity(ByVal License As Service.CLS_LicenseInfo) As CLS_LicenseInfo
            If License Is Nothing Then Return Nothing
            Return New CLS_LicenseInfo With {
                .Id = License.Id, .SerialKey = License.SerialKey, .ClientId = License.ClientId, .CreationDate = License.CreationDate,
                .ExpirationDate = License.ExpirationDate, .MaximumProjects = License.MaximumProjects, .MaximumUsers = License.MaximumUsers,
                .Status = CType(CInt(License.Status), CLS_LicenseInfo.eStatus), .VerificationDate = License.VerificationDate,
                .LicenseType = CType(CInt(License.LicenseType), CLS_LicenseInfo.eType), .LicenseKey = License.LicenseKey,
                .Initial = License.HasNeverBeenUsed, .SecurityCode = License.SecurityCode, .Email = License.Email,
                .SecretQuestion = License.SecretQuestion, .SecretAnswer = License.SecretAnswer, .IsLibrary = License.IsLibrary,
                .LibraryName = License.LibraryName, .Comment = License.Comment, .IsMaster = License.IsMaster,
                .ClientType = CType(CInt(License.ClientType), CLS_ClientInfo.eClientType)}
        End Function

        Private Shared Function ToEntity(ByVal Project As Service.CLS_ProjectInfo) As CLS_ProjectInfo
            If Project Is Nothing Then Return Nothing
            Return New CLS_ProjectInfo With {
                .Id = Project.Id, .ClientId = Project.ClientId,
                .PasswordServer = Project.PasswordServer, .EstuderServer = Project.EstuderServer, .EbookServer = Project.EbookServer,
                .PasswordDatabase = Project.PasswordDatabase, .EstuderDatabase = Project.EstuderDatabsase, .EbookDatabase = Project.EbookDatabase,
                .PasswordUser = Project.PasswordUser, .EstuderUser = Project.EstuderUser, .EbookUser = Project.EbookUser,
                .PasswordPassword = Project.PasswordPassword, .EstuderPassword = Project.EstuderPassword, .EbookPassword = Project.EbookPassword,
                .ConfigurationName = Project.ConfigurationName, .CreationDate = Project.CreationDate, .IdSerial = Project.LicenseId,
                .Comment = Project.Comment, .ProjectCode = Project.ProjectCode, .LibraryCategory = Project.LibraryCategory,
                .LibraryPrice = Project.LibraryPrice, .LibraryName = Project.LibraryName, .Exe_Version = Project.ProductVersion,
                .LicenseObjectId = Project.LicenseObjectId, .LicenseSerial = Project.SerialKey}
        End Function

        Private Shared Function ToService(ByVal Project As CLS_ProjectInfo) As Service.CLS_ProjectInfo
            Return New Service.CLS_ProjectInfo With {
                .Id = Project.Id, .ClientId = Project.ClientId,
                .PasswordServer = Project.PasswordServer, .EstuderServer = Project.EstuderServer, .EbookServer = Project.EbookServer,
                .PasswordDatabase = Project.PasswordDatabase, .EstuderDatabsase = Project.EstuderDatabase, .EbookDatabase = Project.EbookDatabase,
                .PasswordUser = Project.PasswordUser, .EstuderUser = Project.EstuderUser, .EbookUser = Project.EbookUser,
                .PasswordPassword = Project.PasswordPassword, .EstuderPassword = Project.EstuderPassword, .EbookPassword = Project.EbookPassword,
                .ConfigurationName = Project.ConfigurationName, .CreationDate = Project.CreationDate, .LicenseId = Project.IdSerial,
                .Comment = Project.Comment, .ProjectCode = Project.ProjectCode, .LibraryCategory = Project.LibraryCategory,
                .LibraryPrice = Project.LibraryPrice, .LibraryName = Project.LibraryName, .ProductVersion = Project.Exe_Version,
                .LicenseObjectId = Project.LicenseObjectId, .SerialKey = Project.LicenseSerial}
        End Function
#End Region

    End Class
End Namespace
