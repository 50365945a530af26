' Defines a five-field book for the Nevo_Notario section and keeps one of its stored fields linked
' to a help. GetTemplateFieldCollection lays out ApellidoMat, CardinalNotario, EntidadFed,
' Municipio and a hidden TipoPersona. GetBookStructure packages them with book info named by
' m_BookName and version m_Version. VerifyHelpInFieldEntidadFederativa later loads the stored book
' by that same name, finds its EntidadFed field, sets its HelpId from
' TipoInmuebleEnajenante.GetorCreateHelp and saves it.
Imports LORVAVEX.MINETRA.CoreFoundation.eBook
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects

Public Class CLS_DatosNotarioBAL

    Private m_CLS_DatosNotarioDAL As LORVAVEX.MINETRA.Satelites.Facturak.DataLayer.CLS_DatosNotarioDAL
    ''' <summary>
    ''' Written into the template's Version by GetBookStructure.
    ''' </summary>
    Private m_Version As String = "3.4"
    ''' <summary>
    ''' Names the book and the template when the structure is built, and is also the key used to
    ''' fetch the stored book in the verify step. The two uses must match for the lookup to find
    ''' this book.
    ''' </summary>
    Public m_BookName As String = "BookDatosNotario"

    Public Sub New()
        Me.m_CLS_DatosNotarioDAL = New LORVAVEX.MINETRA.Satelites.Facturak.DataLayer.CLS_DatosNotarioDAL()
    End Sub

    ''' <summary>
    ''' Builds a new five-entry collection on each call, in the order of the Add calls, as a single
    ''' column at X 5 with width 112. Unlike the other two books here, the Y positions are not
    ''' evenly spaced: they run 25, 45, 65, 105 and 165.
    ''' </summary>
    Public Function GetTemplateFieldCollection() As CLS_Template_Field_Collection
        Try
            Dim t_CLS_Template_Field_Collection As CLS_Template_Field_Collection = New CLS_Template_Field_Collection()
            Dim t_CLS_Template_Fields As CLS_Template_Fields = New CLS_Template_Fields

            t_CLS_Template_Fields = New CLS_Template_Fields
            With t_CLS_Template_Fields
                .Coord_X = 5
                .Coord_Y = 25
                .Description = "ApellidoMat"
                .Documentation = "NOMBRE DEL NOTARIO"
                .FieldName = "ApellidoMat"
                .FieldType = Enumerations.FIELD_TYPE.AUTOCOMPLETE
                .Hide = False
                .Length = 100
                .isMandatory = True
                .Letter = String.Empty
                .Read_Only = False
                .SectionType = Enumerations.TemplateSectionTypeMap.Nevo_Notario
                .TabIndex = 1
                .Width = 112
            End With
            t_CLS_Template_Field_Collection.Add(t_CLS_Template_Fields)


            t_CLS_Template_Fields = New CLS_Template_Fields
            With t_CLS_Template_Fields
                .Coord_X = 5
                .Coord_Y = 45
                .Description = "CardinalNotario"
                .Documentation = "CARDINAL DEL NOTARIO"
                .FieldName = "CardinalNotario"
                .FieldType = Enumerations.FIELD_TYPE.TEXTBOX
                .Hide = False
                .Length = 100
                .isMandatory = True
                ' CardinalNotario is the only visible TEXTBOX in this file, and the only field
                ' with a non-empty Letter, set to F.
                .Letter = "F"
                .Read_Only = False
                .SectionType = Enumerations.TemplateSectionTypeMap.Nevo_Notario
                .TabIndex = 2
                .Width = 112
            End With
            t_CLS_Template_Field_Collection.Add(t_CLS_Template_Fields)


            t_CLS_Template_Fields = New CLS_Template_Fields
            With t_CLS_Template_Fields
                .Coord_X = 5
                .Coord_Y = 65
                .Description = "EntidadFed"
                .Documentation = "ENTIDAD FEDERATIVA"
                .FieldName = "EntidadFed"
                ' The verify method searches with this same FieldName and the Nevo_Notario
                ' section, so both values must stay in step with it.
                .FieldType = Enumerations.FIELD_TYPE.AUTOCOMPLETE
                .Hide = False
                .Length = 100
                .isMandatory = True
                .Letter = String.Empty
                .Read_Only = False
                .SectionType = Enumerations.TemplateSectionTypeMap.Nevo_Notario
                .TabIndex = 3
                .Width = 112
            End With
            t_CLS_Template_Field_Collection.Add(t_CLS_Template_Fields)


            t_CLS_Template_Fields = New CLS_Template_Fields
            With t_CLS_Template_Fields
                .Coord_X = 5
                .Coord_Y = 105
                .Description = "Municipio"
                .Documentation = "MUNICIPIO"
                .FieldName = "Municipio"
                .FieldType = Enumerations.FIELD_TYPE.AUTOCOMPLETE
                .Hide = False
                .Length = 100
                ' Municipio is the one visible optional field; it sits at Y 105 with TabIndex 4.
                .isMandatory = False
                .Letter = String.Empty
                .Read_Only = False
                .SectionType = Enumerations.TemplateSectionTypeMap.Nevo_Notario
                .TabIndex = 4
                .Width = 112
            End With
            t_CLS_Template_Field_Collection.Add(t_CLS_Template_Fields)


            t_CLS_Template_Fields = New CLS_Template_Fields
            With t_CLS_Template_Fields
                .Coord_X = 5
                .Coord_Y = 165
                .Description = "TipoPersona"
                .Documentation = "TIPO DE PERSONA"
                .FieldName = "TipoPersona"
                .FieldType = Enumerations.FIELD_TYPE.TEXTBOX
                ' Hidden, optional TEXTBOX. Its Y of 165 and TabIndex 7 are the same values as the
                ' TipoPersona entries of the other two books.
                .Hide = True
                .Length = 100
                .isMandatory = False
                .Letter = String.Empty
                .Read_Only = False
                .SectionType = Enumerations.TemplateSectionTypeMap.Nevo_Notario
                .TabIndex = 7
                .Width = 112
            End With
            t_CLS_Template_Field_Collection.Add(t_CLS_Template_Fields)

            Return t_CLS_Template_Field_Collection
        Catch ex As Exception
            ' Only the message survives the re-throw; GetBookStructure wraps it again with its own
            ' prefix.
            Throw New Exception(ex.Message)
        End Try
    End Function

    ''' <summary>
    ''' Packages the book info, a template carrying a fresh field list and m_Version, and
    ''' AssemblyName into a new CLS_BookStructure. Failures come back wrapped with the Spanish
    ''' prefix and the original as the inner exception.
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
            Throw New Exception(String.Format("Error al construir la estructura del libro :{0}", ex.Message), ex)
        End Try

        Return t_CLS_BookStructure
    End Function

    ''' <summary>
    ''' Attaches a help id to the stored EntidadFed field. The id comes from
    ''' TipoInmuebleEnajenante.GetorCreateHelp and the book from CLS_Book.GetBook, both called
    ''' before the Try, so their errors reach the caller directly.
    ''' </summary>
    Public Sub VerifyHelpInFieldEntidadFederativa()
        Dim helperTiposInmueble As TipoInmuebleEnajenante = New TipoInmuebleEnajenante
        Dim IdHelp As Integer = 0

        Dim Header As CLS_BookInfo
        Dim t_Fields As CLS_Template_Fields
        Dim fields As CLS_Template_Field_Collection

        IdHelp = helperTiposInmueble.GetorCreateHelp()
        Header = New CLS_Book().GetBook(Me.m_BookName)

        t_Fields = New CLS_Template_Fields

        Try
            ' The search argument carries only FieldName, the Nevo_Notario section and the stored
            ' book's TemplateId. A Nothing Header makes the TemplateId read throw.
            t_Fields.FieldName = "EntidadFed"
            t_Fields.SectionType = Enumerations.TemplateSectionTypeMap.Nevo_Notario
            t_Fields.TemplateId = Header.TemplateId

            fields = CLS_Template_Fields.FindBy(t_Fields)

            ' With no result or an empty one, nothing is changed. Otherwise only the first match
            ' is updated and saved.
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
