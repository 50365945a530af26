' Wraps CLS_AlmacenDAO for warehouse records and sets up the eBook book named by BookName together
' with its template fields, help tables and default subset. The data methods forward straight to
' the DAO, whose ConnectionString this class exposes, and Save picks insert or update from the
' record's Id. GetAlmacenInfoBookStructure only builds the book definition in memory, while the
' help, binding and subset methods look the book up by BookName and so act on it only once it is
' stored. ImportAlmacen and AyudaAlmacen find template fields by the FieldName values the
' structure defines ("Nombre", "ID", "Proyecto"), so renaming one there breaks those later
' lookups.
Imports LORVAVEX.MINETRA.CoreFoundation
Imports LORVAVEX.EVRERA.[GLOBAL]

Public Class CLS_AlmacenaBAL

    ''' <summary>
    ''' Key that every book lookup below passes to GetBook or GetId, and the name given to the book
    ''' built by GetAlmacenInfoBookStructure.
    ''' </summary>
    Public Const BookName As String = "eFact_Almacen"
    Private oAlmacenaDAO As CLS_AlmacenDAO
    ''' <summary>
    ''' Evaluates to "SubSet-eFact_Almacen"; GetOrCreateDefaultSubset uses it both to find the
    ''' stored subset and as the Code of a new one.
    ''' </summary>
    Public Const SubSetName As String = "SubSet-" + BookName
    ''' <summary>
    ''' Stamped on the template built by GetAlmacenInfoBookStructure.
    ''' </summary>
    Public Const TemplateVersion As String = "3.6.6.9"

    Public Sub New()
        ' Each instance owns one DAO, so a connection string set through ConnectionString applies
        ' only to calls made on this instance.
        oAlmacenaDAO = New CLS_AlmacenDAO
    End Sub

    ''' <summary>
    ''' Holds no value of its own; reads and writes go straight to the DAO.
    ''' </summary>
    Public Property ConnectionString As String
        Get
            Return oAlmacenaDAO.ConnectionString
        End Get
        Set(value As String)
            oAlmacenaDAO.ConnectionString = value
        End Set
    End Property
    ''' <summary>
    ''' Obtiene la informacion del almacen.
    ''' </summary>
    Public Function GetAlmacenInfo() As CLS_AlmacenInfo
        Return oAlmacenaDAO.GetAlmacenInfo()
    End Function

    ''' <summary>
    ''' Las opciones para el parametro filtro son
    ''' PorNombre = solo se pasa el nombre de la empresa
    ''' PorDocumento = solo se pasa el Numero del Documento
    ''' PorIdEmpresa Id=Se pasa el valor del Id.
    ''' </summary>
    Public Function GetAlmacenInfo(filtro As String) As CLS_AlmacenInfo
        Return oAlmacenaDAO.GetAlmacenInfo(filtro)
    End Function
    Public Function GetAlmacenInfoAsTable() As DataTable
        Return oAlmacenaDAO.GetAlmacenInfoAsTable()
    End Function

    Public Function GetAlmacenTableSchema() As DataTable

        Try
            Return oAlmacenaDAO.GetAlmacenTableSchema()
        Catch ex As Exception
            Throw ex
        End Try

    End Function
    ''' <summary>
    ''' Takes its connection string as an argument and hands that to the DAO instead of using the
    ''' ConnectionString property.
    ''' </summary>
    Public Function GetExistenciaArticulo(filtro As String, ConnString As String) As DataTable
        Return oAlmacenaDAO.GetExistenciaArticulo(filtro, ConnString)
    End Function
    ''' <summary>
    ''' Returns whatever integer the DAO's Insert or Update returns.
    ''' </summary>
    Public Function Save(AlmacenInfo As CLS_AlmacenInfo) As Integer

        ' Id 0, the default of a fresh CLS_AlmacenInfo, means insert; any other value, negative
        ' included, means update of that Id.
        If AlmacenInfo.Id = 0 Then
            Return oAlmacenaDAO.Insert(AlmacenInfo)
        Else
            Return oAlmacenaDAO.Update(AlmacenInfo)
        End If

    End Function
    ''' <summary>
    ''' Returns exactly the DAO's Boolean answer for the given filter and connection string.
    ''' </summary>
    Public Function IsFacturaProcesada(filtro As String, ConnString As String) As Boolean

        If oAlmacenaDAO.IsFacturaProcesada(filtro, ConnString) Then

            Return True

        Else

            Return False

        End If

    End Function
    Public Function GetDocumentNumber() As Integer
        Return oAlmacenaDAO.GetDocumentNumber()
    End Function
#Region "Tablas de referencia"
    ''' <summary>
    ''' Returns the Id of the help table described "Nombre Almacen", creating it when the lookup
    ''' finds none. When the book is missing or its Id is not positive, no Return runs and the
    ''' function yields 0, the Integer default.
    ''' </summary>
    Public Function GetHelp_Almacen() As Integer
        Try
            Dim oBookInfo As eBook.EntityObjects.CLS_BookInfo = New eBook.BusinessLayer.CLS_Book().GetBook(BookName)
            If Not oBookInfo Is Nothing Then
                If oBookInfo.Id > 0 Then
                    Dim oTableReference As New eBook.EntityObjects.CLS_TabEstInfo
                    Dim oTabEstBLL As New eBook.BusinessLayer.CLS_HELP
                    ' This description is what FindBy is given to match on, and a newly created
                    ' entry keeps it.
                    oTableReference.Description = String.Format("Nombre Almacen", BookName)
                    Dim oList As List(Of eBook.EntityObjects.CLS_TabEstInfo) = oTabEstBLL.FindBy(oTableReference)
                    If Not oList Is Nothing Then
                        ' Any match short-circuits: the first entry's Id is returned and nothing
                        ' is saved, so repeated calls reuse the entry found.
                        If oList.Count > 0 Then
                            Return oList(0).Id
                        End If
                    End If

                    ' The object that served as the search filter is filled in and saved as the
                    ' new help entry, pointing at the book's header table with column Nombre
                    ' headed Nombre and column ID headed ID.
                    oTableReference.Field1 = "Nombre"
                    oTableReference.Field2 = "ID"
                    oTableReference.Header1 = "Nombre"
                    oTableReference.Header2 = "ID"
                    oTableReference.TableName = oBookInfo.HeaderTableName
                    ' For a book with Id 7 the code becomes "AYUDA_ID7".
                    oTableReference.Code = "AYUDA_ID" + oBookInfo.Id.ToString()
                    oTableReference.Status = eBook.EntityObjects.CLS_TabEstInfo.eStatus.Active
                    ' Returns whatever Id Save gives the new entry.
                    Return oTabEstBLL.Save(oTableReference)
                End If
            End If
        Catch e As Exception
            Throw e
        End Try
    End Function
    ''' <summary>
    ''' Gets the help table from CLS_ProyectosBAL.GetHelp_Proyectos and attaches it to the header
    ''' ("E") field named "Nombre" of this book's template. Only the first matching field is
    ''' changed, and nothing happens when none matches.
    ''' </summary>
    Public Sub AyudaAlmacen()
        ' Fetched outside the Try; the field search below reads its TemplateId, so the book must
        ' already be stored.
        Dim oBook As eBook.EntityObjects.CLS_BookInfo = New eBook.BusinessLayer.CLS_Book().GetBook(BookName)
        Try
            Dim oBLL As New CLS_ProyectosBAL
            Dim Id_Tab_Proyectos As Integer = oBLL.GetHelp_Proyectos
            Dim oFieldColl = eBook.BusinessLayer.CLS_Template_Fields.FindBy(New eBook.BusinessLayer.CLS_Template_Fields With {.FieldName = "Nombre", .SectionType = "E"c, .TemplateId = oBook.TemplateId})
            If Not oFieldColl Is Nothing Then
                If oFieldColl.Count > 0 Then
                    Dim oField As eBook.BusinessLayer.CLS_Template_Fields = oFieldColl(0)
                    oField.HelpId = Id_Tab_Proyectos
                    oField.Save()
                End If
            End If
        Catch ex As Exception
            Throw ex
        End Try

    End Sub

    ''' <summary>
    ''' Same lookup-or-create as GetHelp_Almacen, except that Status is left unset on a newly saved
    ''' entry; it also returns 0 when the book is missing or has no positive Id.
    ''' </summary>
    Public Function GetHelpAlmacen() As Integer
        Try
            Dim oBookInfo As eBook.EntityObjects.CLS_BookInfo = New eBook.BusinessLayer.CLS_Book().GetBook(BookName)
            If Not oBookInfo Is Nothing Then
                If oBookInfo.Id > 0 Then
                    Dim BLL As New eBook.BusinessLayer.CLS_HELP

                    Dim Filter As New eBook.EntityObjects.CLS_TabEstInfo()
                    Filter.Description = "Nombre Almacen"


                    Dim oList As List(Of eBook.EntityObjects.CLS_TabEstInfo) = BLL.FindBy(Filter)
                    If Not oList Is Nothing Then
                        If oList.Count > 0 Then
                            Return oList(0).Id
                        End If
                    End If

                    Filter.Field1 = "Nombre"
                    Filter.Field2 = "ID"
                    Filter.Code = "AYUDA_ID" + oBookInfo.Id.ToString
                    Filter.Header1 = "Nombre"
                    Filter.Header2 = "ID"
                    Filter.TableName = oBookInfo.HeaderTableName
                    Return BLL.Save(Filter)

                End If
            End If
        Catch ex As Exception
            Throw ex
        End Try
    End Function

#End Region
    ''' <summary>
    ''' Builds, without saving, a book definition: header data with folios starting at 1, plus a
    ''' template of nine header-section string fields of length and width 250. Fields sit in one
    ''' column with Y from 0 to 160 in steps of 20, and TabIndex is Y divided by 5 (Y 120 gives 24).
    ''' Tab order therefore follows screen order even though Folio is added fourth.
    ''' </summary>
    Public Function GetAlmacenInfoBookStructure(_AssemblyName As String) As eBook.BusinessLayer.CLS_BookStructure
        Try

            Dim oField As eBook.BusinessLayer.CLS_Template_Fields
            Dim oFieldCollection As eBook.BusinessLayer.CLS_Template_Field_Collection
            Dim oBookInfo As eBook.EntityObjects.CLS_BookInfo
            Dim Description As String = "Libro para el almacen."

            oBookInfo = New eBook.EntityObjects.CLS_BookInfo
            oBookInfo.ActualFolio = 1
            oBookInfo.InitialFolio = 1
            ' The current login becomes the book's last user; any exception here or in later steps
            ' ends in the wrapped exception below.
            oBookInfo.LastUser = gUsuario.Login
            oBookInfo.Name = BookName
            oBookInfo.Description = Description
            oBookInfo.Status = eBook.EntityObjects.CLS_BookInfo.eStatus.Active

            oFieldCollection = New eBook.BusinessLayer.CLS_Template_Field_Collection

            oField = New eBook.BusinessLayer.CLS_Template_Fields
            oField.Coord_X = 0
            oField.Coord_Y = 0
            oField.Description = "Almacen"
            oField.Documentation = "Campo para almacen."
            oField.FieldName = "Almacen"
            oField.FieldType = "System.String"
            oField.isMandatory = False
            ' The first four fields added (Almacen, Servidor, Usuario, Folio) are hidden; the
            ' others leave Hide at its default.
            oField.Hide = True
            oField.Length = 250
            oField.Letter = String.Empty
            oField.Read_Only = False
            oField.SectionType = "E"
            oField.TabIndex = 0
            oField.Width = 250
            oFieldCollection.Add(oField)

            oField = New eBook.BusinessLayer.CLS_Template_Fields
            oField.Coord_X = 0
            oField.Coord_Y = 20
            oField.Description = "Servidor"
            oField.Documentation = "Servidor que contiene el almacen"
            oField.FieldName = "Servidor"
            oField.FieldType = "System.String"
            oField.isMandatory = False
            oField.Hide = True
            oField.Length = 250
            oField.Letter = String.Empty
            oField.Read_Only = False
            oField.SectionType = "E"
            oField.TabIndex = 4
            oField.Width = 250
            oFieldCollection.Add(oField)

            oField = New eBook.BusinessLayer.CLS_Template_Fields
            oField.Coord_X = 0
            oField.Coord_Y = 40
            oField.Description = "Usuario"
            oField.Documentation = "Usuario de conexion."
            oField.FieldName = "Usuario"
            oField.FieldType = "System.String"
            oField.isMandatory = False
            oField.Hide = True
            oField.Length = 250
            oField.Letter = String.Empty
            oField.Read_Only = False
            oField.SectionType = "E"
            oField.TabIndex = 8
            oField.Width = 250
            ' The only field flagged as a password.
            oField.isPassword = True
            oFieldCollection.Add(oField)

            oField = New eBook.BusinessLayer.CLS_Template_Fields
            oField.Coord_X = 0
            oField.Coord_Y = 120
            oField.Description = "Folio"
            oField.Documentation = "Folio de la factura"
            oField.FieldName = "Folio"
            oField.FieldType = "System.String"
            oField.isMandatory = False
            oField.Hide = True
            oField.Length = 250
            oField.Letter = String.Empty
            oField.Read_Only = True
            oField.SectionType = "E"
            oField.TabIndex = 24
            oField.Width = 250
            oFieldCollection.Add(oField)

            oField = New eBook.BusinessLayer.CLS_Template_Fields
            oField.Coord_X = 0
            oField.Coord_Y = 60
            oField.Description = "Proyecto"
            oField.Documentation = "Proyecto asignado a la factura"
            oField.FieldName = "Proyecto"
            oField.FieldType = "System.String"
            oField.isMandatory = True
            oField.Length = 250
            oField.Letter = String.Empty
            oField.Read_Only = False
            oField.SectionType = "E"
            oField.TabIndex = 12
            oField.Width = 250
            ' ImportAlmacen later attaches the serie help table to this field, found by its
            ' FieldName "Proyecto".
            oField.SpecialValidation = "Ejecutar Help"
            oFieldCollection.Add(oField)

            oField = New eBook.BusinessLayer.CLS_Template_Fields
            oField.Coord_X = 0
            oField.Coord_Y = 80
            oField.Description = "id_serie"
            oField.Documentation = "Serie de la facutra"
            ' FieldName "Nombre" is what ImportAlmacen and AyudaAlmacen search for; the
            ' Description set above differs from it.
            oField.FieldName = "Nombre"
            oField.FieldType = "System.String"
            oField.isMandatory = True
            oField.Length = 250
            oField.Letter = String.Empty
            oField.Read_Only = False
            oField.SectionType = "E"
            oField.TabIndex = 16
            oField.Width = 250
            oFieldCollection.Add(oField)
            oField = New eBook.BusinessLayer.CLS_Template_Fields
            oField.Coord_X = 0
            oField.Coord_Y = 100
            oField.Description = "No_documento"
            oField.Documentation = "Numero de documento de la factura"
            ' FieldName "ID" is the second field ImportAlmacen binds.
            oField.FieldName = "ID"
            oField.FieldType = "System.String"
            oField.isMandatory = True
            oField.Length = 250
            oField.Letter = String.Empty
            oField.Read_Only = True
            oField.SectionType = "E"
            oField.TabIndex = 20
            oField.Width = 250
            oFieldCollection.Add(oField)
            oField = New eBook.BusinessLayer.CLS_Template_Fields
            oField.Coord_X = 0
            oField.Coord_Y = 140
            oField.Description = "tipo_factura"
            oField.Documentation = "tipo_factura"
            oField.FieldName = "tipo_factura"
            oField.FieldType = "System.String"
            oField.isMandatory = True
            oField.Length = 250
            oField.Letter = String.Empty
            oField.Read_Only = False
            oField.SectionType = "E"
            oField.TabIndex = 28
            oField.Width = 250
            oFieldCollection.Add(oField)
            oField = New eBook.BusinessLayer.CLS_Template_Fields
            oField.Coord_X = 0
            oField.Coord_Y = 160
            oField.Description = "Nombre_de_Almacen"
            oField.Documentation = "No mas campos a menos que se necesiten mas "
            oField.FieldName = "Nombre_de_Almacen"
            oField.FieldType = "System.String"
            oField.isMandatory = True
            oField.Length = 250
            oField.Letter = String.Empty
            oField.Read_Only = False
            oField.SectionType = "E"
            oField.TabIndex = 32
            oField.Width = 250
            oFieldCollection.Add(oField)
            Dim template As New eBook.BusinessLayer.CLS_Template()
            template.Description = oBookInfo.Name
            template.Fields = oFieldCollection
            template.Version = TemplateVersion
            ' The assembly name is passed through unchanged; the template carries the book name as
            ' its description and TemplateVersion as its version.
            Return New eBook.BusinessLayer.CLS_BookStructure(_AssemblyName, oBookInfo, Description, template)

        Catch ex As Exception
            ' Any failure is echoed to the console and rethrown as a new Exception carrying only
            ' this prefixed message; the caught exception is not attached to it.
            Dim msg As String = "Error al crear el libro de almacen " + ex.Message
            Console.WriteLine(msg)
            Throw New Exception(msg)
        End Try
    End Function
    ''' <summary>
    ''' Wires the stored template for import in three independent steps, and a step whose field is
    ''' not found is skipped without error. The book must exist, since its TemplateId is read for
    ''' every search.
    ''' </summary>
    Public Sub ImportAlmacen()
        Dim oBookInfo As eBook.EntityObjects.CLS_BookInfo = New eBook.BusinessLayer.CLS_Book().GetBook(BookName)
        Dim oBLL As New CLS_ProyectosBAL
        Try
            Dim oField As New eBook.BusinessLayer.CLS_Template_Fields
            oField.FieldName = "Nombre"
            oField.SectionType = "E"
            oField.TemplateId = oBookInfo.TemplateId
            Dim oFieldColl = eBook.BusinessLayer.CLS_Template_Fields.FindBy(oField)
            If Not oFieldColl Is Nothing Then
                If oFieldColl.Count > 0 Then
                    oField = oFieldColl(0)
                    ' Nombre becomes the key field and binds to column ID_Proyecto, with the
                    ' binding table chosen by CLS_ProyectosBAL.GetBinding from that column and
                    ' this field's Description.
                    oField.BindingField = "ID_Proyecto"
                    oField.BindingTable = oBLL.GetBinding("ID_Proyecto", oField.Description)
                    oField.isKeyField = True
                    oField.Save()
                End If
            End If
            Dim OFieldCollecion As eBook.BusinessLayer.CLS_Template_Field_Collection
            Dim oFieldF As New eBook.BusinessLayer.CLS_Template_Fields
            oFieldF.FieldName = "ID"
            oFieldF.SectionType = "E"
            oFieldF.TemplateId = oBookInfo.TemplateId
            OFieldCollecion = eBook.BusinessLayer.CLS_Template_Fields.FindBy(oFieldF)
            If Not OFieldCollecion Is Nothing Then
                If OFieldCollecion.Count > 0 Then
                    oFieldF = OFieldCollecion(0)
                    ' ID binds to column Nombre and is explicitly marked as not a key field.
                    oFieldF.BindingField = "Nombre"
                    oFieldF.BindingTable = oBLL.GetBinding("Nombre", oFieldF.Description)
                    oFieldF.isKeyField = False
                    oFieldF.Save()
                End If
            End If

            Dim oBLLSerie As BusinessLayer.CLS_SerieBAL = New BusinessLayer.CLS_SerieBAL()
            ' Help table Id from CLS_SerieBAL, attached below to the field named "Proyecto".
            Dim Id_table_Serie As Integer = oBLLSerie.GetHelpSerie
            Dim oSerieFieldColl = eBook.BusinessLayer.CLS_Template_Fields.FindBy(New eBook.BusinessLayer.CLS_Template_Fields With {.FieldName = "Proyecto", .SectionType = "E"c, .TemplateId = oBookInfo.TemplateId})
            If Not oSerieFieldColl Is Nothing Then
                If oSerieFieldColl.Count > 0 Then
                    Dim oOficinaField As eBook.BusinessLayer.CLS_Template_Fields = oSerieFieldColl(0)
                    oOficinaField.HelpId = Id_table_Serie
                    oOficinaField.Save()
                End If
            End If


        Catch ex As Exception

            Throw ex

        End Try

    End Sub
    ''' <summary>
    ''' Returns the subset stored under SubSetName if there is one. Otherwise, when the book exists,
    ''' it creates, saves and returns a new subset sourced from the book, and it returns Nothing
    ''' when the book's Id is not positive.
    ''' </summary>
    Public Function GetOrCreateDefaultSubset() As eBook.EntityObjects.InternalBooks.CLS_SubsetInfo

        Dim oResult As eBook.EntityObjects.InternalBooks.CLS_SubsetInfo = Nothing
        Dim oSubSetBLL As New eBook.BusinessLayer.InternalBooks.CLS_SubSet
        Dim oSubSetInfo As eBook.EntityObjects.InternalBooks.CLS_SubsetInfo = oSubSetBLL.GetSubSetConfiguration(SubSetName)

        If Not oSubSetInfo Is Nothing Then
            Return oSubSetInfo
        Else
            Dim BookId As Integer = New eBook.BusinessLayer.CLS_Book().GetId(BookName)
            If BookId > 0 Then
                oSubSetInfo = New eBook.EntityObjects.InternalBooks.CLS_SubsetInfo
                oSubSetInfo.AllowEdit = True
                oSubSetInfo.AllowNew = True
                oSubSetInfo.Code = SubSetName
                oSubSetInfo.DisplayEmailButton = False
                oSubSetInfo.DisplayExcelButton = True
                oSubSetInfo.DisplayPreviewButton = True
                oSubSetInfo.SourceId = BookId
                oSubSetInfo.SourceType = eBook.EntityObjects.InternalBooks.CLS_SubsetInfo.eSubSetSourceType.Book
                oSubSetInfo.Title = "Conceptos"
                ' The Id from Save is written back so the returned object refers to the stored
                ' subset.
                oSubSetInfo.Id = oSubSetBLL.Save(oSubSetInfo)
                oResult = oSubSetInfo
            End If

        End If
        Return oResult
    End Function
End Class
