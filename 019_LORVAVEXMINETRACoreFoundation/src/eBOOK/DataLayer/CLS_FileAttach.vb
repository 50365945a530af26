Imports System.IO
Imports LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects

Namespace eBOOK.DataLayer
    ''' <summary>
    ''' Files kept in the book database (table FileData), each for one program section (such as
    ''' SrcRpt for a report's Crystal file) and the Id of the record it belongs to.
    ''' </summary>
    Public Class CLS_FileAttach
        Public Const TableName As String = "FileData"

        Public Property ConnectionString As String = PROCNASA.GLOBAL.CONFIG?.SystemConnectionString

        Private Shared Function WithoutData(ByVal Files As List(Of CLS_FileAttachInfo), ByVal IncludeFileData As Boolean) As List(Of CLS_FileAttachInfo)
            If Not IncludeFileData Then Files.ForEach(Sub(f) f.FileData = Nothing)
            Return Files
        End Function

        Public Function GetFileAttach(ByVal Id As Integer, ByVal IncludeFileData As Boolean) As CLS_FileAttachInfo
            Return WithoutData(ToList(Of CLS_FileAttachInfo)(GetTable(ConnectionString, String.Format("SELECT * FROM [{0}] WHERE [Id] = @p0", TableName), Id)), IncludeFileData).FirstOrDefault()
        End Function

        Public Function GetFileAttach(ByVal ProgramSec As String, ByVal SectionId As Integer, ByVal IncludeFileData As Boolean) As CLS_FileAttachInfo
            Return WithoutData(ToList(Of CLS_FileAttachInfo)(GetTable(ConnectionString, String.Format("SELECT * FROM [{0}] WHERE [ProgramSec] = @p0 AND [IdSec] = @p1", TableName), ProgramSec, SectionId)), IncludeFileData).FirstOrDefault()
        End Function

        Public Function GetFileData(ByVal Id As Integer) As Byte()
            Return TryCast(GetValue(ConnectionString, String.Format("SELECT [FileData] FROM [{0}] WHERE [Id] = @p0", TableName), Id), Byte())
        End Function

        Public Function GetFileData(ByVal ProgramSec As String, ByVal IdSec As Integer) As Byte()
            Return TryCast(GetValue(ConnectionString, String.Format("SELECT [FileData] FROM [{0}] WHERE [ProgramSec] = @p0 AND [IdSec] = @p1", TableName), ProgramSec, IdSec), Byte())
        End Function

        Public Function Insert(ByVal FileAttachInfo As CLS_FileAttachInfo) As Integer
            FileAttachInfo.Id = InsertEntity(ConnectionString, TableName, FileAttachInfo, "Id")
            Return FileAttachInfo.Id
        End Function

        Public Function Update(ByVal FileAttachInfo As CLS_FileAttachInfo) As Integer
            Return UpdateEntity(ConnectionString, TableName, FileAttachInfo, "Id")
        End Function

        Public Sub Delete(ByVal Id As Integer)
            Execute(ConnectionString, String.Format("DELETE FROM [{0}] WHERE [Id] = @p0", TableName), Id)
        End Sub

        Public Function GetSimpleHelpTable() As DataTable
            Return GetTable(ConnectionString, String.Format("SELECT [Id], [FileName], [ProgramSec], [IdSec], [FileSize], [AttachDate] FROM [{0}] ORDER BY [Id]", TableName))
        End Function

        Public Function FindBy(ByVal FileAttach As CLS_FileAttachInfo, ByVal IncludeFile As Boolean) As List(Of CLS_FileAttachInfo)
            Return WithoutData(ModDataHelper.FindBy(ConnectionString, TableName, FileAttach), IncludeFile)
        End Function

        Public Function SimpleHelpFindBy(ByVal FileAttach As CLS_FileAttachInfo) As List(Of CLS_FileAttachInfo)
            Return FindBy(FileAttach, False)
        End Function

        ''' <summary>Reads the file into the attachment and stores it (a new one when its Id is 0); returns its Id.</summary>
        Public Function UploadFileData(ByVal FileAttachInfo As CLS_FileAttachInfo, ByVal FullFileName As String) As Integer
            With FileAttachInfo
                .FileData = File.ReadAllBytes(FullFileName)
                .FileName = Path.GetFileName(FullFileName)
                .FileSize = .FileData.Length
                .AttachDate = Now
                If .Id = 0 Then Return Insert(FileAttachInfo)
                Update(FileAttachInfo)
                Return .Id
            End With
        End Function

        ''' <summary>Writes the attachment's file into the folder; returns the file's full name.</summary>
        Public Function DownloadFileData(ByVal FileAttachInfo As CLS_FileAttachInfo, ByVal Folder As String) As String
            Dim Data As Byte() = If(FileAttachInfo.FileData, GetFileData(FileAttachInfo.Id))
            Directory.CreateDirectory(Folder)
            Dim FullName As String = Path.Combine(Folder, FileAttachInfo.FileName)
            File.WriteAllBytes(FullName, If(Data, New Byte() {}))
            Return FullName
        End Function

        ''' <summary>Replaces the file of a temporary Crystal report (table Ef_TempCrystal).</summary>
        Public Function UpdatedbEf_TempCrystal(ByVal IdEf_TemCrystal As Integer, ByVal FileData As Byte()) As Integer
            Return Execute(ConnectionString, "UPDATE [Ef_TempCrystal] SET [FileData] = @p1 WHERE [Id] = @p0", IdEf_TemCrystal, FileData)
        End Function
    End Class
End Namespace
