Imports LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.InternalBooks

Namespace eBook.DataLayer.InternalBooks
    ''' <summary>Contact directories (book iDirectoryConfig), each known by its code.</summary>
    Public Class CLS_ContactDirectoryConfigDAL
        Inherits CLS_BookDAL(Of CLS_ContactDirectoryConfigInfo)

        Protected Overrides ReadOnly Property BookName As String
            Get
                Return eBook.BusinessLayer.InternalBooks.CLS_ContactDirectoryConfigBAL.m_BookName
            End Get
        End Property

        Public Function GetDirectoryConfig(ByVal Row As DataRow) As CLS_ContactDirectoryConfigInfo
            Return FromRow(Row)
        End Function

        Public Function GetDirectoryConfig(ByVal Id As Integer) As CLS_ContactDirectoryConfigInfo
            Return GetById(Id)
        End Function

        Public Function GetDirectoryConfig(ByVal Code As String) As CLS_ContactDirectoryConfigInfo
            Return Record(Column("Code") & " = @p0", Code)
        End Function

        ''' <summary>A directory needs a code and a name, and its code may not belong to another directory.</summary>
        Public Function ConfigurationIsValid(ByVal ConfigurationInfo As CLS_ContactDirectoryConfigInfo) As Boolean
            If ConfigurationInfo Is Nothing OrElse String.IsNullOrWhiteSpace(ConfigurationInfo.Code) OrElse String.IsNullOrWhiteSpace(ConfigurationInfo.Name) Then Return False
            Dim Existing As CLS_ContactDirectoryConfigInfo = GetDirectoryConfig(ConfigurationInfo.Code)
            Return Existing Is Nothing OrElse Existing.Id = ConfigurationInfo.Id
        End Function

        Public Function Delete(ByVal ConfigurationID As Integer) As Integer
            Return DeleteRecord(ConfigurationID)
        End Function

        Public Function GetId(ByVal DirectoryCode As String) As Integer
            Dim Directory As CLS_ContactDirectoryConfigInfo = GetDirectoryConfig(DirectoryCode)
            Return If(Directory Is Nothing, 0, Directory.Id)
        End Function

        Public Function GetSimpleHelpTable() As DataTable
            Return HelpTable("Code", "Name", "Description")
        End Function

        Public Function GetSimpleHelpTable(ByVal BookId As Integer) As DataTable
            Dim Help As DataTable = HelpTable("Code", "Name", "Description", "BookId")
            Help.DefaultView.RowFilter = String.Format("BookId = {0}", BookId)
            Return Help.DefaultView.ToTable()
        End Function

        Public Function FindBy(ByVal DirectoryConfigInfo As CLS_ContactDirectoryConfigInfo) As List(Of CLS_ContactDirectoryConfigInfo)
            Return Search(DirectoryConfigInfo)
        End Function

        Public Function Insert(ByVal DirectoryConfigurationInfo As CLS_ContactDirectoryConfigInfo) As Integer
            Return InsertRecord(DirectoryConfigurationInfo)
        End Function

        Public Function Update(ByVal DirectoryConfigurationInfo As CLS_ContactDirectoryConfigInfo) As Integer
            UpdateRecord(DirectoryConfigurationInfo)
            Return DirectoryConfigurationInfo.Id
        End Function
    End Class
End Namespace
