' Defines the internal book IND_AN_PREPA, derived from CLS_InternalBook, with its name given as a
' constant, a shared function and a read-only property. GetTemplateFieldStruct returns the same
' eight-field layout as CLS_IND_AN_POS. Four required text fields are stacked at X 5 and four
' optional integer fields at X 305, in rows at Y 5, 25, 45 and 65, with tab indexes 0 through 28
' in steps of 4.
Namespace eBook.BusinessLayer

    Public Class CLS_IND_AN_PREPA
        Inherits CLS_InternalBook

        ''' <summary>
        ''' Same literal as getBookName and BookName below; the three are separate copies and must
        ''' be kept equal by hand.
        ''' </summary>
        Public Const m_BookName As String = "IND_AN_PREPA"

        Public Shared Function getBookName() As String
            Return "IND_AN_PREPA"
        End Function

        Public ReadOnly Property BookName() As String
            Get
                Return "IND_AN_PREPA"
            End Get
        End Property

        ''' <summary>
        ''' Returns a fresh collection per call, and the order of Add matches tab order. For
        ''' example, Ind_Sec is the fifth field added, at position 4 with TabIndex 16. A failure is
        ''' logged to the console and then rethrown.
        ''' </summary>
        Public Shared Function GetTemplateFieldStruct() As CLS_Template_Field_Collection
            Try
                Dim field As CLS_Template_Fields
                Dim fieldsCollection As New CLS_Template_Field_Collection

                field = New CLS_Template_Fields
                With field
                    ' First row of the left column; each later left-column field moves down 20
                    ' units.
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
                    ' Nom_Ini and Nom_Def below carry the same "Nombre " label; only their
                    ' FieldName differs.
                    .FieldName = "Nom_Ini"
                    .FieldType = "Texto_Largo"
                    .isMandatory = True
                    ' Long-text fields allow 250 characters against 50 for the short text fields.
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
                    ' Right-column fields are integers, not mandatory, and each has its own Letter
                    ' value (I, M, N, Ñ), unlike the left column.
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
                    ' A non-ASCII letter, which survives only if the source file's encoding keeps
                    ' it.
                    .Letter = "Ñ"
                    .Read_Only = False
                    .SectionType = "E"c
                    .TabIndex = 28
                End With
                fieldsCollection.Add(field)

                Return (fieldsCollection)
            Catch ex As Exception
                Console.WriteLine("Ha ocurrido una excepcion al construir la tabla de libros: " & ex.Message)
                ' The caught exception object itself is thrown again after logging, not a new one.
                Throw ex
            End Try
        End Function

    End Class
End Namespace
