' Describes a data-entry book in code. GetTemplateFieldCollection builds eight field definitions,
' from Rfc down to a hidden TipoPersona, all in the Eferente_Adquirientes section.
' GetBookStructure packages them with book info named by m_BookName and versioned by m_Version
' into a CLS_BookStructure. VerifyHelpInFieldCoproSocConyugalE works on the stored copy instead:
' it fetches the book by the same m_BookName, finds its Rfc field, sets that field's HelpId to the
' id from EnajenanteYAdquirientes.GetorCreateHelp and saves it. The verify step therefore depends
' on a stored book being found under that name, and both steps must agree on m_BookName.
Imports LORVAVEX.MINETRA.CoreFoundation.eBook
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects

Public Class CLS_DatosAdquirientesBAL

    Private m_CLS_DatosAdquirientesDAL As LORVAVEX.MINETRA.Satelites.Facturak.DataLayer.CLS_DatosAdquirientesDAL
    ''' <summary>
    ''' Stamped onto the template's Version in GetBookStructure.
    ''' </summary>
    Private m_Version As String = "3.4"
    ''' <summary>
    ''' Public and used in three ways: as the book's Name and Description, as the template
    ''' Description and structure name in GetBookStructure, and as the lookup key passed to
    ''' CLS_Book.GetBook in the verify step. Changing its value also changes which stored book is
    ''' found.
    ''' </summary>
    Public m_BookName As String = "BookDatosAdquirientes"

    Public Sub New()
        Me.m_CLS_DatosAdquirientesDAL = New LORVAVEX.MINETRA.Satelites.Facturak.DataLayer.CLS_DatosAdquirientesDAL()
    End Sub

    ''' <summary>
    ''' Builds a fresh collection on each call, one CLS_Template_Fields per form field, in the order
    ''' of the Add calls. Every field shares X 5, Length 100 and Width 112, while Coord_Y steps by
    ''' 20 per field starting at 25. So the Nth field sits at 25 + 20×(N−1).
    ''' </summary>
    Public Function GetTemplateFieldCollection() As CLS_Template_Field_Collection
        Try
            Dim t_CLS_Template_Field_Collection As CLS_Template_Field_Collection = New CLS_Template_Field_Collection()
            Dim t_CLS_Template_Fields As CLS_Template_Fields = New CLS_Template_Fields

            'Rfc
            t_CLS_Template_Fields = New CLS_Template_Fields
            ' Rfc is mandatory and autocomplete. Its FieldName and this SectionType are the same
            ' values the verify method searches with, so both must stay in step with that method.
            With t_CLS_Template_Fields
                .Coord_X = 5
                .Coord_Y = 25
                .Description = "Rfc"
                .Documentation = "RFC"
                .FieldName = "Rfc"
                .FieldType = Enumerations.FIELD_TYPE.AUTOCOMPLETE
                .Hide = False
                .Length = 100
                .isMandatory = True
                .Letter = String.Empty
                .Read_Only = False
                .SectionType = Enumerations.TemplateSectionTypeMap.Eferente_Adquirientes
                .TabIndex = 1
                .Width = 112
            End With
            t_CLS_Template_Field_Collection.Add(t_CLS_Template_Fields)

            'CURP
            t_CLS_Template_Fields = New CLS_Template_Fields
            With t_CLS_Template_Fields
                .Coord_X = 5
                .Coord_Y = 45
                .Description = "Curp"
                .Documentation = "CURP"
                .FieldName = "Curp"
                .FieldType = Enumerations.FIELD_TYPE.AUTOCOMPLETE
                .Hide = False
                .Length = 100
                ' Curp is one of only two fields in this list with isMandatory False; the other is
                ' the hidden TipoPersona.
                .isMandatory = False
                .Letter = String.Empty
                .Read_Only = False
                .SectionType = Enumerations.TemplateSectionTypeMap.Eferente_Adquirientes
                .TabIndex = 2
                .Width = 112
            End With
            t_CLS_Template_Field_Collection.Add(t_CLS_Template_Fields)

            'ApellidoPat
            t_CLS_Template_Fields = New CLS_Template_Fields
            With t_CLS_Template_Fields
                .Coord_X = 5
                .Coord_Y = 65
                .Description = "ApellidoPat"
                .Documentation = "APELLIDO PATERNO"
                .FieldName = "ApellidoPat"
                .FieldType = Enumerations.FIELD_TYPE.AUTOCOMPLETE
                .Hide = False
                .Length = 100
                .isMandatory = True
                .Letter = String.Empty
                .Read_Only = False
                .SectionType = Enumerations.TemplateSectionTypeMap.Eferente_Adquirientes
                .TabIndex = 3
                .Width = 112
            End With
            t_CLS_Template_Field_Collection.Add(t_CLS_Template_Fields)

            'ApellidoMat
            t_CLS_Template_Fields = New CLS_Template_Fields
            With t_CLS_Template_Fields
                .Coord_X = 5
                .Coord_Y = 85
                .Description = "ApellidoMat"
                .Documentation = "APELLIDO MATERNO"
                .FieldName = "ApellidoMat"
                .FieldType = Enumerations.FIELD_TYPE.AUTOCOMPLETE
                .Hide = False
                .Length = 100
                .isMandatory = True
                .Letter = String.Empty
                .Read_Only = False
                .SectionType = Enumerations.TemplateSectionTypeMap.Eferente_Adquirientes
                .TabIndex = 4
                .Width = 112
            End With
            t_CLS_Template_Field_Collection.Add(t_CLS_Template_Fields)

            'PorcentajeCopropiedad
            t_CLS_Template_Fields = New CLS_Template_Fields
            With t_CLS_Template_Fields
                .Coord_X = 5
                ' Fifth field: Coord_Y = 25 + 4 × 20 = 105, in line with TabIndex 5.
                .Coord_Y = 105
                .Description = "PorcentajeCopropiedad"
                .Documentation = "PORCENTAJE DE COPROPIEDAD"
                .FieldName = "PorcentajeCopropiedad"
                .FieldType = Enumerations.FIELD_TYPE.AUTOCOMPLETE
                .Hide = False
                .Length = 100
                .isMandatory = True
                .Letter = String.Empty
                .Read_Only = False
                .SectionType = Enumerations.TemplateSectionTypeMap.Eferente_Adquirientes
                .TabIndex = 5
                .Width = 112
            End With
            t_CLS_Template_Field_Collection.Add(t_CLS_Template_Fields)

            'Nacionalidad
            t_CLS_Template_Fields = New CLS_Template_Fields
            With t_CLS_Template_Fields
                .Coord_X = 5
                .Coord_Y = 125
                .Description = "Nacionalidad"
                .Documentation = "NACIONALIDAD"
                .FieldName = "Nacionalidad"
                .FieldType = Enumerations.FIELD_TYPE.AUTOCOMPLETE
                .Hide = False
                .Length = 100
                .isMandatory = True
                .Letter = String.Empty
                .Read_Only = False
                .SectionType = Enumerations.TemplateSectionTypeMap.Eferente_Adquirientes
                .TabIndex = 6
                .Width = 112
            End With
            t_CLS_Template_Field_Collection.Add(t_CLS_Template_Fields)

            'CorreoElectronico
            t_CLS_Template_Fields = New CLS_Template_Fields
            With t_CLS_Template_Fields
                .Coord_X = 5
                .Coord_Y = 145
                .Description = "CorreoElectronico"
                .Documentation = "CORREO ELECTRÓNICO"
                .FieldName = "CorreoElectronico"
                .FieldType = Enumerations.FIELD_TYPE.AUTOCOMPLETE
                .Hide = False
                .Length = 100
                .isMandatory = True
                .Letter = String.Empty
                .Read_Only = False
                .SectionType = Enumerations.TemplateSectionTypeMap.Eferente_Adquirientes
                .TabIndex = 7
                .Width = 112
                ' Only CorreoElectronico sets SpecialValidation, to EMAIL; the other fields do not
                ' assign it.
                .SpecialValidation = Enumerations.SpecialValidation.EMAIL
            End With
            t_CLS_Template_Field_Collection.Add(t_CLS_Template_Fields)

            'TipoPersona (Field Helper)
            t_CLS_Template_Fields = New CLS_Template_Fields
            ' TipoPersona is the one TEXTBOX field and the one with Hide True. It stays on the
            ' 20-step grid at Y 165, and its TabIndex is 7, the same value as CorreoElectronico's.
            With t_CLS_Template_Fields
                .Coord_X = 5
                .Coord_Y = 165
                .Description = "TipoPersona"
                .Documentation = "TIPO DE PERSONA"
                .FieldName = "TipoPersona"
                .FieldType = Enumerations.FIELD_TYPE.TEXTBOX
                .Hide = True
                .Length = 100
                .isMandatory = False
                .Letter = String.Empty
                .Read_Only = False
                .SectionType = Enumerations.TemplateSectionTypeMap.Eferente_Adquirientes
                .TabIndex = 7
                .Width = 112
            End With
            t_CLS_Template_Field_Collection.Add(t_CLS_Template_Fields)

            Return t_CLS_Template_Field_Collection
        Catch ex As Exception
            ' Any failure is rethrown as a plain Exception holding only the message text, so the
            ' original exception type and stack do not reach the caller. GetBookStructure then
            ' wraps it once more.
            Throw New Exception(ex.Message)
        End Try
    End Function

    ''' <summary>
    ''' Assembles the book definition. The book info and the template both take m_BookName, the
    ''' template gets a freshly built field list and m_Version, and the result is tied to the
    ''' caller's AssemblyName.
    ''' </summary>
    Public Function GetBookStructure(ByVal AssemblyName As String) As CLS_BookStructure
        Dim t_CLS_BookStructure As CLS_BookStructure = Nothing

        Try
            Dim t_BookInfo As CLS_BookInfo = New CLS_BookInfo
            With t_BookInfo
                .Description = Me.m_BookName
                .IsForModule = True
                .Name = Me.m_BookName
            End With

            Dim t_CLS_Template As CLS_Template = New CLS_Template
            With t_CLS_Template
                .Description = Me.m_BookName
                .Fields = GetTemplateFieldCollection()
                .Version = Me.m_Version
            End With

            t_CLS_BookStructure = New CLS_BookStructure(AssemblyName, t_BookInfo, Me.m_BookName, t_CLS_Template)
        Catch ex As Exception
            ' Errors, including the one rethrown by GetTemplateFieldCollection, are wrapped with a
            ' Spanish prefix and kept as the inner exception. The return below is reached only on
            ' success, when the variable holds a newly constructed object.
            Throw New Exception(String.Format("Error al construir la estructura del libro :{0}", ex.Message), ex)
        End Try

        Return t_CLS_BookStructure
    End Function

    ''' <summary>
    ''' Links a help to the already stored book. It gets the id through EnajenanteYAdquirientes,
    ''' loads the book by m_BookName, and points the Rfc field of that book's template at the id.
    ''' The first two calls sit outside the Try, so their exceptions reach the caller unchanged.
    ''' </summary>
    Public Sub VerifyHelpInFieldCoproSocConyugalE()
        Dim helperEnajenantes As EnajenanteYAdquirientes = New EnajenanteYAdquirientes
        Dim IdHelp As Integer = 0

        Dim Header As CLS_BookInfo
        Dim t_Fields As CLS_Template_Fields
        Dim fields As CLS_Template_Field_Collection

        IdHelp = helperEnajenantes.GetorCreateHelp()
        Header = New CLS_Book().GetBook(Me.m_BookName)

        t_Fields = New CLS_Template_Fields

        Try
            ' Only FieldName, SectionType and TemplateId are set on this object before it is
            ' handed to FindBy as the search argument. TemplateId is read from the stored book, so
            ' a Nothing Header makes this line throw.
            t_Fields.FieldName = "Rfc"
            t_Fields.SectionType = Enumerations.TemplateSectionTypeMap.Eferente_Adquirientes
            t_Fields.TemplateId = Header.TemplateId

            fields = CLS_Template_Fields.FindBy(t_Fields)

            ' A Nothing or empty result is ignored: no field is updated and no error is raised.
            ' When several entries come back, only the first gets the new HelpId and is saved.
            If Not fields Is Nothing Then
                If fields.Count > 0 Then
                    t_Fields = fields(0)
                    t_Fields.HelpId = IdHelp
                    t_Fields.Save()
                End If
            End If
        Catch ex As Exception
            Throw ex
        End Try
    End Sub

End Class
