' Business layer for the CFD voucher types ("tipos de comprobante"): it passes queries and saves
' for those types to one data-access object, maps short text keys to type ids, and manages the
' internal eBook that stores the types. The book side has several steps: its structure is declared
' in memory, it is created when missing, its template fields are bound to lookup tables and help
' lists, and a help list over its header table is found or created. Every data call shares the one
' DAO instance, so its connection string must be set first. ImportTypeCFD and VerifyHelpInFields
' read the book's template, so the book must already exist.
Imports LORVAVEX.EVRERA
Imports LORVAVEX.EVRERA.DataAccess
Imports LORVAVEX.MINETRA.Satelites.Facturak.DataLayer
Imports LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.DataLayer

Public Class CLS_TipoComprobanteBAL
    ''' <summary>
    ''' Created once per instance in the constructor; ConnectionString reads and writes straight
    ''' through to it, so every data call here uses whatever connection string was last set.
    ''' </summary>
    Private oDao As CLS_TipoComprobanteDAO

    ''' <summary>
    ''' Name under which the type book is looked up by GetBook and GetId, and given to the book
    ''' built by GetTipoOperacionBookStructure.
    ''' </summary>
    Public Const BookName As String = "eFact_OperType"
    ''' <summary>
    ''' Description that identifies the help record; GetOrCreateTipoComprobanteHelp searches by it
    ''' before inserting, so a second call reuses the first record.
    ''' </summary>
    Public Const TipoComprobanteHelpName As String = "AYUDA-TipoComprobantes"
    Public Const TemplateVersion As String = "4.4.8.3"

#Region " Constructors "

    Public Sub New()
        oDao = New CLS_TipoComprobanteDAO
    End Sub

#End Region

#Region "Miembros (public)"

    Public Property ConnectionString() As String
        Get
            Return oDao.ConnectionString
        End Get
        Set(ByVal value As String)
            oDao.ConnectionString = value
        End Set
    End Property

    Public Function GetTipoComprobante(ByVal TipoOperacion As Integer) As CLS_TipoComprobanteInfo
        Return oDao.GetTipoComprobante(TipoOperacion)
    End Function

    Public Function GetTipoComprobante(ByVal TipoOperacion As Integer, ByVal Transaction As CLS_SqlCommandWithTransaction) As CLS_TipoComprobanteInfo
        Return oDao.GetTipoComprobante(TipoOperacion, Transaction)
    End Function

    Public Function GetTipoComprobanteByClave(ByVal ClaveTipo As String) As CLS_TipoComprobanteInfo
        Try
            ' The key is upper-cased and trimmed first, so " fact " matches "FACT" and returns
            ' type 2. A Nothing key throws on ToUpper before any lookup.
            Select Case ClaveTipo.ToUpper.Trim
                Case "FACTE"
                    Return oDao.GetTipoComprobante(1)
                Case "FACT"
                    Return oDao.GetTipoComprobante(2)
                ' "E" is an alias for the same id 1 as "FACTE".
                Case "E"
                    Return oDao.GetTipoComprobante(1)
                ' Only "PAGO" goes through a dedicated DAO query instead of a numeric id.
                Case "PAGO"
                    Return oDao.GetReciboNetTipoComprobante
                Case "NOMI"
                    Return oDao.GetTipoComprobante(6)
                Case "N"
                    Return oDao.GetTipoComprobante(5)
                ' Any key not listed above, such as "XYZ", falls back to type 1 and raises no
                ' error.
                Case Else
                    Return oDao.GetTipoComprobante(1)
            End Select
        Catch ex As Exception
            Throw ex
        End Try
    End Function

    Public Function GetTipoComprobanteByDescription(ByVal Description As String) As CLS_TipoComprobanteInfo
        Try
            Return oDao.GetTipoComprobanteByDescription(Description)
        Catch ex As Exception
            Throw ex
        End Try
    End Function

    Public Function GetTiposComprobante() As List(Of CLS_TipoComprobanteInfo)
        Return oDao.GetTiposComprobante
    End Function

    Public Function GetTiposComprobanteParaEmision() As List(Of CLS_TipoComprobanteInfo)
        Return oDao.GetTiposComprobanteParaEmision
    End Function

    Public Function GetTiposComprobanteTable() As DataTable
        Return oDao.GetTiposComprobanteTable
    End Function

    Public Function GetTiposComprobanteWithReportTable() As DataTable
        Return oDao.GetTiposComprobanteTableWhitReport
    End Function

    Public Function SaveReportLayout(ByVal TipoInfo As CLS_TipoComprobanteInfo, ByVal StreamReport As String)
        Return oDao.InsertReportLayout(TipoInfo, StreamReport)
    End Function

    ''' <summary>
    ''' Checks the book name formed from the DAO's BookName constant with the "Libro CFDs: " prefix,
    ''' using this instance's connection string. The accumulator starts at True, so the result is
    ''' exactly the book check's answer.
    ''' </summary>
    Public Function CheckIfBookExists() As Boolean
        Try
            Dim chk = True
            Dim bookname = (String.Format("Libro CFDs: {0}", CLS_TipoComprobanteDAO.BookName))
            chk = chk And (New CoreFoundation.eBook.BusinessLayer.CLS_Book With {.ConnectionString = Me.ConnectionString}).ChkifBookExists(bookname)

            Return chk
        Catch ex As Exception
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' Returns the new book id, or 0 when the book already exists or creation gave no positive id.
    ''' Columns are checked only after a book was really created.
    ''' </summary>
    Public Function CreateBook() As Integer
        Try
            Dim BookId = 0
            Dim bookname = (String.Format("Libro CFDs: {0}", CLS_TipoComprobanteDAO.BookName))
            ' The existence check uses a new CLS_Book with no connection string set here, while
            ' creation below is given the system connection string.
            If Not New CoreFoundation.eBook.BusinessLayer.CLS_Book().ChkifBookExists(bookname) Then
                BookId = MOD_Funciones.CreateBook(bookname, "Libro para la generacion de CFDs. Se necesita Timbratuabs y Listas de Precio.", True, False, 370, [GLOBAL].CONFIG.SystemConnectionString)
                If BookId > 0 Then
                    oDao.CheckFields()
                End If
            End If
            Return BookId
        Catch ex As Exception
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' Returns whatever count the DAO's column check reports. The formatted book name is not passed
    ''' on.
    ''' </summary>
    Public Function CheckFields() As Integer
        Try
            Dim bookname = (String.Format("Libro CFDs: {0}", CLS_TipoComprobanteDAO.BookName))

            Return oDao.CheckFields
        Catch ex As Exception
            Throw ex
        End Try
    End Function

    Public Sub VerifyDefaultCFDTypes()
        oDao.VerifyDefaultCFDTypes()
    End Sub

    Public Sub VerifyReciboNEtCFDTypes()
        oDao.VerifyReciboNEtCFDTypes()
    End Sub

    ''' <summary>
    ''' Links the book's header field "TipoOperacion" to the help list that CLS_TipoOperacionBAL
    ''' finds or creates. Only the first matching field is updated. The method returns True whether
    ''' or not a field was found.
    ''' </summary>
    Public Function VerifyHelpInFields() As Boolean
        Dim oTipoOperacionBAL As New CLS_TipoOperacionBAL
        Dim HelpId = oTipoOperacionBAL.GetOrCreateTipoOperacionHelp()
        'Verificar los fields de Tipo de comprobante
        Dim TemplCFD = (New CoreFoundation.eBook.BusinessLayer.CLS_Book).GetBook(BookName)
        Dim _fields = CLS_Template_Fields.FindBy(New CLS_Template_Fields With {.FieldName = "TipoOperacion", .SectionType = "E"c, .TemplateId = TemplCFD.TemplateId})
        If _fields IsNot Nothing Then
            If _fields.Count > 0 Then
                Dim fld As CLS_Template_Fields = _fields.Item(0)
                fld.HelpId = HelpId
                fld.Save()
            End If
        End If

        Return True
    End Function

    ''' <summary>
    ''' Configures three header fields of the type book's template. "TipoOperacion" is bound to the
    ''' "Id" column and made the key field. "Codigo" is bound to the "Codigo" column as a non-key
    ''' field. "Serie" gets the series help list. For each, only the first match from FindBy is
    ''' changed, and a field that is absent is skipped silently.
    ''' </summary>
    Public Sub ImportTypeCFD()
        'Obtener los templates
        Dim TemplCFD = (New CoreFoundation.eBook.BusinessLayer.CLS_Book).GetBook(BookName)
        Dim businessLayer = New CLS_TipoOperacionBAL
        Try
            'TipoOperacion
            Dim Fld As CLS_Template_Fields
            Dim _fields = CLS_Template_Fields.FindBy(New CLS_Template_Fields With {.FieldName = "TipoOperacion", .SectionType = "E"c, .TemplateId = TemplCFD.TemplateId})

            If _fields IsNot Nothing Then
                If _fields.Count > 0 Then
                    Fld = _fields.Item(0)
                    Fld.BindingField = "Id"
                    ' GetBinding receives the column name and the field's Description; the table
                    ' name it returns is stored on the field.
                    Fld.BindingTable = businessLayer.GetBinding("Id", Fld.Description)
                    Fld.isKeyField = True
                    Fld.Save()
                End If
            End If

            Dim CveTipo = New CLS_Template_Fields With {.FieldName = "Codigo",
                                                        .SectionType = "E"c,
                                                        .TemplateId = TemplCFD.TemplateId}
            _fields = CLS_Template_Fields.FindBy(CveTipo)

            If _fields IsNot Nothing AndAlso _fields.Count > 0 Then
                CveTipo = _fields.Item(0)
                CveTipo.BindingField = "Codigo"
                CveTipo.BindingTable = businessLayer.GetBinding("Codigo", CveTipo.Description)
                CveTipo.isKeyField = False
                CveTipo.Save()
            End If

            Dim oSerieBAL As New CLS_SerieBAL
            ' The series help id is fetched even when no "Serie" field exists.
            Dim SerieHelpId = oSerieBAL.GetHelpSerie()

            'Serie
            Dim Serie = New CLS_Template_Fields With {.FieldName = "Serie",
                                                      .SectionType = "E"c,
                                                      .TemplateId = TemplCFD.TemplateId}
            _fields = CLS_Template_Fields.FindBy(Serie)

            If _fields IsNot Nothing AndAlso _fields.Count > 0 Then
                Serie = _fields.Item(0)
                Serie.HelpId = SerieHelpId
                Serie.Save()
            End If
        Catch ex As Exception
            Throw ex
        End Try
    End Sub

    ''' <summary>
    ''' An Id of 0 means a new record: the DAO insert's result becomes the returned id. Any other Id
    ''' is updated in place and returned unchanged, e.g. Id 7 returns 7.
    ''' </summary>
    Public Function Save(ByVal EntityObject As CLS_TipoComprobanteInfo) As Integer
        Try
            Dim retId As Integer = 0
            If Not EntityObject Is Nothing Then
                If EntityObject.Id = 0 Then
                    'Insert
                    retId = oDao.Insert(EntityObject)
                Else
                    'Update
                    oDao.Update(EntityObject)
                    retId = EntityObject.Id
                End If
            Else
                ' Raised inside the Try, so the Catch below also wraps this message.
                Throw New Exception("No existe un objeto para el tipo de comprobante")
            End If
            Return retId
        Catch ex As Exception
            ' Each failure, including the Nothing case above, is written to the console and
            ' rethrown as a new exception that carries only this composed message text.
            Dim msg As String = String.Format("Ocurrio un error al guardar el tipo de operacion: {0})", ex.Message)
            Console.WriteLine(msg)

            Throw New Exception(msg)
        End Try
    End Function

    ''' <summary>
    ''' Builds, without touching the database, the definition of the internal type book: a book
    ''' record with folio 1 and the current user as last user, plus a template of header fields. The
    ''' caller decides whether the structure gets created.
    ''' </summary>
    Public Function GetTipoOperacionBookStructure() As CLS_BookStructure
        Try
            ' The local name holds the same text as the class constant it hides. The constant
            ' names the book record, and this local is passed to CLS_BookStructure.
            Dim BookName = "eFact_OperType"
            Dim _Fld As CLS_Template_Fields
            Dim _fields As CLS_Template_Field_Collection
            Dim book As New CLS_BookInfo
            book.ActualFolio = 1
            book.InitialFolio = 1
            book.LastUser = [GLOBAL].gUsuario.Login
            book.Name = CLS_TipoComprobanteBAL.BookName
            book.Description = "Este libro almacena los tipos de operacion de los CFDs."
            book.Status = CLS_BookInfo.eStatus.Imprimiendo
            book.IsInternalBook = True

            ' Field rows are spaced 20 units apart down the form: Y = 0, 20, 40 ... 140. The extra
            ' folio fields share row 160.
            _fields = New CLS_Template_Field_Collection

            'Descripcion
            _Fld = New CLS_Template_Fields
            _Fld.Coord_X = 0
            _Fld.Coord_Y = 0
            _Fld.Description = "Descripcion: "
            _Fld.Documentation = "Descripcion del tipo de operacion"
            _Fld.FieldName = "Descripcion"
            _Fld.FieldType = "A"
            _Fld.isMandatory = True
            _Fld.Length = 50
            _Fld.Letter = String.Empty
            _Fld.Read_Only = False
            _Fld.SectionType = "E"c
            _Fld.TabIndex = 0
            _Fld.Width = 112
            _Fld.BaseField = 1
            _Fld.ActualizaChecka = True
            _fields.Add(_Fld)

            'Codigo
            _Fld = New CLS_Template_Fields
            _Fld.Coord_X = 0
            _Fld.Coord_Y = 20
            _Fld.Description = "TipoOperacion"
            _Fld.Documentation = "Codigo del tipo de comprobante (FACT, remision, E, I)"
            _Fld.FieldName = "TipoOperacion"
            _Fld.FieldType = "A"
            _Fld.isMandatory = True
            _Fld.Letter = "c"
            _Fld.Read_Only = False
            _Fld.SectionType = "E"c
            _Fld.TabIndex = 2
            _Fld.Width = 112
            _Fld.ActualizaChecka = True
            _fields.Add(_Fld)

            'TipoComprobante
            _Fld = New CLS_Template_Fields
            _Fld.Coord_X = 0
            _Fld.Coord_Y = 40
            _Fld.Description = "Tipo de comprobante:"
            _Fld.Documentation = "Tipo de comprobante al que pertenece el tipo de operacion"
            _Fld.FieldName = "Codigo"
            _Fld.FieldType = "A"
            _Fld.isMandatory = True
            _Fld.Letter = "t"
            _Fld.Read_Only = False
            _Fld.SectionType = "E"c
            _Fld.TabIndex = 4
            _Fld.Width = 112
            _Fld.ActualizaChecka = True
            _fields.Add(_Fld)

            'Facturas
            _Fld = New CLS_Template_Fields
            _Fld.Coord_X = 0
            _Fld.Coord_Y = 60
            _Fld.Description = "Facturas:"
            _Fld.Documentation = "Facturas que se pueden imprimir con este tipo de operacion"
            _Fld.FieldName = "Facturas"
            _Fld.FieldType = "A"
            _Fld.isMandatory = False
            _Fld.Length = 100
            _Fld.Letter = String.Empty
            _Fld.Read_Only = False
            _Fld.SectionType = "E"c
            _Fld.TabIndex = 8
            _Fld.Width = 300
            ' Hidden fields stay in the template and its storage but are not shown on the form.
            _Fld.Hide = True
            _Fld.ActualizaChecka = True
            _fields.Add(_Fld)

            'UsoCFD
            _Fld = New CLS_Template_Fields
            _Fld.Coord_X = 0
            _Fld.Coord_Y = 80
            _Fld.Description = "Usar en:"
            _Fld.Documentation = "Forma de utilizar este tipo de comprobante"
            _Fld.FieldName = "UsoCFD"
            _Fld.FieldType = "D"
            _Fld.isMandatory = False
            _Fld.Read_Only = False
            _Fld.SectionType = "E"c
            _Fld.TabIndex = 24
            _Fld.Width = 300
            _Fld.Hide = False
            _Fld.ActualizaChecka = True
            _fields.Add(_Fld)

            'Descripcion de HTML
            _Fld = New CLS_Template_Fields
            _Fld.Coord_X = 0
            _Fld.Coord_Y = 100
            _Fld.Description = "Emision HTML:"
            _Fld.Documentation = "Formato HTML para la emision en Web o eFinanzas"
            _Fld.FieldName = "HTML"
            _Fld.FieldType = "A"
            _Fld.isMandatory = False
            _Fld.Length = 4000
            _Fld.Read_Only = False
            _Fld.SectionType = "E"c
            _Fld.TabIndex = 12
            _Fld.Width = 112
            _Fld.Hide = True
            _Fld.ActualizaChecka = True
            _fields.Add(_Fld)

            'Tipo Operacion
            _Fld = New CLS_Template_Fields
            _Fld.Coord_X = 0
            _Fld.Coord_Y = 120
            _Fld.Description = "Destino:"
            _Fld.Documentation = "Tipo de Operacion en Facturak"
            _Fld.FieldName = "TipoOperacion"
            ' This second "TipoOperacion" definition is read-only and hidden. Lookups by this
            ' FieldName, such as those in ImportTypeCFD, take the first match that FindBy returns.
            _Fld.FieldType = "H"
            _Fld.isMandatory = False
            _Fld.Read_Only = True
            _Fld.SectionType = "E"c
            _Fld.TabIndex = 16
            _Fld.Width = 112
            _Fld.Hide = True
            _Fld.ActualizaChecka = True
            _fields.Add(_Fld)

            'BuiltIn
            _Fld = New CLS_Template_Fields
            _Fld.Coord_X = 0
            _Fld.Coord_Y = 140
            ' New rows default to 0 here, which the documentation text ties to types created by
            ' the user.
            _Fld.DefaultValue = 0
            _Fld.Description = "Incorporado:"
            _Fld.Documentation = "Indica si es un comprobante Facturak o es Creado por el Usuario"
            _Fld.FieldName = "BuiltIn"
            _Fld.FieldType = "A"
            _Fld.Hide = True
            _Fld.isMandatory = False
            _Fld.Letter = "i"
            _Fld.Read_Only = True
            _Fld.SectionType = "E"c
            _Fld.TabIndex = 20
            _Fld.Width = 112
            _Fld.ActualizaChecka = True
            _fields.Add(_Fld)

            ' The series' folio columns that CLS_FoliosControlDAO.SetFoliosControl reads from this book.
            For Each FolioField As String In {"Sierial", "Folio", "Estatus"}
                ' All three are hidden string fields of length 50 at the same coordinates, using
                ' the names exactly as listed.
                _fields.Add(New CLS_Template_Fields With {.FieldName = FolioField, .Description = FolioField, .FieldType = CLS_Template_Fields.TYPE_String, .Length = 50, .Hide = True, .SectionType = "E"c, .Coord_Y = 160, .Width = 112})
            Next

            Dim TemplCFD As New CoreFoundation.eBook.BusinessLayer.CLS_Template
            TemplCFD.Description = book.Name
            TemplCFD.Fields = _fields
            ' The template version set here is a literal of its own; the class's TemplateVersion
            ' constant is not used for it.
            TemplCFD.Version = "1.0.5"

            Return New CLS_BookStructure(Applications.GetApplicationID(), book, BookName, TemplCFD)
        Catch ex As Exception
            ' Any failure while building is logged and rethrown with only its message, under the
            ' book's name.
            Dim msg As String = String.Format("No se pudo crear el libro eFact_OperType: Error: {0}", ex.Message)
            Console.WriteLine(msg)
            Throw New Exception(msg)
        End Try
    End Function

    Public Function FindBy(ByVal TipoComprobante As CLS_TipoComprobanteInfo) As List(Of CLS_TipoComprobanteInfo)
        Return oDao.FindBy(TipoComprobante)
    End Function

#End Region

    ''' <summary>
    ''' The DAO column check runs before the report column change, so the book's columns exist
    ''' before AlterTableFieldReport acts on the table.
    ''' </summary>
    Public Sub AlterTableFieldReport()
        ' The book's columns are those its data class reads and writes, added by its own check.
        oDao.CheckFields()
        oDao.AlterTableFieldReport()
    End Sub

#Region "Infopaths"

    ''' <summary>
    ''' Returns 0 when no book named BookName exists. Otherwise it returns the id of the help record
    ''' whose Description is TipoComprobanteHelpName. If there is none, it creates that record over
    ''' the book's header table and returns the new id.
    ''' </summary>
    Public Function GetOrCreateTipoComprobanteHelp() As Integer
        Dim itemId As Integer = 0
        Dim BookId As Integer = (New CoreFoundation.eBook.BusinessLayer.CLS_Book).GetId(BookName)
        Dim TableName = (New CLS_MAESTRA).GetHeaderTableName(BookName)
        If BookId > 0 Then
            Dim oHelp As New CoreFoundation.eBook.BusinessLayer.CLS_HELP
            ' The same object serves as search key and, when nothing is found, as the record
            ' inserted. The inserted record therefore keeps the Description that later searches
            ' match.
            Dim searchObject As New CLS_TabEstInfo
            searchObject.Description = TipoComprobanteHelpName
            Dim _result = oHelp.FindBy(searchObject)

            If _result IsNot Nothing AndAlso _result.Count > 0 Then
                itemId = _result.Item(0).Id
            Else
                searchObject.Field1 = "Descripcion"
                ' The Id placeholder takes BookId and the table placeholder takes TableName. Only
                ' rows with status = 1 are listed. TableName is also stored on the help record.
                searchObject.Code = String.Format("select ""{0}"" as 'Id', Descripcion from {1} where status = 1", BookId, TableName)
                searchObject.Header1 = "TipoOperacion"
                searchObject.TableName = TableName
                ' The id returned by Insert is stored back on the object before being returned.
                searchObject.Id = oHelp.Insert(searchObject)
                itemId = searchObject.Id
            End If
        End If

        Return itemId
    End Function

#End Region

End Class
