Imports System.IO
Imports System.Text.RegularExpressions

Namespace CHK_NET.DataLayer
    ''' <summary>
    ''' The T-SQL scripts that create the tables of a project's databases. They are the files of
    ''' the database folder, built into the assembly; statements are separated by GO lines.
    ''' </summary>
    Public Module ModGlobal

        Public ReadOnly Property eBookCreateDatabaseScript As String
            Get
                Return Script("ebook.sql")
            End Get
        End Property

        Public ReadOnly Property PassCreateDatabaseScript As String
            Get
                Return Script("pass.sql")
            End Get
        End Property

        Public ReadOnly Property EstuderCreateDatabaseScript As String
            Get
                Return Script("estuder.sql")
            End Get
        End Property

        Public ReadOnly Property MinetraCreateDatabaseScript As String
            Get
                Return Script("dbminetra.sql")
            End Get
        End Property

        Friend Function Script(ByVal FileName As String) As String
            Dim ResourceName As String = "LORVAVEX.MINETRA.CoreFoundation.Database." & FileName
            Using Stream As Stream = GetType(ModGlobal).Assembly.GetManifestResourceStream(ResourceName)
                If Stream Is Nothing Then Throw New FileNotFoundException("No se encontró el script de base de datos.", FileName)
                Using Reader As New StreamReader(Stream)
                    Return Reader.ReadToEnd()
                End Using
            End Using
        End Function

        ''' <summary>The statements of a script, split at its GO lines.</summary>
        Friend Function Batches(ByVal Script As String) As List(Of String)
            Return Regex.Split(Script, "^\s*GO\s*$", RegexOptions.Multiline Or RegexOptions.IgnoreCase) _
                .Select(Function(b) b.Trim()).Where(Function(b) b.Length > 0).ToList()
        End Function

        ''' <summary>The table a CREATE TABLE statement creates, or Nothing for other statements.</summary>
        Friend Function CreatedTable(ByVal Batch As String) As String
            Dim Found As Match = Regex.Match(Batch, "CREATE\s+TABLE\s+(?:\[?dbo\]?\.)?\[?([\w]+)\]?", RegexOptions.IgnoreCase)
            Return If(Found.Success, Found.Groups(1).Value, Nothing)
        End Function

    End Module
End Namespace
