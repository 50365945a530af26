' Shared helpers for the book storage that the rest of the program builds on, plus small text and
' licensing utilities. One group finds a book's header table, id or empty schema, and CreateBook
' and CreateBookOnlyWithFixedFields register new books and their templates, while
' CheckFieldinTemplate adds missing fields to a template. VerifyDataBase makes sure each book the
' satellite needs exists with its fields. GetSinfConnectionString fills the module-level globals
' gGeneralConfig, gSinfConnectionString and gGuardataConnectionString once and reuses them.
' GetProjectConnectionString, GetSatelliteAlert and AlterColumnVarchar work against a chosen or
' the system connection. CreateKey and IsGoodKey derive and compare a per-user key.
Imports System.IO
Imports LORVAVEX.MINETRA.Satelites.Facturak.Winforms
Imports LORVAVEX.MINETRA.Satelites.Facturak.DataLayer
Imports LORVAVEX.MINETRA.CoreFoundation.Chk_Net.EntityObjects
Imports LORVAVEX.MINETRA.CoreFoundation.Chk_Net.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer
Imports LORVAVEX.EVRERA.DataAccess
Imports LORVAVEX.MINETRA.CoreFoundation.Common.EntityObjects

Public Module MOD_Funciones
    ' Constants this class reads whose declarations the first commit lacks (each named for what it holds).
    Private Const WITH_UPDATE_CLAUSE As String = "WITH_UPDATE_CLAUSE"
    ''' <summary>The hub's configuration book (the one CLS_ConcentradorDAO reads).</summary>
    Public Const BookConcentrador As String = DataLayer.Interfaces.CLS_ConcentradorDAO.BookName

    ''' <summary>
    ''' Finds the header table of a book by its name: it looks for a table that owns the
    ''' TRG_CTL_BOOKS_UPDATE trigger and whose name starts with "DATA0" followed by the book text.
    ''' It returns the first such table name, trimmed, or an empty string when the name is blank,
    ''' the query gives no table or no row matches. Errors from the query are rethrown.
    ''' </summary>
    Public Function GetHeaderTableNameConcentrador(ByVal BookName As String, ByVal conString As String) As String

        Try

            If BookName Is Nothing OrElse BookName.Trim = String.Empty Then
                Return String.Empty
            End If

            ' Single quotes in the book text are doubled so they stay inside the LIKE literal. The
            ' pattern is a prefix match, so book "12" also matches a table named DATA0123..., and
            ' then only the first row returned is used.
            Dim Query As String = String.Format("SELECT name FROM sysobjects WHERE id IN (SELECT parent_obj FROM sysobjects WHERE xtype = 'TR' AND OBJECT_NAME(id) = 'TRG_CTL_BOOKS_UPDATE') AND OBJECT_NAME(parent_obj) LIKE 'DATA0{0}%'", BookName.Replace("'", "''"))

            Dim autb As New CLS_BaseDataObject
            Dim HeaderDataTable As DataTable = PROCNASA.DataAccess.SqlHelper.ExecuteDatatable(Query, conString)

            If HeaderDataTable Is Nothing Then Return String.Empty
            If HeaderDataTable.Rows.Count > 0 Then Return HeaderDataTable.Rows(0)("name").ToString.Trim

            Return String.Empty

        Catch ex As Exception
            Throw ex
        End Try

    End Function

    ''' <summary>
    ''' Same lookup as the name overload, keyed by the numeric book id. Ids of zero or below skip
    ''' the query and return an empty string. Example: id 7 builds the pattern 'DATA07%'.
    ''' </summary>
    Public Function GetHeaderTableNameConcentrador(ByVal BookId As Integer, ByVal conString As String) As String

        Try

            If BookId > 0 Then
                Dim Query As String = String.Format("SELECT name FROM sysobjects WHERE id IN (SELECT parent_obj FROM sysobjects WHERE xtype = 'TR' AND OBJECT_NAME(id) = 'TRG_CTL_BOOKS_UPDATE') AND OBJECT_NAME(parent_obj) LIKE 'DATA0{0}%'", BookId.ToString)

                Dim HeaderDataTable As DataTable = PROCNASA.DataAccess.SqlHelper.ExecuteDatatable(Query, conString)

                If HeaderDataTable Is Nothing Then Return String.Empty
                If HeaderDataTable.Rows.Count > 0 Then Return HeaderDataTable.Rows(0)("name").ToString.Trim
            End If

            Return String.Empty

        Catch ex As Exception
            Throw ex
        End Try

    End Function


    ''' <summary>
    ''' Retrieve Header Table Schema
    ''' </summary>
    ''' <param name="BookName"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetHeaderTableSchema(ByVal BookName As String) As DataTable

        ' Gets an empty table that carries the header table's columns plus an extra string column
        ' VALUE, so callers can read column names and types and hold a value per column. It
        ' returns Nothing when the book name is blank or CLS_MAESTRA resolves no header table.
        Try
            Dim HeaderSchemaDataTable As DataTable = Nothing
            Dim HeaderTableName As String = Nothing

            If BookName Is Nothing OrElse BookName.Trim = String.Empty Then
                Return Nothing
            End If


            Dim objMaestra As New CLS_MAESTRA

            HeaderTableName = objMaestra.GetHeaderTableName(BookName)

            If HeaderTableName Is Nothing OrElse String.IsNullOrEmpty(HeaderTableName.Trim) Then
                Return Nothing
            End If

            ' WHERE 1=2 matches no row, so only the column layout comes back. This query always
            ' runs on the system connection string, whatever database the book name belongs to.
            HeaderSchemaDataTable = PROCNASA.DataAccess.SqlHelper.ExecuteDatatable(String.Format("SELECT *, '' as VALUE FROM {0} WHERE 1=2", HeaderTableName), PROCNASA.GLOBAL.CONFIG.SystemConnectionString)

            Return HeaderSchemaDataTable

        Catch ex As Exception
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' Detail-table counterpart of GetHeaderTableSchema: the same empty result with a VALUE column,
    ''' built from the table that CLS_MAESTRA.GetDetailTableName gives. It returns Nothing on a
    ''' blank book name or an unresolved table.
    ''' </summary>
    Public Function GetDetailsTableSchema(ByVal BookName As String) As DataTable

        Try
            Dim DetailsSchemaDataTable As DataTable = Nothing
            Dim DetailTableName As String = Nothing
            Dim Query As String = Nothing

            If BookName Is Nothing OrElse BookName.Trim = String.Empty Then
                Return Nothing
            End If

            Dim objMaestra As New CLS_MAESTRA

            DetailTableName = objMaestra.GetDetailTableName(BookName)

            If DetailTableName Is Nothing OrElse String.IsNullOrEmpty(DetailTableName.Trim) Then
                Return Nothing
            End If

            Query = String.Format("SELECT *, '' as VALUE FROM {0} WHERE 1=2", DetailTableName)
            Dim baseDAO As New CLS_BaseDataObject
            ' Unlike the header version, this goes through CLS_BaseDataObject with no parameters
            ' and no transaction, so the connection used is whatever that object picks.
            DetailsSchemaDataTable = baseDAO.ExecuteDatatable(Query, Nothing, Nothing)

            Return DetailsSchemaDataTable

        Catch ex As Exception
            Throw ex
        End Try
    End Function


    ''' <summary>
    ''' GetBookId
    ''' </summary>
    ''' <param name="BookName"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetBookIdConcentrador(ByVal BookName As String, ByVal conString As String) As Integer

        ' Looks up the book's ID in CTL_BOOKS by exact DESCRIPTION on the given connection.
        ' Because the function returns Integer, each Return Nothing yields 0, so 0 means a blank
        ' name or no match. The first row's ID is returned as text and converted to Integer on
        ' return.
        Try

            If BookName Is Nothing OrElse BookName.Trim = String.Empty Then
                Return Nothing
            End If

            ' Quotes in the name are doubled to keep the description inside the SQL literal.
            Dim Query As String = String.Format("SELECT ID FROM CTL_BOOKS WHERE DESCRIPTION='{0}' ", BookName.Replace("'", "''"))
            Dim BookId As DataTable = PROCNASA.DataAccess.SqlHelper.ExecuteDatatable(Query, conString)

            If BookId Is Nothing Then Return Nothing

            If BookId.Rows.Count > 0 Then Return BookId.Rows(0)("ID").ToString.Trim

            Return Nothing

        Catch ex As Exception
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' Adds one field to a book template unless a field with the same Nombre already exists under
    ''' that template's Cve_Doc. Text, date and yes/no fields go to CLS_DOC_GRL01, numbers to
    ''' CLS_Doc_Num03, and the Clave case does nothing. It returns the Insert result, 0 when the
    ''' field already existed or the type is Clave, and -1 after writing the error to the console.
    ''' </summary>
    Public Function CheckFieldinTemplate(ByVal nField As Integer, ByVal FieldType As FieldType, ByVal FieldName As String, ByVal TemplateId As Integer, ByVal Documentation As String, ByVal Length As Integer) As Integer

        Dim iSee As Integer = 0

        Try

            ' Every branch places the field by its position: Coord_Y is 20 per field and Idx_Tab
            ' is 4 per field. Example: nField 3 gives Coord_Y 60 and Idx_Tab 12, so fields stack
            ' in call order.
            Select Case FieldType
                Case Facturak.FieldType.Texto

                    'Search if template id already has the field to avoid duplicates 
                    Dim FieldTextoSearch As New CLS_DOC_GRL01()
                    FieldTextoSearch.Nombre = FieldName
                    FieldTextoSearch.Cve_Doc = TemplateId

                    Dim FieldsTextoFound As CLS_DOC_GRL01() = CLS_DOC_GRL01.SimpleHelp_FindBy(FieldTextoSearch)

                    If FieldsTextoFound Is Nothing OrElse FieldsTextoFound.Length = 0 Then

                        'Creates a new field in the the book template
                        Dim aSigma1 As New CLS_DOC_GRL01

                        With aSigma1
                            .Coord_Y = 20 * nField
                            .Cve_Doc = TemplateId
                            .Dato_Gen = FieldName
                            .Documentacion = Documentation
                            .Idx_Tab = 4 * nField
                            .Longitud = Length
                            .Nombre = FieldName
                            .O_Dato = "1"
                            .Plantilla = TemplateId
                            ' FieldName fills both the label (Dato_Gen) and the key (Nombre) in
                            ' this overload. O_Dato is fixed to "1" here.
                            .Tipo_Sec = "E"

                            iSee = .Insert()
                        End With

                    End If

                Case Facturak.FieldType.Fecha

                    'Search if template id already has the field to avoid duplicates 
                    Dim FieldDateSearch As New CLS_DOC_GRL01()
                    FieldDateSearch.Nombre = FieldName
                    FieldDateSearch.Cve_Doc = TemplateId

                    Dim FieldsDateFound As CLS_DOC_GRL01() = CLS_DOC_GRL01.SimpleHelp_FindBy(FieldDateSearch)

                    If FieldsDateFound Is Nothing OrElse FieldsDateFound.Length = 0 Then

                        'Creates a new field in the the book template
                        Dim aSigma2 As New CLS_DOC_GRL01

                        With aSigma2
                            .Coord_Y = 20 * nField
                            .Cve_Doc = TemplateId
                            .Dato_Gen = FieldName
                            .Documentacion = Documentation
                            .Idx_Tab = 4 * nField
                            .Longitud = Length
                            .Nombre = FieldName
                            .O_Dato = "1"
                            ' F_Obs "1" is the one property that marks this entry apart from a
                            ' text field, which otherwise gets the same values.
                            .F_Obs = "1"
                            .Plantilla = TemplateId
                            .Tipo_Sec = "E"

                            iSee = .Insert()
                        End With

                    End If

                Case Facturak.FieldType.SINO

                    'Search if template id already has the field to avoid duplicates 
                    Dim FieldSiNoSearch As New CLS_DOC_GRL01()
                    FieldSiNoSearch.Nombre = FieldName
                    FieldSiNoSearch.Cve_Doc = TemplateId

                    Dim FieldsSiNoFound As CLS_DOC_GRL01() = CLS_DOC_GRL01.SimpleHelp_FindBy(FieldSiNoSearch)

                    If FieldsSiNoFound Is Nothing OrElse FieldsSiNoFound.Length = 0 Then

                        'Creates a new field in the the book template
                        Dim aSigma1 As New CLS_DOC_GRL01

                        With aSigma1
                            .Coord_Y = 20 * nField
                            .Cve_Doc = TemplateId
                            .Dato_Gen = FieldName
                            .Documentacion = Documentation
                            ' This branch sets F_Obs to "3". It also returns the Insert result
                            ' directly instead of going through iSee.
                            .F_Obs = "3"
                            .Idx_Tab = 4 * nField
                            .Longitud = Length
                            .Nombre = FieldName
                            .O_Dato = "1"
                            .Plantilla = TemplateId
                            .Tipo_Sec = "E"

                            Return .Insert()

                        End With

                    End If

                Case Facturak.FieldType.Numero

                    'Search if template id already has the field to avoid duplicates 
                    Dim FieldNoSearch As New CLS_Doc_Num03()
                    FieldNoSearch.Nombre = FieldName
                    FieldNoSearch.Cve_Doc = TemplateId

                    Dim FieldsNumeroFound As CLS_Doc_Num03() = CLS_Doc_Num03.SimpleHelp_FindBy(FieldNoSearch)

                    If FieldsNumeroFound Is Nothing OrElse FieldsNumeroFound.Length = 0 Then

                        'Creates a new field in the the book template
                        Dim aSigma3 As New CLS_Doc_Num03

                        With aSigma3
                            .Coord_Y = 20 * nField
                            .Cve_Doc = TemplateId
                            ' Numeric fields use Dato_Num and O_Num instead of the text properties
                            ' and get no Longitud.
                            .Dato_Num = FieldName
                            .Documentacion = Documentation
                            .Idx_Tab = 4 * nField
                            .Nombre = FieldName
                            .O_Num = "1"
                            .Plantilla = TemplateId
                            .Tipo_Sec = "E"

                            iSee = .Insert()
                        End With

                    End If

                ' No field is created for this type, so the method returns 0.
                Case Facturak.FieldType.Clave

            End Select

        Catch ex As Exception
            ' Any failure in the search or insert is reported only to the console. The caller sees
            ' -1 and must check for it.
            Console.WriteLine("No se pudo verificar el campo adicional, mensaje: " & ex.Message)
            Return -1
        End Try

        Return iSee

    End Function

    ''' <summary>
    ''' Actualizada la lógica para este método highlevel. Todos los campos del maestro que no sean clave 
    ''' deben ser de tipo string. Se utiliza el parámetro HelpId para conocer grupo de ayuda
    ''' </summary>
    ''' <param name="nField"></param>
    ''' <param name="FieldType"></param>
    ''' <param name="FieldName"></param>
    ''' <param name="TemplateId"></param>
    ''' <param name="Documentation"></param>
    ''' <param name="Length"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function CheckFieldinTemplate(ByVal nField As Integer, ByVal FieldType As FieldType, ByVal FieldName As String, ByVal FieldDescription As String, ByVal TemplateId As Integer, ByVal Documentation As String, ByVal Length As Integer, ByVal Width As Integer, ByVal Mandatory As Boolean, ByVal HelpId As Integer, ByVal SearchField As String) As Integer

        ' Richer variant used when the label, mandatory flag, help group and search field are
        ' known. It makes the same duplicate check by Nombre and Cve_Doc, and places fields the
        ' same way, 20 units and 4 tab steps per nField. It handles only Texto, Fecha and Numero,
        ' so any other type returns 0. Unlike the first overload, errors are rethrown instead of
        ' returning -1.
        Dim iSee As Integer = 0

        Try

            Select Case FieldType
                Case Facturak.FieldType.Texto

                    'Search if template id already has the field to avoid duplicates 
                    Dim FieldTextoSearch As New CLS_DOC_GRL01()
                    FieldTextoSearch.Nombre = FieldName
                    FieldTextoSearch.Cve_Doc = TemplateId

                    Dim FieldsTextoFound As CLS_DOC_GRL01() = CLS_DOC_GRL01.SimpleHelp_FindBy(FieldTextoSearch)

                    If FieldsTextoFound Is Nothing OrElse FieldsTextoFound.Length = 0 Then

                        'Creates a new field in the the book template
                        Dim aSigma1 As New CLS_DOC_GRL01

                        With aSigma1
                            .CmpBase = SearchField
                            .Coord_Y = 20 * nField
                            .Cve_Doc = TemplateId
                            ' Here the description, not the key, becomes the visible label, while
                            ' Nombre keeps FieldName for the duplicate check.
                            .Dato_Gen = FieldDescription
                            .Documentacion = Documentation
                            .Idx_Tab = 4 * nField
                            .Longitud = Length
                            .Nombre = FieldName
                            .O_Dato = "1"
                            .Plantilla = TemplateId
                            .Tipo_Sec = "E"
                            .Width = Width

                            ' This assignment replaces the "1" set a few lines above, so only
                            ' Mandatory decides O_Dato. Example: Mandatory False stores "0".
                            .O_Dato = IIf(Mandatory, "1", "0")
                            ' HelpId selects the help group. Only text and numeric fields receive
                            ' it, and date fields get none.
                            .C_Dato = HelpId

                            iSee = .Insert()
                        End With

                    End If

                Case Facturak.FieldType.Fecha

                    'Search if template id already has the field to avoid duplicates 
                    Dim FieldDateSearch As New CLS_DOC_GRL01()
                    FieldDateSearch.Nombre = FieldName
                    FieldDateSearch.Cve_Doc = TemplateId

                    Dim FieldsDateFound As CLS_DOC_GRL01() = CLS_DOC_GRL01.SimpleHelp_FindBy(FieldDateSearch)

                    If FieldsDateFound Is Nothing OrElse FieldsDateFound.Length = 0 Then

                        'Creates a new field in the the book template
                        Dim aSigma2 As New CLS_DOC_GRL01

                        With aSigma2
                            .CmpBase = SearchField
                            .Coord_Y = 20 * nField
                            .Cve_Doc = TemplateId
                            .Dato_Gen = FieldDescription
                            .Documentacion = Documentation
                            .Idx_Tab = 4 * nField
                            .Longitud = Length
                            .Nombre = FieldName
                            .O_Dato = "1"
                            .F_Obs = "1"
                            .Plantilla = TemplateId
                            .Tipo_Sec = "E"
                            ' Date fields take SearchField and Mandatory but no Width and no help
                            ' group.
                            .O_Dato = IIf(Mandatory, "1", "0")

                            iSee = .Insert()
                        End With

                    End If

                Case Facturak.FieldType.Numero

                    'Search if template id already has the field to avoid duplicates 
                    Dim FieldNoSearch As New CLS_Doc_Num03()
                    FieldNoSearch.Nombre = FieldName
                    FieldNoSearch.Cve_Doc = TemplateId

                    Dim FieldsNumeroFound As CLS_Doc_Num03() = CLS_Doc_Num03.SimpleHelp_FindBy(FieldNoSearch)

                    If FieldsNumeroFound Is Nothing OrElse FieldsNumeroFound.Length = 0 Then

                        'Creates a new field in the the book template
                        Dim aSigma3 As New CLS_Doc_Num03

                        With aSigma3
                            .CmpBase = SearchField
                            .Coord_Y = 20 * nField
                            .Cve_Doc = TemplateId
                            .Dato_Num = FieldDescription
                            .Documentacion = Documentation
                            .Idx_Tab = 4 * nField
                            .Nombre = FieldName
                            .O_Num = "1"
                            .Plantilla = TemplateId
                            .Tipo_Sec = "E"
                            ' Same override pattern as the text case: Mandatory replaces the
                            ' earlier "1" in O_Num, and HelpId goes into C_Num.
                            .O_Num = IIf(Mandatory, "1", "0")
                            .C_Num = HelpId

                            iSee = .Insert()

                        End With

                    End If

            End Select

        Catch ex As Exception
            Throw ex
        End Try

        Return iSee

    End Function

    ''' <summary>
    ''' Create Normal Book
    ''' </summary>
    ''' <param name="BookName"></param>
    ''' <param name="Description"></param>
    ''' <param name="IsForModule"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function CreateBook(ByVal BookName As String, ByVal Description As String, ByVal IsForModule As Boolean, ByVal Interno As Boolean, ByVal HeaderHeight As Short, ByVal ConnectionString As String) As Integer

        ' Creates a new normal template named after the book, with the given header panel height,
        ' then hands off to the overload that registers the book against that template. It returns
        ' the new book id. If a book with that name already exists, or the template cannot be
        ' saved, it throws with a Spanish message.
        Try

            Dim BookEbook As New CoreFoundation.eBook.BusinessLayer.CLS_Book With {.ConnectionString = ConnectionString}

            If Not BookEbook.ChkifBookExists(BookName) Then
                'Crear Template
                Dim TemplateEbook As New CoreFoundation.eBook.BusinessLayer.CLS_Template
                Dim TemplateId As Integer

                With TemplateEbook
                    .Description = BookName
                    .PnlHeight = HeaderHeight
                    .TemplateType = CoreFoundation.eBook.EntityObjects.CLS_TemplateInfo.eType.Normal

                    ' Save returns the new template id. It is copied into Id before the check
                    ' because the next overload requires Id > 0 to accept the template.
                    TemplateId = .Save()
                    .Id = TemplateId

                    If TemplateId < 0 Then
                        Throw New Exception("No se pudo crear el libro.")
                    End If

                    ' The called overload checks again that the book does not exist before saving
                    ' it.
                    Return CreateBook(BookName, Description, IsForModule, TemplateEbook, Interno, ConnectionString)
                End With

            Else
                Throw New Exception("El libro ya existe. Modifíquelo ó utilice otro nombre.")
            End If

        Catch ex As Exception
            Throw ex
        End Try

    End Function

    ''' <summary>
    ''' Create Normal Book
    ''' </summary>
    ''' <param name="BookName"></param>
    ''' <param name="Description"></param>
    ''' <param name="IsForModule"></param>
    ''' <param name="Template"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function CreateBook(ByVal BookName As String, ByVal Description As String, ByVal IsForModule As Boolean, ByVal Template As CoreFoundation.eBook.BusinessLayer.CLS_Template, ByVal Interno As Boolean, ByVal ConnectionString As String) As Integer

        ' Registers a book against an existing template and creates its tables. The steps run in
        ' order: check the name is free, require a template with Id > 0, save the book info, then
        ' call CreateNormalBookTables. A negative result from either call throws. On success it
        ' returns the id from Save.
        Dim objBook As CoreFoundation.eBook.BusinessLayer.CLS_Book
        Dim newbookInfo As CoreFoundation.eBook.EntityObjects.CLS_BookInfo

        Try
            objBook = New CoreFoundation.eBook.BusinessLayer.CLS_Book With {.ConnectionString = ConnectionString}

            If Not objBook.ChkifBookExists(BookName) Then
                If Template IsNot Nothing AndAlso Template.Id > 0 Then
                    newbookInfo = New CoreFoundation.eBook.EntityObjects.CLS_BookInfo
                    Dim bookId As Integer
                    With newbookInfo
                        ' New books start numbering at folio 1, both as the initial and the
                        ' current folio.
                        .InitialFolio = 1
                        .ActualFolio = 1
                        .Description = Description
                        .IsInternalBook = Interno
                        .IsForModule = IsForModule
                        .Name = BookName
                        ' Its header table takes the book's name, under which its data classes read it (CLS_CertificadoDAO).
                        .HeaderTableName = BookName
                        .TemplateId = Template.Id

                        bookId = objBook.Save(newbookInfo)

                        If bookId < 0 Then
                            Throw New Exception("No se pudo guardar el libro en el repositorio de libros del sistema.")
                        End If

                        If objBook.CreateNormalBookTables(newbookInfo) < 0 Then
                            Throw New Exception("No se pudieron crear las tablas del libro y sus indices.")
                        End If

                        Return bookId

                    End With

                Else
                    Throw New Exception("No se encontró la plantilla especificada.")
                End If

            Else
                Throw New Exception("El libro ya existe. Modifíquelo ó utilice otro nombre.")
            End If

        Catch ex As Exception
            Throw ex
        End Try

    End Function

    ''' <summary>
    ''' Variant that registers a book against a template id and creates only its fixed-field tables
    ''' through CreateBookTablesOnlyFixedFields. IsForModule is always True here, and no
    ''' HeaderTableName is set. The checks and messages match the normal overload. It throws when
    ''' the name already exists, the template id is not positive, the save returns a negative id, or
    ''' the table creation returns False.
    ''' </summary>
    Public Function CreateBookOnlyWithFixedFields(ByVal BookName As String, ByVal Description As String, ByVal IsMonthlyBook As Boolean, ByVal TemplateId As Integer, ByVal ConnectionString As String) As Integer

        Try
            Dim objBook As New CoreFoundation.eBook.BusinessLayer.CLS_Book With {.ConnectionString = ConnectionString}

            If Not objBook.ChkifBookExists(BookName) Then
                If TemplateId > 0 Then
                    Dim newbookInfo As New CoreFoundation.eBook.EntityObjects.CLS_BookInfo
                    Dim bookId As Integer
                    With newbookInfo
                        .InitialFolio = 1
                        .ActualFolio = 1
                        .Description = Description
                        .isMonthlyBook = IsMonthlyBook
                        .Name = BookName
                        .TemplateId = TemplateId
                        .IsForModule = True

                        bookId = objBook.Save(newbookInfo)

                        If bookId < 0 Then
                            Throw New Exception("No se pudo guardar el libro en el repositorio de libros del sistema.")
                        End If

                        If objBook.CreateBookTablesOnlyFixedFields(bookId) = False Then
                            Throw New Exception("No se pudieron crear las tablas del libro y sus indices.")
                        End If

                        Return bookId

                    End With

                Else
                    Throw New Exception("No se encontró la plantilla especificada.")
                End If

            Else
                Throw New Exception("El libro ya existe. Modifíquelo ó utilice otro nombre.")
            End If

        Catch ex As Exception
            Throw ex
        End Try

    End Function

    ''' <summary>
    ''' Metodo para retirar convenciones de RFC
    ''' </summary>
    ''' <param name="Rfc"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Function ParseRfcString(ByVal Rfc As String) As String
        ' Returns Nothing or an empty string unchanged. Otherwise it trims the value and strips
        ' every hyphen and colon. Example: " ABC-010101:X1 " becomes "ABC010101X1".
        ParseRfcString = Rfc

        If Not String.IsNullOrEmpty(Rfc) Then
            ParseRfcString = Rfc.Trim

            ParseRfcString = Replace(ParseRfcString, "-", String.Empty)
            ParseRfcString = Replace(ParseRfcString, ":", String.Empty)
        End If
    End Function

    ''' <summary>
    ''' Validates a time string after removing every ":" from it. What remains must be 5 to 8
    ''' characters long, with "@" as its third character, a two-digit hour before it and two digits
    ''' right after it. Example: "12@30" gives hour "12" and minutes "30" and passes, while "24@00"
    ''' fails the hour limit. An empty value is valid only when strTimeOptional is True, which is
    ''' the default.
    ''' </summary>
    Function gfncIsTimeValid(ByVal strTime As String, Optional ByVal strTimeOptional As Boolean = True) As Boolean
        Dim strHour As String
        Dim strMinutos As String
        Dim strTimeSeparator As String

        strTimeSeparator = "@"

        strTime = Replace(Trim(strTime), ":", String.Empty)

        gfncIsTimeValid = False

        'Check Time In  
        If strTime = String.Empty Then
            If strTimeOptional Then
                'Accept Empty Time
                gfncIsTimeValid = True
            Else
                'Not accept Empty Time
                gfncIsTimeValid = False
                Exit Function
            End If
        Else
            'Check Length
            If Len(strTime) < 5 Or Len(strTime) > 8 Then
                'Error Length Is Invalid 
                gfncIsTimeValid = False
                Exit Function
            End If

            'CHECK SEPARADOR 
            If strTime.Substring(2, 1) <> strTimeSeparator Then
                gfncIsTimeValid = False
                Exit Function
            Else
                'Check Format Hour:Minutes
                strHour = strTime.Substring(0, 2)
                strMinutos = strTime.Substring(3, 2)

                'Check If Hour Is numeric and Minutes
                If Not (IsNumeric(strHour) And IsNumeric(strMinutos)) Then
                    gfncIsTimeValid = False
                    Exit Function
                End If

                'Hour or Minutes with 0
                If strHour < "0" Or strMinutos < "0" Then
                    gfncIsTimeValid = False
                    Exit Function
                End If

                'Hour Limit
                If strHour < "0" Or strHour > "23" Then
                    gfncIsTimeValid = False
                    Exit Function
                End If

                'MInutos Limit
                If strMinutos < "0" Or strMinutos > "59" Then
                    gfncIsTimeValid = False
                    Exit Function
                End If
            End If
        End If

        ' Reached both by a valid time and by an accepted empty value.
        gfncIsTimeValid = True
    End Function

    ''' <summary>
    ''' Create Date Expiration Key
    ''' </summary>
    ''' <param name="ApplicationKey"></param>
    ''' <param name="UserName"></param>
    ''' <param name="sFormat"></param>
    ''' <param name="ValidCharacters"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function CreateKey(ByVal ApplicationKey As String, ByVal UserName As String, Optional ByVal sFormat As String = "&&&&-&&&&-&&&&-&&&&", Optional ByVal ValidCharacters As String = "0123456789ABCDEFGHJKLMNPQRSTUVWXYZ") As String

        ' Derives a key from ApplicationKey and the trimmed, lower-cased UserName, emitting one
        ' character from ValidCharacters per "&" in sFormat. VB Format then lays the characters
        ' into the pattern, so the default gives 16 characters in four hyphen-separated groups.
        ' Output depends only on the inputs, which is what lets IsGoodKey recreate it.
        Dim i As Integer
        Dim sKey As String = String.Empty
        Dim iPosition As Integer
        Dim iSum As Integer
        Dim sSerialNumber As String = String.Empty
        Dim sBase As String = String.Empty
        Dim sChar_U As String = String.Empty

        sBase = LCase(Trim(UserName))

        ' -- Validation
        If Len(sBase) = 0 Then
            Throw New Exception("Debe ingresar un nombre de usuario para generar el código de clave")
        End If

        ' -- make an item
        For i = 1 To CountSpecialCharacters(sFormat)
            ' Characters are taken cyclically, starting at the second one: with a 5-letter name, i
            ' = 1 picks position 2 and i = 5 wraps to position 1.
            sChar_U = Mid(sBase, (i Mod Len(sBase)) + 1, 1)
            sKey = Mid(ApplicationKey, i Mod Len(ApplicationKey) + 1, 1)
            ' Mixes the key character, the loop index and the key length into a position in
            ' 1..Len(ValidCharacters). That position then serves as an XOR mask on the user
            ' character.
            iPosition = (Asc(sKey) * i * Len(ApplicationKey) + 1) Mod Len(ValidCharacters) + 1

            Dim sCharE As String = Chr(Asc(sChar_U) Xor iPosition)

            ' This second mask uses Len(UserName), the raw length before trimming. Spaces around
            ' the name therefore change the key even though sBase ignores them.
            iPosition = (Asc(sKey) * i * Len(UserName) + 1) Mod Len(ValidCharacters) + 1
            ' The final Mod plus 1 keeps iSum inside 1..Len(ValidCharacters), so Mid always
            ' returns one allowed character.
            iSum = (Asc(Chr(Asc(sCharE) Xor iPosition)) Xor Asc(sKey)) Mod Len(ValidCharacters) + 1

            sSerialNumber = sSerialNumber & Mid(ValidCharacters, iSum, 1)
        Next

        ' -- make formated item
        CreateKey = Format(sSerialNumber, sFormat)

    End Function

    ''' <summary>
    ''' Count Special Characters
    ''' </summary>
    ''' <param name="sFormat"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function CountSpecialCharacters(ByVal sFormat As String) As Integer

        ' Counts "&" placeholders in the format, which sets how many key characters CreateKey
        ' generates. Example: the default "&&&&-&&&&-&&&&-&&&&" gives 16.
        Dim j As Integer
        Dim i As Integer

        j = 0
        For i = 1 To Len(sFormat)
            If Mid(sFormat, i, 1) = "&" Then
                j = j + 1
            End If
        Next
        CountSpecialCharacters = j

    End Function

    ''' <summary>
    ''' Validate Key
    ''' </summary>
    ''' <param name="ApplicationKey"></param>
    ''' <param name="UserName"></param>
    ''' <param name="Key"></param>
    ''' <param name="sFormat"></param>
    ''' <param name="ValidCharacters"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function IsGoodKey(ByVal ApplicationKey As String, ByVal UserName As String, ByVal Key As String, Optional ByVal sFormat As String = "&&&&-&&&&-&&&&-&&&&", Optional ByVal ValidCharacters As String = "0123456789ABCDEFGHJKLMNPQRSTUVWXYZ") As Boolean

        ' Regenerates the key from the same inputs and compares case-insensitively, after trimming
        ' only the supplied key. The format and character set must match the ones used to create
        ' the key, or it never matches.
        If LCase(Trim(Key)) = LCase(CreateKey(ApplicationKey, UserName, sFormat, ValidCharacters)) Then
            IsGoodKey = True
        Else
            IsGoodKey = False
        End If

    End Function


    ''' <summary>
    ''' Method that gets the FullPath of a file and I Return its Contents 
    ''' </summary>
    ''' <param name="FullPath">Full path of the file</param>
    ''' <param name="ErrInfo">Input/Output Parameter if something is wrong this variable gets the Exception's message </param>
    ''' <returns>Contents of the file, Nothing if it could not be read</returns>
    ''' <remarks></remarks>
    Public Function GetFileContents(ByVal FullPath As String, Optional ByRef ErrInfo As String = "") As String
        ' Reads the whole file as text. On any error it stores the exception message in ErrInfo
        ' and returns Nothing, because the function ends without a value.
        Dim strContents As String = Nothing
        Dim objReader As StreamReader

        Try
            objReader = New StreamReader(FullPath)
            strContents = objReader.ReadToEnd()
            objReader.Close()
            Return strContents

        Catch Ex As Exception
            ErrInfo = Ex.Message
        End Try

    End Function


    ''' <summary>
    ''' Redefine Table's Fields with Default Values
    ''' </summary>
    ''' <param name="dsXML"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function SetNullToDefaultValues(ByVal dsXML As DataSet) As Integer

        ' Fills, in place, every DBNull or blank value in all tables of the DataSet with a default
        ' for its column type. Strings and Object columns get a single space, Int32, Double and
        ' Decimal get zero, DateTime gets a fixed start date and Boolean gets False. Any other
        ' value type gets its default instance, and other reference types are left as they are. It
        ' returns 1 when it finishes, even on a Nothing or empty DataSet, and 0 if an exception
        ' occurs.
        Try
            Dim dtDataTable As DataTable
            Dim drDataRow As DataRow
            Dim dcDataColumn As DataColumn

            If Not dsXML Is Nothing Then
                If dsXML.Tables.Count > 0 Then
                    For Each dtDataTable In dsXML.Tables
                        If dtDataTable.Rows.Count > 0 Then
                            For Each drDataRow In dtDataTable.Rows
                                For Each dcDataColumn In dtDataTable.Columns
                                    ' A value counts as blank when its ToString trims to empty. An
                                    ' existing all-space string is therefore rewritten to a single
                                    ' space.
                                    If drDataRow(dcDataColumn.ColumnName) Is System.DBNull.Value OrElse drDataRow(dcDataColumn.ColumnName).ToString.Trim = String.Empty Then

                                        Dim dtInicio As New DateTime(2000, 1, 1)

                                        If dcDataColumn.DataType Is Type.GetType("System.String") Then
                                            ' String columns get a space, not an empty string, so
                                            ' the value no longer counts as blank on a later run.
                                            drDataRow(dcDataColumn.ColumnName) = " "
                                        ElseIf dcDataColumn.DataType Is Type.GetType("System.Int32") Then
                                            drDataRow(dcDataColumn.ColumnName) = 0
                                        ElseIf dcDataColumn.DataType Is Type.GetType("System.DateTime") Then
                                            drDataRow(dcDataColumn.ColumnName) = dtInicio
                                        ElseIf dcDataColumn.DataType Is Type.GetType("System.Double") Then
                                            drDataRow(dcDataColumn.ColumnName) = 0.0
                                        ElseIf dcDataColumn.DataType Is Type.GetType("System.Decimal") Then
                                            drDataRow(dcDataColumn.ColumnName) = 0.0
                                        ElseIf dcDataColumn.DataType Is Type.GetType("System.Boolean") Then
                                            drDataRow(dcDataColumn.ColumnName) = False
                                        ElseIf dcDataColumn.DataType.IsValueType Then
                                            drDataRow(dcDataColumn.ColumnName) = Activator.CreateInstance(dcDataColumn.DataType)
                                        ElseIf dcDataColumn.DataType Is GetType(Object) Then
                                            drDataRow(dcDataColumn.ColumnName) = " "
                                        End If

                                    End If
                                Next
                            Next
                        End If
                    Next
                End If
            End If

            Return 1
        Catch ex As Exception
            Return 0
        End Try
    End Function

    ''' <summary>
    ''' Verify Data Base
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub VerifyDataBase()

        ' Makes sure each book the satellite uses is present, in this order: mail templates,
        ' comprobantes, certificates, operations. Where a book exists, its fields are checked;
        ' otherwise it is created. A failure at any step stops the rest and is rethrown with a
        ' Spanish prefix plus the original message.
        Try
            's Review Mail Template Book 
            Dim mailTemplateBAL As New BusinessLayer.CLS_MailTemplateBAL
            If mailTemplateBAL.CheckIfBookExists Then
                mailTemplateBAL.CheckFields()
            Else
                mailTemplateBAL.CreateBook()
            End If

            's Review emission  Book 
            Dim emisionBAL As New BusinessLayer.CLS_ComprobanteBAL
            ' The comprobante book does its own existence check inside VerifyComprobanteBook,
            ' unlike the other three.
            emisionBAL.VerifyComprobanteBook()

            's Review Certificado  Book 
            Dim certificadoBAL As New CLS_CertificadoBAL

            If certificadoBAL.CheckIfBookExists Then
                certificadoBAL.CheckFields()
            Else
                certificadoBAL.CreateBook()
            End If
            's Review Operation Book 
            Dim operacionBAL As New CLS_OperacionBAL()
            If operacionBAL.CheckIfBookExists Then
                operacionBAL.CheckFields()
            Else
                operacionBAL.CreateOperacionBook()
            End If

        Catch ex As Exception
            Throw New Exception(String.Format("No se pudieron verificar las tablas de bases de datos. {0}", ex.Message))
        End Try
    End Sub


    ''' <summary>
    ''' Reads the first space-separated token of the version text as an integer and reports True
    ''' when it is below 9. Example: "8 00 2039" gives True and "10 50" gives False. A token that
    ''' CInt cannot convert throws.
    ''' </summary>
    Public Function SQLIsLowerThan2005(ByVal ClientSQLVersion As String) As Boolean
        Dim aVersion() As String = Split(ClientSQLVersion, " ")

        If Not aVersion Is Nothing Then
            If aVersion.Length > 0 Then
                If CInt(aVersion(0)) < 9 Then
                    Return True
                End If
            End If
        End If

        Return False
    End Function

    ''' <summary>
    ''' Resolves connection strings for the SINF and Guardata projects named in the general
    ''' configuration, loading that configuration into gGeneralConfig on first use. Each value goes
    ''' into its own global and is resolved only while that global is empty. The SINF value is also
    ''' the return value on the call that resolves it. The Guardata string is only stored in
    ''' gGuardataConnectionString. A missing configuration throws.
    ''' </summary>
    Public Function GetSinfConnectionString() As String
        GetSinfConnectionString = Nothing

        If gGeneralConfig Is Nothing Then
            gGeneralConfig = (New CLS_GeneralConfigBAL).LoadGeneralConfiguracion()
        End If

        If Not gGeneralConfig Is Nothing Then
            Dim ProjectBAL As New CLS_Project()
            Dim LicenseService As CLS_LicenseServiceProxy = Nothing
            Dim projectSINF As CLS_ProjectInfo
            Dim projectGuarda As CLS_ProjectInfo

            If String.IsNullOrEmpty(gSinfConnectionString) Then
                ' An id of 0, or an id equal to the current ProjectCode (compared as text,
                ' ignoring case), means the project is the running one, so the system connection
                ' string is used.
                If gGeneralConfig.IdSINFProject <> 0 Then
                    If String.Compare(gGeneralConfig.IdSINFProject.ToString, PROCNASA.GLOBAL.CONFIG.ProjectCode, True) <> 0 Then
                        'Get Project Info From SINF Project ID
                        If ProjectBAL Is Nothing Then ProjectBAL = New CLS_Project
                        ' The local system catalogue is tried first. The license service is
                        ' started and asked only when that lookup gives nothing, and it is created
                        ' at most once per call.
                        projectSINF = ProjectBAL.GetProjectFromSys(gGeneralConfig.IdSINFProject)

                        If projectSINF Is Nothing Then
                            If LicenseService Is Nothing Then
                                LicenseService = New CLS_LicenseServiceProxy
                                LicenseService.LicenseServiceActive()
                            End If

                            projectSINF = LicenseService.GetProject(gGeneralConfig.IdSINFProject)
                        End If

                        If Not projectSINF Is Nothing Then
                            Dim SINFConfig As PROCNASA.BusinessLayer.CLS_Config99

                            ' Get Connections Strings 
                            SINFConfig = ProjectBAL.GetConnectionStringsObject(projectSINF)
                            gSinfConnectionString = SINFConfig.SystemConnectionString
                            GetSinfConnectionString = SINFConfig.SystemConnectionString
                        Else
                            Throw New Exception(String.Format("Información de proyecto origen no encontrada. {0}", gGeneralConfig.IdSINFProject))
                        End If
                    Else
                        gSinfConnectionString = PROCNASA.GLOBAL.CONFIG.SystemConnectionString
                        GetSinfConnectionString = PROCNASA.GLOBAL.CONFIG.SystemConnectionString
                    End If
                Else
                    gSinfConnectionString = PROCNASA.GLOBAL.CONFIG.SystemConnectionString
                    GetSinfConnectionString = gSinfConnectionString
                End If
            End If

            If String.IsNullOrEmpty(gGuardataConnectionString) Then
                If gGeneralConfig.IdGuardataProject <> 0 Then
                    ' Same resolution as SINF, applied to the Guardata project id.
                    If String.Compare(gGeneralConfig.IdGuardataProject.ToString, PROCNASA.GLOBAL.CONFIG.ProjectCode, True) <> 0 Then
                        'Get Project Info From Guardata Project ID
                        If ProjectBAL Is Nothing Then ProjectBAL = New CLS_Project
                        projectGuarda = ProjectBAL.GetProjectFromSys(gGeneralConfig.IdGuardataProject)

                        If projectGuarda Is Nothing Then
                            If LicenseService Is Nothing Then
                                LicenseService = New CLS_LicenseServiceProxy
                                LicenseService.LicenseServiceActive()
                            End If

                            projectGuarda = LicenseService.GetProject(gGeneralConfig.IdGuardataProject)
                        End If

                        If Not projectGuarda Is Nothing Then
                            gGuardataConnectionString = ProjectBAL.GetConnectionStringsObject(projectGuarda).SystemConnectionString
                        Else
                            Throw New Exception(String.Format("Información de proyecto origen no encontrada. {0}", gGeneralConfig.IdGuardataProject))
                        End If
                    Else
                        gGuardataConnectionString = PROCNASA.GLOBAL.CONFIG.SystemConnectionString
                    End If
                Else
                    gGuardataConnectionString = PROCNASA.GLOBAL.CONFIG.SystemConnectionString
                End If
            End If
        Else
            Throw New Exception("Archivo de configuración general no encontrado.")
        End If
    End Function

    Public Function GetProjectConnectionString(ByVal ProjectId As Integer) As String
        Try

            ' Zero or negative ids mean the current project, so the system connection string is
            ' returned without any lookup.
            If ProjectId <= 0 Then
                Return PROCNASA.GLOBAL.CONFIG.SystemConnectionString
            End If

            Dim LicenseService As New CLS_LicenseServiceProxy
            Dim ProjectDest As CLS_ProjectInfo

            ' The license service is activated before every lookup here, even when the local
            ' catalogue then finds the project.
            LicenseService.LicenseServiceActive()
            ProjectDest = (New CLS_Project).GetProjectFromSys(ProjectId)

            If ProjectDest Is Nothing Then
                ProjectDest = LicenseService.GetProject(ProjectId)
            End If

            ' A project that cannot be found, or has no positive id, gives Nothing. Any exception
            ' also gives Nothing, so callers cannot tell the cases apart.
            If ProjectDest Is Nothing OrElse ProjectDest.Id <= 0 Then
                Return Nothing
            End If

            ' The string is built from the project's eBook server, user, password and database.
            Return PROCNASA.DataAccess.SqlHelper.BuildSQLConnectionString(ProjectDest.EbookServer, _
                                                                          ProjectDest.EbookUser, _
                                                                          ProjectDest.EbookPassword, _
                                                                          ProjectDest.EbookDatabase)

        Catch ex As Exception
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' Picks the project's connection when ProjectID is positive and otherwise the system one, then
    ''' checks the satellite there. GetProjectConnectionString can return Nothing, and that value is
    ''' passed on as is.
    ''' </summary>
    Function GetSatelliteAlert(ByVal ProjectID As Integer, ByVal ProgramCode As String) As String

        Dim ConnectionString As String

        ConnectionString = PROCNASA.GLOBAL.CONFIG.SystemConnectionString
        If ProjectID > 0 Then
            ConnectionString = GetProjectConnectionString(ProjectID)
        End If

        Return GetSatelliteAlert(ConnectionString, ProgramCode)

    End Function

    ''' <summary>
    ''' Checks that the satellite with this program code exists and is active. Nothing means no
    ''' alert. Otherwise the result is a Spanish message ending in code 007 (not found), 008
    ''' (inactive) or 009 (error while checking, with the exception text).
    ''' </summary>
    Function GetSatelliteAlert(ByVal ConnectionString As String, ByVal ProgramCode As String) As String

        Try
            Dim satelliteInfo As CLS_SatelliteInfo = (New CLS_SatelliteBAL With {.ConnectionString = ConnectionString}).GetSatellite(ProgramCode)

            If satelliteInfo Is Nothing Then
                Return String.Format("El satelite {0} no ha sido encontrado. Contacte al administrador por favor (007).", ProgramCode)
            End If

            If Not satelliteInfo.IsActive Then
                Return String.Format("El satelite {0} no está activo. Contacte al administrador por favor (008).", ProgramCode)
            End If

            Return Nothing

        Catch ex As Exception
            Return String.Format("Ocurrió un error al validar la licencia de uso. Contacte al administrador por favor (009). Detalle técnico: {0}", ex.Message)
        End Try
    End Function

    ''' <summary>
    ''' Widens or changes a column to VARCHAR of the given length in a fixed database, and only if
    ''' the user table and the column both exist. Blank names or a length of zero or less return
    ''' without doing anything. Example: 250 gives VARCHAR(250), while 5000, being over 4000, gives
    ''' VARCHAR(MAX). Errors are rethrown with a Spanish prefix.
    ''' </summary>
    Public Sub AlterColumnVarchar(ByVal TableName As String, ByVal ColumnName As String, ByVal NewLength As Integer)

        Try

            Dim strQuery As String

            If String.IsNullOrWhiteSpace(TableName) OrElse String.IsNullOrWhiteSpace(ColumnName) OrElse NewLength <= 0 Then
                Return
            End If

            ' The script switches database itself, so it runs against DB_NASAMINETRA_AB whatever
            ' database the system connection string opens.
            strQuery = "USE [DB_NASAMINETRA_AB] ;"

            ' The IF EXISTS guard covers the BEGIN...END block appended below, so a missing table
            ' or column makes the script do nothing instead of failing.
            strQuery &= String.Format("IF EXISTS(SELECT NAME FROM SYSOBJECTS WHERE NAME LIKE '{0}' AND XTYPE LIKE 'U') AND EXISTS(SELECT ID FROM SYSCOLUMNS WHERE ID = OBJECT_ID('{0}') AND NAME = '{1}') ", _
                                      TableName, _
                                      ColumnName)

            If NewLength <= 4000 Then
                strQuery &= String.Format(vbNewLine & "BEGIN ", NewLength)

                strQuery &= String.Format(vbNewLine & "ALTER TABLE dbo.{0} ALTER COLUMN {1} VARCHAR({2})" & vbNewLine & "END", _
                                                     TableName, _
                                                     ColumnName, _
                                                     NewLength)
            Else
                strQuery &= vbNewLine & "BEGIN "

                strQuery &= String.Format(vbNewLine & "ALTER TABLE dbo.{0} ALTER COLUMN {1} VARCHAR (MAX)" & vbNewLine & "END", _
                                                     TableName, _
                                                     ColumnName)

            End If

            PROCNASA.DataAccess.SqlHelper.ExecuteNonQuery(strQuery, PROCNASA.GLOBAL.CONFIG.SystemConnectionString)

        Catch ex As Exception
            Throw New Exception(String.Format("Error al alterar la columna. {0}", ex.Message))
        End Try
    End Sub


    ''' <summary>
    ''' Lock book by FOR UPDATE
    ''' </summary>
    ''' <param name="Id"></param>
    ''' <param name="transaction"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function LockBookByUpdate(ByVal BookName As String, ByVal Id As Integer, ByVal transaction As CLS_SqlCommandWithTransaction) As Integer

        ' Looks up the book's header and detail tables and sends, in one batch on the caller's
        ' transaction, a select of the header row by ID with WITH_UPDATE_CLAUSE appended, then the
        ' detail rows with the same ID. It returns what ExecuteNonQuery reports. If either table
        ' name is blank, no query runs and the function returns 0. Errors are rethrown with a
        ' Spanish prefix.
        Try
            Dim objMaestra As New CLS_MAESTRA
            Dim strHeaderTable As String
            Dim strHeaderTableD As String
            Dim strQuery As String

            strHeaderTable = objMaestra.GetHeaderTableName(BookName)
            strHeaderTableD = objMaestra.GetDetailTableName(BookName)


            If Not String.IsNullOrWhiteSpace(strHeaderTable) Then
                If Not String.IsNullOrWhiteSpace(strHeaderTableD) Then
                    strQuery = String.Format("SELECT * FROM {0} WHERE ID = {1} {2} ", _
                                             strHeaderTable, Id, WITH_UPDATE_CLAUSE)

                    strQuery &= String.Format("SELECT * FROM {0} WHERE ID = {1} ", _
                                              strHeaderTableD, Id)

                    ' The statements go through the supplied transaction, so any lock they take
                    ' lasts as long as that transaction does.
                    Return transaction.ExecuteNonQuery(strQuery)
                End If
            End If

        Catch ex As Exception
            Throw New Exception(String.Format("Error al bloquear poliza. {0}", ex.Message))
        End Try

    End Function

End Module
