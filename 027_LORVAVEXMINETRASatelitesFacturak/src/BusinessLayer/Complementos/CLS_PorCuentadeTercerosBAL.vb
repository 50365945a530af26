' Builds the template description of a book in the Facturas module and passes complement lookups
' to CLS_PorCuentadeTercerosDAO. GetBookStructure fills a CLS_BookInfo and a CLS_Template, takes
' the template's field list from CreateCPCTFields and its version from _VersionCFD, and wraps both
' in a CLS_BookStructure for the assembly name it is given. The book name comes from the DAO's
' shared BookName, both through the shared property and through the instance field _bookName.
' GetComplementsByOperacionId needs a constructed instance, because the constructor is where the
' DAO is created.
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects

Imports LORVAVEX.MINETRA.Satelites.Facturak.DataLayer.Complementos
Imports LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects.Complementos

Namespace BusinessLayer.Complementos

''' <summary>
''' Holds no data about a single document. Each instance keeps only its own DAO plus constant
''' version and name values, so one instance can serve any number of structure requests and lookups.
''' </summary>
Public Class CLS_PorCuentadeTercerosBAL

    ''' <summary>
    ''' Created in the constructor and never reassigned afterwards. Every lookup goes through this
    ''' one instance.
    ''' </summary>
    Private DAO As CLS_PorCuentadeTercerosDAO

    ''' <summary>
    ''' Copied into Template.Version by GetBookStructure. Changing it changes the version reported
    ''' for every structure this class builds.
    ''' </summary>
    Private _VersionCFD As String = "3.3"

    ''' <summary>
    ''' Static access to the same name that _bookName holds. Code can read the book name without
    ''' creating this class, and so without creating a DAO.
    ''' </summary>
    Public Shared ReadOnly Property BookName() As String        'Nombre del libro
        Get
            Return CLS_PorCuentadeTercerosDAO.BookName
        End Get
    End Property

    ''' <summary>
    ''' Set from the DAO's shared BookName when the instance is built. GetBookStructure uses it both
    ''' as BookInfo.Name and as Template.Description, so the book and its template carry the same
    ''' name.
    ''' </summary>
    Private _bookName As String = CLS_PorCuentadeTercerosDAO.BookName

    Public Sub New()
        ' Created here rather than at the field declaration, but in either case it exists before
        ' any public method runs.
        DAO = New CLS_PorCuentadeTercerosDAO
    End Sub

#Region "[Estructura]"

    ''' <summary>
    ''' AssemblyName is passed through unchanged to the CLS_BookStructure constructor. Any exception
    ''' raised while building the info, the template or its fields is wrapped in a new exception
    ''' whose message starts with a Spanish prefix, and the original is kept as the inner exception.
    ''' The method therefore never returns Nothing normally: it either returns the built structure
    ''' or throws.
    ''' </summary>
    Public Function GetBookStructure(ByVal AssemblyName As String) As CLS_BookStructure
        Dim BookStructure As CLS_BookStructure = Nothing
        Try
            Dim BookInfo As New CLS_BookInfo
            With BookInfo
                .Description = "Complemento de Ventas al Detalle utilizado para expedir comprobantes fiscales por los ingresos obtenidos por ventas al detalle, de conformidad con el Artículo 29, fracción I, del CFF."
                .IsForModule = True
                ' Together with IsForModule, this ties the book to the Facturas module instead of
                ' leaving it standalone.
                .ModuleName = Modulos.Facturas
                .Name = _bookName
            End With

            Dim Template As New CLS_Template
            With Template
                .Description = _bookName
                ' The field list is rebuilt on every call, so each returned structure gets its own
                ' field objects.
                .Fields = Me.CreateCPCTFields
                .Version = _VersionCFD
            End With

            ' The same description text is given both to BookInfo and to the structure
            ' constructor. Editing one copy without the other makes them differ.
            BookStructure = New CLS_BookStructure(AssemblyName, BookInfo, "Complemento de Ventas al Detalle utilizado para expedir comprobantes fiscales por los ingresos obtenidos por ventas al detalle, de conformidad con el Artículo 29, fracción I, del CFF.", Template)
        Catch ex As Exception
            Throw New Exception(String.Format("Ocurrió un error al intentar definir la estructura del libro: {0}", ex.Message), ex)
        End Try
        Return BookStructure
    End Function

    ''' <summary>
    ''' Returns twenty fields in a fixed order. All share Coord_X 5, Width 112 and section "E", and
    ''' TabIndex runs from 1 to 20 in the order the fields are added. Coord_Y rises by 20 per field,
    ''' except for one gap of 40 after Observaciones.
    ''' </summary>
    Private Function CreateCPCTFields() As CLS_Template_Field_Collection
        Try
            ' The collection keeps insertion order, so the order of the blocks below is also the
            ' order in which the fields come out.
            Dim TemplateDescriptionFields As New CLS_Template_Field_Collection
            Dim Fields As New CLS_Template_Fields

            ' Each block starts with a fresh New object. The collection receives one distinct
            ' instance per field. If a block reused the previous object, the earlier entry would
            ' also take on the later values.
            Fields = New CLS_Template_Fields
            With Fields
                .Coord_X = 5
                .Coord_Y = 20
                .Description = "Cuenta_Predial"
                .FieldName = "Cuenta_Predial"
                .FieldType = "Texto"
                .Hide = False
                .Length = 50
                ' Cuenta_Predial and Tipo_Identificacion_Predial are the only fields marked
                ' mandatory. All the others set isMandatory to False.
                .isMandatory = True
                .Letter = String.Empty
                ' Cuenta_Predial is one of the two read-only fields, together with RFC, and the
                ' only field given a DefaultValue.
                .Read_Only = True
                .SectionType = "E"c
                .TabIndex = 1
                .Width = 112
                .DefaultValue = "NOT_NULL"
                .Documentation = "Sólo Tickets donde el número de identificación del tercero que respalda la venta sea un RFC Genérico.<br /><b>(Aircode: ').</b>"
                TemplateDescriptionFields.Add(Fields)
            End With

            Fields = New CLS_Template_Fields
            With Fields
                .Coord_X = 5
                ' The vertical position goes up by 20 with each following field: 20, 40, 60, and
                ' so on.
                .Coord_Y = 40
                .Description = "Tipo_Identificacion_Predial"
                .FieldName = "Tipo_Identificacion_Predial"
                .FieldType = "Texto"
                .Hide = False
                .Length = 20
                .isMandatory = True
                .Letter = String.Empty
                .Read_Only = False
                .SectionType = "E"c
                .TabIndex = 2
                .Width = 112
                .Documentation = "<b>(Aircode: [).</b>"
                TemplateDescriptionFields.Add(Fields)
            End With

            Fields = New CLS_Template_Fields
            With Fields
                .Coord_X = 5
                .Coord_Y = 60
                .Description = "Observaciones"
                .FieldName = "Observaciones"
                .FieldType = "Texto"
                .Hide = False
                .Length = 1000
                .isMandatory = False
                .Letter = String.Empty
                .Read_Only = False
                .SectionType = "E"c
                .TabIndex = 3
                .Width = 112
                .Documentation = "<b>(Aircode: ].</b>"
                TemplateDescriptionFields.Add(Fields)
            End With

            Fields = New CLS_Template_Fields
            With Fields
                .Coord_X = 5
                ' This jumps from 60 to 100, which leaves one empty 20-unit slot between
                ' Observaciones and Nombre_del_Establecimiento. Every later field continues in
                ' steps of 20 from here.
                .Coord_Y = 100
                .Description = "Nombre_del_Establecimiento"
                .FieldName = "Nombre_del_Establecimiento"
                .FieldType = "Texto"
                .Hide = False
                .Length = 300
                .isMandatory = False
                .Letter = String.Empty
                .Read_Only = False
                .SectionType = "E"c
                .TabIndex = 4
                .Width = 112
                .Documentation = "<b>(Aircode: ^).</b>"
                TemplateDescriptionFields.Add(Fields)
            End With

            Fields = New CLS_Template_Fields
            With Fields
                .Coord_X = 5
                .Coord_Y = 120
                ' Here the Description differs from the FieldName: "RFC" is the name stored with
                ' the field, and the longer text is only its description.
                .Description = "Número de Identificación Fiscal"
                .Documentation = "<b>(Aircode: `).</b>"
                .FieldName = "RFC"
                .FieldType = "Texto"
                .Hide = False
                .Length = 50
                .isMandatory = False
                .Letter = String.Empty
                ' Like Cuenta_Predial, this field is read-only.
                .Read_Only = True
                .SectionType = "E"c
                .TabIndex = 5
                .Width = 112
                TemplateDescriptionFields.Add(Fields)
            End With

            Fields = New CLS_Template_Fields
            With Fields
                .Coord_X = 5
                .Coord_Y = 140
                .Description = "Pais"
                .FieldName = "Pais"
                .FieldType = "Texto"
                .Hide = False
                .Length = 300
                .isMandatory = False
                .Letter = String.Empty
                .Read_Only = False
                .SectionType = "E"c
                .TabIndex = 6
                .Width = 112
                .Documentation = "<b>(Aircode: {).</b>"
                TemplateDescriptionFields.Add(Fields)
            End With

            Fields = New CLS_Template_Fields
            With Fields
                .Coord_X = 5
                .Coord_Y = 160
                .Description = "Estado"
                .FieldName = "Estado"
                .FieldType = "Texto"
                .Hide = False
                .Length = 500
                .isMandatory = False
                .Letter = String.Empty
                .Read_Only = False
                .SectionType = "E"c
                .TabIndex = 7
                .Width = 112
                .Documentation = "<b>(Aircode: |).</b>"
                TemplateDescriptionFields.Add(Fields)
            End With

            Fields = New CLS_Template_Fields
            With Fields
                .Coord_X = 5
                .Coord_Y = 180
                .Description = "Municipio"
                .FieldName = "Municipio"
                .FieldType = "Texto"
                .Hide = False
                .Length = 500
                .isMandatory = False
                .Letter = String.Empty
                .Read_Only = False
                .SectionType = "E"c
                .TabIndex = 8
                .Width = 112
                .Documentation = "<b>(Aircode: }).</b>"
                TemplateDescriptionFields.Add(Fields)
            End With

            Fields = New CLS_Template_Fields
            With Fields
                .Coord_X = 5
                .Coord_Y = 200
                .Description = "Localidad"
                .FieldName = "Localidad"
                .FieldType = "Texto"
                .Hide = False
                .Length = 500
                .isMandatory = False
                .Letter = String.Empty
                .Read_Only = False
                .SectionType = "E"c
                .TabIndex = 9
                .Width = 112
                .Documentation = "<b>(Aircode: ~).</b>"
                TemplateDescriptionFields.Add(Fields)
            End With

            Fields = New CLS_Template_Fields
            With Fields
                .Coord_X = 5
                .Coord_Y = 220
                .Description = "Codigo_Postal"
                .FieldName = "Codigo_Postal"
                .FieldType = "Texto"
                .Hide = False
                .Length = 100
                .isMandatory = False
                .Letter = String.Empty
                .Read_Only = False
                .SectionType = "E"c
                .TabIndex = 10
                .Width = 112
                .Documentation = "<b>(Aircode: Ç).</b>"
                TemplateDescriptionFields.Add(Fields)
            End With

            Fields = New CLS_Template_Fields
            With Fields
                .Coord_X = 5
                .Coord_Y = 240
                .Description = "Calle"
                .FieldName = "Calle"
                .FieldType = "Texto"
                .Hide = False
                .Length = 100
                .isMandatory = False
                .Letter = String.Empty
                .Read_Only = False
                .SectionType = "E"c
                .TabIndex = 11
                .Width = 112
                .Documentation = "<b>(Aircode: ü).</b>"
                TemplateDescriptionFields.Add(Fields)
            End With

            Fields = New CLS_Template_Fields
            With Fields
                .Coord_X = 5
                .Coord_Y = 260
                .Description = "No_Exterior"
                .FieldName = "No_Exterior"
                .FieldType = "Texto"
                .Hide = False
                .Length = 200
                .isMandatory = False
                .Letter = String.Empty
                .Read_Only = False
                .SectionType = "E"c
                .TabIndex = 12
                .Width = 112
                .Documentation = "<b>(Aircode: ç).</b>"
                TemplateDescriptionFields.Add(Fields)
            End With

            Fields = New CLS_Template_Fields
            With Fields
                .Coord_X = 5
                .Coord_Y = 280
                .Description = "No_Interior"
                .FieldName = "No_Interior"
                .FieldType = "Texto"
                .Hide = False
                ' Several later text fields use Length 5000, compared with 50 to 1000 for the
                ' earlier fields.
                .Length = 5000
                .isMandatory = False
                .Letter = String.Empty
                .Read_Only = False
                .SectionType = "E"c
                .TabIndex = 13
                .Width = 112
                .Documentation = "<b>(Aircode: »).</b>"
                TemplateDescriptionFields.Add(Fields)
            End With

            Fields = New CLS_Template_Fields
            With Fields
                .Coord_X = 5
                .Coord_Y = 300
                .Description = "Curp del adquiriente"
                .FieldName = "CURPadquiriente"
                .FieldType = "Texto"
                .Hide = False
                .Length = 5000
                .isMandatory = False
                .Letter = String.Empty
                .Read_Only = False
                .SectionType = "E"c
                .TabIndex = 14
                .Width = 112
                .Documentation = "<b>(Aircode: ¿).</b>"
                TemplateDescriptionFields.Add(Fields)
            End With

            Fields = New CLS_Template_Fields
            With Fields
                .Coord_X = 5
                .Coord_Y = 320
                .Description = "Num_linea"
                .FieldName = "Num_linea"
                ' Num_linea is the only field typed "Numerico". All the other nineteen are
                ' "Texto".
                .FieldType = "Numerico"
                .Hide = False
                .Length = 5000
                .isMandatory = False
                .Letter = String.Empty
                .Read_Only = False
                .SectionType = "E"c
                .TabIndex = 15
                .Width = 112
                .Documentation = "<b>(Aircode: ª).</b>"
                TemplateDescriptionFields.Add(Fields)
            End With

            Fields = New CLS_Template_Fields
            With Fields
                .Coord_X = 5
                .Coord_Y = 340
                .Description = "RSadquiriente"
                .FieldName = "RSadquiriente"
                .FieldType = "Texto"
                .Hide = False
                .Length = 5000
                .isMandatory = False
                .Letter = String.Empty
                .Read_Only = False
                .SectionType = "E"c
                .TabIndex = 16
                .Width = 112
                .Documentation = "<b>(Aircode: µ).</b>"
                TemplateDescriptionFields.Add(Fields)
            End With

            Fields = New CLS_Template_Fields
            With Fields
                .Coord_X = 5
                .Coord_Y = 360
                .Description = "CURP del adquirente"
                ' The FieldName keeps its spaces as written. Only the Description is free text,
                ' and any lookup by this name must match the string exactly, spaces included.
                .FieldName = "CURP del adquirente"
                .FieldType = "Texto"
                .Hide = False
                .Length = 5000
                .isMandatory = False
                .Letter = String.Empty
                .Read_Only = False
                .SectionType = "E"c
                .TabIndex = 17
                .Width = 112
                .Documentation = "<b>(Aircode: µ).</b>"
                TemplateDescriptionFields.Add(Fields)
            End With

            Fields = New CLS_Template_Fields
            With Fields
                .Coord_X = 5
                .Coord_Y = 380
                .Description = "ResidenciaFiscal"
                ' The FieldName has an underscore, while the next field uses "ResidenciaFiscal"
                ' without one. These are two separate names, so renaming either one changes which
                ' field a value is matched to.
                .FieldName = "Residencia_Fiscal"
                .FieldType = "Texto"
                .Hide = False
                .Length = 500
                .isMandatory = False
                .Letter = String.Empty
                .Read_Only = False
                .SectionType = "E"c
                .TabIndex = 18
                .Width = 112
                .Documentation = "<b>(Aircode: C8).</b>"
                TemplateDescriptionFields.Add(Fields)
            End With

            Fields = New CLS_Template_Fields
            With Fields
                .Coord_X = 5
                .Coord_Y = 400
                .Description = "Residencia fiscal del adquiriente"
                .FieldName = "ResidenciaFiscal"
                .FieldType = "Texto"
                .Hide = False
                .Length = 500
                .isMandatory = False
                .Letter = String.Empty
                .Read_Only = False
                .SectionType = "E"c
                .TabIndex = 19
                .Width = 112
                .Documentation = "<b>(Aircode: C8).</b>"
                TemplateDescriptionFields.Add(Fields)
            End With

            Fields = New CLS_Template_Fields
            With Fields
                .Coord_X = 5
                .Coord_Y = 420
                ' Field 20 is the last one added, with TabIndex 20 and Coord_Y 420.
                .Description = "Numero de registro fiscal del adquiriente"
                .FieldName = "NumRegIdTrib"
                ' Typed as text because the value is an identifier. FieldType values are plain
                ' strings, so any spelling change alters the type name passed on with the
                ' template.
                .FieldType = "Texto"
                .Hide = False
                .Length = 500
                .isMandatory = False
                .Letter = String.Empty
                .Read_Only = False
                .SectionType = "E"c
                .TabIndex = 20
                .Width = 112
                .Documentation = "<b>(Aircode: cN8).</b>"
                TemplateDescriptionFields.Add(Fields)
            End With

            ' Returned only after all twenty Add calls succeed. A failure part-way through sends
            ' control to the Catch, and no partial list is returned.
            Return TemplateDescriptionFields

        Catch ex As Exception
            ' The rethrown exception keeps only the message text. GetBookStructure then wraps it
            ' again with its own prefix.
            Throw New Exception(ex.Message)
        End Try

    End Function

#End Region

    ''' <summary>
    ''' Only SerieInfo.BookId is passed to the DAO; the other members of SerieInfo are not read. If
    ''' SerieInfo is Nothing, reading BookId throws inside the Try, and the Catch rethrows that
    ''' exception. Whatever list the DAO returns is handed back unchanged.
    ''' </summary>
    Public Function GetComplementsByOperacionId(ByVal SerieInfo As CLS_SerieInfo, ByVal OperacionId As Integer) As List(Of CLS_PorCuentadeTercerosInfo)
        Try
            Return DAO.GetComplementsByOperacionId(SerieInfo.BookId, OperacionId)
        Catch ex As Exception
            Throw ex
        End Try
    End Function

    Public Function Save(ByVal TercerosInfo As CLS_PorCuentadeTercerosInfo)

        Return Nothing

    End Function

End Class

End Namespace
