' Keeps digital-document records in a table whose physical name is looked up at run time from the
' book name "Digital_Documentos", and maps its rows to CLS_DigitalDocumentsInfo objects. Insert
' writes the text fields through InsertinBook and stores the returned value as the entity's Id. It
' then calls SaveFileData, which copies the file named by FileFullName from disk into the FileData
' column of that row; GetDocumentFileFromDb reads those bytes back. AttachFile stores the same
' file a second way, as an attachment record through CLS_FileAttach, and replaces any earlier
' attachment for the document. Queries are built as SQL text with string values passed through
' sqlEscape, and most methods rethrow failures as a new Exception whose message starts with the
' method name.
Imports System.IO
Imports LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues
Imports LORVAVEX.MINETRA.CoreFoundation
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer
Imports LORVAVEX.EVRERA.DataAccess
Imports System.Text
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType
Imports LORVAVEX.MINETRA.Satelites.ValidaNET.EntityObjects

Namespace DataLayer

''' <summary>
''' Data access for digital documents. It relies on the inherited ConnectionString and on the base
''' class's ExecuteNonQuery and ExecuteDatatable helpers.
''' </summary>
Public Class CLS_DigitalDocumentsDAL
    Inherits Facturak.CLS_BaseDataObject

    ''' <summary>
    ''' Book key under which the document table is registered. The methods below pass the same
    ''' literal, not this constant, to their table-name lookups, so a rename must change both.
    ''' </summary>
    Public Const BookName As String = "Digital_Documentos"

#Region "Recuperar "

    ''' <summary>
    ''' Loads one record by Id and returns only the first matching row. It returns Nothing when no
    ''' row matches.
    ''' </summary>
    Public Function GetEntityObject(ByVal Id As Int32) As EntityObjects.CLS_DigitalDocumentsInfo
        Dim Response As EntityObjects.CLS_DigitalDocumentsInfo = Nothing
        Try
            ' The book name is resolved to the real table name for each call. An empty result
            ' means the book is not registered, and the lookup fails before any query runs.
            Dim TableName As String = (New CLS_MAESTRA() With {.ConnectionString = ConnectionString}).GetHeaderTableName("Digital_Documentos")
            If String.IsNullOrEmpty(TableName) Then
                Throw New Exception(String.Format("No se encontró el libro {0}", "Digital_Documentos"))
            End If
            ' The Id is an Int32, so the WHERE clause can only hold a number.
            Dim DataTable As DataTable = SqlHelper.ExecuteDatatable(String.Format("SELECT * FROM {0} WHERE Id = {1}", TableName, Id), ConnectionString)
            If Not DataTable Is Nothing AndAlso DataTable.Rows.Count > 0 Then
                Response = Me.GetEntityObject(DataTable.Rows(0))
            End If
        Catch ex As Exception
            ' Every failure, including the missing-book case above, is rethrown with the method
            ' name wrapped around the inner message. The original exception object is not kept.
            Throw New Exception(String.Format("CLS_DigitalDocumentsDAL.GetEntityObject({0})", ex.Message))
        End Try
        Return Response
    End Function

    ''' <summary>
    ''' Maps a DataRow into a new entity. The row must contain every column read here; a missing
    ''' column throws and is rethrown with the method name as a prefix.
    ''' </summary>
    Public Function GetEntityObject(ByVal Row As DataRow) As EntityObjects.CLS_DigitalDocumentsInfo
        Dim Response As EntityObjects.CLS_DigitalDocumentsInfo = Nothing
        Try
            If Not Row Is Nothing Then
                Dim LObj As New EntityObjects.CLS_DigitalDocumentsInfo
                With LObj
                    ' Id is copied only when it is not DBNull, so a null Id keeps the entity's
                    ' default value.
                    If Not IsDBNull(Row("Id")) Then .Id = Row("Id")
                    ' String columns go through ToString.Trim. A DBNull value becomes an empty
                    ' string instead of throwing, and padding is removed, so values read back can
                    ' differ from what was stored.
                    .ClavePropietario = Row("ClavePropietario").ToString.Trim
                    .NoControl = Row("NoControl").ToString.Trim
                    .NoOrden = Row("NoOrden").ToString.Trim
                    .NoRemision = Row("NoRemision").ToString.Trim
                    .ClavePadre = Row("ClavePadre").ToString.Trim
                    .ClaveDocto = Row("ClaveDocto").ToString.Trim
                    .FileFullName = Row("FileFullName").ToString.Trim
                    .Observaciones = Row("Observaciones").ToString.Trim

                End With
                Return LObj
            Else
                ' A Nothing row is refused here. The catch below then wraps this message a second
                ' time.
                Throw New Exception("CLS_DigitalDocumentsDAL.GetEntityObject(Row): The input parameter Row can not be null.")
            End If
        Catch ex As Exception
            Dim msg As String = String.Format("CLS_DigitalDocumentsDAL.GetEntityObject({0})", ex.Message)
            Console.WriteLine(msg)
            Throw New Exception(msg)
        End Try
        Return Response
    End Function

#End Region

#Region "Consultas"

    ''' <summary>
    ''' Builds a WHERE clause from every property of Additional that differs from a freshly
    ''' constructed entity, so only fields the caller changed act as filters. The comparisons trim
    ''' both sides and ignore case, and the filters are joined with AND. Observaciones is never used
    ''' as a filter.
    ''' </summary>
    Public Function FindBy(ByVal Additional As EntityObjects.CLS_DigitalDocumentsInfo) As List(Of EntityObjects.CLS_DigitalDocumentsInfo)
        Dim Response As List(Of EntityObjects.CLS_DigitalDocumentsInfo) = Nothing
        Try
            ' A Nothing filter object is an error, not a request for all rows.
            If Not Additional Is Nothing Then
                Dim LMM As New CLS_MAESTRA() With {.ConnectionString = ConnectionString}
                ' This lookup goes through Functions.GetHeaderTableName. When it returns an empty
                ' name, no query runs and the method returns Nothing without raising an error.
                Dim LTable As String = eBOOK.DataLayer.Functions.GetHeaderTableName("Digital_Documentos")
                Dim LDataTable As DataTable = Nothing
                If Not String.IsNullOrEmpty(LTable) Then
                    ' This default instance is the baseline that each filter property is compared
                    ' against. Both its string properties and those of Additional must be
                    ' non-Nothing, or the Trim calls throw.
                    Dim LOBJ As New CLS_DigitalDocumentsInfo
                    Dim Where As New StringBuilder
                    With Additional
                        ' Id is compared as a number. A filter object whose Id equals the default
                        ' Id does not filter on Id at all.
                        If .Id <> LOBJ.Id Then
                            ' An " And" is added only when something is already in the clause, so
                            ' the first condition has no leading conjunction. The same pattern
                            ' repeats for each field below.
                            If Not String.IsNullOrEmpty(Where.ToString.Trim) Then
                                Where.Append(" And")
                            End If
                            Where.Append(String.Format(" [{0}] = {1}", "Id", .Id))
                        End If

                        If .ClavePropietario.Trim.ToUpper <> LOBJ.ClavePropietario.Trim.ToUpper Then
                            If Not String.IsNullOrEmpty(Where.ToString.Trim) Then
                                Where.Append(" And")
                            End If
                            ' The detection test trims the value, but the value written into the
                            ' SQL is the untrimmed property. A filter of "ABC " is therefore
                            ' detected as set but compared as 'ABC ' in the query.
                            Where.Append(String.Format(" [{0}] = '{1}'", "ClavePropietario", LORVAVEX.EVRERA.Funciones.sqlEscape(.ClavePropietario)))
                        End If

                        If .NoControl.Trim.ToUpper <> LOBJ.NoControl.Trim.ToUpper Then
                            If Not String.IsNullOrEmpty(Where.ToString.Trim) Then
                                Where.Append(" And")
                            End If
                            Where.Append(String.Format(" [{0}] = '{1}'", "NoControl", LORVAVEX.EVRERA.Funciones.sqlEscape(.NoControl)))
                        End If

                        If .NoOrden.Trim.ToUpper <> LOBJ.NoOrden.Trim.ToUpper Then
                            If Not String.IsNullOrEmpty(Where.ToString.Trim) Then
                                Where.Append(" And")
                            End If
                            Where.Append(String.Format(" [{0}] = '{1}'", "NoOrden", LORVAVEX.EVRERA.Funciones.sqlEscape(.NoOrden)))
                        End If

                        If .NoRemision.Trim.ToUpper <> LOBJ.NoRemision.Trim.ToUpper Then
                            If Not String.IsNullOrEmpty(Where.ToString.Trim) Then
                                Where.Append(" And")
                            End If
                            Where.Append(String.Format(" [{0}] = '{1}'", "NoRemision", LORVAVEX.EVRERA.Funciones.sqlEscape(.NoRemision)))
                        End If

                        If .ClavePadre.Trim.ToUpper <> LOBJ.ClavePadre.Trim.ToUpper Then
                            If Not String.IsNullOrEmpty(Where.ToString.Trim) Then
                                Where.Append(" And")
                            End If
                            Where.Append(String.Format(" [{0}] = '{1}'", "ClavePadre", LORVAVEX.EVRERA.Funciones.sqlEscape(.ClavePadre)))
                        End If

                        If .ClaveDocto.Trim.ToUpper <> LOBJ.ClaveDocto.Trim.ToUpper Then
                            If Not String.IsNullOrEmpty(Where.ToString.Trim) Then
                                Where.Append(" And")
                            End If
                            Where.Append(String.Format(" [{0}] = '{1}'", "ClaveDocto", LORVAVEX.EVRERA.Funciones.sqlEscape(.ClaveDocto)))
                        End If

                        If .FileFullName.Trim.ToUpper <> LOBJ.FileFullName.Trim.ToUpper Then
                            If Not String.IsNullOrEmpty(Where.ToString.Trim) Then
                                Where.Append(" And")
                            End If
                            Where.Append(String.Format(" [{0}] = '{1}'", "FileFullName", LORVAVEX.EVRERA.Funciones.sqlEscape(.FileFullName)))
                        End If
                    End With

                    ' The final " 1 = 1" makes the clause valid even when no field was set, in
                    ' which case every row is returned. For example, with NoControl "A1" and
                    ' ClaveDocto "FAC" set, the clause is " [NoControl] = 'A1' And [ClaveDocto] =
                    ' 'FAC' And 1 = 1".
                    If Not String.IsNullOrEmpty(Where.ToString) Then
                        Where.Append(" And")
                    End If
                    Where.Append(" 1 = 1")
                    ' Results are ordered by Id, so the list follows the table's Id order.
                    LDataTable = SqlHelper.ExecuteDatatable(String.Format("SELECT * FROM {0} WHERE {1} Order By {2}", LTable, Where.ToString, "Id"), ConnectionString)

                    ' When nothing matches, Response stays Nothing rather than becoming an empty
                    ' list, so callers must check for Nothing.
                    If Not LDataTable Is Nothing AndAlso LDataTable.Rows.Count > 0 Then
                        Dim LOFs As New List(Of EntityObjects.CLS_DigitalDocumentsInfo)
                        Dim LDR As DataRow
                        For Each LDR In LDataTable.Rows
                            LOFs.Add(Me.GetEntityObject(LDR))
                        Next
                        Response = LOFs
                    End If
                End If
            Else
                Throw New Exception("CLS_DigitalDocumentsDAL. FindBy(ByVal Additional As Datos_ADDINFO) ")
            End If
        Catch ex As Exception
            Dim msg As String = String.Format("CLS_DigitalDocumentsDAL. FindBy(ByVal Additional As Datos_ADDINFO) -> {0}", ex.Message)
            Console.WriteLine(msg)
            Throw New Exception(msg)
        End Try
        Return Response
    End Function

#End Region

#Region "Salvar"

    ''' <summary>
    ''' Inserts a new record, writes the returned value into DocumentInfo.Id, and then loads the
    ''' file's bytes. The Id must be set before SaveFileData runs, because that method's UPDATE
    ''' targets the row by Id.
    ''' </summary>
    Public Function Insert(ByVal DocumentInfo As EntityObjects.CLS_DigitalDocumentsInfo) As Integer
        Dim Response As Integer
        Dim LFieldValues As New List(Of LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues)
        Try
            If Not DocumentInfo Is Nothing Then
                With DocumentInfo
                    'Id sin campos obligatorios
                    LFieldValues.Add(New Common.DataLayer.CLS_FieldValues("ClavePropietario", .ClavePropietario, eBOOK.DataLayer.ModEnums.FieldType.String))
                    ' Id is left out so the book assigns it. Observaciones is not written either;
                    ' comments reach the table only through AddComment.
                    LFieldValues.Add(New Common.DataLayer.CLS_FieldValues("NoControl", .NoControl, eBOOK.DataLayer.ModEnums.FieldType.Text))
                    LFieldValues.Add(New Common.DataLayer.CLS_FieldValues("NoOrden", .NoOrden, eBOOK.DataLayer.ModEnums.FieldType.Text))
                    LFieldValues.Add(New Common.DataLayer.CLS_FieldValues("NoRemision", .NoRemision, eBOOK.DataLayer.ModEnums.FieldType.Text))
                    LFieldValues.Add(New Common.DataLayer.CLS_FieldValues("ClavePadre", .ClavePadre, eBOOK.DataLayer.ModEnums.FieldType.String))
                    LFieldValues.Add(New Common.DataLayer.CLS_FieldValues("ClaveDocto", .ClaveDocto, eBOOK.DataLayer.ModEnums.FieldType.String))
                    LFieldValues.Add(New Common.DataLayer.CLS_FieldValues("FileFullName", .FileFullName, eBOOK.DataLayer.ModEnums.FieldType.Text))
                End With

                ' The value from InsertinBook is both the method's result and the Id used for the
                ' file upload. Nothing is passed for the third argument, as in Update.
                Response = eBOOK.DataLayer.Functions.InsertinBook("Digital_Documentos", LFieldValues, Nothing, ConnectionString)
                DocumentInfo.Id = Response
                ' If the file upload throws, the row has already been inserted. The error still
                ' reaches the caller, wrapped with the Insert message.
                Me.SaveFileData(DocumentInfo)
            Else
                Throw New Exception("CLS_DigitalDocumentsDAL.Insert(ByVal DocumentInfo As Documentos): The input parameter Additional can not be null.")
            End If
        Catch ex As Exception
            Dim msg As String = String.Format("CLS_DigitalDocumentsDAL.Insert(ByVal DocumentInfo As Documentos) As Integer -> {0}", ex.Message)
            Console.WriteLine(msg)
            Throw New Exception(msg)
        End Try
        Return Response

    End Function

    ''' <summary>
    ''' Rewrites every mapped column of the row identified by Additional.Id and returns what
    ''' UpdateinBook returns. Observaciones is not in the list, so stored comments are left
    ''' unchanged.
    ''' </summary>
    Public Function Update(ByVal Additional As EntityObjects.CLS_DigitalDocumentsInfo) As Integer
        Dim Response As Integer
        Try
            If Not Additional Is Nothing Then
                With Additional
                    Dim LFieldValues As New List(Of LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues)
                    'Id sin campos obligatorios
                    LFieldValues.Add(New Common.DataLayer.CLS_FieldValues("Id", .Id, eBOOK.DataLayer.ModEnums.FieldType.Numeric))
                    LFieldValues.Add(New Common.DataLayer.CLS_FieldValues("ClavePropietario", .ClavePropietario, eBOOK.DataLayer.ModEnums.FieldType.String))
                    LFieldValues.Add(New Common.DataLayer.CLS_FieldValues("NoControl", .NoControl, eBOOK.DataLayer.ModEnums.FieldType.Text))
                    LFieldValues.Add(New Common.DataLayer.CLS_FieldValues("NoOrden", .NoOrden, eBOOK.DataLayer.ModEnums.FieldType.Text))
                    LFieldValues.Add(New Common.DataLayer.CLS_FieldValues("NoRemision", .NoRemision, eBOOK.DataLayer.ModEnums.FieldType.Text))
                    LFieldValues.Add(New Common.DataLayer.CLS_FieldValues("ClavePadre", .ClavePadre, eBOOK.DataLayer.ModEnums.FieldType.String))
                    LFieldValues.Add(New Common.DataLayer.CLS_FieldValues("ClaveDocto", .ClaveDocto, eBOOK.DataLayer.ModEnums.FieldType.String))
                    LFieldValues.Add(New Common.DataLayer.CLS_FieldValues("FileFullName", .FileFullName, eBOOK.DataLayer.ModEnums.FieldType.Text))
                    Response = eBOOK.DataLayer.Functions.UpdateinBook("Digital_Documentos", LFieldValues, Nothing, .Id, ConnectionString)
                End With
            Else
                Throw New Exception("CLS_DigitalDocumentsDAL.Insert(ByVal DocumentInfo As Documentos): The input parameter Additional can not be null.")
            End If
        Catch ex As Exception
            Dim msg As String = String.Format("CLS_DigitalDocumentsDAL.Update(ByVal Additional As Documentos) -> {0}", ex.Message)
            Console.WriteLine(msg)
            Throw New Exception(msg)
        End Try
        Return Response
    End Function

    ''' <summary>
    ''' Copies the whole file named by FileFullName into the FileData column of the row with
    ''' DocumentInfo.Id. Nothing happens when the name is empty or the file does not exist on this
    ''' machine.
    ''' </summary>
    Private Function SaveFileData(DocumentInfo As EntityObjects.CLS_DigitalDocumentsInfo) As Integer
        ' And evaluates both operands. File.Exists returns False for an empty string, so the
        ' outcome is the same as a short-circuit test.
        If DocumentInfo.FileFullName <> String.Empty And System.IO.File.Exists(DocumentInfo.FileFullName) Then
            Dim TableNAme As String = (New CLS_MAESTRA() With {.ConnectionString = ConnectionString}).GetHeaderTableName("Digital_Documentos")

            Dim FileStream As FileStream = New FileStream(DocumentInfo.FileFullName, FileMode.Open, FileAccess.Read)
            ' The buffer is sized from the stream length, and CInt throws OverflowException for
            ' files longer than Int32.MaxValue bytes.
            Dim buffer As Byte() = New Byte(CInt(FileStream.Length) - 1) {}
            FileStream.Read(buffer, 0, buffer.Length)
            FileStream.Close()

            ' The bytes travel as the @FileData parameter, not as text in the SQL. Only the table
            ' name and the numeric Id are formatted into the command.
            Dim CommandText As String = String.Format("UPDATE {0} SET {1} = @FileData WHERE Id = {2}", TableNAme, "FileData", DocumentInfo.Id.ToString())
            Dim ParameterNames As String() = New String() {"@FileData"}
            Dim ParameterValues As Object() = New Object() {buffer}
            ExecuteNonQuery(CommandText, ParameterNames, ParameterValues)
        End If
    End Function

    ''' <summary>
    ''' Deletes the row by Id and returns whatever the base ExecuteNonQuery returns. Stored file
    ''' bytes go with the row, but any attachment made by AttachFile is kept in a separate store and
    ''' is not touched here.
    ''' </summary>
    Public Function Delete(ByVal DocumentInfo As EntityObjects.CLS_DigitalDocumentsInfo) As Integer
        Dim Response As Integer
        Try
            Dim TableName As String = (New CLS_MAESTRA() With {.ConnectionString = ConnectionString}).GetHeaderTableName("Digital_Documentos")
            ' A Nothing DocumentInfo fails here with a NullReferenceException, which is rethrown
            ' with the Delete prefix.
            Dim CommandText As String = String.Format("Delete From {0} Where Id = {1}", TableName, DocumentInfo.Id)
            Response = ExecuteNonQuery(CommandText, Nothing, Nothing)
        Catch ex As Exception
            Throw New Exception(String.Format("CLS_DigitalDocumentsDAL.Delete({0})", ex.Message))
        End Try
        Return Response
    End Function

    ''' <summary>
    ''' Appends the trimmed Observaciones text of the entity to the stored value in the
    ''' Observaciones column. It does not replace the stored text. No return type is declared, so
    ''' the result is an Object holding the base ExecuteNonQuery value.
    ''' </summary>
    Public Function AddComment(ByVal DocumentInfo As EntityObjects.CLS_DigitalDocumentsInfo)
        Dim Response
        Try
            Dim TableName As String = (New CLS_MAESTRA() With {.ConnectionString = ConnectionString}).GetHeaderTableName("Digital_Documentos")
            ' No separator is inserted between old and new text. A stored "Revisado" plus a new
            ' "OK" becomes "RevisadoOK", so callers that want spacing must include it in
            ' Observaciones.
            Dim CommandText As String = String.Format("UPDATE {0} SET Observaciones = Concat(Observaciones,'{2}')  Where Id = {1}", TableName, DocumentInfo.Id, LORVAVEX.EVRERA.Funciones.sqlEscape(DocumentInfo.Observaciones.Trim))
            Response = ExecuteNonQuery(CommandText, Nothing, Nothing)
        Catch ex As Exception
            Throw New Exception(String.Format("CLS_DigitalDocumentsDAL.AddComment({0})", ex.Message))
        End Try
        Return Response
    End Function


    ''' <summary>
    ''' Stores the document's file as an attachment keyed by the program name and the document Id.
    ''' It returns the document Id when the save result is 0 or greater. It returns 0 when the Id is
    ''' not positive, the file name is blank, or the file does not exist.
    ''' </summary>
    Public Function AttachFile(DigitalDocumentsInfo As EntityObjects.CLS_DigitalDocumentsInfo) As Integer
        Dim Response As Integer
        Dim FileAttachInfo As CoreFoundation.eBook.EntityObjects.CLS_FileAttachInfo = New CoreFoundation.eBook.EntityObjects.CLS_FileAttachInfo
        Dim FileAttachObject As System.IO.FileStream
        Dim FileList As List(Of CoreFoundation.eBook.EntityObjects.CLS_FileAttachInfo)
        Dim BM As New CoreFoundation.eBook.BusinessLayer.CLS_FileAttach

        Try
            ' The attachment key uses "Documentos_Digitales", which is not the same string as the
            ' book name. Lookups of these attachments elsewhere must use this exact value.
            Dim Program As String = "Documentos_Digitales"
            Dim oId As Integer = DigitalDocumentsInfo.Id
            Dim AttachFileName As String = DigitalDocumentsInfo.FileFullName
            If oId > 0 Then
                If Not String.IsNullOrEmpty(AttachFileName.Trim) Then
                    Dim LAFI = New FileInfo(AttachFileName.Trim)
                    If LAFI.Exists Then
                        Dim LId As Integer = 0
                        FileList = New List(Of CoreFoundation.eBook.EntityObjects.CLS_FileAttachInfo)
                        FileAttachInfo.IdSec = oId
                        FileAttachInfo.ProgramSec = Program
                        ' Finds earlier attachments for this document. Only the first match is
                        ' used; any further matches are neither deleted nor replaced.
                        FileList = BM.SimpleHelpFindBy(FileAttachInfo)

                        If FileList IsNot Nothing AndAlso FileList.Count > 0 Then
                            If FileList(0).Id > 0 Then
                                LId = FileList(0).Id
                            End If
                        End If

                        FileAttachObject = New System.IO.FileStream(LAFI.FullName, FileMode.OpenOrCreate, FileAccess.Read)
                        ' The whole file is read into memory, and its length is then checked
                        ' against the 3145728-byte limit. A larger file closes the stream and
                        ' throws, which the catch below wraps.
                        Dim MMImage As Byte() = New Byte(CInt(FileAttachObject.Length) - 1) {}
                        FileAttachObject.Read(MMImage, 0, FileAttachObject.Length)
                        If FileAttachObject.Length > 3145728 Then FileAttachObject.Close() : Throw New Exception("Tamaño de archivo mayor al permitido")
                        FileAttachInfo.FileName = LAFI.Name
                        FileAttachInfo.FileData = MMImage
                        ' ContentType receives the file extension with its leading dot, for
                        ' example ".pdf", not a MIME type.
                        FileAttachInfo.ContentType = LAFI.Extension
                        FileAttachInfo.AttachDate = Now
                        FileAttachObject.Close()

                        Dim NewId As Integer = 0

                        ' An existing attachment is deleted before the new one is saved. The net
                        ' effect is a replacement that keeps at most one attachment per document
                        ' through this method.
                        If LId > 0 Then
                            BM.Delete(LId)
                            NewId = BM.Save(FileAttachInfo)

                        Else
                            NewId = BM.Save(FileAttachInfo)
                        End If

                        ' Success is judged only by Save returning a value of 0 or more. A
                        ' negative result leaves Response at 0.
                        If NewId >= 0 Then
                            Response = oId
                        End If
                    End If
                End If
            End If

        Catch ex As Exception
            Dim msg As String = String.Format("CLS_DigitalDocumentsDAL.AttachFile -> {0}", ex.Message)
            Console.WriteLine(msg)
            Throw New Exception(msg)
        End Try
        Return Response
    End Function


#End Region

#Region "Obtencion de Documentos digitales por Clave Propietario, Numero de Control y Clave padre"

    ''' <summary>
    ''' Lists a document's files for one owner, control number and parent key, with the
    ''' document-type name added as NombreDocumento. A row is returned only when the type exists and
    ''' a parent record with Old = 0 has a detail row whose ClaveDocto equals the parent key.
    ''' </summary>
    Public Function GetDigitalDocumentsList(ClavePropietario As String, NoControl As String, ClavePadre As String) As DataTable
        Dim LQRY As String
        Dim Response As DataTable
        Try
            Dim MMaestra As New CLS_MAESTRA With {.ConnectionString = ConnectionString}
            Dim TabDigDoc As String = Functions.GetHeaderTableName("Digital_Documentos")
            Dim TableTipoDocto As String = Functions.GetHeaderTableName("TiposDeDocumento")
            Dim TabPadre As String = Functions.GetHeaderTableName("ControDesp")
            ' The detail table is used under this fixed name. Unlike the other tables, it is not
            ' resolved through the book lookup.
            Const TabDetPadre As String = "ControDespG"

            LQRY = ""
            LQRY += "Select"
            LQRY += vbCrLf & "DigDoc.*"
            LQRY += vbCrLf & "From "
            LQRY += vbCrLf & "(Select" & vbCrLf & "Doc.*" & vbCrLf & ",Tipos.NombreDocumento" & vbCrLf & "From " & vbCrLf & "[" & TabDigDoc & "] Doc"
            ' The ClavePadre condition appears both in the join and in the WHERE clause. Both
            ' conditions filter the same column to the same value.
            LQRY += vbCrLf & "inner join [" & TableTipoDocto & "] Tipos On Tipos.[Clave] = Doc.[ClaveDocto] and Doc.[ClavePadre] = '" & LORVAVEX.EVRERA.Funciones.sqlEscape(ClavePadre) & "'"
            ' Only parent rows with Old = 0 take part. Documents whose owner and control number
            ' match only records with another Old value are left out. If several detail rows
            ' match, the document appears once for each match.
            LQRY += vbCrLf & "inner join [" & TabPadre & "] Padre on Padre.ClavePropietario = Doc.ClavePropietario and Padre.NoControl = Doc.NoControl and Padre.Old = 0" & vbCrLf & "inner join [" & TabDetPadre & "] PadG on PadG.Id = Padre.Id and PadG.ClaveDocto = Doc.ClavePadre"
            LQRY += vbCrLf & "Where Doc.ClavePropietario = '" & LORVAVEX.EVRERA.Funciones.sqlEscape(ClavePropietario) & "'"
            LQRY += " and Doc.NoControl = '" & LORVAVEX.EVRERA.Funciones.sqlEscape(NoControl) & "'"
            LQRY += " and Doc.ClavePadre = '" & LORVAVEX.EVRERA.Funciones.sqlEscape(ClavePadre) & "'"
            LQRY += vbCrLf & ") DigDoc"
            LQRY += vbCrLf & "Order By DigDoc.Id"

            ' The result is returned as a raw DataTable. Rows are not mapped to entities, so
            ' callers read columns by name, including NombreDocumento.
            Response = SqlHelper.ExecuteDatatable(LQRY, ConnectionString)
        Catch ex As Exception
            Dim msg As String = String.Format("GetDigitalDocumentsList -> {0}", ex.Message)
            Console.WriteLine(msg)
            Throw New Exception(msg)
        End Try
        Return Response
    End Function

    ''' <summary>
    ''' Same shape as GetDigitalDocumentsList but without the parent-record joins. The second
    ''' argument is compared with the NoOrden column, so callers pass an order number here despite
    ''' the parameter name.
    ''' </summary>
    Public Function GetDigitalDocumentListByTypeDoc(ClavePropietario As String, NoControl As String, ClavePadre As String) As DataTable
        Dim LQRY As String
        Dim Response As DataTable
        Try
            Dim MMaestra As New CLS_MAESTRA With {.ConnectionString = ConnectionString}
            Dim TabDigDoc As String = Functions.GetHeaderTableName("Digital_Documentos")
            Dim TableTipoDocto As String = Functions.GetHeaderTableName("TiposDeDocumento")

            LQRY = ""
            LQRY += "Select"
            LQRY += vbCrLf & "DigDoc.*"
            LQRY += vbCrLf & "From"
            LQRY += vbCrLf & "(Select" & vbCrLf & "Doc.*" & vbCrLf & ",Tipos.NombreDocumento" & vbCrLf & "From " & vbCrLf & "[" & TabDigDoc & "] Doc"
            LQRY += vbCrLf & "inner join [" & TableTipoDocto & "] Tipos On Tipos.[Clave] = Doc.[ClaveDocto] and Doc.[ClavePadre] = '" & LORVAVEX.EVRERA.Funciones.sqlEscape(ClavePadre) & "'"
            LQRY += vbCrLf & "Where Doc.ClavePropietario = '" & LORVAVEX.EVRERA.Funciones.sqlEscape(ClavePropietario) & "'"
            LQRY += " and Doc.NoOrden = '" & LORVAVEX.EVRERA.Funciones.sqlEscape(NoControl) & "'"
            LQRY += " and Doc.ClavePadre = '" & LORVAVEX.EVRERA.Funciones.sqlEscape(ClavePadre) & "'"
            LQRY += vbCrLf & ") DigDoc"
            LQRY += vbCrLf & "Order By DigDoc.Id"

            Response = SqlHelper.ExecuteDatatable(LQRY, ConnectionString)
        Catch ex As Exception
            ' The message prefix names GetDigitalDocumentsList, so errors from this method and
            ' from that one look the same in the log.
            Dim msg As String = String.Format("GetDigitalDocumentsList -> {0}", ex.Message)
            Console.WriteLine(msg)
            Throw New Exception(msg)
        End Try
        Return Response
    End Function

    ''' <summary>
    ''' Returns the stored FileData bytes for DocumentInfo.Id. It returns Nothing when the row does
    ''' not exist or the column is DBNull, for example when Insert found no file to upload.
    ''' </summary>
    Public Function GetDocumentFileFromDb(DocumentInfo As EntityObjects.CLS_DigitalDocumentsInfo) As Byte()
        Dim Response As Byte() = Nothing
        Dim FieldName As String
        Dim DataTable As DataTable
        Try
            Dim TableNAme As String = (New CLS_MAESTRA() With {.ConnectionString = ConnectionString}).GetHeaderTableName("Digital_Documentos")
            FieldName = "FileData"

            Dim MMData As Byte()
            Dim LandRecord As String = String.Format("Select {0} from {1} where Id = {2}", FieldName, TableNAme, DocumentInfo.Id)
            ' This read uses the base class's ExecuteDatatable, not SqlHelper, with no parameters.
            DataTable = ExecuteDatatable(LandRecord, Nothing, Nothing)

            If DataTable.Rows.Count > 0 AndAlso Not IsDBNull(DataTable.Rows(0).Item(FieldName)) Then
                ' Assigning the column to a Byte() depends on FileData coming back as a byte
                ' array. Any other type throws here and goes to the outer catch.
                MMData = DataTable.Rows(0).Item(FieldName)

                If Not MMData Is Nothing Then
                    Try
                        Response = MMData
                    Catch
                    End Try
                End If
            End If

        Catch ex As Exception
            ' The exception is thrown again as it is, not wrapped with the method name as in the
            ' other methods.
            Throw ex
        End Try
        Return Response
    End Function



#End Region

    ''' <summary>
    ''' Lists all documents of one document type across every owner, with the type name added. The
    ''' isnull test leaves out rows whose ClaveDocto is NULL, and the inner join drops rows whose
    ''' type is missing from TiposDeDocumento.
    ''' </summary>
    Public Function GetDigitalDocumentListByTypeDoc(TypeDocument As String) As DataTable
        Dim LQRY As String
        Dim Response As DataTable
        Try
            Dim MMaestra As New CLS_MAESTRA With {.ConnectionString = ConnectionString}
            Dim TabDigDoc As String = Functions.GetHeaderTableName("Digital_Documentos")
            Dim TableTipoDocto As String = Functions.GetHeaderTableName("TiposDeDocumento")
            Dim EmptyKey As String = ""

            LQRY = "Select" & vbCrLf & "DigDoc.*" & vbCrLf & "From "
            LQRY += vbCrLf & "(Select" & vbCrLf & "Doc.*" & vbCrLf & ",Tipos.NombreDocumento" & vbCrLf & "From " & vbCrLf & "[" & TabDigDoc & "] Doc"
            LQRY += vbCrLf & "inner join [" & TableTipoDocto & "] Tipos On Tipos.[Clave] = Doc.[ClaveDocto]"
            LQRY += vbCrLf & "Where isnull(Doc.ClaveDocto, '') <> '" & EmptyKey & "'"
            LQRY += " and Doc.ClaveDocto = '" & LORVAVEX.EVRERA.Funciones.sqlEscape(TypeDocument) & "'"
            LQRY += vbCrLf & ") DigDoc"
            LQRY += vbCrLf & "Order By DigDoc.Id"

            Response = SqlHelper.ExecuteDatatable(LQRY, ConnectionString)
        Catch ex As Exception
            Dim msg As String = String.Format("GetDigitalDocumentsList -> {0}", ex.Message)
            Console.WriteLine(msg)
            Throw New Exception(msg)
        End Try
        Return Response
    End Function


    ''' <summary>
    ''' Creates or replaces the fGetNumericValueString database object from the embedded resource
    ''' script. It first checks whether the object exists and then runs the script as CREATE or
    ''' ALTER.
    ''' </summary>
    Public Function CreatefGetNumericValueString() As Integer
        Try
            Dim SummaryScript As String
            Dim SummaryNode As String
            If SqlHelper.StoreProcedureExists("fGetNumericValueString") Then
                SummaryNode = "ALTER"
            Else
                SummaryNode = "CREATE"
            End If
            ' Replace changes every occurrence of the text CREATE in the resource script, not only
            ' the first keyword.
            SummaryScript = My.Resources.fGetNumericValueString.Replace("CREATE", SummaryNode)
            ' The script runs against the system connection string from the global configuration,
            ' not this object's ConnectionString. Any error is swallowed by the empty Catch, so a
            ' failure leaves no trace.
            SqlHelper.ExecuteNonQuery(SummaryScript, PROCNASA.GLOBAL.CONFIG.SystemConnectionString)
        Catch : End Try
    End Function


End Class


End Namespace
