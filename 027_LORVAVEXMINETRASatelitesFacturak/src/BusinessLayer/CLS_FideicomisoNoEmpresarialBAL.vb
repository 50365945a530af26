' Defines the book for the "fideicomiso no empresarial" module as data: a fixed set of header
' fields, each with screen position, size, type and tab order, wrapped in a book description and a
' template. GetBookStructure is the entry point. It fills in the book info, builds a fresh field
' collection through GetTemplateFieldCollection, stamps the template with the version string and
' joins both into a CLS_BookStructure for the caller's assembly. BookName and _Documentation hold
' the same literal, which ends up as the book name, header table name and template description.
' Nothing is read from or written to a database here.
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects
Imports LORVAVEX.EVRERA.GLOBAL

Namespace BusinessLayer
Public Class CLS_FideicomisoNoEmpresarialBAL
    ''' <summary>
    ''' Holds the same literal as _Documentation, which GetBookStructure uses for the book name,
    ''' header table and template description, so the two names match.
    ''' </summary>
    Public Shared ReadOnly Property BookName As String
        Get
            Return "egcd_fidenoempresarial"
        End Get
    End Property
    ''' <summary>
    ''' Becomes the template Version in GetBookStructure.
    ''' </summary>
    Private _Version As String = "{FE55D1D0-DA81-4216-B679-09E0449D8E7E}"
    Private _Documentation As String = "egcd_fidenoempresarial"
#Region "Funciones Propias"

    ''' <summary>
    ''' Each call builds a new collection, and every field in it has SectionType "E" and Read_Only
    ''' False. Fields are added in the order written, which is not TabIndex order: the added fields
    ''' run 0, 20, 20, 40, 4, 8, 12, 16, 24, 28, 28, 36.
    ''' </summary>
    Public Function GetTemplateFieldCollection() As CLS_Template_Field_Collection
        'Si se agregan más métodos o propiedades tomar encuenta el numerador del final, 
        ' para que numeración siga un rango 
        Dim objField As CLS_Template_Fields
        Dim objFieldCollection As New CLS_Template_Field_Collection
        Dim objField1 As New CLS_Template_Fields
        objField = objField1
#Region "Campos del maestro de FIDEICOMISO NO EMPRESARIAL"
        ' This field is marked Hide and carries a DefaultValue, and it is the only field that sets
        ' one. With TabIndex 0 it comes first in tab order although it is hidden.
        Dim objField2 As New CLS_Template_Fields
        objField = objField2
        objField.Coord_X = 1050
        objField.Coord_Y = 14
        objField.Description = "Tipo Cfd id"
        objField.FieldName = "Tipo Cfd id"
        objField.FieldType = "String"
        objField.Hide = True
        objField.DefaultValue = "FIDEICOMISO NO EMPRESARIAL"
        objField.Length = 50
        objField.SectionType = "E"c
        objField.Read_Only = False
        objField.TabIndex = 0
        objField.Width = 112
        objFieldCollection.Add(objField)

        ' The colonia and localidad fields use Length 100 and Width 300, against Length 50 and
        ' Width 112 for most Character fields.
        Dim objField3 As New CLS_Template_Fields
        objField = objField3
        objField.Coord_X = 396
        objField.Coord_Y = 81
        objField.Description = "Colonia de la Sede Física del Fideicomiso"
        objField.FieldName = "Cct4_colonia"
        objField.FieldType = "String"
        objField.Documentation = "Colonia de la Sede Física del Fideicomiso"
        objField.Hide = False
        objField.Length = 100
        objField.SectionType = "E"c
        objField.Read_Only = False
        objField.TabIndex = 20
        objField.Width = 300
        objFieldCollection.Add(objField)

        Dim objField4 As New CLS_Template_Fields
        objField = objField4
        objField.Coord_X = 396
        objField.Coord_Y = 103
        objField.Description = "Localidad de la Sede  Física del Fideicomiso"
        objField.FieldName = "Cct4_Localidad"
        objField.FieldType = "String"
        objField.Documentation = "Localidad de la Sede Física del Fideicomiso"
        objField.Hide = False
        objField.Length = 100
        objField.SectionType = "E"c
        objField.Read_Only = False
        objField.TabIndex = 20
        objField.Width = 300
        objFieldCollection.Add(objField)

        ' Has Length 100 like the two address fields above, but Width 200.
        Dim objField5 As New CLS_Template_Fields
        objField = objField5
        objField.Coord_X = 108
        objField.Coord_Y = 161
        objField.Description = "Domicilio Fiscal"
        objField.FieldName = "Domicilio_fiscal_nacionales"
        objField.FieldType = "String"
        objField.Documentation = "Domicilio Fiscal del receptor de los servicios "
        objField.Hide = False
        objField.Length = 100
        objField.SectionType = "E"c
        objField.Read_Only = False
        objField.TabIndex = 40
        objField.Width = 200
        objFieldCollection.Add(objField)

        ' This is the second hidden field; unlike the first, it sets a Letter and no DefaultValue.
        Dim objField6 As New CLS_Template_Fields
        objField = objField6
        objField.Coord_X = 943
        objField.Coord_Y = 43
        objField.Description = "Mda"
        objField.FieldName = "mda"
        objField.FieldType = "Character"
        objField.Hide = True
        objField.Length = 50
        objField.Letter = "M"
        objField.SectionType = "E"c
        objField.Read_Only = False
        objField.TabIndex = 4
        objField.Width = 112
        objFieldCollection.Add(objField)

        ' The two capital fields are the only ones in the collection that set DisplayFormat "@$".
        Dim objField7 As New CLS_Template_Fields
        objField = objField7
        objField.Coord_X = 54
        objField.Coord_Y = 17
        objField.Description = "Capital Variable"
        objField.FieldName = "Capital_Variable"
        objField.FieldType = "Character"
        objField.Documentation = "Capital Variable"
        objField.Hide = False
        objField.Length = 50
        objField.Letter = "B"
        objField.SectionType = "E"c
        objField.Read_Only = False
        objField.TabIndex = 8
        objField.Width = 112
        objField.DisplayFormat = "@$"
        objFieldCollection.Add(objField)

        Dim objField8 As New CLS_Template_Fields
        objField = objField8
        objField.Coord_X = 41
        objField.Coord_Y = 38
        objField.Description = "Capital Fijo"
        objField.FieldName = "Capital_Fijo"
        objField.FieldType = "Character"
        objField.Documentation = "Capital Fijo"
        objField.Hide = False
        objField.Length = 50
        objField.Letter = "X"
        objField.SectionType = "E"c
        objField.Read_Only = False
        objField.TabIndex = 12
        objField.Width = 112
        objField.DisplayFormat = "@$"
        objFieldCollection.Add(objField)

        ' This FieldName contains a space, as do "Tipo Cfd id" and "Domicilio fiscal extranjero";
        ' the other names have none.
        Dim objField9 As New CLS_Template_Fields
        objField = objField9
        objField.Coord_X = 84
        objField.Coord_Y = 70
        objField.Description = "Moneda extranjera"
        objField.FieldName = "Moneda extranjera"
        objField.FieldType = "Character"
        objField.Documentation = "Moneda Extraneras del Fideicomiso"
        objField.Hide = False
        objField.Length = 50
        objField.Letter = "_"
        objField.SectionType = "E"c
        objField.Read_Only = False
        objField.TabIndex = 16
        objField.Width = 112
        objFieldCollection.Add(objField)

        Dim objField10 As New CLS_Template_Fields
        objField = objField10
        objField.Coord_X = 379
        objField.Coord_Y = 13
        objField.Description = "Número Exterior de la Sede Física del Fideicomiso"
        objField.FieldName = "Cct4_No_Ext"
        objField.FieldType = "Character"
        objField.Documentation = "Número Exterior de la Sede Física del Fideicomiso"
        objField.Hide = False
        objField.Length = 50
        objField.Letter = "I"
        objField.SectionType = "E"c
        objField.Read_Only = False
        objField.TabIndex = 24
        objField.Width = 112
        objFieldCollection.Add(objField)

        ' From here on, fields are created inline with New instead of through numbered variables;
        ' each New still gives a separate object, so the collection holds distinct fields.
        objField = New CLS_Template_Fields
        objField.Coord_X = 379
        objField.Coord_Y = 37
        objField.Description = "Código Postal de la Sede Física del Fideicomiso"
        objField.FieldName = "Cct4_Cod_Pos"
        objField.FieldType = "Character"
        objField.Documentation = "Código Postal de la Sede Física del Fideicomiso"
        objField.Hide = False
        objField.Length = 50
        objField.Letter = "V"
        objField.SectionType = "E"c
        objField.Read_Only = False
        objField.TabIndex = 28
        objField.Width = 112
        objFieldCollection.Add(objField)

        ' Shares TabIndex 28 and Letter "V" with the postal code field just added.
        objField = New CLS_Template_Fields
        objField.Coord_X = 379
        objField.Coord_Y = 59
        objField.Description = "Moneda extranjera"
        ' This Description repeats the one used earlier for objField9; the FieldName, coordinates,
        ' letter and documentation differ.
        objField.FieldName = "Moneda_aportacion"
        objField.FieldType = "Character"
        objField.Documentation = "Moneda empleada para aportación"
        objField.Hide = False
        objField.Length = 50
        objField.Letter = "V"
        objField.SectionType = "E"c
        objField.Read_Only = False
        objField.TabIndex = 28
        objField.Width = 112
        objFieldCollection.Add(objField)

        ' Sits just above the national fiscal address, at Coord_Y 137 against 161, with the tab
        ' index just before it, 36 against 40; the same long text serves as both Description and
        ' Documentation.
        objField = New CLS_Template_Fields
        objField.Coord_X = 108
        objField.Coord_Y = 137
        objField.Description = "En caso de tener domicilio fiscal en el extranjero, indicar el domicilio fiscal y pais de residencia"
        objField.FieldName = "Domicilio fiscal extranjero"
        objField.FieldType = "Character"
        objField.Documentation = "En caso de tener domicilio fiscal en el extranjero, indicar el domicilio fiscal y pais de residencia"
        objField.Hide = False
        objField.Length = 50
        objField.Letter = "V"
        objField.SectionType = "E"c
        objField.Read_Only = False
        objField.TabIndex = 36
        objField.Width = 112
        objFieldCollection.Add(objField)

#End Region
        ' The returned collection holds twelve fields: nine from numbered variables and three
        ' created inline.
        Return objFieldCollection
    End Function

    ''' <summary>
    ''' Builds the whole definition on each call: book info, a template whose fields come from
    ''' GetTemplateFieldCollection, and the caller's assembly name, joined into one
    ''' CLS_BookStructure.
    ''' </summary>
    Public Function GetBookStructure(ByVal assamblyName As String) As CLS_BookStructure
        Dim book As CLS_BookInfo
        Dim template As CLS_Template

        Dim bookStructure As CLS_BookStructure = Nothing
        Try
            book = New CLS_BookInfo()
            With book
                ' Both the current and the initial folio start at 1 for a new book.
                .ActualFolio = 1
                .InitialFolio = 1
                ' Records the login of gUsuario as the book's last user.
                .LastUser = gUsuario.Login
                .Status = CLS_BookInfo.eStatus.Active
                .Description = "FIDEICOMISO NO EMPRESARIAL SimplificadoV1"
                ' Header table and book name both take the same text as BookName.
                .HeaderTableName = Me._Documentation
                .IsForModule = True
                .Name = Me._Documentation
            End With

            template = New CLS_Template()
            With template
                .Description = Me._Documentation
                ' The fields are built fresh here, so any change to GetTemplateFieldCollection
                ' appears in every structure returned afterwards.
                .Fields = Me.GetTemplateFieldCollection()
                .Version = Me._Version
            End With

            bookStructure = New CLS_BookStructure(assamblyName, book, "FIDEICOMISO NO EMPRESARIAL", template)

        Catch ex As Exception
            ' The caught exception is passed as the inner exception, so its details and stack
            ' trace stay attached to the Spanish message.
            Throw New Exception(String.Format("No se pudo recuperar la información del bookstructure: {0}", ex.Message), ex)
        End Try

        Return bookStructure
    End Function

#End Region
End Class
End Namespace
