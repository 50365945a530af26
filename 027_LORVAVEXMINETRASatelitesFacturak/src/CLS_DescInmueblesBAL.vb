' Defines the template for a book describing one or more properties, and links some of its stored
' fields to help lists. GetTemplateFieldCollection returns a fixed set of lookup fields plus a
' hidden IdArchivo field. GetBookStructure packages them under m_BookName with version
' m_TemplateVersion, and files the book description and structure name as "Notarios". The three
' VerifyHelp methods work on the persisted book instead: each gets a help id from a helper object,
' fetches the book by m_BookName, and stores that id on one named field of its template. They only
' have an effect once a book named m_BookName with those fields exists.
Imports LORVAVEX.MINETRA.Satelites.Facturak.DataLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects

Public Class CLS_DescInmueblesBAL
    Private m_Data As CLS_DescInmueblesDAL
    ''' <summary>
    ''' Version written onto the template in GetBookStructure.
    ''' </summary>
    Private m_TemplateVersion As String = "5.1.0.37"
    ''' <summary>
    ''' Public and writable. Besides naming the book and template, it is the value the VerifyHelp
    ''' methods pass to GetBook, so changing it changes which stored book they update.
    ''' </summary>
    Public m_BookName As String = "Descripción del (los) Inmueble(s)"

    Public Sub New()
        ' Creates the data-layer object kept in m_Data for the life of this instance.
        m_Data = New CLS_DescInmueblesDAL()
    End Sub

    ''' <summary>
    ''' Builds twelve definitions in section 'E'c at Coord_X 5 and width 112. Eleven are visible
    ''' LOOKUP fields stacked 20 units apart (TabIndex n at Coord_Y 5 + 20n, so 1 at 25 and 11 at
    ''' 225), and the twelfth is a hidden CHAR IdArchivo. Description and FieldName carry the same
    ''' label, and the VerifyHelp methods search on FieldName, so renaming a field here must be
    ''' matched there.
    ''' </summary>
    Public Function GetTemplateFieldCollection() As CLS_Template_Field_Collection
        Try
            Dim _result As New CLS_Template_Field_Collection
            Dim _Template_Fields As New CLS_Template_Fields

            _Template_Fields = New CLS_Template_Fields
            _Template_Fields.Coord_X = 5
            _Template_Fields.Coord_Y = 25

            _Template_Fields.Description = "Tipo de inmueble enajenado"
            _Template_Fields.FieldName = "Tipo de inmueble enajenado"
            _Template_Fields.FieldType = "LOOKUP"
            _Template_Fields.Hide = False
            _Template_Fields.Length = 100
            ' The mandatory fields are this one, Clave de Catastro, Calle, Número Exterior, Número
            ' o Clave del Interior and Código Postal; Código, Región, Localidad, Zona and Manzana
            ' are optional.
            _Template_Fields.isMandatory = True
            _Template_Fields.Letter = String.Empty
            _Template_Fields.Read_Only = False
            _Template_Fields.SectionType = "E"c
            _Template_Fields.TabIndex = 1
            _Template_Fields.Width = 112
            _Template_Fields.Documentation = "Campo que detemina el tipo de inmueble enajenado"
            _result.Add(_Template_Fields)

            _Template_Fields = New CLS_Template_Fields
            _Template_Fields.Coord_X = 5
            _Template_Fields.Coord_Y = 45


            _Template_Fields.Description = "Clave de Catastro"
            _Template_Fields.FieldName = "Clave de Catastro"
            _Template_Fields.FieldType = "LOOKUP"
            _Template_Fields.Hide = False
            ' Lengths differ by field: 150 here, 55 for Código, 30 for Región, 10 for Código
            ' Postal and 100 for the rest.
            _Template_Fields.Length = 150
            _Template_Fields.isMandatory = True
            _Template_Fields.Letter = String.Empty
            _Template_Fields.Read_Only = False
            _Template_Fields.SectionType = "E"c
            _Template_Fields.TabIndex = 2
            _Template_Fields.Width = 112
            _Template_Fields.Documentation = "Campo que determina la clave de catastro del inmueble"
            _result.Add(_Template_Fields)


            _Template_Fields = New CLS_Template_Fields
            _Template_Fields.Coord_X = 5
            _Template_Fields.Coord_Y = 65


            _Template_Fields.Description = "Código"
            _Template_Fields.FieldName = "Código"
            _Template_Fields.FieldType = "LOOKUP"
            _Template_Fields.Hide = False
            _Template_Fields.Length = 55
            _Template_Fields.isMandatory = False
            _Template_Fields.Letter = String.Empty
            _Template_Fields.Read_Only = False
            _Template_Fields.SectionType = "E"c
            _Template_Fields.TabIndex = 3
            _Template_Fields.Width = 112
            _Template_Fields.Documentation = "Campo que determina el código del predio"
            _result.Add(_Template_Fields)


            _Template_Fields = New CLS_Template_Fields
            _Template_Fields.Coord_X = 5
            _Template_Fields.Coord_Y = 85


            _Template_Fields.Description = "Región"
            _Template_Fields.FieldName = "Región"
            _Template_Fields.FieldType = "LOOKUP"
            _Template_Fields.Hide = False
            _Template_Fields.Length = 30
            _Template_Fields.isMandatory = False
            _Template_Fields.Letter = String.Empty
            _Template_Fields.Read_Only = False
            _Template_Fields.SectionType = "E"c
            _Template_Fields.TabIndex = 4
            _Template_Fields.Width = 112
            _Template_Fields.Documentation = "Campo que detemina la region del predio."
            _result.Add(_Template_Fields)

            _Template_Fields = New CLS_Template_Fields
            _Template_Fields.Coord_X = 5
            _Template_Fields.Coord_Y = 105


            _Template_Fields.Description = "Localidad"
            _Template_Fields.FieldName = "Localidad"
            _Template_Fields.FieldType = "LOOKUP"
            _Template_Fields.Hide = False
            _Template_Fields.Length = 100
            _Template_Fields.isMandatory = False
            _Template_Fields.Letter = String.Empty
            _Template_Fields.Read_Only = False
            _Template_Fields.SectionType = "E"c
            _Template_Fields.TabIndex = 5
            _Template_Fields.Width = 112
            _Template_Fields.Documentation = "Campo que determina la localidad del predio."
            _result.Add(_Template_Fields)

            _Template_Fields = New CLS_Template_Fields
            _Template_Fields.Coord_X = 5
            _Template_Fields.Coord_Y = 125


            _Template_Fields.Description = "Zona"
            _Template_Fields.FieldName = "Zona"
            _Template_Fields.FieldType = "LOOKUP"
            _Template_Fields.Hide = False
            _Template_Fields.Length = 100
            _Template_Fields.isMandatory = False
            _Template_Fields.Letter = String.Empty
            _Template_Fields.Read_Only = False
            _Template_Fields.SectionType = "E"c
            _Template_Fields.TabIndex = 6
            _Template_Fields.Width = 112
            _Template_Fields.Documentation = "Campo que determina la zona del predio."
            _result.Add(_Template_Fields)

            _Template_Fields = New CLS_Template_Fields
            _Template_Fields.Coord_X = 5
            _Template_Fields.Coord_Y = 145


            _Template_Fields.Description = "Manzana"
            _Template_Fields.FieldName = "Manzana"
            _Template_Fields.FieldType = "LOOKUP"
            _Template_Fields.Hide = False
            _Template_Fields.Length = 100
            _Template_Fields.isMandatory = False
            _Template_Fields.Letter = String.Empty
            _Template_Fields.Read_Only = False
            _Template_Fields.SectionType = "E"c
            _Template_Fields.TabIndex = 7
            _Template_Fields.Width = 112
            _Template_Fields.Documentation = "Campo que determina la manzana del predio."
            _result.Add(_Template_Fields)


            _Template_Fields = New CLS_Template_Fields
            _Template_Fields.Coord_X = 5
            _Template_Fields.Coord_Y = 165


            _Template_Fields.Description = "Calle"
            _Template_Fields.FieldName = "Calle"
            _Template_Fields.FieldType = "LOOKUP"
            _Template_Fields.Hide = False
            _Template_Fields.Length = 100
            _Template_Fields.isMandatory = True
            _Template_Fields.Letter = String.Empty
            _Template_Fields.Read_Only = False
            _Template_Fields.SectionType = "E"c
            _Template_Fields.TabIndex = 8
            _Template_Fields.Width = 112
            _Template_Fields.Documentation = "Campo que determina el nombre de la calle del inmueble enajenado."
            _result.Add(_Template_Fields)

            _Template_Fields = New CLS_Template_Fields
            _Template_Fields.Coord_X = 5
            _Template_Fields.Coord_Y = 185


            _Template_Fields.Description = "Número Exterior"
            _Template_Fields.FieldName = "Número Exterior"
            _Template_Fields.FieldType = "LOOKUP"
            _Template_Fields.Hide = False
            _Template_Fields.Length = 100
            _Template_Fields.isMandatory = True
            _Template_Fields.Letter = String.Empty
            _Template_Fields.Read_Only = False
            _Template_Fields.SectionType = "E"c
            _Template_Fields.TabIndex = 9
            _Template_Fields.Width = 112
            _Template_Fields.Documentation = "Campo que determina el número exterior del predio"
            _result.Add(_Template_Fields)


            _Template_Fields = New CLS_Template_Fields
            _Template_Fields.Coord_X = 5
            _Template_Fields.Coord_Y = 205


            _Template_Fields.Description = "Número o Clave del Interior"
            _Template_Fields.FieldName = "Número o Clave del Interior"
            _Template_Fields.FieldType = "LOOKUP"
            _Template_Fields.Hide = False
            _Template_Fields.Length = 100
            _Template_Fields.isMandatory = True
            _Template_Fields.Letter = String.Empty
            _Template_Fields.Read_Only = False
            _Template_Fields.SectionType = "E"c
            _Template_Fields.TabIndex = 10
            _Template_Fields.Width = 112
            _Template_Fields.Documentation = "Campo que determina el número o clave del interior"
            _result.Add(_Template_Fields)

            _Template_Fields = New CLS_Template_Fields
            _Template_Fields.Coord_X = 5
            _Template_Fields.Coord_Y = 225


            _Template_Fields.Description = "Código Postal"
            _Template_Fields.FieldName = "Código Postal"
            _Template_Fields.FieldType = "LOOKUP"
            _Template_Fields.Hide = False
            _Template_Fields.Length = 10
            _Template_Fields.isMandatory = True
            _Template_Fields.Letter = String.Empty
            _Template_Fields.Read_Only = False
            _Template_Fields.SectionType = "E"c
            _Template_Fields.TabIndex = 11
            _Template_Fields.Width = 112
            _Template_Fields.Documentation = "Campo que determina el código postal del predio."
            _result.Add(_Template_Fields)

            _Template_Fields = New CLS_Template_Fields
            _Template_Fields.Coord_X = 5
            ' IdArchivo is hidden, not mandatory and CHAR rather than LOOKUP. Its Coord_Y 165 and
            ' TabIndex 7 are the same values used by the visible Calle and Manzana fields
            ' respectively.
            _Template_Fields.Coord_Y = 165


            _Template_Fields.Description = "IdArchivo"
            _Template_Fields.Documentation = "IdArchivo"
            _Template_Fields.FieldName = "IdArchivo"
            _Template_Fields.FieldType = "CHAR"
            _Template_Fields.Hide = True
            _Template_Fields.Length = 100
            _Template_Fields.isMandatory = False
            _Template_Fields.Letter = String.Empty
            _Template_Fields.Read_Only = False
            _Template_Fields.SectionType = "E"c
            _Template_Fields.TabIndex = 7
            _Template_Fields.Width = 112
            _result.Add(_Template_Fields)

            Return _result
        Catch ex As Exception
            ' Only the message is carried over, and the original exception is not kept as an inner
            ' exception.
            Throw New Exception(ex.Message)
        End Try
    End Function

    ''' <summary>
    ''' BookInfo.Name and the template description use m_BookName, while the book description and
    ''' the structure's name argument are the literal "Notarios". The VerifyHelp methods call
    ''' GetBook with m_BookName, not with "Notarios".
    ''' </summary>
    Public Function GetBookStructure(ByVal AssemblyName As String) As CLS_BookStructure
        Try
            Dim _BookInfo As New CLS_BookInfo

            _BookInfo.Description = "Notarios"
            _BookInfo.IsForModule = True
            _BookInfo.Name = m_BookName
            Dim _Template As New CLS_Template
            _Template.Description = m_BookName
            _Template.Fields = Me.GetTemplateFieldCollection()
            _Template.Version = m_TemplateVersion
            Dim _CLS_BookStructure As CLS_BookStructure
            _CLS_BookStructure = New CLS_BookStructure(AssemblyName, _BookInfo, "Notarios", _Template)
            Return _CLS_BookStructure
        Catch ex As Exception
            Throw New Exception(String.Format("Error al obtener la estructura del libro. Ex:{0}", ex.Message), ex)
        End Try
    End Function


    ''' <summary>
    ''' Attaches the TipoInmuebleEnajenante help id to the "Tipo de inmueble enajenado" field. The
    ''' help id and book are fetched before the Try, so errors there reach the caller directly.
    ''' Inside the Try, the search is narrowed by field name, section 'E'c and the book's
    ''' TemplateId, and only the first match is updated and saved. When nothing matches, the method
    ''' returns without saving and without raising an error.
    ''' </summary>
    Public Sub VerifyHelpInFieldTipoInmueble()
        Dim _TipoDeInmuebleEnajenante As New TipoInmuebleEnajenante
        ' Runs before the field search, so it is called even when the field is never found.
        Dim _HelpId As Integer = _TipoDeInmuebleEnajenante.GetorCreateHelp()
        ' Relies on GetBook returning the stored book for m_BookName; its TemplateId keeps the
        ' search inside this book's template.
        Dim _BookInfo As CLS_BookInfo = (New CLS_Book).GetBook(Me.m_BookName)
        Dim _FieldCriteria As New CLS_Template_Fields
        Try
            _FieldCriteria.FieldName = "Tipo de inmueble enajenado"
            _FieldCriteria.SectionType = "E"c
            _FieldCriteria.TemplateId = _BookInfo.TemplateId

            ' A result of Nothing and an empty collection are both treated as no match.
            Dim _FieldCollection As CLS_Template_Field_Collection = CLS_Template_Fields.FindBy(_FieldCriteria)
            If _FieldCollection IsNot Nothing AndAlso _FieldCollection.Count > 0 Then
                ' The found record replaces the criteria object. Save is then called on the stored
                ' field with only HelpId changed.
                _FieldCriteria = _FieldCollection(0)
                _FieldCriteria.HelpId = _HelpId
                _FieldCriteria.Save()
            End If
        Catch ex As Exception

            Throw ex
        End Try
    End Sub

    ''' <summary>
    ''' Same steps as VerifyHelpInFieldTipoInmueble, but the help id comes from NotariosPaises and
    ''' goes onto the "Número o Clave del Interior" field.
    ''' </summary>
    Public Sub VerifyHelpInFieldPais()
        Dim _TipoDeInmuebleEnajenante As New NotariosPaises
        Dim _HelpId As Integer = _TipoDeInmuebleEnajenante.GetorCreateHelp()
        Dim _BookInfo As CLS_BookInfo = (New CLS_Book).GetBook(Me.m_BookName)
        Dim _FieldCriteria As New CLS_Template_Fields
        Try
            _FieldCriteria.FieldName = "Número o Clave del Interior"
            _FieldCriteria.SectionType = "E"c
            _FieldCriteria.TemplateId = _BookInfo.TemplateId

            Dim _FieldCollection As CLS_Template_Field_Collection = CLS_Template_Fields.FindBy(_FieldCriteria)
            If _FieldCollection IsNot Nothing AndAlso _FieldCollection.Count > 0 Then
                _FieldCriteria = _FieldCollection(0)
                _FieldCriteria.HelpId = _HelpId
                _FieldCriteria.Save()
            End If
        Catch ex As Exception

            Throw ex
        End Try
    End Sub

    ''' <summary>
    ''' Same steps again, taking the help id from TipoInmuebleEnajenante as
    ''' VerifyHelpInFieldTipoInmueble does and storing it on the "Número Exterior" field. Those two
    ''' fields therefore get their help ids from the same source.
    ''' </summary>
    Public Sub VerifyHelpInFieldEntidadFederativa()
        Dim _TipoDeInmuebleEnajenante As New TipoInmuebleEnajenante
        Dim _HelpId As Integer = _TipoDeInmuebleEnajenante.GetorCreateHelp()
        Dim _BookInfo As CLS_BookInfo = (New CLS_Book).GetBook(Me.m_BookName)
        Dim _FieldCriteria As New CLS_Template_Fields
        Try
            _FieldCriteria.FieldName = "Número Exterior"
            _FieldCriteria.SectionType = "E"c
            _FieldCriteria.TemplateId = _BookInfo.TemplateId

            Dim _FieldCollection As CLS_Template_Field_Collection = CLS_Template_Fields.FindBy(_FieldCriteria)
            If _FieldCollection IsNot Nothing AndAlso _FieldCollection.Count > 0 Then
                _FieldCriteria = _FieldCollection(0)
                _FieldCriteria.HelpId = _HelpId
                _FieldCriteria.Save()
            End If
        Catch ex As Exception

            Throw ex
        End Try
    End Sub

End Class
