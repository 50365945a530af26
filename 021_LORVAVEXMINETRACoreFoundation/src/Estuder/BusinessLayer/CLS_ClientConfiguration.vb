' Reads and saves the configuration record through a data-layer object it owns, and keeps a
' background image and a logo in step between the bytes stored in that record and files on the
' local disk. Save chooses insert or update from the record's Id. The Install methods load the
' record with an empty user name, then call the matching GetPublished method. They store new bytes
' and a path only when the name that method returns contains NotDefinedValue. The GetPublished
' methods resolve a usable local path and recreate the file from the stored bytes when it is
' missing. The Clear methods reset the bytes to an empty array and the name to NotDefinedValue.
Imports System.IO
Imports LORVAVEX.MINETRA.CoreFoundation.Estuder.EntityObjects
Imports LORVAVEX.EVRERA.BusinessLayer

Namespace Estuder.BusinessLayer
Public Class CLS_ClientConfiguration
    ''' <summary>
    ''' The connection string is held only on this object. The ConnectionString property reads and
    ''' writes it there.
    ''' </summary>
    Dim oCONFIG99DataLayer As DataLayer.CLS_CONFIG99 = New DataLayer.CLS_CONFIG99
    Public Property ConnectionString As String
        Get
            Return oCONFIG99DataLayer.ConnectionString
        End Get
        Set(value As String)
            oCONFIG99DataLayer.ConnectionString = value
        End Set
    End Property

    Public Function GetConfig() As CLS_EstuderConfigurationInfo
        ' A global flag chooses between two data-layer loaders. The UserName overload below always
        ' uses the plain GetConfig path and ignores this flag.
        If PROCNASA.[GLOBAL].LoadFromDbMinetra = True Then
            Return oCONFIG99DataLayer.GetConfigDbMinetra()
        Else
            Return oCONFIG99DataLayer.GetConfig
        End If
    End Function
    Public Function GetConfig(UserName As String) As CLS_EstuderConfigurationInfo

        Return oCONFIG99DataLayer.GetConfig(UserName)

    End Function
    Public Function Save(ConfigInfo As CLS_EstuderConfigurationInfo) As Integer
        ' An Id of 0 marks a record that has never been stored. For example, Id 0 leads to Insert
        ' and Id 5 leads to Update.
        If ConfigInfo.Id = 0 Then
            Return oCONFIG99DataLayer.Insert(ConfigInfo)
        Else
            Return oCONFIG99DataLayer.Update(ConfigInfo)
        End If
    End Function
    Public Function ClearImage() As Integer
        Try
            ' The empty user name selects the same shared record that the Install methods also
            ' fetch and update.
            Dim oConfig As CLS_EstuderConfigurationInfo = oCONFIG99DataLayer.GetConfig(String.Empty)
            If oConfig IsNot Nothing Then
                If oConfig.Id > 0 Then
                    ' New Byte(-1) {} creates a zero-length array rather than Nothing, so the
                    ' stored image becomes empty instead of null.
                    Dim ImageData() As Byte = New Byte(-1) {}
                    oConfig.Image = ImageData
                    oConfig.ImageName = My.Resources.NotDefinedValue
                    Return oCONFIG99DataLayer.Update(oConfig)
                End If
            End If

        Catch ex As Exception
            Console.WriteLine(String.Format(My.Resources.InvalidParamConnectionString, ex.Message))
            Throw ex
        End Try
    End Function
    Public Function GetPublishedImageName(ConfigInfo As CLS_EstuderConfigurationInfo) As String
        Dim ImageNameFullPath As String
        Dim ImageNameToShow As String = My.Resources.NotDefinedValue
        Try
            If ConfigInfo Is Nothing Then Throw New Exception(My.Resources.InvalidParamconfigInfo)

            ' This comparison ignores case. When the name equals NotDefinedValue, the code leaves
            ' the Try and returns the default NotDefinedValue.
            If String.Compare(ConfigInfo.ImageName, My.Resources.NotDefinedValue, True) = 0 Then Exit Try
            'Check if file exists
            ImageNameFullPath = ConfigInfo.ImageName
            If Not File.Exists(ImageNameFullPath) Then
                'If not exists then get from DB and Save in Local
                Dim FileName As String = Path.Combine(Environment.CurrentDirectory, _
                               ImageNameFullPath.Substring(ImageNameFullPath.LastIndexOf("\") + 1))
                If File.Exists(FileName) Then
                    ImageNameToShow = FileName
                Else
                    ' Runs only when neither the stored path nor the local copy exists. If the
                    ' database returns no bytes, the result stays NotDefinedValue.
                    Dim ImageData As Byte() = oCONFIG99DataLayer.GetImageData()

                    If ImageData IsNot Nothing AndAlso ImageData.Length > 0 Then
                        CLS_FileAccess.WriteFile(FileName, ImageData)
                        ImageNameToShow = FileName
                    End If
                End If
            Else
                ImageNameToShow = ConfigInfo.ImageName
            End If
        Catch ex As Exception
            Console.WriteLine(String.Format(My.Resources.InvalidParamConnectionString, ex.Message))
            Throw ex
        End Try
        Return ImageNameToShow
    End Function
    Public Function InstallBackgroundImage(ImageFullPath As String) As Boolean
        Try
            If File.Exists(ImageFullPath) Then
                Dim oConfig As CLS_EstuderConfigurationInfo = oCONFIG99DataLayer.GetConfig(String.Empty)
                If oConfig IsNot Nothing AndAlso oConfig.Id > 0 Then
                    ' A match means no image is currently published, and only then is the new one
                    ' stored. This call can also write a local file as a side effect. If an image
                    ' is already published, the method returns False.
                    If InStr(GetPublishedImageName(oConfig), My.Resources.NotDefinedValue, CompareMethod.Binary) > 0 Then
                        oConfig.Image = CLS_FileAccess.GetFileAsByteArray(ImageFullPath)
                        oConfig.ImageName = ImageFullPath
                        Save(oConfig)
                        Return True
                    End If
                Else
                    ' This exception is raised inside the Try, so the Catch below catches it and
                    ' rethrows it with the InvalidformatPngImage message. A path that does not
                    ' exist skips everything and returns False without an error.
                    Throw New Exception(My.Resources.InvalidformatPngImage)
                End If
            End If
        Catch ex As Exception
            Dim Msg As String = String.Format(My.Resources.InvalidformatPngImage, ex.Message)
            Console.WriteLine(Msg)
            ' The new exception carries only the formatted text and does not attach the original
            ' exception.
            Throw New Exception(Msg)
        End Try

        Return False
    End Function
    ''' <summary>
    ''' This overload skips any file check and stores the given bytes and path exactly as passed. It
    ''' follows the same publish test as the path overload.
    ''' </summary>
    Public Function InstallBackgroundImage(ImageBytes As Byte(), ImagePath As String) As Boolean
        Try
            Dim oConfig As CLS_EstuderConfigurationInfo = oCONFIG99DataLayer.GetConfig(String.Empty)
            If oConfig IsNot Nothing AndAlso oConfig.Id > 0 Then
                If InStr(GetPublishedImageName(oConfig), My.Resources.NotDefinedValue, CompareMethod.Binary) > 0 Then
                    oConfig.Image = ImageBytes
                    oConfig.ImageName = ImagePath
                    Save(oConfig)
                    Return True
                End If
            Else
                Throw New Exception(My.Resources.InvalidformatPngImage)
            End If

        Catch ex As Exception
            Dim Msg As String = String.Format(My.Resources.InvalidformatPngImage, ex.Message)
            Console.WriteLine(Msg)
            Throw New Exception(Msg)
        End Try

        Return False
    End Function
    Public Function ClearLogoImage() As Integer
        Try
            Dim oConfig As CLS_EstuderConfigurationInfo = oCONFIG99DataLayer.GetConfig(String.Empty)
            If oConfig IsNot Nothing Then
                If oConfig.Id > 0 Then
                    Dim LogoFileData() As Byte = New Byte(-1) {}
                    oConfig.LogoFileData = LogoFileData
                    oConfig.LogoFileName = My.Resources.NotDefinedValue
                    Return oCONFIG99DataLayer.Update(oConfig)
                End If
            End If

        Catch ex As Exception
            Console.WriteLine(String.Format(My.Resources.InvalidParamLogo, ex.Message))
            Throw ex
        End Try
    End Function
    Public Function GetPublishedLogoImageName(ConfigInfo As CLS_EstuderConfigurationInfo) As String
        Dim FileNameFullPath As String
        Dim FileNameToShow As String = My.Resources.NotDefinedValue
        Try
            If ConfigInfo Is Nothing Then Throw New Exception(My.Resources.InvalidParamconfigInfo)

            If String.Compare(ConfigInfo.LogoFileName, My.Resources.NotDefinedValue, True) = 0 Then Exit Try
            'Check if file exists
            FileNameFullPath = ConfigInfo.LogoFileName
            ' Unlike the background image, a missing logo is rewritten at its original stored full
            ' path, not in the current directory.
            If Not File.Exists(FileNameFullPath) Then
                'If not exists then get from DB and Save in Local
                Dim FileData As Byte() = oCONFIG99DataLayer.GetLogoFileData()

                ' When the database holds no logo bytes, the file is not written and
                ' NotDefinedValue is returned.
                If FileData IsNot Nothing AndAlso FileData.Length > 0 Then
                    'Write File between clients
                    CLS_FileAccess.WriteFile(FileNameFullPath, FileData)
                    FileNameToShow = ConfigInfo.LogoFileName
                End If
            Else
                FileNameToShow = ConfigInfo.LogoFileName
            End If
        Catch ex As Exception
            Console.WriteLine(String.Format(My.Resources.InvalidParamDragDrop, ex.Message))
            Throw ex
        End Try
        Return FileNameToShow
    End Function
    Public Function GetLogoFileData() As Byte()
        Return oCONFIG99DataLayer.GetLogoFileData()
    End Function
    Public Function InstallLogoImage(LogoFullPath As String) As Boolean
        Try
            If File.Exists(LogoFullPath) Then

                Dim oConfig As CLS_EstuderConfigurationInfo = oCONFIG99DataLayer.GetConfig(String.Empty)

                If oConfig IsNot Nothing AndAlso oConfig.Id > 0 Then
                    ' Follows the same install-only-when-unpublished rule as
                    ' InstallBackgroundImage, but applies it to the logo fields.
                    If InStr(GetPublishedLogoImageName(oConfig), My.Resources.NotDefinedValue, CompareMethod.Binary) > 0 Then
                        oConfig.LogoFileData = CLS_FileAccess.GetFileAsByteArray(LogoFullPath)
                        oConfig.LogoFileName = LogoFullPath
                        Save(oConfig)
                        Return True
                    End If
                Else
                    Throw New Exception(My.Resources.InvalidformatPngImage)
                End If
            End If
        Catch ex As Exception
            ' Every failure inside the Try, including the missing-record exception, is reported
            ' with the InvalidImageLogoFile message.
            Dim Msg As String = String.Format(My.Resources.InvalidImageLogoFile, ex.Message)
            Console.WriteLine(Msg)
            Throw New Exception(Msg)
        End Try

        Return False
    End Function
    Public Function UpdateTrainingProject(LastProductionProjectId As Integer) As Boolean
        Return oCONFIG99DataLayer.UpdateTrainingProject(LastProductionProjectId)
    End Function
    Public Function GetOptionType() As Integer
        Return oCONFIG99DataLayer.GetOptionType()
    End Function
    Public Function UpdateOptionTypeId() As Integer
        Return oCONFIG99DataLayer.UpdateOptionTypeId()
    End Function
End Class
End Namespace
