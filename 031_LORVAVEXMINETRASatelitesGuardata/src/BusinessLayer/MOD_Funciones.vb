' Shared helpers for the Guardata satellite, grouped by purpose. Some look up a book's header
' table, id and empty table schemas with SQL. Some add missing template fields and create books
' with their templates and tables. Others validate RFC strings and times, derive and check
' licence-style keys, read files, and fill null dataset values. The rest resolve a project's
' connection string and satellite status, widen nvarchar columns, and lock book rows. A few calls
' chain: the HeaderHeight CreateBook saves a template and passes it to the template overload; the
' ProjectID GetSatelliteAlert resolves a connection string first; IsGoodKey regenerates the key
' with CreateKey, which sizes the key with CountAmpersands.
Imports LORVAVEX.MINETRA.CoreFoundation
Imports LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer
Imports LORVAVEX.MINETRA.Satelites.Guardata.Core.EntityObjects
Imports LORVAVEX.MINETRA.Satelites.Guardata.Core.DataLayer

Namespace BusinessLayer
''' <summary>
''' The module holds no mutable state; its only module-level values are the two constants that serve
''' as default arguments for CreateKey and IsGoodKey.
''' </summary>
Public Module MOD_Funciones

#Region " Campos "

    ''' <summary>
    ''' caracteres validos para el algoritmo.
    ''' </summary>
    ''' <remarks></remarks>
    Private Const VALID_CHARACTERS As String = "0123456789ABCDEFGHJKLMNPQRSTUVWXYZ"

    ''' <summary>
    ''' Formato predeterminado para generar la clave.
    ''' </summary>
    ''' <remarks></remarks>
    Private Const DEFAULT_FORMAT As String = "&&&&-&&&&-&&&&-&&&&"

#End Region

#Region " Métodos "

    ''' <summary>
    ''' Obtiene el nombre de la tabla de encabezado de la plantilla ligada al Book
    ''' </summary>
    ''' <param name="BookName">Nombre del Book a buscar</param>
    ''' <param name="conString">Cadena de conexión</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetHeaderTableNameConcentrador(ByVal BookName As String, _
                                      ByVal conString As String) As String

        Dim sSql As String
        Dim dt As New DataTable

        Try
            ' Nothing, empty or whitespace-only names skip the query and fall through to the
            ' empty-string result without raising.
            If BookName IsNot Nothing AndAlso BookName.Trim <> String.Empty Then
                ' Only active blocks (estatus 'A') match, and single quotes in the name are
                ' doubled so a name like O'Neil stays inside the literal as 'O''Neil'.
                sSql = String.Format("select tab_enc from dbMAESTRA m inner join dbCONF_BLOQ b on m.CVE_BLOQ=b.CVE_BLOQ " _
                                     & "where (b.estatus='A')and(b.des_bloq='{0}')", BookName.Replace("'", "''"))
                Dim _baseData As New CLS_BaseDataObject
                ' The query runs against the caller-supplied connection string, not the global
                ' system connection used by the schema helpers below.
                dt = DataAccess.SQL.SQLDisconectedSchema.ExecuteDatatable(sSql, conString)

                If dt IsNot Nothing AndAlso dt.Rows.Count > 0 Then
                    ' When several blocks match, only the first row is read, and the value is
                    ' trimmed so padded char columns come back without trailing blanks.
                    Return dt.Rows(0)("tab_enc").ToString.Trim
                End If
            End If

            ' An empty string means either a blank name or no active block with that name; callers
            ' cannot tell the two apart.
            Return ""
        Catch ex As Exception
            Throw ex
        End Try

    End Function

    ''' <summary>
    ''' Obtiene el nombre de la tabla de encabezado de la plantilla ligada al Book
    ''' </summary>
    ''' <param name="BookId">Id del Book a buscar</param>
    ''' <param name="conString">Cadena de conexión</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetHeaderTableNameConcentrador(ByVal BookId As Integer, _
                                      ByVal conString As String) As String

        Dim sSql As String
        Dim dt As DataTable

        Try
            ' Zero or negative ids return an empty string without touching the database.
            If BookId > 0 Then
                ' The id is an Integer formatted straight into the statement, so no quoting is
                ' involved; an id of 12 gives the filter cve_bloq=12.
                sSql = String.Format("select tab_enc from dbMAESTRA m inner join dbCONF_BLOQ b on m.CVE_BLOQ=b.CVE_BLOQ " _
                                     & "where (b.estatus='A')and(b.cve_bloq={0})", BookId.ToString)
                dt = DataAccess.SQL.SQLDisconectedSchema.ExecuteDatatable(sSql, conString)

                If dt IsNot Nothing AndAlso dt.Rows.Count > 0 Then
                    Return dt.Rows(0)("tab_enc").ToString.Trim
                End If
            End If

            Return ""
        Catch ex As Exception
            Throw ex
        End Try

    End Function

    ''' <summary>
    ''' Returns a DataTable that has the columns of the book's header table and no rows, or Nothing
    ''' when the name is blank or no table name is found.
    ''' </summary>
    Public Function GetHeaderTableSchema(ByVal BookName As String) As DataTable

        ' dt starts as Nothing, so every path that skips the query returns Nothing.
        Dim dt As DataTable = Nothing
        Dim sSql As String

        Try

            GetHeaderTableSchema = Nothing

            If Not BookName Is Nothing AndAlso BookName.Trim <> "" Then
                Dim strTable As String
                Dim BookModule As New eBOOK.DataLayer.CLS_MAESTRA
                ' The physical table name comes from the book record through CLS_MAESTRA rather
                ' than from a query in this module.
                strTable = BookModule.GetHeaderTableName(BookName)
                If Not strTable Is Nothing AndAlso strTable.Trim <> "" Then
                    ' The predicate 1>2 is never true, so the select returns zero rows but still
                    ' carries the column definitions; for table T the result has T's columns and
                    ' Rows.Count = 0.
                    sSql = String.Format("select * from {0} where (1>2)", strTable)
                    ' This runs on the global system connection string, not on a project or
                    ' caller-supplied connection.
                    dt = PROCNASA.DataAccess.SqlHelper.ExecuteDatatable(sSql, PROCNASA.GLOBAL.CONFIG.SystemConnectionString)
                End If
            End If
            Return dt
        Catch ex As Exception
            Throw ex
        End Try

    End Function

    ''' <summary>
    ''' Same pattern as GetHeaderTableSchema, but for the detail table: the result has its columns,
    ''' no rows, or is Nothing.
    ''' </summary>
    Public Function GetDetailsTableSchema(ByVal BookName As String) As DataTable
        Dim dt As DataTable = Nothing
        Dim sSql As String

        Try
            GetDetailsTableSchema = Nothing

            If Not BookName Is Nothing AndAlso BookName.Trim <> "" Then
                Dim strTable As String
                Dim BookModule As New eBOOK.DataLayer.CLS_MAESTRA
                ' Resolves the detail table rather than the header table; a blank result skips the
                ' query and the method returns Nothing.
                strTable = BookModule.GetDetailTableName(BookName)
                If Not strTable Is Nothing AndAlso strTable.Trim <> "" Then
                    sSql = String.Format("select * from {0} where (1>2)", strTable)
                    Dim _baseData As New CLS_BaseDataObject
                    ' Executed through CLS_BaseDataObject, passing Nothing for both extra
                    ' arguments, rather than through SqlHelper with an explicit connection string.
                    dt = _baseData.ExecuteDatatable(sSql, Nothing, Nothing)
                End If
            End If
            Return dt
        Catch ex As Exception
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' Obtiene el Id del Book.
    ''' </summary>
    ''' <param name="BookName">Nombre del Book a buscar</param>
    ''' <param name="conString">Cadena de conexión</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetBookIdConcentrador(ByVal BookName As String, _
                                      ByVal conString As String) As Integer

        Dim sSql As String
        Dim dt As New DataTable

        Try
            ' Blank names and names that match no active block both return 0.
            If BookName IsNot Nothing AndAlso BookName.Trim <> String.Empty Then
                sSql = String.Format("select b.cve_bloq from dbCONF_BLOQ b " _
                                     & "where (b.estatus='A')and(b.des_bloq='{0}')", BookName.Replace("'", "''"))
                dt = DataAccess.SQL.SQLDisconectedSchema.ExecuteDatatable(sSql, conString)

                If dt IsNot Nothing AndAlso dt.Rows.Count > 0 Then
                    ' The key goes through ToString and CInt, so a non-numeric value raises a cast
                    ' exception, which is rethrown to the caller.
                    Return CInt(dt.Rows(0)("cve_bloq").ToString.Trim)
                End If
            End If

            Return 0
        Catch ex As Exception
            Throw ex
        End Try

    End Function

    ''' <summary>
    ''' Función que valida un campo de la plantilla (Crea si no existe)
    ''' </summary>
    ''' <param name="nField">Número de renglón</param>
    ''' <param name="FieldType">Enumerador Tipo de Datos</param>
    ''' <param name="FieldName">Nombre del Campo</param>
    ''' <param name="TemplateId">Id de la plantilla</param>
    ''' <param name="Documentation">Búsqueda</param>
    ''' <param name="Length">Longitud del campo</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function CheckFieldinTemplate(ByVal nField As Integer, _
                                         ByVal FieldType As FieldType, _
                                         ByVal FieldName As String, _
                                         ByVal TemplateId As Integer, _
                                         ByVal Documentation As String, _
                                         ByVal Length As Integer) As Integer
        ' retVal stays 0 when the field already exists or FieldType matches no case, so 0 means
        ' nothing was inserted; -1 is returned only after an exception.
        Dim retVal As Integer = 0

        Try

            ' Every case first searches by Nombre plus Cve_Doc and inserts only when nothing
            ' matches, so calling again with the same name and template adds no second row.
            Select Case FieldType
                Case FieldType.Texto
                    Dim clsTemp As New eBOOK.DataLayer.CLS_DOC_GRL01
                    clsTemp.Nombre = FieldName
                    clsTemp.Cve_Doc = TemplateId
                    Dim aryTemp() As eBOOK.DataLayer.CLS_DOC_GRL01 = eBOOK.DataLayer.CLS_DOC_GRL01.SimpleHelp_FindBy(clsTemp)
                    If aryTemp Is Nothing OrElse aryTemp.Length = 0 Then
                        Dim field As eBOOK.DataLayer.CLS_DOC_GRL01 = New eBOOK.DataLayer.CLS_DOC_GRL01
                        With field
                            ' Layout comes from the row number: nField 3 gives Coord_Y 60 and
                            ' Idx_Tab 12, so fields stack 20 units apart and tab in the order of
                            ' nField.
                            .Coord_Y = nField * 20
                            .Cve_Doc = TemplateId
                            .Dato_Gen = FieldName
                            .Documentacion = Documentation
                            ' Idx_Tab steps by 4 per row, unlike Coord_Y, which steps by 20.
                            .Idx_Tab = nField * 4
                            .Longitud = Length
                            .Nombre = FieldName
                            .O_Dato = "1"
                            .Plantilla = TemplateId
                            .Tipo_Sec = "E"
                            retVal = .Insert
                        End With

                    End If

                ' Date fields use the same general table as text; the only difference from the
                ' text case is F_Obs set to "1".
                Case FieldType.Fecha
                    Dim clsTemp As New eBOOK.DataLayer.CLS_DOC_GRL01
                    clsTemp.Nombre = FieldName
                    clsTemp.Cve_Doc = TemplateId
                    Dim aryTemp() As eBOOK.DataLayer.CLS_DOC_GRL01 = eBOOK.DataLayer.CLS_DOC_GRL01.SimpleHelp_FindBy(clsTemp)
                    If aryTemp Is Nothing OrElse aryTemp.Length = 0 Then
                        Dim field As eBOOK.DataLayer.CLS_DOC_GRL01 = New eBOOK.DataLayer.CLS_DOC_GRL01
                        With field
                            .Coord_Y = nField * 20
                            .Cve_Doc = TemplateId
                            .Dato_Gen = FieldName
                            .Documentacion = Documentation
                            .Idx_Tab = nField * 4
                            .Longitud = Length
                            .Nombre = FieldName
                            .O_Dato = "1"
                            .F_Obs = "1"
                            .Plantilla = TemplateId
                            .Tipo_Sec = "E"
                            retVal = .Insert
                        End With
                    End If

                ' Yes/no fields also live in the general table and are marked with F_Obs "3": text
                ' leaves F_Obs unset and dates use "1".
                Case FieldType.SINO
                    Dim clsTemp As New eBOOK.DataLayer.CLS_DOC_GRL01
                    clsTemp.Nombre = FieldName
                    clsTemp.Cve_Doc = TemplateId
                    Dim aryTemp() As eBOOK.DataLayer.CLS_DOC_GRL01 = eBOOK.DataLayer.CLS_DOC_GRL01.SimpleHelp_FindBy(clsTemp)
                    If aryTemp Is Nothing OrElse aryTemp.Length = 0 Then
                        Dim field As eBOOK.DataLayer.CLS_DOC_GRL01 = New eBOOK.DataLayer.CLS_DOC_GRL01
                        With field
                            .Coord_Y = nField * 20
                            .Cve_Doc = TemplateId
                            .Dato_Gen = FieldName
                            .Documentacion = Documentation
                            .F_Obs = "3"
                            .Idx_Tab = nField * 4
                            .Longitud = Length
                            .Nombre = FieldName
                            .O_Dato = "1"
                            .Plantilla = TemplateId
                            .Tipo_Sec = "E"
                            retVal = .Insert
                        End With
                    End If

                ' Numeric fields go through CLS_Doc_Num03, which takes O_Num and Dato_Num and has
                ' no Longitud, so Length is not used in this case.
                Case FieldType.Numero
                    Dim clsTemp As New eBOOK.DataLayer.CLS_Doc_Num03
                    clsTemp.Nombre = FieldName
                    clsTemp.Cve_Doc = TemplateId
                    Dim aryTemp() As eBOOK.DataLayer.CLS_Doc_Num03 = eBOOK.DataLayer.CLS_Doc_Num03.SimpleHelp_FindBy(clsTemp)
                    If aryTemp Is Nothing OrElse aryTemp.Length = 0 Then
                        Dim field As eBOOK.DataLayer.CLS_Doc_Num03 = New eBOOK.DataLayer.CLS_Doc_Num03
                        With field
                            .Coord_Y = nField * 20
                            .Cve_Doc = TemplateId
                            .Dato_Num = FieldName
                            .Documentacion = Documentation
                            .Idx_Tab = nField * 4
                            .Nombre = FieldName
                            .O_Num = "1"
                            .Plantilla = TemplateId
                            .Tipo_Sec = "E"
                            retVal = .Insert
                        End With
                    End If
            End Select

            Return retVal
        Catch ex As Exception
            ' Errors are written to the console and turned into -1 instead of propagating, whereas
            ' the longer overload rethrows.
            Console.WriteLine("Error en la función Functions.FieldCreation: " & ex.Message)
            Return -1
        End Try
    End Function

    ''' <summary>
    ''' Función que valida un campo de la plantilla (Crea si no existe)
    ''' </summary>
    ''' <param name="nField">Número de renglón</param>
    ''' <param name="FieldType">Enumerador Tipo de Datos</param>
    ''' <param name="FieldName">Nombre del Campo</param>
    ''' <param name="FieldDescription">Descripción del campo</param>
    ''' <param name="TemplateId">Id de la plantilla</param>
    ''' <param name="Documentation">Búsqueda</param>
    ''' <param name="Length">Longitud del campo</param>
    ''' <param name="Width">Anchura del campo</param>
    ''' <param name="Mandatory">Define si el campo es obligatorio</param>
    ''' <param name="HelpId">Id de la Tabla de Ayuda</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function CheckFieldinTemplate(ByVal nField As Integer, _
                                         ByVal FieldType As FieldType, _
                                         ByVal FieldName As String, _
                                         ByVal FieldDescription As String, _
                                         ByVal TemplateId As Integer, _
                                         ByVal Documentation As String, _
                                         ByVal Length As Integer, _
                                         ByVal Width As Integer, _
                                         ByVal Mandatory As Boolean, _
                                         ByVal HelpId As Integer, _
                                         ByVal SearchField As String) As Integer
        ' As in the short overload, 0 means already present or no matching case, and a positive or
        ' other value is whatever Insert returned.
        Dim retVal As Integer = 0

        Try

            ' This overload has no SINO case, so a yes/no type falls through with 0 and nothing is
            ' created.
            Select Case FieldType
                Case FieldType.Texto
                    Dim clsTemp As New eBOOK.DataLayer.CLS_DOC_GRL01
                    clsTemp.Nombre = FieldName
                    clsTemp.Cve_Doc = TemplateId
                    Dim aryTemp() As eBOOK.DataLayer.CLS_DOC_GRL01 = eBOOK.DataLayer.CLS_DOC_GRL01.SimpleHelp_FindBy(clsTemp)
                    If aryTemp Is Nothing OrElse aryTemp.Length = 0 Then
                        Dim field As eBOOK.DataLayer.CLS_DOC_GRL01 = New eBOOK.DataLayer.CLS_DOC_GRL01
                        With field
                            ' CChar keeps only the first character of SearchField, so "Si" is
                            ' stored as "S".
                            .CmpBase = CChar(SearchField)
                            .Coord_Y = nField * 20
                            .Cve_Doc = TemplateId
                            ' Here Dato_Gen takes the description, whereas the short overload
                            ' stores the field name in it.
                            .Dato_Gen = FieldDescription
                            .Documentacion = Documentation
                            .Idx_Tab = nField * 4
                            .Longitud = Length
                            .Nombre = FieldName
                            .O_Dato = "1"
                            .Plantilla = TemplateId
                            .Tipo_Sec = "E"
                            .Width = Width
                            ' This replaces the "1" assigned a few lines earlier, so the mandatory
                            ' flag decides: True stores "1", False stores "0".
                            .O_Dato = IIf(Mandatory, "1", "0")
                            ' HelpId is stored as the help table link; the date case below sets
                            ' neither C_Dato nor Width.
                            .C_Dato = HelpId
                            retVal = .Insert
                        End With
                    End If

                Case FieldType.Fecha
                    Dim clsTemp As New eBOOK.DataLayer.CLS_DOC_GRL01
                    clsTemp.Nombre = FieldName
                    clsTemp.Cve_Doc = TemplateId
                    Dim aryTemp() As eBOOK.DataLayer.CLS_DOC_GRL01 = eBOOK.DataLayer.CLS_DOC_GRL01.SimpleHelp_FindBy(clsTemp)
                    If aryTemp Is Nothing OrElse aryTemp.Length = 0 Then
                        Dim field As eBOOK.DataLayer.CLS_DOC_GRL01 = New eBOOK.DataLayer.CLS_DOC_GRL01
                        With field
                            .CmpBase = CChar(SearchField)
                            .Coord_Y = nField * 20
                            .Cve_Doc = TemplateId
                            .Dato_Gen = FieldDescription
                            .Documentacion = Documentation
                            .Idx_Tab = nField * 4
                            .Longitud = Length
                            .Nombre = FieldName
                            .O_Dato = "1"
                            .F_Obs = "1"
                            .Plantilla = TemplateId
                            .Tipo_Sec = "E"
                            ' As in the text case, the later assignment overrides the default "1"
                            ' with the Mandatory flag.
                            .O_Dato = IIf(Mandatory, "1", "0")
                            retVal = .Insert
                        End With
                    End If

                Case FieldType.Numero
                    Dim clsTemp As New eBOOK.DataLayer.CLS_Doc_Num03
                    clsTemp.Nombre = FieldName
                    clsTemp.Cve_Doc = TemplateId
                    Dim aryTemp() As eBOOK.DataLayer.CLS_Doc_Num03 = eBOOK.DataLayer.CLS_Doc_Num03.SimpleHelp_FindBy(clsTemp)
                    If aryTemp Is Nothing OrElse aryTemp.Length = 0 Then
                        Dim field As eBOOK.DataLayer.CLS_Doc_Num03 = New eBOOK.DataLayer.CLS_Doc_Num03
                        With field
                            .CmpBase = CChar(SearchField)
                            .Coord_Y = nField * 20
                            .Cve_Doc = TemplateId
                            .Dato_Num = FieldDescription
                            .Documentacion = Documentation
                            .Idx_Tab = nField * 4
                            .Nombre = FieldName
                            .O_Num = "1"
                            .Plantilla = TemplateId
                            .Tipo_Sec = "E"
                            ' O_Num likewise ends up driven by Mandatory, not by the "1" set just
                            ' above.
                            .O_Num = IIf(Mandatory, "1", "0")
                            ' C_Num holds the help table id for numeric fields, the counterpart of
                            ' C_Dato in the general table.
                            .C_Num = HelpId
                            retVal = .Insert
                        End With
                    End If
            End Select

            Return retVal
        Catch ex As Exception
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' Builds a Concentrador template named after the book with the given header panel height, then
    ''' delegates to the template overload to create the book and its tables.
    ''' </summary>
    Public Function CreateBook(ByVal BookName As String, _
                               ByVal Description As String, _
                               ByVal IsForModule As Boolean, _
                               ByVal Interno As Boolean, _
                               ByVal HeaderHeight As Short, _
                               ByVal ConnectionString As String) As Integer
        Try

            Dim objBook As New eBOOK.BusinessLayer.CLS_Book
            objBook.ConnectionString = ConnectionString
            ' Existence is checked before the template is saved, so a duplicate name raises before
            ' any template row is written; the overload checks again.
            If Not objBook.ChkifBookExists(BookName) Then
                Dim template As New eBook.BusinessLayer.CLS_Template
                With template
                    .Description = BookName
                    .PnlHeight = HeaderHeight
                    .TemplateType = eBook.EntityObjects.CLS_TemplateInfo.eType.Concentrador
                    ' Save's result is taken as the new template id and stored in Id before its
                    ' sign is checked; a negative value aborts with an exception.
                    Dim retVal As Integer = .Save
                    .Id = retVal
                    If retVal < 0 Then Throw New Exception("Ocurrió un problema por lo cual no se pudo crear la plantilla.")
                    ' The overload requires Template.Id > 0, so a Save result of 0 passes the
                    ' check here but is rejected there with the missing-template message.
                    Return CreateBook(BookName, Description, IsForModule, template, Interno, ConnectionString)
                End With
            Else
                Throw New Exception("Ya existe un book con ese nombre.")
            End If

        Catch ex As Exception

            Throw ex

        End Try
    End Function

    ''' <summary>
    ''' Creates a book record bound to an existing template and then its header and detail tables,
    ''' returning the book id that Save produced.
    ''' </summary>
    Public Function CreateBook(ByVal BookName As String, _
                               ByVal Description As String, _
                               ByVal IsForModule As Boolean, _
                               ByVal Template As eBook.BusinessLayer.CLS_Template, _
                               ByVal Interno As Boolean, _
                               ByVal ConnectionString As String) As Integer
        Try
            Dim objBook As New eBOOK.BusinessLayer.CLS_Book
            objBook.ConnectionString = ConnectionString
            If Not objBook.ChkifBookExists(BookName) Then
                ' A template that is Nothing, or has an id of zero or less, is rejected before
                ' anything is written.
                If Not Template Is Nothing AndAlso Template.Id > 0 Then
                    Dim bookInfo As New eBook.EntityObjects.CLS_BookInfo
                    With bookInfo
                        ' New books start with both the initial and the current folio at 1.
                        .InitialFolio = 1
                        .ActualFolio = 1
                        .Description = Description
                        .IsInternalBook = Interno
                        .IsForModule = IsForModule
                        .Name = BookName
                        .TemplateId = Template.Id

                        ' A negative Save result is treated as failure; otherwise the same value
                        ' is returned to the caller on success.
                        Dim retVal As Integer = objBook.Save(bookInfo)

                        If retVal < 0 Then Throw New Exception("Ocurrió un problema por lo cual no se pudo crear el book.")

                        ' Tables are created from bookInfo only after the record is saved, and a
                        ' negative result raises an exception.
                        Dim tmpRetVal As Integer = objBook.CreateNormalBookTables(bookInfo)
                        If tmpRetVal < 0 Then Throw New Exception("Ocurrió un problema por lo cual no se pudo crear la tabla de encabezado y detalle.")

                        Return retVal
                    End With
                Else
                    Throw New Exception("No ha especificado los datos de la plantilla.")
                End If
            Else
                Throw New Exception("Ya existe un book con ese nombre.")
            End If

        Catch ex As Exception

            Throw ex

        End Try
    End Function

    ''' <summary>
    ''' Variant of CreateBook that takes a template id directly and builds tables that hold only the
    ''' fixed fields, returning the new book id.
    ''' </summary>
    Public Function CreateBookOnlyWithFixedFields(ByVal BookName As String, _
                                                  ByVal Description As String, _
                                                  ByVal IsMonthlyBook As Boolean, _
                                                  ByVal TemplateId As Integer, _
                                                  ByVal ConnectionString As String) As Integer
        Try
            Dim book As New eBOOK.BusinessLayer.CLS_Book
            book.ConnectionString = ConnectionString
            If Not book.ChkifBookExists(BookName) Then
                ' Only a positive template id is accepted; the template itself is not loaded or
                ' checked here.
                If TemplateId > 0 Then
                    Dim bookInfo As New eBook.EntityObjects.CLS_BookInfo
                    With bookInfo

                        .InitialFolio = 1
                        .ActualFolio = 1
                        .Description = Description
                        .isMonthlyBook = IsMonthlyBook
                        .Name = BookName
                        .TemplateId = TemplateId
                        ' These books are always flagged as for-module, and IsInternalBook is left
                        ' unset, unlike the CreateBook path.
                        .IsForModule = True

                        Dim retVal As Integer = book.Save(bookInfo)
                        If retVal < 0 Then Throw New Exception("Ocurrió un problema por lo cual no se pudo crear el book.")

                        ' Unlike CreateNormalBookTables, this call takes the new book id (retVal)
                        ' and reports success as a Boolean.
                        Dim tmpRetVal As Boolean = book.CreateBookTablesOnlyFixedFields(retVal)
                        If Not tmpRetVal Then Throw New Exception("Ocurrió un problema por lo cual no se pudo crear la tabla de encabezado y detalle.")

                        Return retVal
                    End With
                Else
                    Throw New Exception("No ha especificado los datos de la plantilla.")
                End If
            Else
                Throw New Exception("Ya existe un book con ese nombre.")
            End If

        Catch ex As Exception

            Throw ex

        End Try
    End Function

    ''' <summary>
    ''' Limpia el String del RFC provisto
    ''' </summary>
    ''' <param name="Rfc">string con los datos del RFC</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function ParseRfcString(ByVal Rfc As String) As String
        Dim sTemp As String
        ' The function-name assignment makes Nothing or empty input come back unchanged.
        ParseRfcString = Rfc
        If Not String.IsNullOrEmpty(Rfc) Then
            ' The string is trimmed and every hyphen and space removed, so " ABC-123 456 " becomes
            ' "ABC123456".
            sTemp = Rfc.Trim
            sTemp = Replace(sTemp, "-", "")
            sTemp = Replace(sTemp, " ", "")
            Return sTemp
        End If

    End Function

    ''' <summary>
    '''  Valida un string con la hora. el formato debe ser 00:00, y las horas deben estar en el rango de 00 a 23 y de 00 a 59
    ''' </summary>
    ''' <param name="strTime"></param>
    ''' <param name="strTimeOptional"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function gfncIsTimeValid(ByVal strTime As String, _
                          Optional ByVal strTimeOptional As Boolean = True) As Boolean
        ' validacion de la hora, debe estar separada por un :
        strTime = Replace(Trim(strTime), " ", "")
        Dim strHH As String
        Dim strMM As String
        Dim strSeparator As String = ":"

        ' An empty string, after removing all spaces, is valid only when strTimeOptional is True,
        ' which is the default.
        If strTime = "" Then
            If strTimeOptional Then
                Return True
            Else
                Return False
            End If
        Else
            ' The hour must have two digits: "9:30" has length 4 and fails. Anything after the
            ' minutes must be ":ss" with seconds from 00 to 59.
            If Len(strTime) < 5 Or Len(strTime) > 8 Then ' 5 is the minimum number for hh:mm and  8 is the maximum hh:mm:ss
                Return False
            Else
                ' The length check above guarantees at least five characters, so reading index 2
                ' and the two characters at index 3 stays in range.
                If Not strTime.Substring(2, 1) = strSeparator Then
                    Return False
                End If
                strHH = strTime.Substring(0, 2)
                strMM = strTime.Substring(3, 2)

                ' Both parts must pass IsNumeric; And evaluates both sides even when the first
                ' fails.
                If Not (IsNumeric(strHH) And IsNumeric(strMM)) Then
                    Return False
                End If
                ' These are string comparisons on two-character values: "-1:30" fails here because
                ' "-1" sorts below "0".
                If strHH < "0" Or strMM < "0" Then
                    Return False
                End If
                ' Because both sides are two characters, text order matches numeric order: "07"
                ' passes and "24" fails against "23".
                If strHH < "0" Or strHH > "23" Then
                    Return False
                End If
                If strMM < "0" Or strMM > "59" Then
                    Return False
                End If
                ' Text after the minutes must be exactly ":" plus a seconds value from 00 to 59,
                ' so "12:30:45" passes while "12:30:" or "12:30:60" fail.
                If Len(strTime) > 5 AndAlso Not (strTime.Substring(5) Like ":[0-5][0-9]") Then
                    Return False
                End If
                Return True
            End If

        End If
    End Function

    ''' <summary>
    ''' Crea una clave unica que puede ser firmada y validada en otro punto.
    ''' </summary>
    ''' <param name="ApplicationKey"></param>
    ''' <param name="UserName"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function CreateKey(ByVal ApplicationKey As String, ByVal UserName As String, Optional ByVal sFormat As String = DEFAULT_FORMAT, Optional ByVal ValidCharacters As String = VALID_CHARACTERS) As String


        Dim vntVal As Integer

        'Variables required for the algorithm
        Dim CharU As String = String.Empty, CharK As String = String.Empty
        Dim tmpKBit As String = String.Empty, tmpKey As String = String.Empty
        Dim i As Integer

        'Trim and set UserName to lowercase
        Dim UserNameLower As String = String.Empty
        ' Characters are taken from the trimmed, lowercased name, so case and surrounding spaces
        ' do not affect which characters are used.
        UserNameLower = LCase(Trim(UserName))

        'Check that we have a valid UserName, otherwise error
        If Len(UserNameLower) = 0 Then
            ' A blank name raises here; IsGoodKey does not catch it, so it also surfaces there.
            Throw New Exception("Nombre de usuario no valido")
        End If

        'Get a key
        'For each AMPERSAND in Format Generate a KeyBit
        For i = 1 To CountAmpersands(sFormat)

            'Gets a Char from the UserName
            CharU = Mid(UserNameLower, (i Mod Len(UserNameLower)) + 1, 1)

            'Gets a Char from the ApplicationKey
            CharK = Mid(ApplicationKey, (i Mod Len(ApplicationKey)) + 1, 1)

            'Value between 1 and the length of the charset, based on the ApplicationKey char
            vntVal = ((Asc(CharK) * i * Len(ApplicationKey) + 1) Mod Len(ValidCharacters)) + 1

            'XOR the UserName char with that value
            CharU = Chr(Asc(CharU) Xor vntVal)

            'Value between 1 and the length of the charset, based on the UserName length
            vntVal = ((Asc(CharK) * i * Len(UserName) + 1) Mod Len(ValidCharacters)) + 1

            'XOR the char again with that value
            CharU = Chr(Asc(CharU) Xor vntVal)

            'XOR with the ApplicationKey char and get the position in the charset
            tmpKBit = CStr((Asc(CharU) Xor Asc(CharK)) Mod Len(ValidCharacters) + 1)

            'Now gets a char from the charset at the value in keyBit.
            tmpKey = tmpKey & Mid(ValidCharacters, CInt(tmpKBit), 1)
        Next i

        'Format the Key
        Return Format(tmpKey, sFormat)

    End Function

    ''' <summary>
    ''' Cuenta el numero de AMPERSANDS que hay en el formato, eso nos indica el numero de bytes que necesitamos ejecutar.
    ''' </summary>
    ''' <param name="Format">cadena con los AMPERSANDS que indican el tamaño de la clave.</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function CountAmpersands(ByVal Format As String) As Integer

        ' Counts every '&' in the format; "&&&&-&&&&-&&&&-&&&&" gives 16, and a format with no '&'
        ' yields an empty key.
        Dim counter As Integer = 0
        Dim i As Integer

        For i = 1 To Len(Format)
            If Mid(Format, i, 1) = "&" Then counter = counter + 1
        Next i

        Return counter

    End Function

    ''' <summary>
    ''' Se ejecuta el algoritmo de creación de la clave y se compara contra la clave entrante.
    ''' </summary>
    ''' <param name="ApplicationKey">llave unica con la que se crea y valida la firma.</param>
    ''' <param name="UserName">nombre del usuario.</param>
    ''' <param name="Key">clave a validar.</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function IsGoodKey(ByVal ApplicationKey As String, ByVal UserName As String, ByVal Key As String, Optional ByVal sFormat As String = DEFAULT_FORMAT, Optional ByVal ValidCharacters As String = VALID_CHARACTERS) As Boolean


        'Trimm and lowercase the Key
        If LCase(Trim(Key)) = LCase(CreateKey(ApplicationKey, UserName, sFormat, ValidCharacters)) Then
            ' The supplied key is trimmed and both sides are lowercased, so letter case and outer
            ' spaces are ignored, but the hyphens from the format must be present.
            Return True
        Else
            Return False
        End If

    End Function

    ''' <summary>
    ''' Lee el archivo de contenidos del archivo especificado y los regresa como RESULT.
    ''' </summary>
    ''' <param name="FullPath">Ruta y nombre del archivo.</param>
    ''' <param name="ErrInfo">Descripción del error en caso de producirse.</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetFileContents(ByVal FullPath As String, Optional ByRef ErrInfo As String = "") As String


        Dim strContents As String
        Dim objReader As IO.StreamReader

        Try

            ' The StreamReader(path) constructor reads with UTF-8 by default and detects a
            ' byte-order mark if present.
            objReader = New IO.StreamReader(FullPath)

            strContents = objReader.ReadToEnd()

            objReader.Close()

            ' The whole file is returned as one string; ErrInfo is left untouched on success.
            Return strContents

        Catch Ex As Exception

            'Retornamos error
            ErrInfo = Ex.Message
            'Salimos
            Exit Function
        End Try


    End Function

    ''' <summary>
    ''' Reemplaza los campos con valores NULL con valores predeterminados.
    ''' </summary>
    ''' <param name="dsXML">Dataset a verificar</param>
    ''' <returns>1 si todo concluyo satisfactoriamente, 0 en cualquier otro caso.</returns>
    ''' <remarks></remarks>
    Public Function SetNullToDefaultValues(ByVal dsXML As DataSet) As Integer


        Dim dtDefaultDate As DateTime
        Try

            'Verificamos si el dataset viene nulo
            'o bien no contiene tablas.
            If dsXML IsNot Nothing AndAlso dsXML.Tables.Count > 0 Then
                ' Every table, row and column is visited, and values are changed in place on the
                ' caller's DataSet.
                For Each oDt As DataTable In dsXML.Tables
                    If oDt.Rows.Count > 0 Then
                        For Each oRow As DataRow In oDt.Rows
                            For Each col As DataColumn In oDt.Columns
                                'Se pregunta si el campo trae null
                                'o viene vacio.
                                If oRow(col.ColumnName) Is DBNull.Value OrElse oRow(col.ColumnName).ToString.Trim = String.Empty Then
                                    'actualizamos el campo con un valor por defecto.
                                    dtDefaultDate = New Date(2000, 1, 1)
                                    If col.DataType Is Type.GetType("System.String") Then
                                        ' Strings become a single period, which is not empty, so
                                        ' running the method again leaves them unchanged.
                                        oRow(col.ColumnName) = "."
                                    ElseIf col.DataType Is Type.GetType("System.Int32") Then
                                        oRow(col.ColumnName) = 0
                                    ElseIf col.DataType Is Type.GetType("System.DateTime") Then
                                        oRow(col.ColumnName) = dtDefaultDate
                                    ElseIf col.DataType Is Type.GetType("System.Decimal") Then
                                        ' The Double literal 0.0 is converted by the DataRow to
                                        ' the column's type, giving zero in Decimal columns.
                                        oRow(col.ColumnName) = 0.0
                                    ElseIf col.DataType Is Type.GetType("System.Double") Then
                                        oRow(col.ColumnName) = 0.0
                                    ElseIf col.DataType Is Type.GetType("System.Boolean") Then
                                        oRow(col.ColumnName) = False
                                    ElseIf col.DataType.IsValueType Then
                                        oRow(col.ColumnName) = Activator.CreateInstance(col.DataType)
                                    ElseIf col.DataType Is GetType(Object) Then
                                        oRow(col.ColumnName) = "."
                                    End If
                                End If
                            Next
                        Next
                    End If
                Next
            End If
            ' Returns 1 on success, also for a Nothing or table-less dataset; 0 on any exception,
            ' with changes made before it kept.
            Return 1
        Catch ex As Exception
            Return 0
        End Try


    End Function

    ''' <summary>
    ''' Retorna si es un version de sql 2005, en caso de que sea menor, devuelve true
    ''' </summary>
    ''' <param name="ClientSQLVersion">string con el estilo X.XX.XXXX.XX</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function SQLIsLowerThan2005(ByVal ClientSQLVersion As String) As Boolean
        ' The major version is the text before the first dot, and SQL Server 2005 is major version
        ' 9.
        Dim aryVersion() As String = Split(ClientSQLVersion, ".")
        Dim nIntVersion As Integer
        If Not aryVersion Is Nothing AndAlso aryVersion.Length > 0 Then
            nIntVersion = CInt(aryVersion(0))
            ' "8.00.2039" gives 8 and returns True; "9.00.1399" or "10.50.1600" return False; a
            ' non-numeric first part makes CInt raise.
            If nIntVersion < 9 Then
                Return True
            End If
        End If

        Return False
    End Function

#Region "CONEXION - PROYECTO"

    Public Function GetProjectConnectionString(ByVal ProjectId As Integer) As String
        Try
            ' Zero or negative ids mean no project, and the global system connection is returned.
            If ProjectId <= 0 Then
                Return PROCNASA.GLOBAL.CONFIG.SystemConnectionString
            End If
            Dim _chkNetService As New Chk_Net.BusinessLayer.CLS_LicenseServiceProxy
            ' LicenseServiceActive is called before any lookup, and the same proxy is used as the
            ' fallback source below.
            _chkNetService.LicenseServiceActive()

            Dim objBook As CHK_NET.EntityObjects.CLS_ProjectInfo
            Dim BlProject As New Chk_Net.BusinessLayer.CLS_Project
            objBook = BlProject.GetProjectFromSys(ProjectId)
            ' The project is looked up locally first and only falls back to the license service
            ' when that returns Nothing.
            If objBook Is Nothing Then objBook = _chkNetService.GetProject(ProjectId)

            If Not objBook Is Nothing AndAlso objBook.Id > 0 Then
                ' The connection string is built from the project's ebook server, user, password
                ' and database.
                Return PROCNASA.DataAccess.SqlHelper.BuildSQLConnectionString(objBook.EbookServer, _
                                                                  objBook.EbookUser, _
                                                                  objBook.EbookPassword, _
                                                                  objBook.EbookDatabase)
            Else
                Return Nothing
            End If

        Catch ex As Exception
            ' Any exception becomes Nothing, the same result as an unknown project, so callers
            ' cannot tell the two apart.
            Return Nothing
        End Try
    End Function

    Public Function GetSatelliteAlert(ByVal ProjectID As Integer, ByVal ProgramCode As String) As String
        Dim conn As String = PROCNASA.GLOBAL.CONFIG.SystemConnectionString
        ' With a positive id, conn may end up Nothing when the project cannot be resolved, and
        ' that Nothing is passed on as the connection string.
        If ProjectID > 0 Then conn = GetProjectConnectionString(ProjectID)

        Return GetSatelliteAlert(conn, ProgramCode)
    End Function

    ''' <summary>
    ''' Returns Nothing when the satellite for ProgramCode exists and is active; otherwise it
    ''' returns a Spanish message to show, so Nothing means no alert.
    ''' </summary>
    Public Function GetSatelliteAlert(ByVal ConnectionString As String, ByVal ProgramCode As String) As String
        Try
            Dim BieSat As New Chk_Net.BusinessLayer.CLS_SatelliteBAL
            BieSat.ConnectionString = ConnectionString
            Dim objSatellite As CHK_NET.EntityObjects.CLS_SatelliteInfo = BieSat.GetSatellite(ProgramCode)

            If objSatellite Is Nothing Then Return String.Format("El proyecto configurado no tiene instalado {0}.", ProgramCode)
            If Not objSatellite.IsActive Then Return String.Format("El proyecto configurado no tiene activado {0}.", ProgramCode)

            Return Nothing
        Catch ex As Exception
            ' Connection or lookup failures come back as message text instead of being thrown.
            Return String.Format("No se pudo establecer la conexión con el proyecto configurado: {0}", ex.Message)
        End Try
    End Function

#End Region

    ''' <summary>
    ''' Ejecuta instrucción para modificar longitud de campos varchar en tablas de conceptor
    ''' </summary>
    ''' <param name="TableName">Nombre de la tabla</param>
    ''' <param name="ColumnName">Campo a modificar la longitud</param>
    ''' <param name="NewLength">Nueva longitud</param>
    ''' <remarks></remarks>
    Public Sub AlterColumnVarchar(ByVal TableName As String, _
                                  ByVal ColumnName As String, _
                                  ByVal NewLength As Integer)
        Try
            ' Blank table or column names, or a length of zero or less, make the method do nothing
            ' without raising.
            If Not String.IsNullOrWhiteSpace(TableName) AndAlso _
                Not String.IsNullOrWhiteSpace(ColumnName) AndAlso _
                NewLength > 0 Then

                ' One T-SQL batch reads the column's current maximum length into @length and then
                ' alters the column only when needed.
                Dim Sql As String = "declare @length int "
                Sql &= String.Format("select @length = character_maximum_length from information_schema.columns where table_name = '{0}' and column_name = '{1}' ", TableName.Replace("'", "''"), ColumnName.Replace("'", "''"))

                ' 4000 is the largest fixed nvarchar length; anything above it is turned into
                ' nvarchar(max).
                If NewLength <= 4000 Then
                    ' The column is only widened: at 50 with NewLength 100 it is altered, at 200
                    ' it is left alone; an unknown column gives a NULL @length, the comparison is
                    ' not true, and nothing is altered.
                    Sql &= String.Format("if @length < {0} ", NewLength)
                    Sql &= String.Format("alter table {0} alter column {1} nvarchar({2}) ", TableName, ColumnName, NewLength)
                Else
                    ' information_schema reports -1 for max-length columns, so columns already at
                    ' max are skipped.
                    Sql &= "if @length <> -1 "
                    Sql &= String.Format("alter table {0} alter column {1} nvarchar(max) ", TableName, ColumnName)
                End If

                ' The batch always runs on the global system connection string, not on a project
                ' connection.
                PROCNASA.DataAccess.SqlHelper.ExecuteNonQuery(Sql, PROCNASA.GLOBAL.CONFIG.SystemConnectionString)
            End If
        Catch ex As Exception
            ' Errors are rethrown with the method name prefixed to the message, and the original
            ' exception is not kept as inner exception.
            Throw New Exception(String.Format("AlterColumnVarchar: {0}", ex.Message))
        End Try
    End Sub

    ''' <summary>
    ''' Setting NUM_DOC to itself changes no data but makes SQL Server lock the matching header and
    ''' detail rows inside the caller's transaction until it commits or rolls back.
    ''' </summary>
    Public Function LockBookByUpdate(ByVal BookName As String, ByVal Id As Integer, _
                                        ByVal transaction As PROCNASA.DataAccess.CLS_SqlCommandWithTransaction) As Integer
        Try
            Dim Book As New eBOOK.DataLayer.CLS_MAESTRA
            Dim strTable As String = Book.GetHeaderTableName(BookName)
            Dim dtlTable As String = Book.GetDetailTableName(BookName)

            ' When either table name is blank no Return is reached, so the function returns the
            ' Integer default of 0.
            If Not String.IsNullOrWhiteSpace(strTable) AndAlso _
                Not String.IsNullOrWhiteSpace(dtlTable) Then
                Dim sSql As String = _
                    String.Format("UPDATE {0} SET NUM_DOC = NUM_DOC WHERE NUM_DOC = {1} {2}", strTable, Id, vbNewLine)
                sSql &= String.Format("UPDATE {0} SET NUM_DOC = NUM_DOC WHERE NUM_DOC = {1}", dtlTable, Id)

                ' The result is whatever the transaction wrapper's ExecuteNonQuery reports for
                ' that batch.
                Return transaction.ExecuteNonQuery(sSql)
            End If
        Catch ex As Exception
            Throw New Exception(String.Format("LockBookByUpdate :{0}", ex.Message))
        End Try
    End Function

#End Region

End Module
End Namespace
