Imports System.IO
Imports System.Text.RegularExpressions
Imports LORVAVEX.EVRERA.Data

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


        ''' <summary>
        ''' The tables a script creates, one DatabaseSchemaDataTable each with a row per column
        ''' (name, type, identity, nullability, default), as SqlHelper creates and verifies them.
        ''' </summary>
        Friend Function TableStruct(ByVal FileName As String) As DataSet
            Dim Result As New DataSet(Path.GetFileNameWithoutExtension(FileName))
            For Each Batch As String In Batches(Script(FileName))
                Dim Found As Match = Regex.Match(Batch, "CREATE\s+TABLE\s+(?:\[?dbo\]?\.)?\[?(\w+)\]?\s*\(", RegexOptions.IgnoreCase)
                If Not Found.Success Then Continue For
                Dim Table As New GeneralTables.DatabaseSchemaDataTable(Found.Groups(1).Value)
                Dim Body As String = Batch.Substring(Found.Index + Found.Length, Batch.LastIndexOf(")"c) - Found.Index - Found.Length)
                For Each Definition As String In TopLevelParts(Body)
                    Dim Column As Match = Regex.Match(Definition, "^\s*\[?(\w+)\]?\s+(.*)$", RegexOptions.Singleline)
                    If Not Column.Success OrElse Regex.IsMatch(Column.Groups(1).Value, "^(CONSTRAINT|PRIMARY|UNIQUE|FOREIGN|CHECK|INDEX)$", RegexOptions.IgnoreCase) Then Continue For
                    Dim Rest As String = Column.Groups(2).Value
                    ' A computed column (Name AS (expression)) is made by the script alone.
                    If Regex.IsMatch(Rest, "^AS\b", RegexOptions.IgnoreCase) Then Continue For
                    Dim Row As GeneralTables.DatabaseSchemaRow = CType(Table.NewRow(), GeneralTables.DatabaseSchemaRow)
                    Row.FieldName = Column.Groups(1).Value
                    Row.SQLTypeName = Regex.Match(Rest, "^\[?\w+\]?(\s*\([^)]*\))?").Value.Replace("[", "").Replace("]", "")
                    Row.IsIdentity = Regex.IsMatch(Rest, "\bIDENTITY\b", RegexOptions.IgnoreCase)
                    Row.AllowNull = Not Regex.IsMatch(Rest, "\bNOT\s+NULL\b|\bPRIMARY\s+KEY\b", RegexOptions.IgnoreCase)
                    Row.DefaultValue = Regex.Match(Rest, "\bDEFAULT\s+(\([^)]*\)|'[^']*'|[^\s,]+)", RegexOptions.IgnoreCase).Groups(1).Value
                    Table.Rows.Add(Row)
                Next
                Result.Tables.Add(Table)
            Next
            Return Result
        End Function

        ''' <summary>The comma-separated parts of a column list, leaving commas inside brackets alone.</summary>
        Private Function TopLevelParts(ByVal Body As String) As List(Of String)
            Dim Parts As New List(Of String)
            Dim Depth As Integer = 0
            Dim Start As Integer = 0
            For i As Integer = 0 To Body.Length - 1
                Select Case Body(i)
                    Case "("c : Depth += 1
                    Case ")"c : Depth -= 1
                    Case ","c
                        If Depth = 0 Then
                            Parts.Add(Body.Substring(Start, i - Start))
                            Start = i + 1
                        End If
                End Select
            Next
            Parts.Add(Body.Substring(Start))
            Return Parts
        End Function
    End Module
End Namespace
