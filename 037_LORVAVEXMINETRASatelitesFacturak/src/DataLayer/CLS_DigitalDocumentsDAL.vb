' Reads, searches, inserts, updates and soft-deletes records of the "Digital_Documentos" book,
' whose physical header table name is looked up at run time from BookName, and stores each
' record's file either in its FileData column or as a file attachment. GetEntityObject(Row) maps a
' row to CLS_DigitalDocumentsInfo and is reused by the lookup by number and by FindBy. Insert
' writes the book fields first, copies the returned number into the info's Id, and only then loads
' the file into FileData, because that update is keyed by num_doc. Delete negates NUM_DOC, and the
' search and list queries keep only num_doc > 0, so deleted rows drop out of them. Most methods
' catch any error, write it to the console and rethrow a new exception whose message is prefixed
' with the class and method name.
#Region "Imports"
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer
Imports LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer
Imports LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.DataAccess.SQL
Imports LORVAVEX.EVRERA.Funciones
Imports LORVAVEX.EVRERA.DataAccess
Imports LORVAVEX.EVRERA.DataAccess.Functions
Imports LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects
Imports LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects.CLS_ConfigFactReclasificados
Imports LORVAVEX.MINETRA.Satelites.Facturak.DataLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects

#End Region

Namespace DataLayer
    ''' <summary>
    ''' Data access for digital document records; each public method opens its own query through
    ''' ConnectionString inherited from CLS_BaseDataObject.
    ''' </summary>
    Public Class CLS_DigitalDocumentsDAL
        Inherits CLS_BaseDataObject

#Region "Constantes"

        ''' <summary>
        ''' Book key passed to the header-table lookups; every query here targets the table resolved
        ''' from it, and the list methods also resolve the "Digital_DoctosTipos" and "Digital_Notes"
        ''' books.
        ''' </summary>
        Public Const BookName As String = "Digital_Documentos"

#End Region

#Region "Publicas"

        ''' <summary>
        ''' Looks up one record by its exact NUM_DOC and returns Nothing when no row matches. There
        ''' is no num_doc &gt; 0 filter, so after Delete turns 42 into -42, passing -42 still
        ''' returns that row.
        ''' </summary>
        Public Function GetEntityObject(Id As Integer) As CLS_DigitalDocumentsInfo
            Dim result As CLS_DigitalDocumentsInfo = Nothing
            Try
                Dim daoBase As New CLS_MAESTRA With {.ConnectionString = ConnectionString}
                Dim tableName As String = daoBase.GetHeaderTableName(BookName)

                ' An empty table name throws inside the Try, so the catch below rewraps it and the
                ' caller sees "CLS_DigitalDocumentsDAL.GetEntityObject: No encontré la tabla..."
                ' rather than the bare message.
                If Not String.IsNullOrEmpty(tableName) Then
                    Dim sql As String = String.Format("SELECT A.[CVE_ENC],A.[CVE_BLOQ],A.[NUM_DOC],A.[FHA_ALTA],A.[FHA_CAMBIO],A.[USUARIO],A.[ULTIMOUSR],A.[ACTUALIZADO],A.[NUMDOCPADRE],A.[BLQPADRE],A.[CONT_ENC],A.[ClavePropietario],A.[NoControl],A.[NoOrden],A.[NoRemision],A.[ClaveDocto],A.[FileFullName],A.[ClavePadre],A.[Observaciones] from {0} A where A.[NUM_DOC] = {1}", tableName, Id)
                    Dim dt As DataTable = SqlHelper.ExecuteDatatable(sql, ConnectionString)

                    If dt IsNot Nothing AndAlso dt.Rows.Count > 0 Then
                        Dim row As DataRow = dt.Rows(0)
                        ' Only the first row is mapped; NUM_DOC is expected to identify a single
                        ' row.
                        result = GetEntityObject(row)
                    End If
                Else
                    Throw New Exception(String.Format("No encontré la tabla de encabezado del book {0}", BookName))
                End If
            Catch ex As Exception
                Dim mSg As String = String.Format("CLS_DigitalDocumentsDAL.GetEntityObject: {0}", ex.Message)
                Throw New Exception(mSg)
            End Try
            Return result
        End Function

        ''' <summary>
        ''' Maps one header row into a new info object; FindBy and the Id overload both rely on it.
        ''' FileData and IsChecked are not copied, so file bytes have to be fetched with
        ''' GetDocumentFileFromDb.
        ''' </summary>
        Public Function GetEntityObject(Row As DataRow) As CLS_DigitalDocumentsInfo
            Try
                If Row IsNot Nothing Then
                    Dim result As New CLS_DigitalDocumentsInfo

                    With result
                        ' A null NUM_DOC leaves Id at the info class's default instead of failing
                        ' the conversion.
                        If Not IsDBNull(Row("NUM_DOC")) Then .Id = CType(Row("NUM_DOC"), Integer)
                        ' ToString on a DBNull value gives an empty string, so null text columns
                        ' come back as "" after Trim. A missing column throws, and the catch
                        ' rewraps it with the method prefix.
                        .ClavePropietario = Row("ClavePropietario").ToString.Trim
                        .NoControl = Row("NoControl").ToString.Trim
                        .NoOrden = Row("NoOrden").ToString.Trim
                        .NoRemision = Row("NoRemision").ToString.Trim
                        .ClavePadre = Row("ClavePadre").ToString.Trim
                        .ClaveDocto = Row("ClaveDocto").ToString.Trim
                        .FileFullName = Row("FileFullName").ToString.Trim
                        .Observaciones = Row("Observaciones").ToString.Trim
                    End With

                    Return result
                Else
                    ' A Nothing row is reported through the same catch, so the message ends up
                    ' prefixed once and logged to the console.
                    Throw New Exception("No recibí el parámetro correctamente.")
                End If
            Catch ex As Exception
                Dim mSg As String = String.Format("CLS_DigitalDocumentsDAL.GetEntityObject: {0}", ex.Message)
                Console.WriteLine(mSg)
                Throw New Exception(mSg)
            End Try
        End Function

        ''' <summary>
        ''' Query by example: each property of Additional is compared with the same property of a
        ''' freshly constructed CLS_DigitalDocumentsInfo, and only properties that differ become
        ''' equality conditions. For example, Id 12 and NoControl "345" with everything else at its
        ''' default gives "NUM_DOC = 12 and NoControl = '345' and num_doc &gt; 0". Returns Nothing,
        ''' not an empty list, when nothing matches or the table name is empty.
        ''' </summary>
        Public Function FindBy(Additional As CLS_DigitalDocumentsInfo) As List(Of CLS_DigitalDocumentsInfo)
            Dim result As List(Of CLS_DigitalDocumentsInfo) = Nothing
            Try
                If Additional IsNot Nothing Then
                    Dim daoBase As New CLS_MAESTRA With {.ConnectionString = ConnectionString}
                    ' The table name comes from the shared Functions helper, whereas
                    ' GetEntityObject(Id) asks the CLS_MAESTRA instance.
                    Dim tableName As String = CoreFoundation.eBOOK.DataLayer.Functions.GetHeaderTableName(BookName)
                    If Not String.IsNullOrEmpty(tableName) Then
                        ' Holds the default values each filter is compared against; a property
                        ' left at its default adds no condition.
                        Dim infoClass As New CLS_DigitalDocumentsInfo
                        Dim wh As New Text.StringBuilder
                        With Additional
                            ' Because Id is compared with the default Id, searching for the
                            ' default value itself cannot be expressed.
                            If .Id <> infoClass.Id Then
                                ' A connector is added only when a condition is already present,
                                ' so the first condition has no leading " and ".
                                If Not String.IsNullOrEmpty(wh.ToString.Trim) Then wh.Append(" and ")
                                wh.Append(String.Format("{0} = {1}", "NUM_DOC", .Id))
                            End If

                            ' Comparison ignores case and surrounding spaces, so a value differing
                            ' from the default only by those counts as unset; when it does differ,
                            ' the SQL uses the untrimmed value. Every text property must be
                            ' non-Nothing on both objects, since Trim is called on each.
                            If Not .ClavePropietario.Trim.ToUpper = infoClass.ClavePropietario.Trim.ToUpper Then
                                If Not String.IsNullOrEmpty(wh.ToString.Trim) Then wh.Append(" and ")
                                ' Text values are quoted and passed through sqlEscape before being
                                ' placed in the statement.
                                wh.Append(String.Format("{0} = '{1}'", "ClavePropietario", sqlEscape(.ClavePropietario)))
                            End If

                            If Not .NoControl.Trim.ToUpper = infoClass.NoControl.Trim.ToUpper Then
                                If Not String.IsNullOrEmpty(wh.ToString.Trim) Then wh.Append(" and ")
                                wh.Append(String.Format("{0} = '{1}'", "NoControl", sqlEscape(.NoControl)))
                            End If

                            If Not .NoOrden.Trim.ToUpper = infoClass.NoOrden.Trim.ToUpper Then
                                If Not String.IsNullOrEmpty(wh.ToString.Trim) Then wh.Append(" and ")
                                wh.Append(String.Format("{0} = '{1}'", "NoOrden", sqlEscape(.NoOrden)))
                            End If
                            If Not .NoRemision.Trim.ToUpper = infoClass.NoRemision.Trim.ToUpper Then
                                If Not String.IsNullOrEmpty(wh.ToString.Trim) Then wh.Append(" and ")
                                wh.Append(String.Format("{0} = '{1}'", "NoRemision", sqlEscape(.NoRemision)))
                            End If

                            If Not .ClavePadre.Trim.ToUpper = infoClass.ClavePadre.Trim.ToUpper Then
                                If Not String.IsNullOrEmpty(wh.ToString.Trim) Then wh.Append(" and ")
                                wh.Append(String.Format("{0} = '{1}'", "ClavePadre", sqlEscape(.ClavePadre)))
                            End If

                            If Not .ClaveDocto.Trim.ToUpper = infoClass.ClaveDocto.Trim.ToUpper Then
                                If Not String.IsNullOrEmpty(wh.ToString.Trim) Then wh.Append(" and ")
                                wh.Append(String.Format("{0} = '{1}'", "ClaveDocto", sqlEscape(.ClaveDocto)))
                            End If
                            ' Observaciones is not among the filters, so comments never narrow the
                            ' search.
                            If Not .FileFullName.Trim.ToUpper = infoClass.FileFullName.Trim.ToUpper Then
                                If Not String.IsNullOrEmpty(wh.ToString.Trim) Then wh.Append(" and ")
                                wh.Append(String.Format("{0} = '{1}'", "FileFullName", sqlEscape(.FileFullName)))
                            End If

                        End With

                        ' Appending num_doc > 0 last keeps the WHERE clause valid when no filter
                        ' was added (it then reads "Where num_doc > 0") and excludes rows negated
                        ' by Delete.
                        If Not String.IsNullOrEmpty(wh.ToString) Then wh.Append(" and ")
                        wh.Append("num_doc > 0")

                        ' Ordering by NUM_DOC returns the list in ascending record number.
                        Dim sql As String = String.Format("Select * From {0} Where {1} Order by {2};", tableName, wh.ToString, "NUM_DOC")
                        Dim dt As DataTable = SqlHelper.ExecuteDatatable(sql, ConnectionString)

                        ' On zero rows result stays Nothing, so callers must test for Nothing
                        ' rather than for an empty list.
                        If dt IsNot Nothing AndAlso dt.Rows.Count > 0 Then
                            Dim lista As New List(Of CLS_DigitalDocumentsInfo)

                            For Each row As DataRow In dt.Rows
                                lista.Add(GetEntityObject(row))
                            Next
                            result = lista
                        End If
                    End If
                Else
                    Throw New Exception("CLS_DigitalDocumentsDAL.FindBy: No recibí una referencia del objeto")
                End If
            Catch ex As Exception
                Dim mSg As String = String.Format("CLS_DigitalDocumentsDAL.FindBy: {0}", ex.Message)
                Console.WriteLine(mSg)
                Throw New Exception(mSg)
            End Try
            Return result
        End Function

        ''' <summary>
        ''' Creates a book record and returns the new number from InsertinBook. Observaciones is not
        ''' written here; AddComment sets it later.
        ''' </summary>
        Public Function Insert(DocumentInfo As CLS_DigitalDocumentsInfo) As Integer
            Dim result As Integer
            Dim Vals As New List(Of CLS_FieldValues)
            Try
                If DocumentInfo IsNot Nothing Then
                    With DocumentInfo
                        Vals.Add(New CLS_FieldValues("ClavePropietario", .ClavePropietario, ModEnums.FieldType.String))
                        ' NoControl, NoOrden and NoRemision are tagged Numeric for the book helper
                        ' even though the info holds them as strings; the other fields are tagged
                        ' String.
                        Vals.Add(New CLS_FieldValues("NoControl", .NoControl, ModEnums.FieldType.Numeric))
                        Vals.Add(New CLS_FieldValues("NoOrden", .NoOrden, ModEnums.FieldType.Numeric))
                        Vals.Add(New CLS_FieldValues("NoRemision", .NoRemision, ModEnums.FieldType.Numeric))
                        Vals.Add(New CLS_FieldValues("ClavePadre", .ClavePadre, ModEnums.FieldType.String))
                        Vals.Add(New CLS_FieldValues("ClaveDocto", .ClaveDocto, ModEnums.FieldType.String))
                        Vals.Add(New CLS_FieldValues("FileFullName", .FileFullName, ModEnums.FieldType.String))
                    End With
                    result = CoreFoundation.eBOOK.DataLayer.Functions.InsertinBook(BookName, Vals, Nothing, ConnectionString)
                    ' The Id must be set before the next call, whose FileData update is keyed by
                    ' num_doc = Id.
                    DocumentInfo.Id = result
                    ' Loads the file's bytes into FileData only when FileFullName names an
                    ' existing file; otherwise the record is inserted without file data. A failure
                    ' here is rethrown after the book row has already been written.
                    Me.InsertDocumentFileToDb(DocumentInfo)
                Else
                    Throw New Exception("No recibí los parámetros para realizar esta operación.")
                End If
            Catch ex As Exception
                Dim mSg As String = String.Format("CLS_DigitalDocumentsDAL.Insert: {0}", ex.Message)
                Console.WriteLine(mSg)
                Throw New Exception(mSg)
            End Try
            Return result
        End Function

        ''' <summary>
        ''' Rewrites the book fields of the record identified by Id and returns UpdateinBook's
        ''' result. NUM_DOC is in the field list and Id is also the key. Neither Observaciones nor
        ''' FileData is touched, so changing FileFullName here does not reload the stored bytes.
        ''' </summary>
        Public Function Update(Additional As CLS_DigitalDocumentsInfo) As Integer
            Try
                If Additional IsNot Nothing Then
                    With Additional
                        Dim ValsEnc As New List(Of CLS_FieldValues)
                        ValsEnc.Add(New CLS_FieldValues("NUM_DOC", .Id, ModEnums.FieldType.String))
                        ValsEnc.Add(New CLS_FieldValues("ClavePropietario", .ClavePropietario, ModEnums.FieldType.String))
                        ValsEnc.Add(New CLS_FieldValues("NoControl", .NoControl, ModEnums.FieldType.Numeric))
                        ValsEnc.Add(New CLS_FieldValues("NoOrden", .NoOrden, ModEnums.FieldType.Numeric))
                        ValsEnc.Add(New CLS_FieldValues("NoRemision", .NoRemision, ModEnums.FieldType.Numeric))
                        ValsEnc.Add(New CLS_FieldValues("ClavePadre", .ClavePadre, ModEnums.FieldType.String))
                        ValsEnc.Add(New CLS_FieldValues("ClaveDocto", .ClaveDocto, ModEnums.FieldType.String))
                        ValsEnc.Add(New CLS_FieldValues("FileFullName", .FileFullName, ModEnums.FieldType.String))

                        Return CoreFoundation.eBOOK.DataLayer.Functions.UpdateinBook(BookName, ValsEnc, Nothing, .Id, ConnectionString)
                    End With
                Else
                    Throw New Exception("No recibí los parámetros para realizar esta operación.")
                End If
            Catch ex As Exception
                Dim mSg As String = String.Format("CLS_DigitalDocumentsDAL.Update: {0}", ex.Message)
                Console.WriteLine(mSg)
                Throw New Exception(mSg)
            End Try
        End Function

        ''' <summary>
        ''' Copies the whole file named by FileFullName into the FileData column of the row whose
        ''' num_doc equals DocumentInfo.Id. Only Insert calls it, after the Id has been assigned.
        ''' </summary>
        Private Function InsertDocumentFileToDb(DocumentInfo As CLS_DigitalDocumentsInfo) As Integer
            Dim result As Integer
            ' Both tests are evaluated because And does not short-circuit; File.Exists gives False
            ' for a blank or missing path, so no read is attempted then.
            If DocumentInfo.FileFullName <> String.Empty And IO.File.Exists(DocumentInfo.FileFullName) Then
                Dim DaoBase As New CLS_MAESTRA With {.ConnectionString = ConnectionString}
                Dim TableName As String = DaoBase.GetHeaderTableName(BookName)
                Dim fileLength As Long
                Dim fileByteArray() As Byte
                Dim fs As IO.Stream
                fs = New IO.FileStream(DocumentInfo.FileFullName, IO.FileMode.Open, IO.FileAccess.Read)
                ' The upper bound Length - 1 sizes the array to exactly the file length; a
                ' zero-byte file gives an empty array.
                ReDim fileByteArray(fs.Length - 1)
                fileLength = fs.Read(fileByteArray, 0, fileByteArray.Length)
                fs.Close()
                ' The file bytes go in as the @FileData parameter, while the Id is formatted
                ' directly into the text.
                Dim sql As String = String.Format("update {0} set {1}=@{1} where (num_doc={2})",
                                                  TableName, "FileData", DocumentInfo.Id.ToString)
                Dim parms() As String = {"@FileData"}
                Dim vals() As Object = {fileByteArray}
                ' Names and values are matched by position in the two arrays given to the base
                ' class's ExecuteNonQuery.
                fileLength = ExecuteNonQuery(sql, parms, vals)
            End If
        End Function

        ''' <summary>
        ''' Soft delete: the row stays in the table with its NUM_DOC negated, so record 42 becomes
        ''' -42 and disappears from FindBy and the list queries. A second call with Id 42 matches
        ''' nothing, because the key is now -42. Returns what ExecuteNonQuery returns.
        ''' </summary>
        Public Function Delete(DocumentInfo As CLS_DigitalDocumentsInfo) As Integer
            Try
                Dim daoBase As New CLS_MAESTRA With {.ConnectionString = ConnectionString}
                Dim TableName As String = daoBase.GetHeaderTableName(BookName)
                Dim SQLstr As String = String.Format("update {0} set NUM_DOC = NUM_DOC * (-1) where NUM_DOC={1};", TableName, DocumentInfo.Id)
                Dim Result As Integer = ExecuteNonQuery(SQLstr, Nothing, Nothing)
                Return Result
            Catch ex As Exception
                Dim mSg As String = String.Format("CLS_DigitalDocumentsDAL.Delete: {0}", ex.Message)
                Throw New Exception(mSg)
            End Try
        End Function

        ''' <summary>
        ''' Replaces, not appends to, the Observaciones text of the record with the given Id,
        ''' passing the trimmed text as a parameter. No return type is declared, so the result comes
        ''' back as Object.
        ''' </summary>
        Public Function AddComment(DocumentInfo As CLS_DigitalDocumentsInfo)
            Try
                Dim daoBase As New CLS_MAESTRA With {.ConnectionString = ConnectionString}
                Dim TableName As String = daoBase.GetHeaderTableName(BookName)
                Dim SQLstr As String = String.Format("update {0} set Observaciones = @Observaciones where NUM_DOC={1};", TableName, DocumentInfo.Id)
                Dim parms() As String = {"@Observaciones"}
                Dim vals() As Object = {DocumentInfo.Observaciones.Trim}
                Dim Result As Integer = ExecuteNonQuery(SQLstr, parms, vals)
                Return Result
            Catch ex As Exception
                Dim mSg As String = String.Format("CLS_DigitalDocumentsDAL.AddComment: {0}", ex.Message)
                Throw New Exception(mSg)
            End Try
        End Function


        Public Function AttachFile(DigitalDocumentsInfo As CLS_DigitalDocumentsInfo) As Integer
            Dim result As Integer

            Dim FileAttachInfo As New CLS_FileAttachInfo
            Dim filesDao As New CoreFoundation.eBook.BusinessLayer.CLS_FileAttach

            Try
                Dim PROGRAM As String = "@Digitalizacion"
                Dim CVE_DOCTO = DigitalDocumentsInfo.Id

                Dim FileFullName As String = DigitalDocumentsInfo.FileFullName

                ' Documents without a positive number (unsaved or deleted) and blank paths are
                ' skipped without error, and the method returns 0.
                If CVE_DOCTO > 0 AndAlso Not String.IsNullOrEmpty(FileFullName.Trim) Then
                    Dim fileInfo As New IO.FileInfo(FileFullName.Trim)
                    If fileInfo.Exists Then
                        Dim IdFile As Integer = 0
                        Dim AttachList As New List(Of CLS_FileAttachInfo)
                        FileAttachInfo.IdSec = CVE_DOCTO
                        FileAttachInfo.ProgramSec = PROGRAM
                        ' Looks up attachments already linked to this document under the same
                        ' program key; only the first result is used below.
                        AttachList = filesDao.SimpleHelpFindBy(FileAttachInfo)
                        If AttachList IsNot Nothing AndAlso
                            AttachList.Count > 0 Then
                            If AttachList(0).Id > 0 Then IdFile = AttachList(0).Id
                        End If

                        Dim fs As New System.IO.FileStream(fileInfo.FullName, IO.FileMode.OpenOrCreate, IO.FileAccess.Read)
                        Dim fileByteArray() As Byte = New Byte(fs.Length - 1) {}
                        fs.Read(fileByteArray, 0, fs.Length)
                        ' Limit is 3 * 1024 * 1024 = 3,145,728 bytes; a larger file throws, and
                        ' the catch reports it as "CLS_DigitalDocumentsDAL.Attachfile: El archivo
                        ' no puede ser mayor a 3 MB".
                        If fs.Length > 3 * 1024 * 1024 Then
                            fs.Close()
                            Throw New Exception("El archivo no puede ser mayor a 3 MB")
                        End If
                        FileAttachInfo.FileName = fileInfo.Name
                        FileAttachInfo.FileData = fileByteArray
                        ' Extension includes the leading dot, for example ".pdf", and that is what
                        ' is stored as the content type.
                        FileAttachInfo.ContentType = fileInfo.Extension
                        FileAttachInfo.AttachDate = Now

                        fs.Close()
                        Dim id = 0
                        ' An existing attachment is deleted before the new one is saved, so the
                        ' document keeps one current attachment under this program key rather than
                        ' gaining another.
                        If IdFile > 0 Then
                            filesDao.Delete(IdFile)
                            id = filesDao.Save(FileAttachInfo)
                        Else
                            id = filesDao.Save(FileAttachInfo)
                        End If

                        ' A non-negative id from Save is treated as success; otherwise result
                        ' stays 0.
                        If id >= 0 Then
                            result = CVE_DOCTO
                        End If
                    End If
                End If
            Catch ex As Exception
                Dim msg As String = String.Format("CLS_DigitalDocumentsDAL.Attachfile: {0}", ex.Message)
                Console.WriteLine(msg)
                Throw New Exception(msg)
            End Try
            Return result
        End Function

        ''' <summary>
        ''' Returns the active documents of one owner, control number and parent key, with the type
        ''' description from "Digital_DoctosTipos" and a HasObservaciones flag derived from notes in
        ''' "Digital_Notes". Nothing arguments are replaced by empty strings before being escaped
        ''' into the text.
        ''' </summary>
        Public Function GetDigitalDocumentsList(ClavePropietario As String, NoControl As String, ClavePadre As String) As DataTable
            Try
                Dim sql As String
                Dim daoBase As New CLS_MAESTRA With {.ConnectionString = ConnectionString}
                Dim table_1 As String = CoreFoundation.eBOOK.DataLayer.Functions.GetHeaderTableName(BookName)
                Dim table_2 As String = CoreFoundation.eBOOK.DataLayer.Functions.GetHeaderTableName("Digital_DoctosTipos")
                Dim table_3 As String = CoreFoundation.eBOOK.DataLayer.Functions.GetHeaderTableName("Digital_Notes")

                Dim Dt As DataTable

                sql = "SELECT A.[CVE_ENC],A.[CVE_BLOQ],A.[NUM_DOC],A.[FHA_ALTA],A.[FHA_CAMBIO],A.[USUARIO],A.[ULTIMOUSR],A.[ACTUALIZADO],A.[NUMDOCPADRE],A.[BLQPADRE],A.[CONT_ENC],A.[ClavePropietario],A.[NoControl],A.[NoOrden],A.[NoRemision],A.[ClaveDocto],A.[FileFullName],A.[ClavePadre],A.[Observaciones]"
                sql &= ",A.[IsChecked] "
                sql &= ",B.Descripcion "

                ' Here the flag means "has at least one active note": C holds a note count per
                ' document, and a document with no notes gets a null count from the outer join,
                ' which isnull turns into 0.
                sql &= ",(case when isnull(C.[Notas],0)=0 then CAST(0 AS BIT) else CAST(1 AS BIT) end) as HasObservaciones "

                sql &= " FROM " & table_1 & " A"
                ' The type join is limited to the same parent key and to active type rows, so
                ' Descripcion is null when no such type exists.
                sql &= " LEFT OUTER JOIN " & table_2 & " B on (b.ClaveDocto = a.ClaveDocto and b.ClavePadre = '" & sqlEscape(If(ClavePadre, String.Empty)) & "' and b.num_doc > 0)"
                ' Counts only notes with num_doc > 0, so notes removed by negation do not set the
                ' flag.
                sql &= " LEFT OUTER JOIN (select cc.DocumentoId, count(cc.DocumentoId) as Notas from " & table_3 & " cc where (cc.num_doc>0) group by cc.DocumentoId) C on (A.NUM_DOC=C.DocumentoId)"

                sql &= " WHERE a.ClavePropietario = '" & sqlEscape(If(ClavePropietario, String.Empty)) & "'"
                ' Both sides pass through dbo.fGetNumericValueString and numeric(18,0), so control
                ' numbers are matched by numeric value rather than as text. That database function
                ' is deployed by CreatefGetNumericValueString.
                sql &= " AND convert(numeric(18,0),dbo.fGetNumericValueString(IsNull(a.NoControl,'0'))) = convert(numeric(18,0),dbo.fGetNumericValueString(IsNull('" & sqlEscape(If(NoControl, String.Empty)) & "','0')))"
                sql &= " AND a.ClavePadre = '" & sqlEscape(If(ClavePadre, String.Empty)) & "'"
                sql &= " AND a.ClaveDocto IS NOT NULL"
                ' Excludes rows negated by Delete.
                sql &= " AND a.num_doc > 0"

                Dt = SqlHelper.ExecuteDatatable(sql, ConnectionString)

                Return Dt
            Catch ex As Exception
                Dim mSg As String = String.Format("CLS_DigitalDocumentsDAL.GetDigitalDocumentsList: {0}", ex.Message)
                Console.WriteLine(mSg)
                Throw New Exception(mSg)
            End Try
        End Function

        ''' <summary>
        ''' Same result shape as GetDigitalDocumentsList, but HasObservaciones comes from the
        ''' record's own Observaciones column and there is no notes join.
        ''' </summary>
        Public Function GetDigitalDocumentListByTypeDoc(ClavePropietario As String, NoControl As String, ClavePadre As String) As DataTable
            Try
                Dim sql As String
                Dim daoBase As New CLS_MAESTRA With {.ConnectionString = ConnectionString}
                Dim table_1 As String = CoreFoundation.eBOOK.DataLayer.Functions.GetHeaderTableName(BookName)
                Dim table_2 As String = CoreFoundation.eBOOK.DataLayer.Functions.GetHeaderTableName("Digital_DoctosTipos")
                Dim Dt As DataTable

                sql = "SELECT A.[CVE_ENC],A.[CVE_BLOQ],A.[NUM_DOC],A.[FHA_ALTA],A.[FHA_CAMBIO],A.[USUARIO],A.[ULTIMOUSR],A.[ACTUALIZADO],A.[NUMDOCPADRE],A.[BLQPADRE],A.[CONT_ENC],A.[ClavePropietario],A.[NoControl],A.[NoOrden],A.[NoRemision],A.[ClaveDocto],A.[FileFullName],A.[ClavePadre],A.[Observaciones]"
                sql &= ",A.[IsChecked] "
                sql &= ",B.Descripcion "

                ' Null, empty or all-space Observaciones gives 0; rtrim reduces "   " to "" before
                ' the comparison.
                sql &= ",(case when rtrim(A.[Observaciones])='' or A.[Observaciones] is NULL then CAST(0 AS BIT) else CAST(1 AS BIT) end) as HasObservaciones "

                sql &= " FROM " & table_1 & " A"
                sql &= " LEFT OUTER JOIN " & table_2 & " B on (b.ClaveDocto = a.ClaveDocto and b.ClavePadre = '" & sqlEscape(If(ClavePadre, String.Empty)) & "' and b.num_doc > 0)"

                sql &= " WHERE a.ClavePropietario = '" & sqlEscape(If(ClavePropietario, String.Empty)) & "'"
                ' NoControl is converted straight to numeric(18,0) without the helper function, so
                ' a stored or passed value that SQL Server cannot convert raises an error, which
                ' the catch rewraps.
                sql &= " AND convert(numeric(18,0),a.NoControl) = convert(numeric(18,0),'" & sqlEscape(If(NoControl, String.Empty)) & "')"
                sql &= " AND a.ClavePadre = '" & sqlEscape(If(ClavePadre, String.Empty)) & "'"
                sql &= " AND a.ClaveDocto IS NOT NULL"
                sql &= " AND a.num_doc > 0"

                Dt = SqlHelper.ExecuteDatatable(sql, ConnectionString)

                Return Dt
            Catch ex As Exception
                Dim mSg As String = String.Format("CLS_DigitalDocumentsDAL.GetDigitalDocumentsList: {0}", ex.Message)
                Console.WriteLine(mSg)
                Throw New Exception(mSg)
            End Try
        End Function

        ''' <summary>
        ''' Returns the bytes stored in FileData for the record with this Id, or Nothing when the
        ''' row is absent or the column is null. This reads only what InsertDocumentFileToDb wrote;
        ''' attachments saved by AttachFile are stored through CLS_FileAttach instead.
        ''' </summary>
        Public Function GetDocumentFileFromDb(DocumentInfo As CLS_DigitalDocumentsInfo) As Byte()
            Dim result As Byte() = Nothing
            Try
                Dim filesDao As New CLS_MAESTRA With {.ConnectionString = ConnectionString}
                Dim tableName = filesDao.GetHeaderTableName(BookName)
                Dim fieldName = "FileData"
                Dim sql As String = String.Format("select {0} from {1} where (num_doc={2})", fieldName, tableName, DocumentInfo.Id)

                ' Uses the base class's ExecuteDatatable on the inherited connection, with no
                ' parameters.
                Dim dt As DataTable = ExecuteDatatable(sql, Nothing, Nothing)

                ' AndAlso checks for a row before reading its FileData value, so a missing row
                ' never reaches the item access.
                If dt.Rows.Count > 0 AndAlso Not IsDBNull(dt.Rows(0).Item(fieldName)) Then
                    Dim fileByteArray As Byte()
                    fileByteArray = CType(dt.Rows(0).Item(fieldName), Byte())

                    If fileByteArray IsNot Nothing Then
                        Try
                            result = fileByteArray
                        Catch fs_ex As Exception
                            Dim newMemoryFile As Object = Nothing

                        End Try
                    End If
                End If
            Catch ex As Exception
                ' Unlike the other methods, the error is rethrown as it is, without the class and
                ' method prefix.
                Throw ex
            End Try
            Return result
        End Function

        ''' <summary>
        ''' Lists active documents of a single document type under the fixed parent key
        ''' "FactRecibidas", across all owners and control numbers.
        ''' </summary>
        Public Function GetDigitalDocumentListByTypeDoc(TypeDocument As String) As DataTable
            Try
                Dim sql As String
                Dim daoBase As New CLS_MAESTRA With {.ConnectionString = ConnectionString}
                Dim table_1 As String = CoreFoundation.eBOOK.DataLayer.Functions.GetHeaderTableName(BookName)
                Dim table_2 As String = CoreFoundation.eBOOK.DataLayer.Functions.GetHeaderTableName("Digital_DoctosTipos")
                Dim ClavePadre As String = "FactRecibidas"
                Dim Dt As DataTable

                sql = "SELECT A.[CVE_ENC],A.[CVE_BLOQ],A.[NUM_DOC],A.[FHA_ALTA],A.[FHA_CAMBIO],A.[USUARIO],A.[ULTIMOUSR],A.[ACTUALIZADO],A.[NUMDOCPADRE],A.[BLQPADRE],A.[CONT_ENC],A.[ClavePropietario],A.[NoControl],A.[NoOrden],A.[NoRemision],A.[ClaveDocto],A.[FileFullName],A.[ClavePadre],A.[Observaciones]"
                sql &= ",A.[IsChecked] "
                sql &= ",B.Descripcion "

                sql &= ",(case when rtrim(A.[Observaciones])='' or A.[Observaciones] is NULL then CAST(0 AS BIT) else CAST(1 AS BIT) end) as HasObservaciones "

                sql &= " FROM " & table_1 & " A"
                ' This join matches on ClaveDocto only, with no parent-key condition, so a type
                ' code defined under several parent keys produces one output row per matching type
                ' row.
                sql &= " LEFT OUTER JOIN " & table_2 & " B on (b.ClaveDocto = a.ClaveDocto and b.num_doc > 0)"

                ' The fixed parent key is written into the statement as a literal.
                sql &= " WHERE a.ClavePadre = '" & ClavePadre & "'"
                sql &= " AND a.ClaveDocto = '" & sqlEscape(If(TypeDocument, String.Empty)) & "'"
                sql &= " AND a.ClaveDocto IS NOT NULL"
                sql &= " AND a.num_doc > 0"

                Dt = SqlHelper.ExecuteDatatable(sql, ConnectionString)

                Return Dt
            Catch ex As Exception
                Dim mSg As String = String.Format("CLS_DigitalDocumentsDAL.GetDigitalDocumentsList: {0}", ex.Message)
                Console.WriteLine(mSg)
                Throw New Exception(mSg)
            End Try
        End Function

        ''' <summary>
        ''' Installs or updates the SQL function dbo.fGetNumericValueString used by
        ''' GetDigitalDocumentsList, taking its script from the embedded resource. Errors are
        ''' swallowed, and with no Return statement the Integer result is always 0.
        ''' </summary>
        Public Function CreatefGetNumericValueString() As Integer
            Try
                Dim SqlLn As String
                Dim AorC As String
                ' When an object of that name already exists the script is turned into an ALTER,
                ' so the call can be repeated.
                If SqlHelper.StoreProcedureExists("fGetNumericValueString") Then
                    AorC = "ALTER FUNCTION"
                Else
                    AorC = "CREATE FUNCTION"
                End If
                ' Every occurrence of "CREATE FUNCTION" in the resource text is replaced, so the
                ' script must start with that exact text for the switch to take effect.
                SqlLn = My.Resources.fGetNumericValueString.Replace("CREATE FUNCTION", AorC)
                ' Runs against PROCNASA.[GLOBAL].CONFIG.SystemConnectionString rather than this
                ' object's ConnectionString.
                SQLDisconectedSchema.ExecuteNonQuery(SqlLn, PROCNASA.[GLOBAL].CONFIG.SystemConnectionString)
            Catch ex As Exception

            End Try
        End Function

#End Region
    End Class
End Namespace
