' Stores and reads signing-certificate records for one data book, plus a separate SAT certificate
' table, through the inherited data helpers and the shared SqlHelper. Insert writes the scalar
' columns through the book layer, takes the new Id, and then fills each binary column with its own
' parameterised UPDATE keyed on that Id. The readers resolve the book's physical header table,
' select rows, and turn the first matching row into a CLS_CertificadoInfo through
' GetCertificado(DataRow). CheckFields and AlterTableCertificateTable change the table's columns,
' and the SAT members work on the CERTIFICATEDBSAT table through the system connection string.
Imports LORVAVEX.EVRERA.DataAccess

Partial Public Class CLS_CertificadoDAO
    Inherits CLS_BaseDataObject

    ''' <summary>
    ''' Book name that every query in this class passes to GetHeaderTableName to find the physical
    ''' certificate table.
    ''' </summary>
    Public Shared ReadOnly Property BookName
        Get
            Return "CERTIFICATEDB"
        End Get
    End Property

    ''' <summary>
    ''' Used as the table name itself, not resolved through GetHeaderTableName, by
    ''' GetCertificatesSATbyRFC and SatCertificateTableExists.
    ''' </summary>
    Public Shared ReadOnly Property BookNameSatSellos
        Get
            Return "CERTIFICATEDBSAT"
        End Get
    End Property

    ''' <summary>
    ''' Returns the Id given by the book layer. The Id is stored on CertificadoInfo before the four
    ''' binary updates run, because each of them locates its row with WHERE ID equal to that Id.
    ''' </summary>
    Public Function Insert(ByVal CertificadoInfo As CLS_CertificadoInfo) As Integer
        Try
            Dim CampoValores As New List(Of MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues)
            With CertificadoInfo
                CampoValores.Add(New MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues("SERIALNUMBER", .SerialNumber, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Texto))
                CampoValores.Add(New MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues("VALIDFROM", .ValidFrom, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Fecha))
                CampoValores.Add(New MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues("VALIDTO", .ValidTo, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Fecha))
                CampoValores.Add(New MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues("LABEL", .Data, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Texto))
                ' The Boolean is stored as an integer, 1 for True and 0 for False, which is the
                ' value GetCertificadoActivo filters on.
                CampoValores.Add(New MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues("ACTIVE", IIf(.Active, 1, 0), CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.NumericoEntero))
                CampoValores.Add(New MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues("PFXPASSWORD", .PfxPassword, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Texto))
                CampoValores.Add(New MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues("PASSWORD", .Password, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Texto))
                CampoValores.Add(New MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues("PRIVATEKEYLENGTH", .PrivateKeyLength, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.NumericoEntero))
            End With
            ' The last argument is Nothing. The returned Id is used both as this method's result
            ' and as the key for the file updates below.
            Dim Id = CoreFoundation.eBOOK.DataLayer.Functions.InsertinBook(BookName, CampoValores, Nothing)
            With CertificadoInfo
                .Id = Id
            End With

            ' The result key comes from a file on disk, while the PFX, certificate and key bytes
            ' come from properties already in memory.
            UpdateResultKeyFileBytes(CertificadoInfo)
            UpdatePfxFileBytes(CertificadoInfo)
            UpdateCertificateFileBytes(CertificadoInfo)
            UpdateKeyFileBytes(CertificadoInfo)

            Return Id
        Catch ex As Exception
            Throw ex
        End Try
    End Function
    ''' <summary>
    ''' Rewrites only the scalar columns listed here. PASSWORD and the binary columns keep their
    ''' stored values, because this method issues no file updates.
    ''' </summary>
    Public Function Update(ByVal CertificadoInfo As CLS_CertificadoInfo) As Integer
        Try
            Dim CampoValores As New List(Of MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues)
            With CertificadoInfo
                ' ID is both in the field list and passed again as the row key to UpdateinBook.
                CampoValores.Add(New MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues("ID", .Id, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.NumericoEntero))
                CampoValores.Add(New MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues("SERIALNUMBER", .SerialNumber, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Texto))
                CampoValores.Add(New MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues("VALIDFROM", .ValidFrom, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Fecha))
                CampoValores.Add(New MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues("VALIDTO", .ValidTo, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Fecha))
                CampoValores.Add(New MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues("LABEL", .Data, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Texto))
                CampoValores.Add(New MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues("ACTIVE", IIf(.Active, 1, 0), CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.NumericoEntero))
                CampoValores.Add(New MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues("PFXPASSWORD", .PfxPassword, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Texto))
                CampoValores.Add(New MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues("PRIVATEKEYLENGTH", .PrivateKeyLength, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.NumericoEntero))
            End With
            Return CoreFoundation.eBOOK.DataLayer.Functions.UpdateinBook(BookName, CampoValores, Nothing, CertificadoInfo.Id)
        Catch ex As Exception
            Throw ex
        End Try
    End Function


    ''' <summary>
    ''' Runs only when ResultKeyFile names a file that exists. Trim is called on the path, so the
    ''' property must not be Nothing, and And evaluates both conditions before branching.
    ''' </summary>
    Private Function UpdateResultKeyFileBytes(ByVal CertificadoInfo As CLS_CertificadoInfo) As Integer
        If (CertificadoInfo.ResultKeyFile.Trim <> String.Empty) And (System.IO.File.Exists(CertificadoInfo.ResultKeyFile)) Then

            Dim tableName = New CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA() With {
                .ConnectionString = ConnectionString
            }.GetHeaderTableName(BookName)


            'Se sube el archivo .key a la base de datos para ser utilizado posteriormente.
            Dim FileStream As System.IO.FileStream = New System.IO.FileStream(CertificadoInfo.ResultKeyFile, System.IO.FileMode.Open, System.IO.FileAccess.Read)
            ' The upper bound is Length minus 1, so the array holds exactly Length bytes. The file
            ' length must fit in an Integer for CInt to succeed.
            Dim KeyData() As Byte = New Byte(CInt(FileStream.Length) - 1) {}
            ' The file is read with a single Read call into the whole buffer, and the stream is
            ' closed straight after.
            FileStream.Read(KeyData, 0, KeyData.Length)
            FileStream.Close()

            ' Only the Id is placed in the SQL text. The key bytes travel as the @KeyFile
            ' parameter, so their content never becomes part of the statement.
            Dim SQL = String.Format("Update {0} SET {1}=@KeyFile WHERE ID={2}", tableName, "RESULTKEYFILE", CertificadoInfo.Id.ToString)
            ExecuteNonQuery(SQL, New String() {"@KeyFile"}, New Object() {KeyData})

        End If
    End Function


    ''' <summary>
    ''' Skipped when PfxFile is Nothing, which leaves the PFXFILE column as it was.
    ''' </summary>
    Private Function UpdatePfxFileBytes(ByVal CertificadoInfo As CLS_CertificadoInfo) As Integer
        If (CertificadoInfo.PfxFile IsNot Nothing) Then

            Dim tableName = New CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA() With {
                    .ConnectionString = ConnectionString
                }.GetHeaderTableName(BookName)

            'Se sube el archivo .pfx a la base de datos para ser utilizado posteriormente.
            Dim SQL = String.Format("Update {0} SET {1}=@KeyFile WHERE ID={2}", tableName, "PFXFILE", CertificadoInfo.Id.ToString)
            ' The format string has no placeholder, so the parameter name stays "@KeyFile" and
            ' matches the name in SQL.
            ExecuteNonQuery(SQL, New String() {String.Format("@KeyFile", "PFXFILE")}, New Object() {CertificadoInfo.PfxFile})

        End If
    End Function


    ''' <summary>
    ''' The only guard is on the info object, so this update runs even when CetificateFileBytes is
    ''' Nothing, and that value is passed as the parameter.
    ''' </summary>
    Private Function UpdateCertificateFileBytes(ByVal CertificadoInfo As CLS_CertificadoInfo) As Integer
        If (CertificadoInfo IsNot Nothing) Then

            Dim tableName = New CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA() With {
                    .ConnectionString = ConnectionString
                }.GetHeaderTableName(BookName)

            Dim SQL = String.Format("Update {0} SET {1}=@File WHERE ID={2}", tableName, "CERTIFICATEFILE", CertificadoInfo.Id.ToString)
            ' String.Format returns "@File" unchanged, which matches the parameter name in the
            ' UPDATE text.
            ExecuteNonQuery(SQL, New String() {String.Format("@File", "CERTIFICATEFILE")}, New Object() {CertificadoInfo.CetificateFileBytes})

        End If
    End Function


    ''' <summary>
    ''' Same pattern as the certificate update, but for KEYFILEBYTES. It runs whenever the info
    ''' object exists, whatever KeyFileBytes holds.
    ''' </summary>
    Private Function UpdateKeyFileBytes(ByVal CertificadoInfo As CLS_CertificadoInfo) As Integer
        If (CertificadoInfo IsNot Nothing) Then

            Dim tableName = New CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA() With {
                    .ConnectionString = ConnectionString
                }.GetHeaderTableName(BookName)

            Dim SQL = String.Format("Update {0} SET {1}=@File WHERE ID={2}", tableName, "KEYFILEBYTES", CertificadoInfo.Id.ToString)
            ExecuteNonQuery(SQL, New String() {String.Format("@File", "KEYFILEBYTES")}, New Object() {CertificadoInfo.KeyFileBytes})

        End If
    End Function

    ''' <summary>
    ''' Picks the certificate whose ACTIVE flag is 1 and whose validity range includes InvoiceDate.
    ''' Returns Nothing when no row matches, and wraps any error in a message saying that no
    ''' certificate is active.
    ''' </summary>
    Public Function GetCertificadoActivo(ByVal InvoiceDate As DateTime) As CLS_CertificadoInfo
        Dim dt As DataTable
        Dim CertificadoInfo As CLS_CertificadoInfo = Nothing
        Try
            Dim tableName = New CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA() With {
                .ConnectionString = ConnectionString
            }.GetHeaderTableName(BookName)

            ' The same formatted date, written as two-digit day, two-digit month and four-digit
            ' year joined by slashes, fills both placeholders. Both bounds are inclusive.
            Dim SQL = String.Format("Select * From {0} Where ACTIVE=1 AND VALIDFROM<='{1}' AND VALIDTO>='{1}'", tableName, Format(InvoiceDate, "dd/MM/yyyy"))
            dt = SqlHelper.ExecuteDatatable(SQL, ConnectionString)
            If (dt IsNot Nothing) Then
                If (dt.Rows.Count > 0) Then
                    ' When several active certificates cover the date, the first row returned is
                    ' used. The query has no ORDER BY.
                    Dim dr As DataRow = dt.Rows(0)
                    CertificadoInfo = GetCertificado(dr)
                End If
            End If
            Return CertificadoInfo
        Catch ex As Exception
            Throw New Exception(String.Format("No Certificate is Active to Process Comprobante. {0}", ex.Message))
        End Try
    End Function

    ''' <summary>
    ''' Maps one row into a CLS_CertificadoInfo. A Nothing row throws, and the catch then adds its
    ''' own prefix, so the final message reads "Cannot load certificate info. Cannot load
    ''' certificate info.". Every error is also written to the console before it is rethrown.
    ''' </summary>
    Public Function GetCertificado(ByVal Row As DataRow) As CLS_CertificadoInfo
        Try
            If (Row IsNot Nothing) Then
                Dim CertificadoInfo As New CLS_CertificadoInfo
                With CertificadoInfo
                    ' Id, SerialNumber, the dates, Active and Label are assigned without a DBNull
                    ' check, so a null in any of them fails the conversion and ends in the catch
                    ' below.
                    .Id = Row("Id")
                    .SerialNumber = Row("SerialNumber")
                    .ValidFrom = Row("ValidFrom")
                    .ValidTo = Row("ValidTo")
                    .Active = Row("Active")
                    .Data = Row("Label")
                    ' The binary columns and PrivateKeyLength are checked for DBNull first, so a
                    ' null leaves the property at its default.
                    If (Not IsDBNull(Row("PFXFILE"))) Then
                        .PfxFile = Row("PfxFile")
                    End If

                    If Not IsDBNull(Row("KEYFILEBYTES")) Then
                        .KeyFileBytes = CType(Row("KEYFILEBYTES"), Byte())
                    End If

                    If Not IsDBNull(Row("CERTIFICATEFILE")) Then
                        .CetificateFileBytes = CType(Row("CERTIFICATEFILE"), Byte())
                    End If

                    ' ToString turns DBNull into an empty string, so null passwords become ""
                    ' rather than throwing.
                    .Password = Row("Password").ToString.Trim
                    .PfxPassword = Row("PfxPassword").ToString.Trim
                    If (Not IsDBNull(Row("PrivateKeyLength"))) Then
                        .PrivateKeyLength = Row("PrivateKeyLength")
                    End If

                End With
                Return CertificadoInfo
            End If
            Throw New Exception("Cannot load certificate info.")
        Catch ex As Exception
            Dim Message = String.Format("Cannot load certificate info. {0}", ex.Message)
            Console.WriteLine(Message)
            Throw New Exception(Message)
        End Try

    End Function
    ''' <summary>
    ''' Looks up one certificate by Id. Returns Nothing when no row matches, and otherwise hands the
    ''' first row to GetCertificado(DataRow).
    ''' </summary>
    Public Function GetCertificado(ByVal IdCertificado As Integer) As CLS_CertificadoInfo
        Dim dt As DataTable
        Dim CertificadoInfo As CLS_CertificadoInfo = Nothing
        Try
            Dim tableName = New CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA() With {
                .ConnectionString = ConnectionString
            }.GetHeaderTableName(BookName)

            ' The Integer is formatted into the SQL text directly, so only digits and a sign can
            ' appear there.
            Dim SQL = String.Format("Select * From {0} Where Id={1}", tableName, IdCertificado.ToString)
            dt = SqlHelper.ExecuteDatatable(SQL, ConnectionString)
            If (dt IsNot Nothing) Then
                If (dt.Rows.Count > 0) Then
                    Dim dr As DataRow = dt.Rows(0)
                    CertificadoInfo = GetCertificado(dr)
                End If
            End If
            Return CertificadoInfo
        Catch ex As Exception
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' Finds a certificate by its serial number, after trimming the input. Returns Nothing when no
    ''' row matches.
    ''' </summary>
    Public Function GetCertificadoBySerial(ByVal SerialNumber As String) As CLS_CertificadoInfo
        Dim dt As DataTable
        Dim CertificadoInfo As CLS_CertificadoInfo = Nothing
        Try
            Dim tableName = New CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA() With {
                .ConnectionString = ConnectionString
            }.GetHeaderTableName(BookName)

            ' Single quotes are doubled so the value stays inside its quoted literal. For example,
            ' the input O'1 becomes 'O''1'. A Nothing SerialNumber throws when Trim is called on
            ' it.
            Dim SQL = String.Format("Select * From {0} Where SERIALNUMBER='{1}'", tableName, SerialNumber.Trim.Replace("'", "''"))
            dt = SqlHelper.ExecuteDatatable(SQL, ConnectionString)
            If (dt IsNot Nothing) Then
                If (dt.Rows.Count > 0) Then
                    Dim dr As DataRow = dt.Rows(0)
                    CertificadoInfo = GetCertificado(dr)
                End If
            End If
            Return CertificadoInfo
        Catch ex As Exception
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' Returns every certificate row. Rows with ACTIVE=1 sort before rows with 0.
    ''' </summary>
    Public Function GetCetificadosTable() As DataTable
        Dim dt As DataTable
        Try
            Dim tableName = New CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA() With {
                .ConnectionString = ConnectionString
            }.GetHeaderTableName(BookName)

            Dim SQL = String.Format("Select * From {0} Order By ACTIVE Desc", tableName)
            dt = SqlHelper.ExecuteDatatable(SQL, ConnectionString)
            Return dt
        Catch ex As Exception
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' Reads only the CERTIFICATEFILE column for CertificadoInfo.Id. Returns Nothing when the row
    ''' is missing or the column is null.
    ''' </summary>
    Public Function GetCertificadoFileFromDb(ByVal CertificadoInfo As CLS_CertificadoInfo) As Byte()
        Dim KeyFild As String
        Dim CertificateBytes As Byte() = Nothing
        Try
            Dim tableName = New CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA() With {
                .ConnectionString = ConnectionString
            }.GetHeaderTableName(BookName)

            KeyFild = "CERTIFICATEFILE"

            ' The table is expected back. Rows is read from it with no null check, so a Nothing
            ' table ends in the catch.
            Dim DT = SqlHelper.ExecuteDatatable(String.Format("Select {0} FROM {1} Where ID={2}", "CERTIFICATEFILE", tableName, CertificadoInfo.Id), ConnectionString)
            If (DT.Rows.Count > 0) Then
                If (Not IsDBNull(DT.Rows(0)(KeyFild))) Then
                    Dim someBytes As Byte() = CType(DT.Rows(0)(KeyFild), Byte())
                    If (Not someBytes Is Nothing) Then
                        Try
                            CertificateBytes = someBytes
                        Catch
                        End Try
                    End If
                End If
            End If

        Catch ex As Exception
            Throw ex
        End Try
        Return CertificateBytes
    End Function



    ''' <summary>
    ''' Works on twelve fields, each in a fixed block with Item running from 0 to 11. For every
    ''' field whose column is missing from the header schema, the block adds a column definition to
    ''' ErrorSQL. Each field is then passed to CheckFieldinTemplate, whether or not its column was
    ''' missing. Nothing runs unless the schema has columns and RecCount is above zero.
    ''' </summary>
    Public Function CheckFields() As Integer
        Dim ErrorSQL As String = String.Empty
        Try
            Dim dt As DataTable = GetHeaderTableSchema(CLS_CertificadoDAO.BookName)
            ' The resource query is formatted with the book name, and its scalar result is taken
            ' as an Integer.
            Dim RecCount As Integer = SqlHelper.ExecuteScalar(String.Format(My.Resources.QRY_CheckXmlTemplate, CLS_CertificadoDAO.BookName), ConnectionString)
            If (dt IsNot Nothing) Then
                ' RecCount is the book's template: its fields are registered there and the
                ' missing columns added.
                If (dt.Columns.Count > 0 AndAlso RecCount > 0) Then
                    Dim Item As Integer = 0
                    Dim FieldName As String = "SERIALNUMBER"
                    Dim FielCheck As String = String.Format("{0} NVARCHAR(20) NULL", FieldName)
                    Dim FieldQuery As String = "SERIALNUMBER"
                    If Not dt.Columns.Contains(FieldName) Then
                        ' Definitions are joined with ", ". For example, if VALIDTO and PFXFILE
                        ' were missing, ErrorSQL would become "VALIDTO DATETIME NULL, PFXFILE
                        ' VARBINARY(MAX) NULL".
                        ErrorSQL &= IIf(ErrorSQL.Trim = String.Empty, FielCheck, ", " & FielCheck)
                    End If
                    CheckFieldinTemplate(Item, FieldType.Texto, FieldName, RecCount, FieldQuery, 10)
                    Item += 1
                    FieldName = "VALIDFROM"
                    FielCheck = FieldName & " DATETIME NULL"
                    ' From here on FieldQuery is a single space. PFXFILE and RESULTKEYFILE do not
                    ' set it again, so they pass the same space.
                    FieldQuery = " "
                    If Not dt.Columns.Contains(FieldName) Then
                        ErrorSQL &= IIf(ErrorSQL.Trim = String.Empty, FielCheck, ", " & FielCheck)
                    End If
                    CheckFieldinTemplate(Item, FieldType.Fecha, FieldName, RecCount, FieldQuery, 0)
                    Item += 1
                    FieldName = "VALIDTO"
                    FielCheck = FieldName & " DATETIME NULL"
                    FieldQuery = " "
                    If Not dt.Columns.Contains(FieldName) Then
                        ErrorSQL &= IIf(ErrorSQL.Trim = String.Empty, FielCheck, ", " & FielCheck)
                    End If
                    CheckFieldinTemplate(Item, FieldType.Fecha, FieldName, RecCount, FieldQuery, 0)
                    Item += 1
                    FieldName = "ACTIVE"
                    FielCheck = FieldName & " INT NULL"
                    FieldQuery = " "
                    If Not dt.Columns.Contains(FieldName) Then
                        ErrorSQL &= IIf(ErrorSQL.Trim = String.Empty, FielCheck, ", " & FielCheck)
                    End If
                    CheckFieldinTemplate(Item, FieldType.Numero, FieldName, RecCount, FieldQuery, 0)
                    Item += 1
                    FieldName = "LABEL"
                    FielCheck = FieldName & " NVARCHAR(MAX) NULL"
                    FieldQuery = " "
                    If Not dt.Columns.Contains(FieldName) Then
                        ErrorSQL &= IIf(ErrorSQL.Trim = String.Empty, FielCheck, ", " & FielCheck)
                    End If
                    CheckFieldinTemplate(Item, FieldType.Texto, FieldName, RecCount, FieldQuery, 8000)
                    Item += 1
                    FieldName = "PFXPASSWORD"
                    FielCheck = FieldName & " NVARCHAR(50) NULL"
                    FieldQuery = " "
                    If Not dt.Columns.Contains(FieldName) Then
                        ErrorSQL &= IIf(ErrorSQL.Trim = String.Empty, FielCheck, ", " & FielCheck)
                    End If
                    CheckFieldinTemplate(Item, FieldType.Texto, FieldName, RecCount, FieldQuery, 50)
                    Item += 1
                    FieldName = "KEYFILEBYTES"
                    FielCheck = FieldName & " VARBINARY(MAX) NULL"
                    FieldQuery = " "
                    If Not dt.Columns.Contains(FieldName) Then
                        ErrorSQL &= IIf(ErrorSQL.Trim = String.Empty, FielCheck, ", " & FielCheck)
                    End If
                    CheckFieldinTemplate(Item, FieldType.Texto, FieldName, RecCount, FieldQuery, 50)
                    Item += 1
                    FieldName = "CERTIFICATEFILE"
                    FielCheck = FieldName & " VARBINARY(MAX) NULL"
                    FieldQuery = " "
                    If Not dt.Columns.Contains(FieldName) Then
                        ErrorSQL &= IIf(ErrorSQL.Trim = String.Empty, FielCheck, ", " & FielCheck)
                    End If
                    CheckFieldinTemplate(Item, FieldType.Texto, FieldName, RecCount, FieldQuery, 50)
                    Item += 1
                    FieldName = "PASSWORD"
                    FielCheck = FieldName & " NVARCHAR(50) NULL"
                    FieldQuery = " "
                    If Not dt.Columns.Contains(FieldName) Then
                        ErrorSQL &= IIf(ErrorSQL.Trim = String.Empty, FielCheck, ", " & FielCheck)
                    End If
                    CheckFieldinTemplate(Item, FieldType.Texto, FieldName, RecCount, FieldQuery, 50)
                    Item += 1
                    FieldName = "PRIVATEKEYLENGTH"
                    FielCheck = FieldName & " INT NULL"
                    FieldQuery = " "
                    If Not dt.Columns.Contains(FieldName) Then
                        ErrorSQL &= IIf(ErrorSQL.Trim = String.Empty, FielCheck, ", " & FielCheck)
                    End If
                    CheckFieldinTemplate(Item, FieldType.Numero, FieldName, RecCount, FieldQuery, 50)
                    Item += 1
                    FieldName = "PFXFILE"
                    FielCheck = FieldName & " VARBINARY(MAX) NULL"
                    ' PFXFILE and RESULTKEYFILE are added as VARBINARY(MAX), matching the type
                    ' that AlterTableCertificateTable sets for the file columns.
                    If Not dt.Columns.Contains(FieldName) Then
                        ErrorSQL &= IIf(ErrorSQL.Trim = String.Empty, FielCheck, ", " & FielCheck)
                    End If
                    CheckFieldinTemplate(Item, FieldType.Texto, FieldName, RecCount, FieldQuery, 50)
                    Item += 1
                    FieldName = "RESULTKEYFILE"
                    FielCheck = FieldName & " VARBINARY(MAX) NULL"
                    If Not dt.Columns.Contains(FieldName) Then
                        ErrorSQL &= IIf(ErrorSQL.Trim = String.Empty, FielCheck, ", " & FielCheck)
                    End If
                    CheckFieldinTemplate(Item, FieldType.Texto, FieldName, RecCount, FieldQuery, 50)

                    ' All missing columns go into one ALTER TABLE ... ADD statement, which runs
                    ' only when at least one definition was collected.
                    If ErrorSQL.Trim <> String.Empty Then
                        Dim BOOK = New CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA() With {
                            .ConnectionString = ConnectionString
                        }
                        SqlHelper.ExecuteNonQuery(String.Format("ALTER TABLE {0} ADD {1}", BOOK.GetHeaderTableName(BookName), ErrorSQL), ConnectionString)
                    End If
                End If
            End If
        Catch ex As Exception
            Throw ex
        End Try
    End Function


    ''' <summary>
    ''' Runs the certificate database script after putting completeLocalPath in place of each
    ''' {DBNAME} token. Returns True once the script has run. If the script is empty, control falls
    ''' past the If and the function returns False, Boolean's default.
    ''' </summary>
    Public Shared Function CreateCertfSATDatabaseTables(ByVal completeLocalPath As String) As Boolean
        Try
            'Crear tablas en base de datos en nubesat
            Dim sql As String = Replace(My.Resources.CERTIFICATEDB_SSCSCRIPT, "{DBNAME}", completeLocalPath)
            If (Not String.IsNullOrEmpty(sql)) Then
                ' Runs on the system connection string rather than this object's ConnectionString,
                ' with the extra argument 999 passed as given.
                SqlHelper.ExecuteNonQuery(sql, PROCNASA.[GLOBAL].CONFIG.SystemConnectionString, 999)
                Return True
            End If

        Catch ex As Exception
            ' The error is written to the console and then rethrown with a Spanish prefix, which
            ' keeps only the original message text.
            Dim Message = $"Error al crear la base de datos de cntrol de certificados SAT. {ex.Message}"
            Console.WriteLine(Message)
            Throw New Exception(Message)
        End Try
    End Function


    ''' <summary>
    ''' Lists the SAT certificates for one taxpayer RFC, newest validity start first. Quotes are
    ''' doubled, so an RFC containing ' stays inside its literal.
    ''' </summary>
    Public Function GetCertificatesSATbyRFC(ByVal emisorRFC As String) As DataTable
        Try
            Dim sql As String = $"SELECT *  FROM {BookNameSatSellos} WHERE CONTRIBUYENTE_RFC='{Replace(emisorRFC, "'", "''")}' ORDER BY FECHA_INICIO_VIGENCIA DESC"
            ' Uses the inherited ExecuteDatatable with Nothing for both of its other arguments,
            ' unlike the SqlHelper calls elsewhere in this class.
            Return ExecuteDatatable(sql, Nothing, Nothing)
        Catch ex As Exception
            Throw New Exception($"Error de base de datos al intentar buscar el listado de certificados SAT. {ex.Message}")
        End Try
    End Function

    ''' <summary>
    ''' Runs the query stored in the GetCertificadaSAT resource. A missing resource becomes an empty
    ''' string instead of a null SQL text.
    ''' </summary>
    Public Function GetListadoCertificatesSAT() As DataTable
        Try
            Dim sql As String = My.Resources.GetCertificadaSAT
            If (sql Is Nothing) Then sql = String.Empty
            Return ExecuteDatatable(sql, Nothing, Nothing)
        Catch ex As Exception
            Throw New Exception($"Error de la base de datos al obtener el listado de certificados. {ex.Message}")
        End Try
    End Function

    ''' <summary>
    ''' Sets CERTIFICATEFILE and PFXFILE to varbinary(MAX) and then sets both columns to NULL in
    ''' every row, so the stored certificate and PFX bytes are cleared. The table name is resolved
    ''' with this object's ConnectionString, but the batch runs on the system connection string.
    ''' </summary>
    Public Sub AlterTableCertificateTable()
        Try
            Dim headerBookName As String = New CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA() With {
                .ConnectionString = ConnectionString
            }.GetHeaderTableName(BookName)

            Dim sql As System.Text.StringBuilder = New System.Text.StringBuilder

            ' Each ALTER and UPDATE is followed by a GO line, so every step stands as its own
            ' batch within the single string passed to ExecuteNonQuery.
            sql.AppendLine($"ALTER TABLE {headerBookName} ALTER COLUMN {"CERTIFICATEFILE"} varbinary(MAX) ")
            sql.AppendLine(" GO ")
            sql.AppendLine($"UPDATE {headerBookName} SET {"CERTIFICATEFILE"}=NULL")
            sql.AppendLine(" GO ")
            sql.AppendLine($"ALTER TABLE {headerBookName} ALTER COLUMN {"PFXFILE"} varbinary(MAX) ")
            sql.AppendLine(" GO ")
            sql.AppendLine($"UPDATE {headerBookName} SET {"PFXFILE"}=NULL")
            sql.AppendLine(" GO ")

            SqlHelper.ExecuteNonQuery(sql.ToString, PROCNASA.[GLOBAL].CONFIG.SystemConnectionString)
        Catch ex As Exception
            Throw ex
        End Try
    End Sub

    ''' <summary>
    ''' Checks the system database for the CERTIFICATEDBSAT table by its literal name, without
    ''' resolving it through the book layer.
    ''' </summary>
    Public Function SatCertificateTableExists() As Boolean
        Return PROCNASA.DataAccess.SqlHelper.TableExists(BookNameSatSellos, PROCNASA.[GLOBAL].CONFIG.SystemConnectionString)
    End Function


End Class
