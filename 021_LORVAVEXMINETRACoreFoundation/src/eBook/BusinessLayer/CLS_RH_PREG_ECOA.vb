' Names one internal book and defines the five columns of its template: three mandatory text
' fields followed by two optional Boolean fields. The name lives in a constant, a shared function
' and an overriding property, each holding the same literal. GetTemplateFieldStruct creates a new
' collection per call, appends a new field object for each column in tab order and returns it. Any
' exception is logged to the console and rethrown.
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer

Namespace eBook.BusinessLayer
    Public Class CLS_RH_PREG_ECOA : Inherits CLS_InternalBook
        Public Const m_BookName As String = "RH_PregECOA_Sist"

        ''' <summary>
        ''' Shared, so it can be used before any instance exists. It must match m_BookName and
        ''' BookName.
        ''' </summary>
        Public Overloads Shared Function getBookName() As String
            Return "RH_PregECOA_Sist"
        End Function

        'Properites
        Public Overloads Overrides ReadOnly Property BookName() As String
            Get
                Return "RH_PregECOA_Sist"
            End Get
        End Property

        ''' <summary>
        ''' The first three fields are mandatory strings; the last two are optional Boolean fields,
        ''' each with a Letter value.
        ''' </summary>
        Public Overloads Shared Function GetTemplateFieldStruct() As CLS_Template_Field_Collection
            Try
                Dim _oFieFKTpoMovInvXAlm As New CLS_Template_Field_Collection
                Dim _oFieldStructure As CLS_Template_Fields

                _oFieldStructure = New CLS_Template_Fields
                _oFieldStructure.Coord_X = 5
                _oFieldStructure.Coord_Y = 5
                ' The label is Codigo Pregunta; the stored FieldName drops the space
                ' (CodigoPregunta).
                _oFieldStructure.Description = "Codigo Pregunta"
                _oFieldStructure.FieldName = "CodigoPregunta"
                _oFieldStructure.FieldType = TypeCode.String
                _oFieldStructure.isMandatory = True
                _oFieldStructure.Length = 50
                _oFieldStructure.Letter = String.Empty
                _oFieldStructure.Read_Only = False
                _oFieldStructure.SectionType = "E"c
                _oFieldStructure.TabIndex = 0
                _oFieFKTpoMovInvXAlm.Add(_oFieldStructure)

                _oFieldStructure = New CLS_Template_Fields
                _oFieldStructure.Coord_X = 5
                _oFieldStructure.Coord_Y = 25
                _oFieldStructure.Description = "Secuencia"
                _oFieldStructure.FieldName = "Secuencia"
                _oFieldStructure.FieldType = TypeCode.String
                _oFieldStructure.isMandatory = True
                _oFieldStructure.Length = 50
                _oFieldStructure.Letter = String.Empty
                _oFieldStructure.Read_Only = False
                _oFieldStructure.SectionType = "E"c
                _oFieldStructure.TabIndex = 4
                _oFieFKTpoMovInvXAlm.Add(_oFieldStructure)

                _oFieldStructure = New CLS_Template_Fields
                _oFieldStructure.Coord_X = 5
                _oFieldStructure.Coord_Y = 45
                _oFieldStructure.Description = "Pregunta"
                _oFieldStructure.FieldName = "Pregunta"
                _oFieldStructure.FieldType = TypeCode.String
                _oFieldStructure.isMandatory = True
                ' Pregunta allows 250 characters, while the two string fields before it allow 50.
                _oFieldStructure.Length = 250
                _oFieldStructure.Letter = String.Empty
                _oFieldStructure.Read_Only = False
                _oFieldStructure.SectionType = "E"c
                _oFieldStructure.TabIndex = 8
                _oFieFKTpoMovInvXAlm.Add(_oFieldStructure)

                _oFieldStructure = New CLS_Template_Fields
                _oFieldStructure.Coord_X = 5
                _oFieldStructure.Coord_Y = 65
                _oFieldStructure.Description = "Casilla"
                _oFieldStructure.FieldName = "Casilla"
                _oFieldStructure.FieldType = TypeCode.Boolean
                _oFieldStructure.isMandatory = False
                _oFieldStructure.Length = 50
                ' Letter is the text C followed by Chr(10), a line-feed character, so its length
                ' is 2, not 1.
                _oFieldStructure.Letter = "C" & Chr(10)
                _oFieldStructure.Read_Only = False
                _oFieldStructure.SectionType = "E"c
                _oFieldStructure.TabIndex = 12
                _oFieFKTpoMovInvXAlm.Add(_oFieldStructure)

                _oFieldStructure = New CLS_Template_Fields
                _oFieldStructure.Coord_X = 5
                ' Fifth row: Y = 5 + 20 × 4 = 85, with TabIndex 16.
                _oFieldStructure.Coord_Y = 85
                ' Here the label and FieldName are identical, both Texto_libre with the
                ' underscore.
                _oFieldStructure.Description = "Texto_libre"
                _oFieldStructure.FieldName = "Texto_libre"
                _oFieldStructure.FieldType = TypeCode.Boolean
                _oFieldStructure.isMandatory = False
                _oFieldStructure.Length = 50
                ' Same pattern as Casilla: TL plus a line feed, three characters in all.
                _oFieldStructure.Letter = "TL" & Chr(10)
                _oFieldStructure.Read_Only = False
                _oFieldStructure.SectionType = "E"c
                _oFieldStructure.TabIndex = 16
                _oFieFKTpoMovInvXAlm.Add(_oFieldStructure)

                ' Returns the five fields in tab order 0, 4, 8, 12, 16.
                Return _oFieFKTpoMovInvXAlm

            Catch ex As Exception
                Console.WriteLine("Error al obtener la definición de las columnas del catalogo: " & ex.Message)
                Throw ex
            End Try
        End Function

    End Class
End Namespace
