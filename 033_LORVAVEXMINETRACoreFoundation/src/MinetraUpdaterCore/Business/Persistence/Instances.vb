' Stores and loads lists of Instance as XML files in a per-machine folder chosen once, at
' construction. The constructor picks the folder with WriteAccess, creates it, and fixes a default
' file name from the license. The parameterless Save and Deserialize use that default file, while
' the overloads take a file name relative to the same folder. Reading a missing file gives an
' empty list, so nothing has to be saved before the first load. Each call builds its own
' XmlSerializer and stream, and the two path fields are the only state the methods share.
Imports System.IO
Imports System.Security.AccessControl
Imports System.Security.Principal
Imports System.Xml.Serialization
Imports LORVAVEX.MINETRA.CoreFoundation.MinetraUpdaterCore.Entities

Namespace MinetraUpdaterCore.Business.Persistence

Public Class Instances

    '** Propiedaes 
    Private InstallationFilePath As String
    Private InstallationFileFullNamePath As String

    ''' <summary>
    ''' Files go under CommonApplicationData\Minetra\Updater\Installations, or under the current
    ''' directory's Updater\Installations when that folder fails WriteAccess. The folder is created
    ''' if absent.
    ''' </summary>
    Public Sub New(license As String)
        Dim pathRoot As String = Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData)
        If WriteAccess(pathRoot) Then
            InstallationFilePath = Path.Combine(pathRoot, "Minetra", "Updater", "Installations")
        Else
            pathRoot = Directory.GetCurrentDirectory
            InstallationFilePath = Path.Combine(pathRoot, "Updater", "Installations")
        End If

        If (Not Directory.Exists(InstallationFilePath)) Then
            Directory.CreateDirectory(InstallationFilePath)
        End If
        ' The license is used as given in the file name, so a license "ABC" gives ABC-Default.xml.
        InstallationFileFullNamePath = Path.Combine(InstallationFilePath, $"{license}-Default.xml")
    End Sub

    '*** Funciones
    Public Sub Save(installations As List(Of Instance), fileName As String)
        Try
            ' fileName is combined with the folder, so a rooted fileName would replace the folder
            ' entirely. StreamWriter overwrites any existing file.
            Using SW As New StreamWriter(Path.Combine(InstallationFilePath, fileName))
                Dim instalations_ As New XmlSerializer(GetType(List(Of Instance)))
                instalations_.Serialize(SW, installations)
            End Using
        Catch ex As Exception
            ' Throw with no argument rethrows the original exception, so callers see the
            ' serializer or IO error unchanged.
            Throw
        End Try
    End Sub

    Public Sub Save(installations As List(Of Instance))
        Try
            Using SW As New StreamWriter(InstallationFileFullNamePath)
                Dim instalations_ As New XmlSerializer(GetType(List(Of Instance)))
                instalations_.Serialize(SW, installations)
            End Using
        Catch ex As Exception
            Throw
        End Try
    End Sub

    Public Function Deserialize() As List(Of Instance)

        Try
            ' A missing file is treated as no installations yet, not as an error. A file that
            ' exists but holds malformed XML still throws.
            If (Not File.Exists(InstallationFileFullNamePath)) Then
                Return New List(Of Instance)
            End If
            Using SR As New StreamReader(InstallationFileFullNamePath)
                Dim instalations_ As New XmlSerializer(GetType(List(Of Instance)))
                Return instalations_.Deserialize(SR)
            End Using
        Catch ex As Exception
            Throw
        End Try
    End Function

    Public Function Deserialize(fileName As String) As List(Of Instance)

        Try
            Dim filePath = Path.Combine(InstallationFilePath, fileName)
            If (Not File.Exists(filePath)) Then
                Return New List(Of Instance)
            End If
            Using SR As New StreamReader(filePath)
                Dim instalations_ As New XmlSerializer(GetType(List(Of Instance)))
                Return instalations_.Deserialize(SR)
            End Using
        Catch ex As Exception
            Throw
        End Try
    End Function

    ''' <summary>
    ''' True when an allow rule for the current user or one of its groups includes all Write bits
    ''' and no deny rule for them touches Write. A missing folder or an unreadable ACL gives False.
    ''' </summary>
    Public Shared Function WriteAccess(directoryPath As String) As Boolean

        If Not Directory.Exists(directoryPath) Then
            Return False
        End If

        Try
            Dim dirInfo As New DirectoryInfo(directoryPath)
            Dim acl As DirectorySecurity = dirInfo.GetAccessControl()
            ' The rules include both explicit and inherited entries, and they are resolved to SIDs
            ' so they can be compared with the token's user and group SIDs.
            Dim rules As AuthorizationRuleCollection = acl.GetAccessRules(True, True, GetType(SecurityIdentifier))
            Dim allowed As Boolean = False

            Using identity As WindowsIdentity = WindowsIdentity.GetCurrent()
                For Each rule As FileSystemAccessRule In rules
                    ' Rules with no Write bit are skipped, so a deny on only unrelated rights,
                    ' such as Delete, does not block.
                    If (rule.FileSystemRights And FileSystemRights.Write) = 0 Then Continue For
                    Dim applies As Boolean = (identity.User IsNot Nothing AndAlso identity.User.Equals(rule.IdentityReference)) OrElse
                        (identity.Groups IsNot Nothing AndAlso identity.Groups.Contains(rule.IdentityReference))
                    If Not applies Then Continue For
                    ' A matching deny returns at once, even if an allow rule came earlier or comes
                    ' later.
                    If rule.AccessControlType = AccessControlType.Deny Then
                        Return False
                    End If
                    ' FileSystemRights.Write is several bits combined, and one rule must carry all
                    ' of them. Two allow rules that each give part of Write do not add up to True.
                    If (rule.FileSystemRights And FileSystemRights.Write) = FileSystemRights.Write Then
                        allowed = True
                    End If
                Next
            End Using

            Return allowed
        Catch ex As Exception
            Return False
        End Try
    End Function

End Class
End Namespace
