Imports System.Data.SqlClient
Imports System.IO
Imports Ionic.Zip
Imports LORVAVEX.EVRERA.DataAccess
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.DefaultBooks
Imports LORVAVEX.MINETRA.Satelites.Guardata.Core.BusinessLayer.CatalogoSAT.Datasets

Namespace BusinessLayer.CatalogoSAT
    ''' <summary>
    ''' A SAT catalogue kept as a book: its structure, and its records filled from the catalogue's file in the
    ''' library's SAT catalogue archive (My.Resources.CatalogosSAT, one "&lt;book&gt;.csv" per catalogue, its first
    ''' line naming the book's fields). The first commit lacks these classes; written from AuditaNET's installer
    ''' (the books' structures) and its option that imports the postal-code catalogues.
    ''' </summary>
    Public MustInherit Class CLS_CatalogoSATBAL
        Public Const TemplateVersion As String = "1.0.0.0"

        ''' <summary>The book's name, which is also the catalogue's name and its file's in the archive.</summary>
        Public MustOverride ReadOnly Property BookName As String
        Protected MustOverride ReadOnly Property Description As String
        ''' <summary>The book's fields, the catalogue's key first.</summary>
        Protected MustOverride ReadOnly Property Fields As (Name As String, Caption As String, Length As Integer)()

        Public Property ConnectionString As String = If(LORVAVEX.EVRERA.GLOBAL.CONFIG Is Nothing, Nothing, LORVAVEX.EVRERA.GLOBAL.CONFIG.SystemConnectionString)

        ''' <summary>The folder the catalogue's file is extracted to.</summary>
        Public Property WorkFolder As String = Path.Combine(Environment.CurrentDirectory, "Temp")

        Public Function GetBookStructure(ByVal AssemblyName As String) As CLS_BookStructure
            Return DefaultBookStructure.Build(AssemblyName, BookName, Description, TemplateVersion, BookName,
                                              Fields.Select(Function(f, i) (f.Name, f.Caption, CLS_InternalBook.m_FDString, f.Length, i = 0)).ToArray())
        End Function

        Private ReadOnly Property CatalogoFile As String
            Get
                Return Path.Combine(WorkFolder, BookName & ".csv")
            End Get
        End Property

        ''' <summary>Extracts the catalogue's file from the archive into the work folder.</summary>
        Public Sub UnzipCatalogo()
            Directory.CreateDirectory(WorkFolder)
            Using Archive As ZipFile = ZipFile.Read(New MemoryStream(My.Resources.CatalogosSAT))
                Archive(Path.GetFileName(CatalogoFile)).Extract(WorkFolder, ExtractExistingFileAction.OverwriteSilently)
            End Using
        End Sub

        ''' <summary>
        ''' Replaces the book's records with the extracted catalogue's, copied in bulk; true when records were
        ''' copied, false when the catalogue held none.
        ''' </summary>
        Public Function FillBookWithBulk() As Boolean
            Dim Catalogo As DataTable = New DS_CatalogoSAT().LoadCatalogo(BookName, CatalogoFile)
            Dim HeaderTable As String = CoreFoundation.eBOOK.DataLayer.Functions.GetHeaderTableName(BookName, ConnectionString)
            If Not String.IsNullOrEmpty(HeaderTable) Then SqlHelper.ExecuteNonQuery(String.Format("DELETE FROM [{0}]", HeaderTable), ConnectionString)
            Dim Columns As List(Of SqlBulkCopyColumnMapping) = Catalogo.Columns.Cast(Of DataColumn).Select(Function(c) New SqlBulkCopyColumnMapping(c.ColumnName, c.ColumnName)).ToList()
            Return BulkCopyDataTableToBookName(Catalogo, Columns, BookName, ConnectionString) > 0
        End Function
    End Class
End Namespace
