' Names one internal book and defines five entry columns laid out top to bottom in one template
' column. Its fixed name is repeated as a constant, a shared function and an overriding property,
' and all three must stay equal. GetTemplateFieldStruct creates a new collection on each call,
' adds a fresh field object per column in tab order and returns it. If anything fails, it logs the
' error and rethrows instead of returning.
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer

Namespace eBook.BusinessLayer
    Public Class CLS_RH_Materia : Inherits CLS_InternalBook
        Public Const m_BookName As String = "RH_Materia_Sist"

        ''' <summary>
        ''' Shared, so callers can read the name through the class without constructing a book.
        ''' </summary>
        Public Overloads Shared Function getBookName() As String
            Return "RH_Materia_Sist"
        End Function

        'Properites
        Public Overloads Overrides ReadOnly Property BookName() As String
            Get
                Return "RH_Materia_Sist"
            End Get
        End Property

        ''' <summary>
        ''' Only the first two fields are mandatory; the three after them are optional.
        ''' </summary>
        Public Overloads Shared Function GetTemplateFieldStruct() As CLS_Template_Field_Collection
            Try
                Dim _oFieFKTpoMovInvXAlm As New CLS_Template_Field_Collection
                Dim _oFieldStructure As CLS_Template_Fields

                _oFieldStructure = New CLS_Template_Fields
                _oFieldStructure.Coord_X = 5
                _oFieldStructure.Coord_Y = 5
                _oFieldStructure.Description = "Tabla - Matricula"
                _oFieldStructure.FieldName = "Tabla_Matric_Col_nci"
                _oFieldStructure.FieldType = TypeCode.String
                _oFieldStructure.isMandatory = True
                _oFieldStructure.Length = 50
                _oFieldStructure.Letter = String.Empty
                _oFieldStructure.Read_Only = False
                _oFieldStructure.SectionType = "E"c
                _oFieldStructure.TabIndex = 0
                _oFieFKTpoMovInvXAlm.Add(_oFieldStructure)

                ' Each block starts with New, so every Add stores a distinct object. Reusing the
                ' previous instance would overwrite fields already in the collection.
                _oFieldStructure = New CLS_Template_Fields
                _oFieldStructure.Coord_X = 5
                _oFieldStructure.Coord_Y = 25
                _oFieldStructure.Description = "Orden"
                _oFieldStructure.FieldName = "Orden"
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
                ' The label and FieldName differ here: the label is Clave, but anything keyed on
                ' FieldName sees Materia.
                _oFieldStructure.Description = "Clave"
                _oFieldStructure.FieldName = "Materia"
                _oFieldStructure.FieldType = TypeCode.String
                _oFieldStructure.isMandatory = False
                ' Length rises to 250 for this field and the description field; the other three
                ' stay at 50.
                _oFieldStructure.Length = 250
                _oFieldStructure.Letter = String.Empty
                _oFieldStructure.Read_Only = False
                _oFieldStructure.SectionType = "E"c
                _oFieldStructure.TabIndex = 8
                _oFieFKTpoMovInvXAlm.Add(_oFieldStructure)

                _oFieldStructure = New CLS_Template_Fields
                _oFieldStructure.Coord_X = 5
                _oFieldStructure.Coord_Y = 65
                _oFieldStructure.Description = "Descripción"
                _oFieldStructure.FieldName = "Descripcion"
                _oFieldStructure.FieldType = TypeCode.String
                _oFieldStructure.isMandatory = False
                _oFieldStructure.Length = 250
                _oFieldStructure.Letter = String.Empty
                _oFieldStructure.Read_Only = False
                _oFieldStructure.SectionType = "E"c
                _oFieldStructure.TabIndex = 12
                _oFieFKTpoMovInvXAlm.Add(_oFieldStructure)

                _oFieldStructure = New CLS_Template_Fields
                _oFieldStructure.Coord_X = 5
                ' Fifth row: Coord_Y = 5 + 20 × 4 = 85 and TabIndex = 4 × 4 = 16, the same step as
                ' the rows above.
                _oFieldStructure.Coord_Y = 85
                _oFieldStructure.Description = "Tipo"
                _oFieldStructure.FieldName = "Tipo"
                _oFieldStructure.FieldType = TypeCode.String
                _oFieldStructure.isMandatory = False
                _oFieldStructure.Length = 50
                _oFieldStructure.Letter = String.Empty
                _oFieldStructure.Read_Only = False
                _oFieldStructure.SectionType = "E"c
                _oFieldStructure.TabIndex = 16
                _oFieFKTpoMovInvXAlm.Add(_oFieldStructure)

                Return _oFieFKTpoMovInvXAlm

            Catch ex As Exception
                Console.WriteLine("Error al obtener la definición de las columnas del catalogo: " & ex.Message)
                Throw ex
            End Try
        End Function

    End Class
End Namespace
