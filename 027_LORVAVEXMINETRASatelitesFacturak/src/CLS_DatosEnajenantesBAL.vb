' Builds and maintains a second book definition, named by m_BookName. Its template field list
' matches the one in CLS_DatosAdquirientesBAL field for field: the same eight names, positions and
' flags, and the same Eferente_Adquirientes section. GetBookStructure wraps that list with book
' info and m_Version into a CLS_BookStructure for a given assembly.
' VerifyHelpInFieldCoproSocConyugalE later reads the stored book by the same name, finds its Rfc
' field and assigns it the help id from EnajenanteYAdquirientes.GetorCreateHelp. The help step
' depends on a stored book being found under m_BookName.
Imports LORVAVEX.MINETRA.CoreFoundation.eBook
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects

Public Class CLS_DatosEnajenantesBAL

    Private m_DatosEnajenantesDAL As LORVAVEX.MINETRA.Satelites.Facturak.DataLayer.CLS_DatosEnajenantesDAL
    ''' <summary>
    ''' Copied into the template's Version by GetBookStructure.
    ''' </summary>
    Private m_Version As String = "3.4"
    ''' <summary>
    ''' Key shared by creation and lookup. GetBookStructure names the book and the template with it,
    ''' and the verify step passes it to CLS_Book.GetBook, so a changed value points the verify step
    ''' at a different stored book.
    ''' </summary>
    Public m_BookName As String = "BookDatosEnajenantes"

    Public Sub New()
        Me.m_DatosEnajenantesDAL = New LORVAVEX.MINETRA.Satelites.Facturak.DataLayer.CLS_DatosEnajenantesDAL()
    End Sub

    ''' <summary>
    ''' Returns a new collection on each call, with fields appended in the order of the Add calls.
    ''' The layout is a single column at X 5 and width 112, with Y rising by 20 per row from 25; for
    ''' example, Nacionalidad, the sixth field, sits at 25 + 5 × 20 = 125.
    ''' </summary>
    Public Function GetTemplateFieldCollection() As CLS_Template_Field_Collection
        Try
            Dim t_CLS_Template_Field_Collection As CLS_Template_Field_Collection = New CLS_Template_Field_Collection()
            Dim t_CLS_Template_Fields As CLS_Template_Fields = New CLS_Template_Fields

            t_CLS_Template_Fields = New CLS_Template_Fields
            ' This Rfc entry sets Documentation last rather than after Description, but its final
            ' values equal those of the Rfc entry in CLS_DatosAdquirientesBAL. The verify method
            ' below searches with this same FieldName and section.
            With t_CLS_Template_Fields
                .Coord_X = 5
                .Coord_Y = 25
                .Description = "Rfc"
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
                .Documentation = "RFC"
            End With
            t_CLS_Template_Field_Collection.Add(t_CLS_Template_Fields)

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
                ' Curp is optional; every other visible field in this list is mandatory.
                .isMandatory = False
                .Letter = String.Empty
                .Read_Only = False
                .SectionType = Enumerations.TemplateSectionTypeMap.Eferente_Adquirientes
                .TabIndex = 2
                .Width = 112
            End With
            t_CLS_Template_Field_Collection.Add(t_CLS_Template_Fields)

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

            t_CLS_Template_Fields = New CLS_Template_Fields
            With t_CLS_Template_Fields
                .Coord_X = 5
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
                ' The e-mail check is requested only for CorreoElectronico.
                .SpecialValidation = Enumerations.SpecialValidation.EMAIL
            End With
            t_CLS_Template_Field_Collection.Add(t_CLS_Template_Fields)


            t_CLS_Template_Fields = New CLS_Template_Fields
            ' A hidden, optional TEXTBOX rather than an autocomplete, placed at Y 165 with
            ' TabIndex 7, the same tab value as the e-mail field.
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
            ' Re-raised as a bare Exception with only the message; the inner exception and its
            ' type are not kept.
            Throw New Exception(ex.Message)
        End Try
    End Function

    ''' <summary>
    ''' Combines a CLS_BookInfo and a CLS_Template, both described by m_BookName, into the structure
    ''' for AssemblyName. The field list is rebuilt here through GetTemplateFieldCollection rather
    ''' than reused from an earlier call.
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
            ' Any failure, including the one re-raised by the field builder, comes back with the
            ' Spanish prefix and the original as InnerException. On success the result is always a
            ' newly constructed object.
            Throw New Exception(String.Format("Error al construir la estructura del libro :{0}", ex.Message), ex)
        End Try

        Return t_CLS_BookStructure
    End Function

    ''' <summary>
    ''' The help id is obtained and the book is loaded before the Try. Failures in either call
    ''' therefore propagate unwrapped, and the help call runs even if no Rfc field is found
    ''' afterwards.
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
            ' Search argument: only the name, the section and the stored book's TemplateId are
            ' filled in. A Nothing Header makes the TemplateId read throw.
            t_Fields.FieldName = "Rfc"
            t_Fields.SectionType = Enumerations.TemplateSectionTypeMap.Eferente_Adquirientes
            t_Fields.TemplateId = Header.TemplateId

            fields = CLS_Template_Fields.FindBy(t_Fields)

            ' A Nothing or empty collection leaves the book unchanged without error. With several
            ' matches, only the first gets the new HelpId and is saved.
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
