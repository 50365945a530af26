' Defines the internal book IND_AN_POS: its name, exposed alike as a constant, a shared function
' and an instance property, and the eight template fields GetTemplateFieldStruct builds. The
' fields form two columns with rows 20 units apart. Mandatory text fields sit at X 5 and optional
' integer fields at X 305. Tab order steps by 4, so focus runs down the left column and then down
' the right.
Namespace eBook.BusinessLayer

    Public Class CLS_IND_AN_POS
        Inherits CLS_InternalBook

        ''' <summary>
        ''' The constant, getBookName and BookName each hold their own copy of the literal, so a
        ''' rename must change all three.
        ''' </summary>
        Public Const m_BookName As String = "IND_AN_POS"
        Public Shared Function getBookName() As String
            Return "IND_AN_POS"
        End Function
        Public ReadOnly Property BookName() As String
            Get
                Return "IND_AN_POS"
            End Get
        End Property

        ''' <summary>
        ''' Builds a new collection on every call, so a caller can change it without affecting later
        ''' calls. Fields are added in TabIndex order, so the field at position i has TabIndex 4 ×
        ''' i. Any error is logged and the same exception object is thrown again.
        ''' </summary>
        Public Shared Function GetTemplateFieldStruct() As CLS_Template_Field_Collection
            Try
                Dim field As CLS_Template_Fields
                Dim fieldsCollection As New CLS_Template_Field_Collection

                field = New CLS_Template_Fields
                With field
                    ' Left column, first row; Y then advances by 20 (5, 25, 45, 65) down this
                    ' column.
                    .Coord_X = 5
                    .Coord_Y = 5
                    .Description = "Organización "
                    .FieldName = "Cve_Org"
                    .FieldType = "Texto"
                    .isMandatory = True
                    .Length = 50
                    .Letter = String.Empty
                    .Read_Only = False
                    .SectionType = "E"c
                    .TabIndex = 0
                End With
                fieldsCollection.Add(field)

                field = New CLS_Template_Fields
                With field
                    .Coord_X = 5
                    .Coord_Y = 25
                    .Description = "Concurso "
                    .FieldName = "Num_Con"
                    .FieldType = "Texto"
                    .isMandatory = True
                    .Length = 50
                    .Letter = String.Empty
                    .Read_Only = False
                    .SectionType = "E"c
                    .TabIndex = 4
                End With
                fieldsCollection.Add(field)

                field = New CLS_Template_Fields
                With field
                    .Coord_X = 5
                    .Coord_Y = 45
                    .Description = "Nombre "
                    .FieldName = "Nom_Ini"
                    ' Texto_Largo fields get length 250, while the plain Texto fields above get
                    ' 50.
                    .FieldType = "Texto_Largo"
                    .isMandatory = True
                    .Length = 250
                    .Letter = String.Empty
                    .Read_Only = False
                    .SectionType = "E"c
                    .TabIndex = 8
                End With
                fieldsCollection.Add(field)

                field = New CLS_Template_Fields
                With field
                    .Coord_X = 5
                    .Coord_Y = 65
                    ' Shares the label "Nombre " with Nom_Ini, so only FieldName tells the two
                    ' apart.
                    .Description = "Nombre "
                    .FieldName = "Nom_Def"
                    .FieldType = "Texto_Largo"
                    .isMandatory = True
                    .Length = 250
                    .Letter = String.Empty
                    .Read_Only = False
                    .SectionType = "E"c
                    .TabIndex = 12
                End With
                fieldsCollection.Add(field)

                field = New CLS_Template_Fields
                With field
                    ' Right column starts at X 305; its integer fields are optional and each
                    ' carries a Letter value, while the left-hand text fields leave Letter empty.
                    .Coord_X = 305
                    .Coord_Y = 5
                    .Description = "Secuencia "
                    .FieldName = "Ind_Sec"
                    .FieldType = "Entero"
                    .isMandatory = False
                    .Length = 50
                    .Letter = "I"
                    .Read_Only = False
                    .SectionType = "E"c
                    .TabIndex = 16
                End With
                fieldsCollection.Add(field)

                field = New CLS_Template_Fields
                With field
                    .Coord_X = 305
                    .Coord_Y = 25
                    .Description = "Unidad de Medida "
                    .FieldName = "Uni_Med"
                    .FieldType = "Entero"
                    .isMandatory = False
                    .Length = 50
                    .Letter = "M"
                    .Read_Only = False
                    .SectionType = "E"c
                    .TabIndex = 20
                End With
                fieldsCollection.Add(field)

                field = New CLS_Template_Fields
                With field
                    .Coord_X = 305
                    .Coord_Y = 45
                    .Description = "Número de Oferta "
                    .FieldName = "Num_Ofe"
                    .FieldType = "Entero"
                    .isMandatory = False
                    .Length = 50
                    .Letter = "N"
                    .Read_Only = False
                    .SectionType = "E"c
                    .TabIndex = 24
                End With
                fieldsCollection.Add(field)

                field = New CLS_Template_Fields
                With field
                    .Coord_X = 305
                    .Coord_Y = 65
                    .Description = "PV "
                    .FieldName = "Fac_PVO"
                    .FieldType = "Entero"
                    .isMandatory = False
                    .Length = 50
                    ' "Ñ" is a non-ASCII character, so the source file's encoding must keep it
                    ' intact.
                    .Letter = "Ñ"
                    .Read_Only = False
                    .SectionType = "E"c
                    ' Eighth and last tab stop: 7 × 4 = 28.
                    .TabIndex = 28
                End With
                fieldsCollection.Add(field)

                Return (fieldsCollection)
            Catch ex As Exception
                Console.WriteLine("Ha ocurrido una excepcion al construir la tabla de libros: " & ex.Message)
                Throw ex
            End Try
        End Function

    End Class
End Namespace
