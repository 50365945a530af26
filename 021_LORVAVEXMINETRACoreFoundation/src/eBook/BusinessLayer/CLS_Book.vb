' Business-layer front for eBook books: it loads, saves, names and classifies book records through
' a CLS_Conf_Bloq data object, and builds a new book's tables and default helps. Each instance
' holds one connection string, taken from the global configuration at construction and pushed into
' the data object whenever it is reassigned; each data object created here is given that same
' string, though the shared DataLayer.CLS_Book calls take none. Creating a book runs in a fixed
' order: the template is verified to get its id, the book is saved to get its own id, the header
' and detail tables named from that id are created, and then default-book classes for that name
' verify their helps. VerifyBookStruct decides between that path and updating an existing book
' found by name. Most handlers here log a Spanish message to the console and rethrow a new
' Exception carrying only the original message.
Imports Procnasa.MINETRA.ProcnasaClass
Imports Procnasa.PROCNASA.Utilities
Imports v = Procnasa.PROCNASA.GLOBAL.Variables
Imports LORVAVEX.MINETRA.Utility.Utilities
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer
Imports System.Reflection
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.DefaultBooks

Namespace eBook.BusinessLayer

    Public Class CLS_Book

        ''' <summary>
        ''' Data-access object for book records, built in the constructor and kept for the
        ''' instance's lifetime; the ConnectionString setter keeps its connection string in step.
        ''' </summary>
        Private DalBook As CLS_Conf_Bloq
        Private _ConnectionString As String

        Public Property ConnectionString() As String
            Get
                Return _ConnectionString
            End Get
            Set(ByVal value As String)
                _ConnectionString = value
                ' The data object is given the new value too, so calls through DalBook use the
                ' same database as the objects this class creates afterwards.
                If DalBook IsNot Nothing Then DalBook.ConnectionString = _ConnectionString
            End Set
        End Property

        Public Sub New()
            ' When the global configuration is Nothing the field stays Nothing and DalBook is
            ' built with a Nothing connection string; callers can then assign ConnectionString,
            ' which the setter forwards.
            If PROCNASA.GLOBAL.CONFIG IsNot Nothing Then _ConnectionString = PROCNASA.GLOBAL.CONFIG.SystemConnectionString
            DalBook = New CLS_Conf_Bloq(ConnectionString)
        End Sub

        Public Function GetBook(ByVal BookId As Integer) As CLS_BookInfo
            Return DalBook.GetBook(BookId)
        End Function

        Public Function GetBook(ByVal BookName As String) As CLS_BookInfo
            Return DalBook.GetBook(BookName)
        End Function

        'Guarda un libro en el almacen, si ya existe lo modifica
        'Retorna el identificador del libro guardado
        Public Function Save(ByVal BookInfo As CLS_BookInfo) As Integer
            Try
                If BookInfo IsNot Nothing Then
                    With BookInfo
                        Dim BookId As Integer = 0
                        ' An Id of 0 marks a book never stored: Insert's returned id is written
                        ' back into the caller's object, so a later Save of the same object
                        ' updates instead of inserting again. Any other Id, negative included,
                        ' goes to Update.
                        If .Id = 0 Then
                            BookId = DalBook.Insert(BookInfo)
                            .Id = BookId
                        Else
                            BookId = DalBook.Update(BookInfo)
                        End If
                        ' The result is always BookInfo.Id: the new id after an insert, the
                        ' unchanged id after an update; Update's return value plays no part.
                        Return BookInfo.Id
                    End With
                Else
                    ' This throw is caught by the handler below, so a Nothing argument reaches the
                    ' caller as "El Libro no pudo ser Guardado: ..." like any data error.
                    Throw New Exception("Debe Procesar un objeto BookInfo Valido")
                End If
            Catch ex As Exception
                Dim Error_ As String = String.Format("El Libro no pudo ser Guardado: {0}", ex.Message)
                Console.WriteLine(Error_)
                Throw New Exception(Error_)
            End Try
        End Function

        Public Function DeleteLogic(ByVal BookId As Integer) As Integer
            Return DalBook.DeleteLogic(BookId)
        End Function


        Public Function GetRelatedFileName(ByVal BookId As Integer) As String
            Try
                Dim bl As New DataLayer.CLS_FileAttach
                bl.ConnectionString = Me.ConnectionString
                Dim info As New EntityObjects.CLS_FileAttachInfo
                With info
                    ' Attachments are found by this program code plus the book's id; the file name
                    ' stored with the first match is returned without its directory, e.g. a stored
                    ' C:\files\manual.pdf gives manual.pdf.
                    .ProgramSec = "CO_1480"
                    .IdSec = BookId
                End With

                Dim List As List(Of EntityObjects.CLS_FileAttachInfo) = bl.SimpleHelpFindBy(info)

                If List IsNot Nothing Then
                    If List.Count > 0 Then
                        Return IO.Path.GetFileName(List.Item(0).FileName)
                    End If
                End If

                ' No list or an empty list gives an empty string, not an exception.
                Return String.Empty
            Catch ex As Exception
                Dim Error_ As String = String.Format("No es posible encontrar el archivo asociado al algun libro.{0}", ex.Message)
                Console.WriteLine(Error_)
                Throw New Exception(Error_)
            End Try

        End Function

        Public Function GetBookType(ByVal BookInfo As CLS_BookInfo) As String
            GetBookType = String.Empty
            Try
                ' The checks run in order and each true flag overwrites the previous label, so the
                ' last true flag wins: a book flagged both IsExcelBook and isMonthlyBook is
                ' reported as Libro Mensual; with no flag set the label stays Libro No
                ' Clasificado.
                Dim BookType As String = "Libro No Clasificado"
                With BookInfo
                    If .IsExcelBook Then BookType = "Libro Tipo Excel"
                    If .IsInternalBook Then BookType = "Libro Interno"
                    If .IsWorkSpace Then BookType = "URL Virtual"
                    If .IsVirtualBook Then BookType = "Libro Virtual"
                    If .isMonthlyBook Then BookType = "Libro Mensual"
                    If .IsForModule Then BookType = "Modificar Modulo"
                End With
                GetBookType = BookType
            Catch ex As Exception
                ' Unlike the other handlers here, errors such as a Nothing BookInfo are only
                ' logged, and the method returns an empty string.
                Console.WriteLine("Error en el proceso GetBookType de la Clase CLS_Book: " & ex.TargetSite.Name & ". [" & ex.Message)
                GetBookType = String.Empty
            End Try
        End Function

        Public Function CreateNormalBookTables(ByVal BookInfo As CLS_BookInfo) As Integer
            Try
                If BookInfo IsNot Nothing Then
                    With BookInfo
                        ' The book must already be saved, because the default table names come
                        ' from its Id.
                        If .Id > 0 Then
                            ' A blank stored name falls back to T_ plus the id for the header and
                            ' TD_ plus the id for the detail, so a book with Id 42 and no names
                            ' gets T_42 and TD_42.
                            Dim HeaderTableName As String = IIf(Not String.IsNullOrEmpty(.HeaderTableName), .HeaderTableName, String.Format("T_{0}", .Id))
                            Dim DetailTableName As String = IIf(Not String.IsNullOrEmpty(.DetailTableName), .DetailTableName, String.Format("TD_{0}", .Id))

                            Dim DataMaestra As New DataLayer.CLS_MAESTRA With {.ConnectionString = _ConnectionString}
                            ' Both tables are built from the book's TemplateId; a negative result
                            ' from either step aborts, and if the header fails the detail table is
                            ' not attempted.
                            Dim res As Integer = DataMaestra.CreateTabEnc(HeaderTableName, .TemplateId)
                            If res < 0 Then Throw New Exception("No es posible crear la tabla de encabezado")
                            res = DataMaestra.CreateTabDet(DetailTableName, .TemplateId)
                            If res < 0 Then Throw New Exception("No es posible crear la tabla de detalle")

                            ' The value returned is the detail-table result.
                            Return res
                        Else
                            Throw New Exception("El libro no ha sido creado")
                        End If
                    End With

                Else
                    Throw New Exception("Debe Procesar un objeto BookInfo Valido")
                End If
            Catch ex As Exception
                Dim Error_ As String = String.Format("Las tablas del libro no pudieron ser creadas: {0}", ex.Message)
                Console.WriteLine(Error_)
                Throw New Exception(Error_)
            End Try
        End Function

        Public Function CreateBookTablesOnlyFixedFields(ByVal BookId As Integer) As Boolean
            Dim objMaestra As New DataLayer.CLS_MAESTRA With {.ConnectionString = _ConnectionString}
            Return objMaestra.CreateBookTablesOnlyFixedFields(BookId)
        End Function

        Public Function GetLastAssignedDocumentNumber(ByVal BookId As Integer) As Integer
            ' Shared data-layer call; this instance's connection string is not passed to it.
            Return DataLayer.CLS_Book.GetLastAssignedDocumentNumber(BookId)
        End Function

        Public Function GetLastAssignedDocumentNumber(ByVal BookName As String) As Integer
            Return DataLayer.CLS_Book.GetLastAssignedDocumentNumber(BookName)
        End Function

        Public Function ChkifBookExists(ByVal BookName As String) As Boolean
            ' Any id above zero counts as found; zero or a negative id means the name is not
            ' stored.
            Return DalBook.GetBookId(BookName) > 0
        End Function

        Public Function GetBookName(ByVal BookId As Integer) As String
            GetBookName = String.Empty
            Try

                ' The search criteria carry only the id; the first row is accepted only when its
                ' Id is positive, and otherwise the function falls through with the String.Empty
                ' set above.
                Dim info As New CLS_BookInfo
                With info
                    .Id = BookId
                End With
                Dim Lista As List(Of CLS_BookInfo) = DalBook.SimpleHelp_FindBy(info)
                If Lista IsNot Nothing Then
                    If Lista.Count > 0 Then
                        If Lista(0).Id > 0 Then
                            Return Lista(0).Name
                        End If
                    End If
                End If
            Catch ex As Exception
                Dim Error_ As String = String.Format("No es posible obtener el nombre del Libro: {0}", ex.Message)
                Console.WriteLine(Error_)
                Throw New Exception(Error_)
            End Try
        End Function

        Public Function GetFixedFields(ByVal Tiposec As String) As CLS_Template_Field_Collection
            GetFixedFields = Nothing
            Try
                ' Only this section code yields fields; any other value, Nothing included, returns
                ' Nothing.
                If Tiposec = "IH_4650" Then
                    ' Nine fixed header fields, all of section type E, are built in a set order:
                    ' document id, user, date, time, state code, book code, book name, document
                    ' type and session identifier.
                    Dim ListaEncabezado As New CLS_Template_Field_Collection
                    Dim Info As New CLS_Template_Fields
                    With Info
                        .Description = Constants.Document_Id_Desc
                        .FieldName = Constants.Document_Id_Fieldname
                        .FieldType = Constants.Data_Fieldtype
                        .SectionType = "E"c
                        ListaEncabezado.Add(Info)
                    End With
                    ' A fresh object is created before each Add, so the collection holds nine
                    ' separate entries instead of nine references to one object.
                    Info = New CLS_Template_Fields
                    With Info
                        .Description = Constants.Current_User_Desc
                        .FieldName = Constants.Current_User_Fieldname
                        .FieldType = Constants.User_Fieldtype
                        .SectionType = "E"c
                        ListaEncabezado.Add(Info)
                    End With
                    Info = New CLS_Template_Fields
                    With Info
                        .Description = Constants.Current_Date_Desc
                        .FieldName = Constants.Current_Date_Fieldname
                        .FieldType = Constants.User_Fieldtype
                        .SectionType = "E"c
                        ListaEncabezado.Add(Info)
                    End With
                    Info = New CLS_Template_Fields
                    With Info
                        .Description = Constants.Current_Time_Desc
                        .FieldName = Constants.Current_Time_Fieldname
                        .FieldType = Constants.Time_Fieldtype
                        .SectionType = "E"c
                        ListaEncabezado.Add(Info)
                    End With
                    Info = New CLS_Template_Fields
                    With Info
                        .Description = Constants.State_Code_Desc
                        .FieldName = Constants.State_Code_Fieldname
                        .FieldType = Constants.Time_Fieldtype
                        .SectionType = "E"c
                        ListaEncabezado.Add(Info)
                    End With
                    Info = New CLS_Template_Fields
                    With Info
                        .Description = Constants.Book_Code_Desc
                        .FieldName = Constants.Book_Code_Fieldname
                        .FieldType = Constants.Data_Fieldtype
                        .SectionType = "E"c
                        ListaEncabezado.Add(Info)
                    End With
                    Info = New CLS_Template_Fields
                    With Info
                        .Description = Constants.Book_Name_Desc
                        .FieldName = Constants.Book_Name_Fieldname
                        .FieldType = Constants.Data_Fieldtype
                        .SectionType = "E"c
                        ListaEncabezado.Add(Info)
                    End With
                    Info = New CLS_Template_Fields
                    With Info
                        .Description = Constants.Document_Type_Desc
                        .FieldName = Constants.Document_Type_Fieldname
                        .FieldType = Constants.Data_Fieldtype
                        .SectionType = "E"c
                        ListaEncabezado.Add(Info)
                    End With
                    Info = New CLS_Template_Fields
                    With Info
                        .Description = Constants.Session_Idenftifier_Desc
                        .FieldName = Constants.Session_Idenftifier_Fieldname
                        .FieldType = Constants.Data_Fieldtype
                        .SectionType = "E"c
                        ListaEncabezado.Add(Info)
                    End With

                    Return ListaEncabezado
                End If

            Catch ex As Exception
                Dim Error_ = String.Format("No es posible procesar los Campos Fijos de libros: {0}", ex.Message)
                Console.WriteLine(Error_)
                Throw New Exception(Error_)
            End Try
            Return Nothing
        End Function

        'Busca Libros dentro del almacén usando Infobase(Criterio de Busqueda)
        Public Function SimpleHelp_FindBy(ByVal Book As CLS_BookInfo) As List(Of CLS_BookInfo)
            Return DalBook.SimpleHelp_FindBy(Book)
        End Function

        Public Function FindBy(ByVal Book As CLS_BookInfo) As List(Of CLS_BookInfo)
            Return DalBook.FindBy(Book)
        End Function

        Public Function GetBookId(ByVal TableName As String) As Integer
            Dim data As New CLS_MAESTRA With {.ConnectionString = _ConnectionString}
            ' Looks the book up by one of its table names rather than by book name.
            Return data.GetBookIdbyTableName(TableName)
        End Function

        Public Function GetId(ByVal BookName As String) As Integer
            ' Same lookup as ChkifBookExists, but returning the raw id.
            Return DalBook.GetBookId(BookName)
        End Function

        Public Function GetBookSimpleReport() As DataTable
            Return DalBook.GetBookSimpleReport()
        End Function

        Public Function GetSimpleHelpTable() As DataTable
            Return DalBook.GetSimpleHelpTable()
        End Function

        Public Function GetSimpleHelpTable(ByVal TemplateId As Integer) As DataTable
            Return DalBook.GetSimpleHelpTable(TemplateId)
        End Function

        Public Function VerifyBookStruct(ByVal Book As CLS_BookInfo, ByVal Template As CLS_Template, ByRef BookCreated As Boolean) As Integer
            Try
                ' Reset first so the flag is False on the existing-book path and on validation
                ' failure; it becomes True only once the create path starts, and stays True even
                ' if CreateBook then throws.
                BookCreated = False
                'Verificamos la estructura del Libro
                If Book IsNot Nothing AndAlso Book.Name.Trim <> String.Empty AndAlso Template IsNot Nothing AndAlso Template.Fields IsNot Nothing AndAlso Template.Fields.Count > 0 Then

                    'Buscamos el libro dentro de la base de Datos
                    Dim BookId As Integer = DalBook.GetBookId(Book.Name)
                    ' An existing book is matched by name only; of the incoming Book, just
                    ' ModuleName, MandatoryProcess and MandatoryParameters are carried onto the
                    ' stored record, and every other attribute keeps its database value.
                    If BookId > 0 Then 'Ya Existe el libro en la Base de Datos
                        BookCreated = False

                        'Obtenemos el libro desde la Base de Datos con todos sus atributos
                        Dim BookDb As CLS_BookInfo = DalBook.GetBook(BookId)

                        'Actualizamos los atributos que Podamos haber modificado en los Responsables que recibimos
                        With BookDb
                            .ModuleName = Book.ModuleName
                            .MandatoryProcess = Book.MandatoryProcess
                            .MandatoryParameters = Book.MandatoryParameters
                        End With

                        'Guardamos el Libro para que las modificaciones queden afirmadas
                        Try
                            ' The new instance uses Me.ConnectionString, so the save goes to the
                            ' same database this instance reads from.
                            Dim BookBl As New CLS_Book With {.ConnectionString = Me.ConnectionString}
                            ' A failed save is swallowed here, so the structure check and the
                            ' return of the existing id still go ahead.
                            BookBl.Save(BookDb)
                        Catch ex As Exception
                            'No se pudo Guardar el Libro
                        End Try

                        'Verificamos la estructura de campos dentro de la Base de Datos
                        If BookDb.TemplateId > 0 Then 'Solo si el libro tiene Plantilla
                            ' The Template argument is what gets verified against the database,
                            ' and only when the stored book has a template id above zero.
                            Template.VerifyTemplateStruct(Me.ConnectionString, False, True)
                        End If

                        'Retornamos el codigo del libro dentro de la Base de Datos
                        Return BookId
                    Else
                        ' The create path returns whatever id CreateBook returns.
                        BookCreated = True
                        'Creamos el libro con toda su estructura de Datos, 

                        Return CreateBook(New CLS_BookStructure(String.Empty, Book, String.Empty, Template))

                    End If


                Else
                    ' A Book whose Name is Nothing never reaches this throw: the Trim in the
                    ' condition fails first, and that error is wrapped by the same handler.
                    Throw New Exception("El Libro o la Plantilla están Vacíos ó la Plantilla no tiene Campos")
                End If
            Catch ex As Exception
                Dim Error_ As String = String.Format("La Estructura del libro NO pudo ser validada: {0}", ex.Message)
                Console.WriteLine(Error_)
                Throw New Exception(Error_)
            End Try
        End Function

        Public Function VerifyBookStruct(ByVal BookStruct As CLS_BookStructure, ByRef BookCreated As Boolean) As Integer
            ' Not inside a Try, so a Nothing BookStruct raises its NullReferenceException
            ' directly, without the wrapped message.
            Return VerifyBookStruct(BookStruct.Book, BookStruct.Template, BookCreated)
        End Function

        'Crea un libro Nuevo
        Public Function CreateBook(ByVal BookStruct As CLS_BookStructure) As Integer
            Try
                If BookStruct IsNot Nothing AndAlso BookStruct.Book.Name IsNot Nothing AndAlso BookStruct.Book.Name.Trim <> String.Empty Then
                    Dim TemplateId As Integer
                    Dim SinCampos As Boolean
                    ' The template is verified first because its returned id must be on the book
                    ' before it is saved, and the tables are later created from that template id.
                    TemplateId = BookStruct.Template.VerifyTemplateStruct(Me.ConnectionString, SinCampos)
                    With BookStruct.Book
                        .TemplateId = TemplateId
                        ' Save sets the book's Id on insert, which CreateNormalBookTables needs to
                        ' pass its Id > 0 check and to name its tables; reversing these two steps
                        ' would make table creation throw for a new book.
                        Dim SaveInfo As String = Save(BookStruct.Book)
                        CreateNormalBookTables(BookStruct.Book)
                        'Creamos los Helps Asociados a ese libro
                        VerifyDefaultBookHelps(.Name)
                        Return SaveInfo
                    End With
                Else
                    Throw New Exception("Debe Procesar un objeto BookInfo Valido")
                End If
            Catch ex As Exception
                Dim Error_ As String = String.Format("El Libro no pudo ser creado completamente: {0}", ex.Message)
                Console.WriteLine(Error_)
                Throw New Exception(Error_)
            End Try
        End Function

        Public Sub VerifyDefaultBookHelps(ByVal BookName As String)
            Try
                ' The executing assembly is the one holding this class, so only default-book
                ' classes compiled into it are found.
                Dim Tipos As Type() = Assembly.GetExecutingAssembly() _
                                    .GetExportedTypes()
                If Tipos IsNot Nothing Then
                    If Tipos.Length > 0 Then
                        For Each t In Tipos
                            ' Only types whose direct base is CLS_BaseDefaultBook match; a class
                            ' deriving from one of those subclasses is skipped.
                            If GetType(CLS_BaseDefaultBook).Equals(t.BaseType) Then
                                Dim objAsinto = Assembly.GetExecutingAssembly().CreateInstance(t.FullName)
                                ' The instance is created by full name with its parameterless
                                ' constructor and used late-bound as Object. Only the argument is
                                ' trimmed, and both names are upper-cased, so " products " matches
                                ' PRODUCTS. Every matching class has VerifyBookHelps called, not
                                ' just the first.
                                If objAsinto.BookInfo.Name.ToUpper = BookName.Trim.ToUpper Then objAsinto.VerifyBookHelps()
                            End If
                        Next
                    End If
                End If

            Catch ex As Exception
                Dim Error_ As String = String.Format("No es Posible Verificar Helps de un libro Nuevo: {0}", ex.Message)
                Console.WriteLine(Error_)
                Throw New Exception(Error_)
            End Try
        End Sub

        Public Function DocumentExistsInBook(ByVal BookId As Integer, ByVal DocumentId As Integer) As Boolean
            ' Shared data-layer call, like GetLastAssignedDocumentNumber, with no connection
            ' string from this instance.
            Return DataLayer.CLS_Book.DocumentExistsInBook(BookId, DocumentId)
        End Function

        Public Function GetNumDocFromFilter(ByVal BookId As Integer, ByVal FilterString As String) As Integer
            Return DalBook.GetNumDocFromFilter(BookId, FilterString)
        End Function


        ' Book and field names the satellites read from here: the default products' book, the query
        ' its help starts with (the book's number completes the table name T_<number>), the invoices'
        ' books and the field of a document's PDF.
        Public Const DefaultProductsName As String = DefaultBooks.CLS_ProductBAL.BookName
        Public Const DefaultProductTemplateCode As String = "SELECT Clave AS Code, Descripcion AS Name FROM T_"
        Public Const Facturas_ As String = "Facturas_"
        Public Const Comprobantes__ As String = "Comprobantes__"
        Public Const PDFFile As String = "PDFFile"
    End Class
End Namespace
