' Looks up book metadata in the configuration tables dbMAESTRA and dbCONF_BLOQ, builds empty
' schemas of a book's header and detail tables, makes sure field definitions exist in a template,
' and creates books together with their templates and tables. It also has small helpers: RFC and
' time parsing, registration key generation and checking, filling nulls in a DataSet, resolving a
' project's connection string and satellite status, widening nvarchar columns, locking book rows
' inside a transaction, reading referenced assembly versions, saving helps and filters, and bulk
' loading a DataTable into a book's header table. Most functions take a connection string as an
' argument; the others use the global system connection string. The template-building CreateBook
' saves the template first and then calls the overload that saves the book and creates its tables.
' GetSatelliteAlert by project first resolves the connection through GetProjectConnectionString.
Imports LORVAVEX.MINETRA.Satelites.Guardata.Core.DataLayer
Imports LORVAVEX.EVRERA
Imports System.Data.SqlClient
Imports LORVAVEX.EVRERA.DataAccess
Imports LORVAVEX.MINETRA.Satelites.Guardata.Core.EntityObjects
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.BusinessLayer
Imports CLS_Book = LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.CLS_Book
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects
Imports LORVAVEX.MINETRA.CoreFoundation.eBook
Imports LORVAVEX.MINETRA.CoreFoundation.CHK_NET
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.InternalBooks
Namespace BusinessLayer

    ''' <summary>
    ''' A module, so every member is shared and called without an instance. The only state the
    ''' functions have in common is the two constants below and the global configuration.
    ''' </summary>
    Public Module MOD_Funciones

#Region "...AdmGuardata..."

#Region "...Variables"
        Const VALID_CHARACTERS = "0123456789ABCDEFGHJKLMNPQRSTUVWXYZ"
        ''' <summary>
        ''' Every ampersand is one key character. CountAmpersands counts 16 here, so a default key
        ''' has 16 characters. The same pattern is then passed to Format to lay out the result.
        ''' </summary>
        Const DEFAULT_FORMAT = "&&&&-&&&&-&&&&-&&&&"

#End Region

#End Region

#Region "...Métodos"

        ''' <summary>
        ''' Returns the trimmed tab_enc of the first active block (estatus 'A') whose des_bloq
        ''' equals BookName, running on the given connection rather than the global one. A null or
        ''' blank name, or no matching row, gives an empty string and never Nothing.
        ''' </summary>
        Public Function GetHeaderTableNameConcentrador(ByVal BookName As String, ByVal conString As String) As String
            Dim dtHeaderTable As New DataTable
            Try
                If Not BookName Is Nothing AndAlso BookName.Trim <> String.Empty Then
                    ' Single quotes are doubled so the name stays inside the SQL literal; for
                    ' example a'b is sent as a''b.
                    Dim strQuery As String = String.Format("select tab_enc from dbMAESTRA m inner join dbCONF_BLOQ b on m.CVE_BLOQ=b.CVE_BLOQ where (b.estatus='A')and(b.des_bloq='{0}')", Replace(BookName, "'", "''"))
                    Dim dbSchema As CLS_BaseDataObject = New CLS_BaseDataObject
                    dtHeaderTable = CoreFoundation.Common.DataLayer.DataAccess.SQL.SQLDisconectedSchema.ExecuteDatatable(strQuery, conString)
                    If Not dtHeaderTable Is Nothing AndAlso dtHeaderTable.Rows.Count > 0 Then
                        ' Only the first row is read. The query has no ORDER BY, so if two active
                        ' blocks share a name, whichever row the server returns first wins.
                        Return dtHeaderTable.Rows(0)("tab_enc").ToString.Trim
                    End If
                End If
                Return ""
            Catch ex As Exception
                Throw ex
            End Try

        End Function
        ''' <summary>
        ''' Same lookup as the name overload, but keyed on cve_bloq. An id of zero or below returns
        ''' an empty string without touching the database.
        ''' </summary>
        Public Function GetHeaderTableNameConcentrador(ByVal BookId As Integer, ByVal conString As String) As String
            Try
                If BookId > 0 Then
                    Dim dtHeaderTable As DataTable = CoreFoundation.Common.DataLayer.DataAccess.SQL.SQLDisconectedSchema.ExecuteDatatable(
                    String.Format("select tab_enc from dbMAESTRA m inner join dbCONF_BLOQ b on m.CVE_BLOQ=b.CVE_BLOQ where (b.estatus='A')and(b.cve_bloq={0})", BookId.ToString), conString)
                    If Not dtHeaderTable Is Nothing AndAlso dtHeaderTable.Rows.Count > 0 Then
                        Return dtHeaderTable.Rows(0)("tab_enc").ToString.Trim
                    End If
                End If
                Return ""
            Catch ex As Exception
                Throw ex
            End Try

        End Function

        ''' <summary>
        ''' Obtenemos el esquema de una tabla
        ''' </summary>
        ''' <param name="BookName">Nombre del book</param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Function GetHeaderTableSchema(ByVal BookName As String) As DataTable
            ' Resolves the header table name through CLS_MAESTRA, then selects with the condition
            ' (1>2), which is never true. The result is a DataTable that has the table's columns
            ' but no rows. It returns Nothing when the name is blank or no header table is found.
            Dim dtEsquema As DataTable = Nothing
            Try
                GetHeaderTableSchema = Nothing
                If Not BookName Is Nothing AndAlso BookName.Trim <> "" Then
                    Dim strHeaderTableName As String = New CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA().GetHeaderTableName(BookName)
                    If Not strHeaderTableName Is Nothing AndAlso strHeaderTableName.Trim <> "" Then
                        ' This runs on the global system connection string, not on a
                        ' caller-supplied one.
                        dtEsquema = SqlHelper.ExecuteDatatable(
                            String.Format("select * from {0} where (1>2)", strHeaderTableName),
                            [GLOBAL].CONFIG.SystemConnectionString
                        )
                    End If
                End If
                GetHeaderTableSchema = dtEsquema
            Catch ex As Exception
                Throw ex
            End Try
        End Function

        ''' <summary>
        ''' Obtenemos el esquema de una tabla
        ''' </summary>
        ''' <param name="BookName">Nombre del book</param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Function GetDetailsTableSchema(ByVal BookName As String) As DataTable
            ' Mirror of GetHeaderTableSchema for the detail table. The query goes through
            ' CLS_BaseDataObject.ExecuteDatatable with both extra arguments Nothing, so no
            ' connection string is given from here.
            Dim dtColumns As DataTable = Nothing
            Dim Query As String
            Try
                GetDetailsTableSchema = Nothing
                If Not BookName Is Nothing AndAlso BookName.Trim <> "" Then
                    Dim strDetailTableName As String = New CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA().GetDetailTableName(BookName)
                    If Not strDetailTableName Is Nothing AndAlso strDetailTableName.Trim <> "" Then
                        Query = String.Format("select * from {0} where (1>2)", strDetailTableName)
                        Dim dbSchema As CLS_BaseDataObject = New CLS_BaseDataObject
                        dtColumns = dbSchema.ExecuteDatatable(Query, Nothing, Nothing)
                    End If
                End If
                GetDetailsTableSchema = dtColumns
            Catch ex As Exception
                Throw ex
            End Try
        End Function

        ''' <summary>
        ''' Returns the cve_bloq of the first active block named BookName, or 0 when the name is
        ''' blank or no row matches. CInt on the text throws if the stored value is not numeric, and
        ''' that exception reaches the caller.
        ''' </summary>
        Public Function GetBookIdConcentrador(ByVal BookName As String, ByVal conString As String) As Integer
            Dim dtBook As New DataTable
            Try
                If Not BookName Is Nothing AndAlso BookName.Trim <> String.Empty Then
                    dtBook = CoreFoundation.Common.DataLayer.DataAccess.SQL.SQLDisconectedSchema.ExecuteDatatable(
                    String.Format("select b.cve_bloq from dbCONF_BLOQ b where (b.estatus='A')and(b.des_bloq='{0}')", Replace(BookName, "'", "''")), conString)
                    If Not dtBook Is Nothing AndAlso dtBook.Rows.Count > 0 Then
                        Return CInt(dtBook.Rows(0)("cve_bloq").ToString.Trim)
                    End If
                End If
                Return 0
            Catch ex As Exception
                Throw ex
            End Try

        End Function

        ''' <summary>
        ''' Funcion que verifica si existe una definicion de campo dentro de una plantilla, en caso de no existir, la crea
        ''' </summary>
        ''' <param name="nField">
        ''' Entero: representa el numero de campo ordinal
        ''' </param>
        ''' <param name="FieldType">
        ''' Enumerador: Representa el tipo de dato del campo
        ''' </param>
        ''' <param name="FieldName">
        ''' Cadena de texto: Representa el nombre del campo
        ''' </param>
        ''' <param name="TemplateId">
        ''' Representa el numero de plantilla
        ''' </param>
        ''' <returns>
        ''' Entero:
        ''' [-1]: Error en la función
        ''' [0]: El campo ya existe (No reealizó ninguna modificación en la plantilla)
        ''' [1]: El campo no existía (Se creó la definición sin problemas)
        ''' </returns>
        ''' <remarks></remarks>
        Public Function CheckFieldinTemplate(nField As Integer, FieldType As FieldType, FieldName As String, TemplateId As Integer, Documentation As String, Length As Integer) As Integer
            ' The result stays 0 when the field already exists or when FieldType matches none of
            ' the four cases. Otherwise it becomes whatever Insert returns. Any exception is
            ' written to the console and turned into -1, so this overload never throws.
            Dim intReturn As Integer = 0
            Try
                ' Every case first searches by Nombre plus Cve_Doc and inserts only when the
                ' search returns Nothing or an empty array. Calling it twice with the same name
                ' and template therefore creates one definition. Text, date and yes/no fields are
                ' stored as CLS_DOC_GRL01, and numbers as CLS_Doc_Num03.
                Select Case FieldType
                    Case Facturak.FieldType.Texto
                        Dim oTextField As New CLS_DOC_GRL01()
                        oTextField.Nombre = FieldName
                        oTextField.Cve_Doc = TemplateId
                        Dim aTextField() As CLS_DOC_GRL01 = CLS_DOC_GRL01.SimpleHelp_FindBy(oTextField)
                        If aTextField Is Nothing OrElse aTextField.Length = 0 Then
                            Dim oInsertField As New CLS_DOC_GRL01()
                            ' Layout comes from the ordinal. For example, nField = 3 gives Coord_Y
                            ' = 60 and Idx_Tab = 12, so fields are placed 20 apart and their
                            ' Idx_Tab values rise in steps of 4.
                            oInsertField.Coord_Y = (nField * 20)
                            oInsertField.Cve_Doc = TemplateId
                            ' In this overload Dato_Gen receives FieldName, because there is no
                            ' separate description parameter.
                            oInsertField.Dato_Gen = FieldName
                            oInsertField.Documentacion = Documentation
                            oInsertField.Idx_Tab = (nField * 4)
                            oInsertField.Longitud = Length
                            oInsertField.Nombre = FieldName
                            oInsertField.O_Dato = "1"
                            oInsertField.Plantilla = TemplateId
                            oInsertField.Tipo_Sec = "E"
                            intReturn = oInsertField.Insert()
                        End If
                    Case Facturak.FieldType.Fecha

                        Dim oDateField As New CLS_DOC_GRL01()
                        oDateField.Nombre = FieldName
                        oDateField.Cve_Doc = TemplateId
                        Dim aDateField() As CLS_DOC_GRL01 = CLS_DOC_GRL01.SimpleHelp_FindBy(oDateField)
                        If aDateField Is Nothing OrElse aDateField.Length = 0 Then
                            Dim oInsertField As New CLS_DOC_GRL01()
                            oInsertField.Coord_Y = (nField * 20)
                            oInsertField.Cve_Doc = TemplateId
                            oInsertField.Dato_Gen = FieldName
                            oInsertField.Documentacion = Documentation
                            oInsertField.Idx_Tab = nField * 4
                            oInsertField.Longitud = Length
                            oInsertField.Nombre = FieldName
                            oInsertField.O_Dato = "1"
                            ' A date field is written exactly like a text field except that F_Obs
                            ' is "1". The yes/no case below uses F_Obs "3". These values are the
                            ' only thing that separates the three kinds inside CLS_DOC_GRL01.
                            oInsertField.F_Obs = "1"
                            oInsertField.Plantilla = TemplateId
                            oInsertField.Tipo_Sec = "E"
                            intReturn = oInsertField.Insert()
                        End If
                    Case Facturak.FieldType.SINO
                        Dim oBoolField As New CLS_DOC_GRL01()
                        oBoolField.Nombre = FieldName
                        oBoolField.Cve_Doc = TemplateId
                        Dim aBoolField() As CLS_DOC_GRL01 = CLS_DOC_GRL01.SimpleHelp_FindBy(oBoolField)
                        If aBoolField Is Nothing OrElse aBoolField.Length = 0 Then
                            Dim oInsertField As New CLS_DOC_GRL01()
                            oInsertField.Coord_Y = (nField * 20)
                            oInsertField.Cve_Doc = TemplateId
                            oInsertField.Dato_Gen = FieldName
                            oInsertField.Documentacion = Documentation
                            oInsertField.F_Obs = "3"
                            oInsertField.Idx_Tab = (nField * 4)
                            oInsertField.Longitud = Length
                            oInsertField.Nombre = FieldName
                            oInsertField.O_Dato = "1"
                            oInsertField.Plantilla = TemplateId
                            oInsertField.Tipo_Sec = "E"
                            intReturn = oInsertField.Insert()
                        End If
                    Case Facturak.FieldType.Numero
                        ' Numeric definitions use Dato_Num and O_Num in place of Dato_Gen and
                        ' O_Dato, and Longitud is not set for them.
                        Dim oNumberField As New CLS_Doc_Num03()
                        oNumberField.Nombre = FieldName
                        oNumberField.Cve_Doc = TemplateId
                        Dim aNumericField() As CLS_Doc_Num03 = CLS_Doc_Num03.SimpleHelp_FindBy(oNumberField)
                        If aNumericField Is Nothing OrElse aNumericField.Length = 0 Then
                            Dim oInsertField As New CLS_Doc_Num03()
                            oInsertField.Coord_Y = (nField * 20)
                            oInsertField.Cve_Doc = TemplateId
                            oInsertField.Dato_Num = FieldName
                            oInsertField.Documentacion = Documentation
                            oInsertField.Idx_Tab = (nField * 4)
                            oInsertField.Nombre = FieldName
                            oInsertField.O_Num = "1"
                            oInsertField.Plantilla = TemplateId
                            oInsertField.Tipo_Sec = "E"
                            intReturn = oInsertField.Insert()
                        End If
                End Select
                Return intReturn
            Catch ex As Exception
                ' The -1 lets callers tell a failure apart from 0, which means the field was
                ' already there.
                Console.WriteLine("Error en la función Functions.FieldCreation: " & ex.Message)
                Return -1
            End Try
        End Function
        ''' <summary>
        ''' Funcion que verifica si existe una definicion de campo dentro de una plantilla, en caso de no existir, la crea
        ''' </summary>
        ''' <param name="nField">
        ''' Entero: representa el numero de campo ordinal
        ''' </param>
        ''' <param name="FieldType">
        ''' Enumerador: Representa el tipo de dato del campo
        ''' </param>
        ''' <param name="FieldName">
        ''' Cadena de texto: Representa el nombre del campo
        ''' </param>
        ''' <param name="FieldDescription">
        ''' Cadena de texto: Representa la descripcion del campo mostrada al usuario
        ''' </param>
        ''' <param name="TemplateId">
        ''' Representa el numero de plantilla
        ''' </param>
        ''' <param name="Length">
        ''' Longitud del campo
        ''' </param>
        ''' <param name="Width">
        ''' Ancho de despliegue del campo
        ''' </param>
        ''' <param name="Mandatory">
        ''' 
        ''' </param>
        ''' <returns>
        ''' Entero:
        ''' [-1]: Error en la función
        ''' [0]: El campo ya existe (No reealizó ninguna modificación en la plantilla)
        ''' [1]: El campo no existía (Se creó la definición sin problemas)
        ''' </returns>
        ''' <remarks></remarks>
        Public Function CheckFieldinTemplate(nField As Integer, FieldType As FieldType, FieldName As String, FieldDescription As String, TemplateId As Integer, Documentation As String, Length As Integer, Width As Integer, Mandatory As Boolean,
                                             HelpId As Integer, SearchField As String) As Integer
            ' Extended overload that also takes a display description, width, mandatory flag, help
            ' id and search field (CmpBase). There is no yes/no case, so FieldType.SINO matches
            ' nothing and returns 0 without inserting. Unlike the short overload, exceptions are
            ' rethrown here instead of becoming -1.
            Dim intReturn As Integer = 0
            Try
                Select Case FieldType
                    Case Facturak.FieldType.Texto
                        Dim oTextField As New CLS_DOC_GRL01()
                        oTextField.Nombre = FieldName
                        oTextField.Cve_Doc = TemplateId
                        Dim aTextField() As CLS_DOC_GRL01 = CLS_DOC_GRL01.SimpleHelp_FindBy(oTextField)
                        If aTextField Is Nothing OrElse aTextField.Length = 0 Then
                            Dim oInsertField As New CLS_DOC_GRL01()
                            oInsertField.CmpBase = SearchField
                            oInsertField.Coord_Y = (nField * 20)
                            oInsertField.Cve_Doc = TemplateId
                            ' Here Dato_Gen receives FieldDescription, while Nombre keeps the
                            ' internal FieldName.
                            oInsertField.Dato_Gen = FieldDescription
                            oInsertField.Documentacion = Documentation
                            oInsertField.Idx_Tab = (nField * 4)
                            oInsertField.Longitud = Length
                            oInsertField.Nombre = FieldName
                            oInsertField.O_Dato = "1"
                            oInsertField.Plantilla = TemplateId
                            oInsertField.Tipo_Sec = "E"
                            oInsertField.Width = Width
                            ' This overrides the "1" assigned a few lines above: Mandatory True
                            ' gives "1" and False gives "0". IIf returns Object, which is
                            ' converted to the String property.
                            oInsertField.O_Dato = IIf(Mandatory, "1", "0")
                            ' Only the text case stores the help id and Width. The date case sets
                            ' neither, and the numeric case stores the help id in C_Num.
                            oInsertField.C_Dato = HelpId
                            intReturn = oInsertField.Insert()
                        End If
                    Case Facturak.FieldType.Fecha

                        Dim oDateField As New CLS_DOC_GRL01()
                        oDateField.Nombre = FieldName
                        oDateField.Cve_Doc = TemplateId
                        Dim aDateField() As CLS_DOC_GRL01 = CLS_DOC_GRL01.SimpleHelp_FindBy(oDateField)
                        If aDateField Is Nothing OrElse aDateField.Length = 0 Then
                            Dim oInsertField As New CLS_DOC_GRL01()
                            oInsertField.CmpBase = SearchField
                            oInsertField.Coord_Y = (nField * 20)
                            oInsertField.Cve_Doc = TemplateId
                            oInsertField.Dato_Gen = FieldDescription
                            oInsertField.Documentacion = Documentation
                            oInsertField.Idx_Tab = nField * 4
                            oInsertField.Longitud = Length
                            oInsertField.Nombre = FieldName
                            oInsertField.O_Dato = "1"
                            ' Date fields again differ from text fields by F_Obs = "1".
                            oInsertField.F_Obs = "1"
                            oInsertField.Plantilla = TemplateId
                            oInsertField.Tipo_Sec = "E"
                            oInsertField.O_Dato = IIf(Mandatory, "1", "0")
                            intReturn = oInsertField.Insert()
                        End If
                    Case Facturak.FieldType.Numero
                        Dim oNumberField As New CLS_Doc_Num03()
                        oNumberField.Nombre = FieldName
                        oNumberField.Cve_Doc = TemplateId
                        Dim aNumericField() As CLS_Doc_Num03 = CLS_Doc_Num03.SimpleHelp_FindBy(oNumberField)
                        If aNumericField Is Nothing OrElse aNumericField.Length = 0 Then
                            Dim oInsertField As New CLS_Doc_Num03()
                            oInsertField.CmpBase = SearchField
                            oInsertField.Coord_Y = (nField * 20)
                            oInsertField.Cve_Doc = TemplateId
                            oInsertField.Dato_Num = FieldDescription
                            oInsertField.Documentacion = Documentation
                            oInsertField.Idx_Tab = (nField * 4)
                            oInsertField.Nombre = FieldName
                            oInsertField.O_Num = "1"
                            oInsertField.Plantilla = TemplateId
                            oInsertField.Tipo_Sec = "E"
                            ' As in the text case, the "1" set just above is replaced by the
                            ' Mandatory flag.
                            oInsertField.O_Num = IIf(Mandatory, "1", "0")
                            oInsertField.C_Num = HelpId
                            intReturn = oInsertField.Insert()
                        End If
                End Select
                Return intReturn
            Catch ex As Exception
                Throw ex
            End Try
        End Function
        ''' <summary>
        ''' Crea un book desde una aplicación externa (Cualquier aplicación)
        ''' </summary>
        ''' <param name="BookName">Nombre del book</param>
        ''' <param name="Description">Descripcion del book</param>
        ''' <param name="IsForModule">Indica si el book es para un módulo</param>
        ''' <param name="HeaderHeight">Alto del encabezado</param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Function CreateBook(ByVal BookName As String, ByVal Description As String, ByVal IsForModule As Boolean, Interno As Boolean,
                                   HeaderHeight As Short, ConnectionString As String) As Integer
            ' Checks that no book has this name, saves a new template of type Libro described by
            ' the book name with panel height HeaderHeight, and hands that template to the other
            ' overload. The Description argument goes to the book, not to the template. An
            ' existing name or a negative template id raises an exception.
            Try
                Dim BOOK As New CLS_Book()
                BOOK.ConnectionString = ConnectionString
                'Revisamos si ya existía el book con el nombre especificado
                If Not BOOK.ChkifBookExists(BookName) Then
                    'Creamos el book
                    Dim TEMPLATE As New CoreFoundation.eBook.BusinessLayer.CLS_Template()
                    TEMPLATE.Description = BookName
                    TEMPLATE.PnlHeight = HeaderHeight
                    TEMPLATE.TemplateType = CLS_TemplateInfo.eType.Libro
                    Dim TemplateId As Integer = TEMPLATE.Save()
                    ' Id is copied onto the template because the next overload accepts only
                    ' Template.Id > 0. A Save result of 0 passes the negative check here and is
                    ' then rejected there with the "no template data" message.
                    TEMPLATE.Id = TemplateId
                    If TemplateId < 0 Then
                        Throw New Exception("Ocurrió un problema por lo cual no se pudo crear la plantilla.")
                    End If
                    ' The inner call receives this overload's own Interno and connection string
                    ' arguments. The book name is checked for existence again
                    ' there.
                    Return CreateBook(BookName, Description, IsForModule, TEMPLATE, Interno, ConnectionString)
                Else
                    ' Reported as an exception, not as a return code.
                    Throw New Exception("Ya existe un book con ese nombre.")
                End If
            Catch ex As Exception
                Throw ex
            End Try
        End Function

        ''' <summary>
        ''' Crea un book desde una aplicación externa (Cualquier aplicación)
        ''' </summary>
        ''' <param name="BookName">Nombre del book</param>
        ''' <param name="Description">Descripcion del book</param>
        ''' <param name="IsForModule">Indica si el book es para un módulo</param>
        ''' <param name="Template">Plantilla generada</param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Function CreateBook(ByVal BookName As String, ByVal Description As String, ByVal IsForModule As Boolean,
                                   Template As CoreFoundation.eBook.BusinessLayer.CLS_Template, Interno As Boolean, ConnectionString As String) As Integer
            ' Requires the name to be unused and a template with a positive Id. It saves a
            ' CLS_BookInfo whose initial and current folios are both 1, then creates the header
            ' and detail tables. It returns the new book id. A negative result from either step
            ' raises an exception.
            Try
                Dim BOOK As New CLS_Book()
                BOOK.ConnectionString = ConnectionString
                'Revisamos si ya existía el book con el nombre especificado
                If Not BOOK.ChkifBookExists(BookName) Then
                    If Not Template Is Nothing AndAlso Template.Id > 0 Then
                        Dim BookEntity As New CLS_BookInfo()
                        BookEntity.InitialFolio = 1
                        BookEntity.ActualFolio = 1
                        BookEntity.Description = Description
                        BookEntity.IsInternalBook = Interno
                        BookEntity.IsForModule = IsForModule
                        BookEntity.Name = BookName
                        BookEntity.TemplateId = Template.Id
                        Dim BookId As Integer = BOOK.Save(BookEntity)
                        If BookId < 0 Then
                            Throw New Exception("Ocurrió un problema por lo cual no se pudo crear el book.")
                        End If
                        ' Tables are created only after Save succeeds, because
                        ' CreateNormalBookTables receives the same BookEntity that was just saved.
                        If BOOK.CreateNormalBookTables(BookEntity) < 0 Then
                            Throw New Exception("Ocurrió un problema por lo cual no se pudo crear la tabla de encabezado y detalle.")
                        End If
                        Return BookId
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
        ''' Crea un book desde una aplicación externa (Cualquier aplicación)
        ''' </summary>
        ''' <param name="BookName">Nombre del book</param>
        ''' <param name="Description">Descripcion del book</param>
        ''' <param name="IsMonthlyBook">Indica si el book es de control mensual</param>
        ''' <param name="TemplateId">Id de la plantilla generada</param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Function CreateBookOnlyWithFixedFields(ByVal BookName As String, ByVal Description As String,
                                                      ByVal IsMonthlyBook As Boolean, ByVal TemplateId As Integer, ConnectionString As String) As Integer
            ' Like the template overload, but it takes an existing template id, always marks the
            ' book IsForModule, sets isMonthlyBook and leaves IsInternalBook unset. Table creation
            ' goes through CreateBookTablesOnlyFixedFields with the new id, and that call reports
            ' failure as False instead of a negative number.
            Try
                Dim BOOK As New CLS_Book() With {
                    .ConnectionString = ConnectionString
                }
                'Revisamos si ya existía el book con el nombre especificado
                If Not BOOK.ChkifBookExists(BookName) Then
                    ' Zero or negative ids are refused before anything is saved.
                    If TemplateId > 0 Then
                        Dim BookEntity As New CLS_BookInfo()
                        BookEntity.InitialFolio = 1
                        BookEntity.ActualFolio = 1
                        BookEntity.Description = Description
                        BookEntity.isMonthlyBook = IsMonthlyBook
                        BookEntity.Name = BookName
                        BookEntity.TemplateId = TemplateId
                        BookEntity.IsForModule = True
                        Dim BookId As Integer = BOOK.Save(BookEntity)
                        If BookId < 0 Then
                            Throw New Exception("Ocurrió un problema por lo cual no se pudo crear el book.")
                        End If
                        If Not BOOK.CreateBookTablesOnlyFixedFields(BookId) Then
                            Throw New Exception("Ocurrió un problema por lo cual no se pudo crear la tabla de encabezado y detalle.")
                        End If
                        Return BookId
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
        ''' Trims the value and removes every dash and space; for example " AB-12 3" becomes
        ''' "AB123". Nothing or an empty string comes back unchanged.
        ''' </summary>
        Public Function ParseRfcString(Rfc As String) As String
            Dim strRfc As String = Rfc
            If Not String.IsNullOrEmpty(Rfc) Then
                strRfc = Rfc.Trim()
                strRfc = Replace(strRfc, "-", "")
                strRfc = Replace(strRfc, " ", "")
            End If
            Return strRfc
        End Function

        ''' <summary>
        ''' Checks an HH:MM time after removing all spaces. An empty input is valid only when
        ''' strTimeOptional is True. Otherwise the length must be 5 to 8 and a colon must sit at
        ''' index 2. Only the two hour digits and the two minute digits are examined, so anything
        ''' after the minutes, such as ":99" in "12:30:99", is not inspected.
        ''' </summary>
        Public Function gfncIsTimeValid(strTime As String, Optional strTimeOptional As Boolean = True) As Boolean
            strTime = Replace(Trim(strTime), " ", "")
            Dim blnValid As Boolean
            Dim strHours As String
            Dim strMinutes As String
            Dim strSeparator As String = ":"
            If strTime = "" Then
                If strTimeOptional Then
                    blnValid = True
                Else
                    blnValid = False
                End If
            ElseIf Len(strTime) < 5 Or Len(strTime) > 8 Then
                blnValid = False
            ElseIf strTime.Substring(2, 1) <> strSeparator Then
                blnValid = False
            Else
                strHours = strTime.Substring(0, 2)
                strMinutes = strTime.Substring(3, 2)
                If Not (IsNumeric(strHours) And IsNumeric(strMinutes)) Then
                    blnValid = False
                ElseIf strHours < "0" Or strMinutes < "0" Then
                    blnValid = False
                ElseIf strHours < "0" Or strHours > "23" Then
                    blnValid = False
                ElseIf strMinutes < "0" Or strMinutes > "59" Then
                    blnValid = False
                Else
                    blnValid = True
                End If
            End If
            Return blnValid
        End Function

#Region "... Generador de llave..."
        ''' <summary>
        ''' Builds a key with one character for each ampersand in sFormat. Each character comes from
        ''' ValidCharacters and depends on the application key, on the trimmed lowercase user name,
        ''' and on the untrimmed length of UserName. Because of that, "Bob" and "bob" give the same
        ''' key, but " bob" gives a different one. An empty user name throws. An empty
        ''' ApplicationKey makes the Mod by its length divide by zero, which also throws.
        ''' </summary>
        Public Function CreateKey(ApplicationKey As String, UserName As String, Optional sFormat As String = DEFAULT_FORMAT, Optional ValidCharacters As String = VALID_CHARACTERS) As String

            Dim sAns As String = String.Empty
            Dim nKeyChar As Integer
            Dim sSingleKeyChar As String = String.Empty
            Dim nKeyCharAscIiNo As String = String.Empty
            Dim sCharSet As String = String.Empty
            Dim nUserNameChar As Integer
            Dim sChar As String = String.Empty

            sChar = LCase$(Trim$(UserName))
            If Len(sChar) = 0 Then
                Throw New Exception("Nombre de usuario no valido")
            End If

            For nUserNameChar = 1 To CountAmpersands(sFormat)
                ' The characters are taken from position (i Mod length) + 1. With a 4-letter name,
                ' i = 1 reads the second letter and i = 4 wraps to the first, so the strings are
                ' walked starting one place in.
                Dim sLetter As String = Mid(sChar, (nUserNameChar Mod Len(sChar)) + 1, 1)
                sSingleKeyChar = Mid(ApplicationKey, (nUserNameChar Mod Len(ApplicationKey)) + 1, 1)
                ' Mod binds tighter than +, so this is (X Mod 34) + 1 and always falls in 1..34.
                ' For example, key character 'A' (65), i = 1 and an application key of length 4
                ' give 65*4 + 1 = 261, 261 Mod 34 = 23, and 23 + 1 = 24.
                nKeyChar = (((Asc(sSingleKeyChar) * nUserNameChar) * Len(ApplicationKey)) + 1) Mod Len(ValidCharacters) + 1
                Dim sXorLetter As String = Chr(Asc(sLetter) Xor nKeyChar)
                ' This uses Len(UserName), the raw argument including any surrounding spaces, not
                ' the trimmed sChar.
                nKeyChar = (((Asc(sSingleKeyChar) * nUserNameChar) * Len(UserName)) + 1) Mod Len(ValidCharacters) + 1
                ' The letter is XORed again with the second mask and then with the key character's
                ' code. The result is reduced modulo the alphabet length plus one, so Mid always
                ' gets a valid 1-based index and returns exactly one character.
                nKeyCharAscIiNo = ((Asc(CStr(Chr(Asc(sXorLetter) Xor nKeyChar))) Xor Asc(sSingleKeyChar)) Mod Len(ValidCharacters)) + 1
                sCharSet &= Mid(ValidCharacters, nKeyCharAscIiNo, 1)
            Next
            ' Both the number of characters generated and the layout handed to Format come from
            ' the same sFormat.
            Return Format(sCharSet, sFormat)

        End Function

        ''' <summary>
        ''' Counts "&amp;" characters with a 1-based scan. An empty format gives 0, and CreateKey
        ''' then produces an empty key.
        ''' </summary>
        Private Function CountAmpersands(Format As String) As Integer

            Dim nChar As Integer
            Dim nAns As Integer = 0
            For nChar = 1 To Len(Format)
                If Mid$(Format, nChar, 1) = "&" Then nAns = nAns + 1
            Next
            Return nAns

        End Function

        'This function is used to validate a Registration Key
        Public Function IsGoodKey(ApplicationKey As String, UserName As String, Key As String, Optional sFormat As String = DEFAULT_FORMAT, Optional ValidCharacters As String = VALID_CHARACTERS) As Boolean

            'Verify a purposed to confirm that they are identical
            If LCase(Trim$(Key)) = LCase(CreateKey(ApplicationKey, UserName, sFormat, ValidCharacters)) Then
                ' The expected key is rebuilt and both keys are compared in lowercase, with only
                ' the entered key trimmed. Letter case and surrounding spaces in the entered key
                ' are ignored, but separators must match what Format produced.
                Return True
            Else
                Return False
            End If
        End Function
#End Region

        ''' <summary>
        ''' Reads the whole file as one string. On any exception it stores the message in ErrInfo
        ''' and returns Nothing. On success ErrInfo is left untouched, so callers should test the
        ''' return value, not ErrInfo.
        ''' </summary>
        Public Function GetFileContents(FullPath As String, Optional ByRef ErrInfo As String = "") As String

            Dim strContents As String
            Dim objReader As System.IO.StreamReader

            Try

                ' StreamReader is built with its default encoding, which detects a byte order mark
                ' and otherwise reads UTF-8.
                objReader = New System.IO.StreamReader(FullPath)

                strContents = objReader.ReadToEnd()

                objReader.Close()

                Return strContents

            Catch Ex As Exception
                ErrInfo = Ex.Message
            End Try

            ' Reached only after the catch block, because the success path has already returned.
            GetFileContents = Nothing

        End Function

        ''' <summary>
        ''' Walks every table, row and column and replaces DBNull or whitespace-only values with a
        ''' typed default, changing the rows in place. It returns 1 when the walk finishes and 0 on
        ''' any exception. Changes made before the exception stay in the DataSet.
        ''' </summary>
        Public Function SetNullToDefaultValues(ByVal dsXML As DataSet) As Integer
            Dim ldtFechaNula As DateTime
            Try
                If Not dsXML Is Nothing AndAlso dsXML.Tables.Count > 0 Then
                    For Each dtDatos As DataTable In dsXML.Tables
                        If dtDatos.Rows.Count > 0 Then
                            For Each drDatos As DataRow In dtDatos.Rows
                                For Each dcDatos As DataColumn In dtDatos.Columns
                                    ' For value-type columns ToString is never blank, so only
                                    ' DBNull triggers a replacement. A string column holding "   "
                                    ' is also replaced, with ".".
                                    If drDatos(dcDatos.ColumnName) Is DBNull.Value OrElse drDatos(dcDatos.ColumnName).ToString.Trim = String.Empty Then
                                        'Establecemos el default de acuerdo al tipo de columna
                                        ldtFechaNula = #1/1/2000#
                                        ' Types are tested in order. String and Object columns get
                                        ' ".", Int32 gets 0, DateTime gets 1/1/2000, Decimal and
                                        ' Double get 0, and Boolean gets False.
                                        If dcDatos.DataType Is Type.GetType("System.String") Then
                                            drDatos(dcDatos.ColumnName) = "."
                                        ElseIf dcDatos.DataType Is Type.GetType("System.Int32") Then
                                            drDatos(dcDatos.ColumnName) = 0
                                        ElseIf dcDatos.DataType Is Type.GetType("System.DateTime") Then
                                            drDatos(dcDatos.ColumnName) = ldtFechaNula
                                        ElseIf dcDatos.DataType Is Type.GetType("System.Decimal") Then
                                            drDatos(dcDatos.ColumnName) = 0.0
                                        ElseIf dcDatos.DataType Is Type.GetType("System.Double") Then
                                            drDatos(dcDatos.ColumnName) = 0.0
                                        ElseIf dcDatos.DataType Is Type.GetType("System.Boolean") Then
                                            drDatos(dcDatos.ColumnName) = False
                                        ElseIf dcDatos.DataType.IsValueType Then
                                            ' Any other value type gets its zero value from
                                            ' Activator.CreateInstance; for example an Int64
                                            ' column becomes 0 and a Guid column the empty Guid.
                                            ' Reference types other than String and Object keep
                                            ' DBNull.
                                            drDatos(dcDatos.ColumnName) = Activator.CreateInstance(dcDatos.DataType)
                                        ElseIf dcDatos.DataType Is GetType(Object) Then
                                            drDatos(dcDatos.ColumnName) = "."
                                        End If
                                    End If
                                Next
                            Next
                        End If
                    Next
                End If
                Return 1
            Catch ex As Exception
                Return 0
            End Try
        End Function
        ''' <summary>
        ''' Funcion temporal para validar la version del servidor SQL. Solo requerido para no dar de alta SQLSERVER en LoginManager
        ''' si el cliente tiene menor a 2005, donde se requiere convertir todos los campos TEXT para que quepan mas de 4000 caracteres
        ''' </summary>
        ''' <param name="ClientSQLVersion"></param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Function SQLIsLowerThan2005(ClientSQLVersion As String) As Boolean
            ' Only the first dot-separated part of the version string is read. "8.00.2039" gives 8
            ' and returns True, while "10.50.1600" returns False. A first part that is not numeric
            ' makes CInt throw, and the exception reaches the caller.
            Dim SQLVersions() As String
            SQLVersions = Split(ClientSQLVersion, ".")
            If Not SQLVersions Is Nothing AndAlso SQLVersions.Length > 0 AndAlso CInt(SQLVersions(0)) < 9 Then
                Return True
            End If
            Return False
        End Function

        ''' <summary>
        ''' Ids of zero or below map to the global system connection string. For other ids the
        ''' license service is activated, the project is looked up locally through
        ''' GetProjectFromSys, and only when that gives Nothing is the license service proxy asked.
        ''' The connection string is built from the project's server, user, password and database. A
        ''' missing project or any exception returns Nothing.
        ''' </summary>
        Public Function GetProjectConnectionString(ProjectId As Integer) As String
            Try
                If ProjectId <= 0 Then
                    Return [GLOBAL].CONFIG.SystemConnectionString
                End If
                Dim HERRAMIENTASGL As New CoreFoundation.Chk_Net.BusinessLayer.CLS_LicenseServiceProxy()
                HERRAMIENTASGL.LicenseServiceActive()
                Dim Proyecto As CoreFoundation.CHK_NET.EntityObjects.CLS_ProjectInfo = (New CoreFoundation.Chk_Net.BusinessLayer.CLS_Project).GetProjectFromSys(ProjectId)
                If Proyecto Is Nothing Then
                    Proyecto = HERRAMIENTASGL.GetProject(ProjectId)
                End If
                ' A project object whose Id is not positive is treated as not found.
                If Not Proyecto Is Nothing AndAlso Proyecto.Id > 0 Then
                    'Construimos la cadena de conexión
                    Dim ConnStr As String = SqlHelper.BuildSQLConnectionString(Proyecto.EbookServer,
                                                            Proyecto.EbookUser,
                                                            Proyecto.EbookPassword,
                                                            Proyecto.EbookDatabase)
                    Return ConnStr
                Else
                    Return Nothing
                End If
            Catch ex As Exception
                Return Nothing
            End Try
        End Function
#Region "..:: Validación de Satelites"
        ''' <summary>
        ''' Devuelve el string con la alerta de activación de Satelites o Nothing si es el satelite esta activo
        ''' </summary>
        ''' <param name="ProgramCode"></param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Function GetSatelliteAlert(ProjectID As Integer, ProgramCode As String) As String
            ' With a positive id the project connection string is used even when it came back as
            ' Nothing. The other overload then catches the resulting failure and returns its
            ' connection message.
            Dim ConnString = [GLOBAL].CONFIG.SystemConnectionString
            If ProjectID > 0 Then
                ConnString = GetProjectConnectionString(ProjectID)
            End If
            Return GetSatelliteAlert(ConnString, ProgramCode)
        End Function

        ''' <summary>
        ''' Returns Nothing when the satellite exists and is active; otherwise it returns a
        ''' user-facing message. Callers should treat Nothing as "allowed". Exceptions never escape:
        ''' they become the connection-failure message with the original text appended.
        ''' </summary>
        Public Function GetSatelliteAlert(ConnectionString As String, ProgramCode As String) As String
            Try
                Dim ObjSatBal = New CoreFoundation.Chk_Net.BusinessLayer.CLS_SatelliteBAL With {
                    .ConnectionString = ConnectionString
                }
                Dim Sat = ObjSatBal.GetSatellite(ProgramCode)
                ' A missing satellite record and an inactive one produce different messages, so
                ' the user can tell "not installed" from "not activated".
                If Sat Is Nothing Then
                    'Devolvemos la alerta de satelite no instalado
                    Return String.Format("El proyecto configurado no tiene instalado {0}.", ProgramCode)
                End If
                If Not Sat.IsActive Then
                    'Devolvemos la alerta de satelite no activado
                    Return String.Format("El proyecto configurado no tiene activado {0}.", ProgramCode)
                End If
                Return Nothing
            Catch ex As Exception
                Return String.Format("No se pudo establecer la conexión con el proyecto configurado: {0}", ex.Message)
            End Try
        End Function
#End Region
#Region "..:: Alteración de columnas para mayor longitud de caracteres conservando los actuales"
        ''' <summary>
        ''' Metodo para modificar columnas con tipo de dato varhar(SQL)
        ''' para información de objetos anteriores a Dx3 para evitar información mayor a 255 caracteres.
        ''' Se valida primeramente si la longitud del campo es menor a 'NewLength' del column que entra para poder aumentarle la longitud del campo, de lo contrario se integra la información sin validar el tamaño de la cadena.
        ''' </summary>
        ''' <param name="TableName"></param>
        ''' <param name="ColumnName"></param>
        ''' <param name="NewLength"></param>
        ''' <remarks></remarks>
        Public Sub AlterColumnVarchar(TableName As String, ColumnName As String, NewLength As Integer)
            ' Builds one T-SQL batch that reads the column's current character_maximum_length from
            ' information_schema and alters the column only when that length is too short, so
            ' existing data is kept and the column is never shrunk. Blank names or a non-positive
            ' length skip the call entirely.
            Try
                If Not String.IsNullOrWhiteSpace(TableName) AndAlso Not String.IsNullOrWhiteSpace(ColumnName) AndAlso NewLength > 0 Then
                    Dim strQuerySelect As String = "declare @length int "
                    strQuerySelect &= String.Format("select @length = character_maximum_length from information_schema.columns where table_name = '{0}' and column_name = '{1}' ", Replace(TableName, "'", "''"), Replace(ColumnName, "'", "''"))
                    ' 4000 is the largest explicit nvarchar length. Up to that limit, a current
                    ' length of 255 with NewLength 1000 is widened to nvarchar(1000), while a
                    ' column already at 2000 is left alone.
                    If NewLength <= 4000 Then
                        strQuerySelect &= String.Format("if @length < {0} ", NewLength)
                        strQuerySelect &= String.Format("alter table {0} alter column {1} nvarchar({2}) ", TableName, ColumnName, NewLength)
                    Else
                        ' information_schema reports -1 for nvarchar(max), so a column that is
                        ' already max is not altered again. When the column is not found, @length
                        ' stays NULL, both comparisons are not true, and nothing is altered.
                        strQuerySelect &= "if @length <> -1 "
                        strQuerySelect &= String.Format("alter table {0} alter column {1} nvarchar(max) ", TableName, ColumnName)
                    End If
                    ' Runs on the global system connection string, whatever database the book data
                    ' lives in.
                    SqlHelper.ExecuteNonQuery(strQuerySelect, LORVAVEX.EVRERA.GLOBAL.CONFIG.SystemConnectionString)
                End If
            Catch ex As Exception
                ' Only the message is carried into the new exception, prefixed with the method
                ' name.
                Throw New Exception(String.Format("AlterColumnVarchar: {0}", ex.Message))
            End Try
        End Sub
        ''' <summary>
        ''' Bloqueamos el book por el periodo de tiempo del proceso de guardado
        ''' </summary>
        ''' <param name="BookName">Nombre del book a bloquear</param>
        ''' <param name="Id">Identificador del book a bloquear</param>
        ''' <param name="transaction">Transaccion de donde se realiza el bloqueo</param>
        ''' <remarks></remarks>
        Public Function LockBookByUpdate(BookName As String, Id As Integer, transaction As CLS_SqlCommandWithTransaction) As Integer
            ' Runs a no-op update of NUM_DOC for the given Id on both the header table and the
            ' detail table, inside the caller's transaction. The row locks it takes are held until
            ' that transaction ends, so another save of the same document waits. When either table
            ' name cannot be resolved, nothing runs and the function returns 0, the Integer
            ' default.
            Try
                Dim BooksModel As New CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA()
                Dim HeaderTable As String = BooksModel.GetHeaderTableName(BookName)
                Dim DetailTable As String = BooksModel.GetDetailTableName(BookName)
                If Not String.IsNullOrWhiteSpace(HeaderTable) AndAlso Not String.IsNullOrWhiteSpace(DetailTable) Then
                    ' vbCrLf separates the two UPDATE statements so they go to the server as one
                    ' batch.
                    Dim strQuery As String = String.Format("UPDATE {0} SET NUM_DOC = NUM_DOC WHERE NUM_DOC = {1} {2}", HeaderTable, Id, vbCrLf)
                    strQuery &= String.Format("UPDATE {0} SET NUM_DOC = NUM_DOC WHERE NUM_DOC = {1}", DetailTable, Id)
                    ' The value returned is whatever the transaction wrapper's ExecuteNonQuery
                    ' returns for the combined batch.
                    Return transaction.ExecuteNonQuery(strQuery)
                End If
            Catch ex As Exception
                Throw New Exception(String.Format("LockBookByUpdate :{0}", ex.Message))
            End Try
        End Function

#End Region

        ''' <summary>
        ''' Finds ProgramCode.exe in the directory of the executing assembly, loads it, and returns
        ''' the name of its highest-versioned reference whose name starts with DllName followed by
        ''' ".v", with ".dll" added. For example, references Lib.v12 and Lib.v13 give "Lib.v13.dll".
        ''' A missing executable, no matching reference (First throws), or any load error returns
        ''' Nothing.
        ''' </summary>
        Function GetReferenceVersionDll(ProgramCode As String, DllName As String) As String
            Try
                ' CodeBase is a file URI. GetDirectoryName turns it into a path that begins with
                ' "file:" plus a separator, and stripping that prefix leaves a plain directory
                ' path.
                Dim ExePath As String = System.IO.Path.GetDirectoryName(System.Reflection.Assembly.GetExecutingAssembly().GetName().CodeBase).Replace(String.Format("file:{0}", System.IO.Path.DirectorySeparatorChar), "")
                ExePath = String.Format("{0}{1}{2}.exe", ExePath, System.IO.Path.DirectorySeparatorChar, ProgramCode)
                If Not System.IO.File.Exists(ExePath) Then
                    Throw New Exception(String.Format("No existe el ejecutable '{0}'", ProgramCode))
                End If
                Dim assembly = System.Reflection.Assembly.LoadFile(ExePath)

                ' The matching references are sorted by assembly version, highest first, so First
                ' picks the newest.
                Dim versions = assembly.GetReferencedAssemblies().Where(Function(a) a.Name.StartsWith(String.Format("{0}.v", DllName))).OrderByDescending(Function(a) a.Version)
                Dim version = versions.First().Name.ToString()

                If Not String.IsNullOrEmpty(version) Then
                    version &= ".dll"
                End If

                Return version
            Catch ex As Exception
                Return Nothing
            End Try

        End Function
#Region "..:: Generar ayuda o filtro."
        ''' <summary>
        ''' Obtiene o crea una nueva ayuda para los menus de filtrado.
        ''' </summary>
        ''' <param name="bookName"></param>
        ''' <param name="helpInfo"></param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Function GetOrCreateHelper(bookName As String, helpInfo As CLS_TabEstInfo, Optional sufix As String = "") As Integer
            'Dentro de la ayuda buscamos el id del header pero no del detail, esto es para tratar unos books estaticos.
            Try
                ' The help is identified by the description "AYUDA-" + book name + suffix, and its
                ' code is "AF4-" + book id + suffix. For example, book id 15 with suffix "2" gives
                ' code "AF4-152". The id returned by GetHelpId for that description is placed in
                ' the entity, so Save receives the existing id when one is found. The function
                ' returns what Save returns.
                If String.IsNullOrEmpty(bookName) Then
                    Throw New Exception("Nombre del book es nulo o vacio")
                End If
                If helpInfo Is Nothing Then
                    Throw New Exception("Entidad de la ayuda es nula")
                End If
                Dim helpModel As New CoreFoundation.eBook.BusinessLayer.CLS_HELP()
                Dim helpId = helpModel.GetHelpId(String.Format("AYUDA-{0}{1}", bookName, sufix))
                ' The book must exist, because its id forms the code and its header table becomes
                ' the help's TableName.
                Dim bookInfo = New CoreFoundation.eBOOK.BusinessLayer.CLS_Book().GetBook(bookName)
                If bookInfo Is Nothing Then
                    Throw New Exception("No existe info de la entidad del book")
                End If
                Dim newEntity As New CLS_TabEstInfo() With {
                        .Id = helpId,
                        .Header1 = helpInfo.Header1,
                        .Field1 = helpInfo.Field1,
                        .Header2 = helpInfo.Header2,
                        .Field2 = helpInfo.Field2,
                        .Code = String.Format("AF4-{0}{1}", bookInfo.Id.ToString(), sufix),
                        .Description = String.Format("AYUDA-{0}{1}", bookName, sufix),
                        .TableName = bookInfo.HeaderTableName,
                        .FilterId = helpInfo.FilterId
                    }
                Return helpModel.Save(newEntity)
            Catch ex As Exception
                ' Every failure, including the argument checks above, is rethrown with the
                ' function name and a newline added.
                Throw New Exception(String.Format("GetOrCreateHelper: {0}{1}", ex.Message, Environment.NewLine))
            End Try
        End Function

        ''' <summary>
        ''' Obtine o crea nuevo filtro por un nombre de plantilla
        ''' </summary>
        ''' <param name="filterName"></param>
        ''' <param name="templateName"></param>
        ''' <param name="filterData"></param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Function GetOrCreateFilter(filterName As String, templateName As String, filterData As List(Of CoreFoundation.eBook.BusinessLayer.CLS_TemplateFilters_Detail)) As Integer
            Try
                ' Validates the arguments and resolves the template id by name. It looks for a
                ' filter with the same description on that template and reuses its id. It rebuilds
                ' the detail list, generates the selection string with GenerateFilterString and
                ' saves. The existing id is returned when one was found; otherwise Save's result
                ' is returned.
                If String.IsNullOrEmpty(filterName) Then
                    Throw New Exception("Nombre del filtro es nulo o vacio")
                End If
                If String.IsNullOrEmpty(templateName) Then
                    Throw New Exception("Nombre de la plantilla es nulo o vacio")
                End If
                If filterData Is Nothing OrElse filterData.Count = 0 Then
                    Throw New Exception("Entidad del filtro es nulo o vacio")
                End If
                'Buscamos la plantilla:
                Dim templateId As Integer = New CoreFoundation.eBook.BusinessLayer.CLS_Template(templateName).Id
                Dim filterId As Integer = 0
                'Validamos si ya existía el filtro con el nombre especificado
                Dim filters As List(Of CLS_TemplateFilters) = CLS_TemplateFilters.FindBy(New CLS_TemplateFilters() With {.FilterDescription = filterName, .TemplateId = templateId})
                If Not filters Is Nothing AndAlso filters.Count > 0 Then
                    filterId = filters.First().FilterId 'Se asume que solo debe haber uno, pues no hay filtros sin formula, aunque el template sea diferente asi que tomamos el primero.
                End If
                Dim filterDetail As New List(Of CoreFoundation.eBook.BusinessLayer.CLS_TemplateFilters_Detail)()
                ' The counter is incremented before it is used, so variable names start at @ftro2.
                ' Three items become @ftro2, @ftro3 and @ftro4.
                Dim ind As Integer = 1
                For Each filterItem As CoreFoundation.eBook.BusinessLayer.CLS_TemplateFilters_Detail In filterData
                    ind += 1
                    ' Copies are made so that VariableName can be assigned without touching the
                    ' caller's list items.
                    filterDetail.Add(New CoreFoundation.eBook.BusinessLayer.CLS_TemplateFilters_Detail() With {
                        .VariableName = String.Format("@ftro{0}", ind),
                        .Concatena = filterItem.Concatena,
                        .FieldName = filterItem.FieldName,
                        .FieldDescription = filterItem.FieldDescription,
                        .FieldBookType = filterItem.FieldBookType,
                        .SectionType = filterItem.SectionType,
                        .Operator = filterItem.Operator,
                        .DefValue = filterItem.DefValue
                    })
                Next
                Dim filter As New CLS_TemplateFilters() With {
                    .FilterDescription = filterName,
                    .FilterSelection = CLS_TemplateFilters.GenerateFilterString(filterDetail, True),
                    .TemplateId = templateId,
                    .FilterCollection = filterDetail,
                    .FilterId = filterId
                }
                Dim lastId As Integer = filter.Save()
                ' A new filter returns the id from Save. An existing filter returns the id it was
                ' found with, whatever Save returned.
                Return IIf(filterId = 0, lastId, filterId)
            Catch ex As Exception
                Throw New Exception(String.Format("GetOrCreateHelper: {0}{1}", ex.Message, Environment.NewLine))
            End Try
        End Function
#End Region

#Region "..:: Copia masiva de datos (En caso de un datatable, nada mas esta rutina"
        ''' <summary>
        ''' Hace un copiado masivo de datos a un book especifico usando el mapeo de la estructura indicada
        ''' </summary>
        ''' <param name="DT"></param>
        ''' <param name="Columns"></param>
        ''' <param name="BookName"></param>
        ''' <param name="ConnectionString"></param>
        ''' <returns>Devuelve el ultimo numero de movimiento de los registros insertados, cero si fallo por alguna razon</returns>
        ''' <remarks></remarks>
        Public Function BulkCopyDataTableToBookName(DT As DataTable, Columns As List(Of SqlClient.SqlBulkCopyColumnMapping), BookName As String, ConnectionString As String) As Integer
            ' The header table is resolved before the Try block, so a failure in this lookup
            ' reaches the caller without the function-name prefix.
            Dim HeaderTable As String = (New CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA()).GetHeaderTableName(BookName)
            Dim bulkCopy As SqlClient.SqlBulkCopy = Nothing
            Try
                If String.IsNullOrEmpty(HeaderTable) Then
                    Throw New Exception("No existe el book o nombre incorrecto!")
                End If
                If String.IsNullOrEmpty(ConnectionString) Then
                    Throw New Exception("Cadena de conexión en blanco o nulo!")
                End If
                bulkCopy = New SqlClient.SqlBulkCopy(ConnectionString) With {.DestinationTableName = HeaderTable}

                Dim movNum As Integer
                ' This reads the block's current folio (FOL_ACT). A NULL comes back as DBNull, its
                ' text is empty, TryParse fails and movNum stays 0, which is then raised to 1.
                Integer.TryParse(SqlHelper.ExecuteScalar(String.Format("DECLARE @NUM_DOC INT SELECT TOP 1 @NUM_DOC = FOL_ACT FROM DBCONF_BLOQ WHERE DES_BLOQ = '{0}' AND ESTATUS = 'A' SELECT @NUM_DOC", Replace(BookName, "'", "''")), ConnectionString).ToString(), movNum)
                If movNum = 0 Then
                    movNum = 1
                End If
                Dim bookId As Integer
                ' The book id is read the same way and is stamped into CVE_BLOQ on every new row.
                Integer.TryParse(SqlHelper.ExecuteScalar(String.Format("DECLARE @CVE_BLOQ INT SELECT TOP 1 @CVE_BLOQ = CVE_BLOQ FROM DBCONF_BLOQ WHERE DES_BLOQ = '{0}' AND ESTATUS = 'A' SELECT @CVE_BLOQ", Replace(BookName, "'", "''")), ConnectionString).ToString(), bookId)
                Dim userLogged As String = [GLOBAL].gUsuario.Login

                ' Mappings are added only when some are given. With no mappings, SqlBulkCopy
                ' matches source and destination columns by position.
                If Not Columns Is Nothing AndAlso Columns.Count > 0 Then
                    For i As Integer = 0 To Columns.Count - 1
                        bulkCopy.ColumnMappings.Add(Columns(i).SourceColumn, Columns(i).DestinationColumn)
                    Next
                End If
                ' Inserted rows arrive with NUM_DOC NULL, and the numbering update below relies on
                ' that to find them.
                bulkCopy.WriteToServer(DT)
                ' movNum is at least 1 here unless FOL_ACT was negative. A value of 1 is turned
                ' into 0, so a fresh book numbers its rows 1, 2, 3, while a folio of 50 numbers
                ' them 51, 52, 53.
                If movNum > 0 Then
                    If movNum = 1 Then
                        movNum = 0
                    End If
                    ' The combined SET @NUM_DOC = NUM_DOC = @NUM_DOC + 1 assigns increasing
                    ' numbers row by row in a single UPDATE and also stamps the logged-in user and
                    ' the book id.
                    SqlHelper.ExecuteNonQuery(
                        String.Format("DECLARE @NUM_DOC NUMERIC SET @NUM_DOC = {0} ", movNum) &
                        String.Format("UPDATE {0} SET @NUM_DOC = NUM_DOC = @NUM_DOC + 1, USUARIO = '{1}', CVE_BLOQ = {2} WHERE NUM_DOC IS NULL ", HeaderTable, Replace(userLogged, "'", "''"), bookId), ConnectionString)
                    ' The new folio is taken as the largest absolute NUM_DOC in the whole header
                    ' table, not only among the rows just inserted.
                    Integer.TryParse(SqlHelper.ExecuteScalar(String.Format("DECLARE @NUM_DOC INT SELECT TOP 1 @NUM_DOC = MAX(ABS(NUM_DOC)) FROM {0} SELECT @NUM_DOC", HeaderTable), ConnectionString).ToString(), movNum)
                End If
                ' FOL_ACT is saved so the next load continues after the last number. The same
                ' value is returned to the caller.
                SqlHelper.ExecuteNonQuery(
                    String.Format("UPDATE DBCONF_BLOQ SET FOL_ACT = {0} WHERE CVE_BLOQ = {1} ", movNum, bookId), ConnectionString)
                Return movNum
            Catch ex As Exception
                Throw New Exception(String.Format("BulkCopyDataTableToBookName: {0}{1}", ex.Message, Environment.NewLine))
            Finally
                ' The bulk copy object is closed whether the load succeeded or threw.
                If bulkCopy IsNot Nothing Then
                    bulkCopy.Close()
                End If
            End Try
        End Function

#End Region

#End Region
    End Module

End Namespace
