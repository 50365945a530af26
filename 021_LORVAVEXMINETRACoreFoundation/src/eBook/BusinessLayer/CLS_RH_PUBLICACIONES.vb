' Names one internal book and defines six template columns, three mandatory and three optional,
' laid out top to bottom. The book name is held as a constant and returned as the same literal by
' a shared function and by an overriding property. GetTemplateFieldStruct assigns a new field
' object for each column, sets its position, type, length and flags, and adds it to a new
' collection in tab order. The collection is returned whole; on any exception the message is
' logged to the console and the exception is rethrown.
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer

Namespace eBook.BusinessLayer
    Public Class CLS_RH_PUBLICACIONES : Inherits CLS_InternalBook
        ''' <summary>
        ''' Duplicated as a literal in getBookName and BookName; keep all three equal.
        ''' </summary>
        Public Const m_BookName As String = "RH_Publica_Sist"

        Public Overloads Shared Function getBookName() As String
            Return "RH_Publica_Sist"
        End Function

        'Properites
        Public Overloads Overrides ReadOnly Property BookName() As String
            Get
                Return "RH_Publica_Sist"
            End Get
        End Property

        ''' <summary>
        ''' Six fields go in. Carrera, Publicaciones and Clave are mandatory, while Observaciones,
        ''' Año and Tipo are optional.
        ''' </summary>
        Public Overloads Shared Function GetTemplateFieldStruct() As CLS_Template_Field_Collection
            Try
                Dim _oFieFKTpoMovInvXAlm As New CLS_Template_Field_Collection
                Dim _oFieldStructure As CLS_Template_Fields

                ' Each block assigns a new object first, so every Add stores its own field rather
                ' than six references to one.
                _oFieldStructure = New CLS_Template_Fields
                _oFieldStructure.Coord_X = 5
                _oFieldStructure.Coord_Y = 5
                _oFieldStructure.Description = "Carrera"
                _oFieldStructure.FieldName = "Carrera"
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
                _oFieldStructure.Description = "Publicaciones"
                _oFieldStructure.FieldName = "Publicaciones"
                _oFieldStructure.FieldType = TypeCode.String
                _oFieldStructure.isMandatory = True
                ' Publicaciones and Observaciones allow 250 characters; the other four allow 50.
                _oFieldStructure.Length = 250
                _oFieldStructure.Letter = String.Empty
                _oFieldStructure.Read_Only = False
                _oFieldStructure.SectionType = "E"c
                _oFieldStructure.TabIndex = 4
                _oFieFKTpoMovInvXAlm.Add(_oFieldStructure)

                _oFieldStructure = New CLS_Template_Fields
                _oFieldStructure.Coord_X = 5
                _oFieldStructure.Coord_Y = 45
                _oFieldStructure.Description = "Observaciones"
                _oFieldStructure.FieldName = "Observaciones"
                _oFieldStructure.FieldType = TypeCode.String
                _oFieldStructure.isMandatory = False
                _oFieldStructure.Length = 250
                _oFieldStructure.Letter = String.Empty
                _oFieldStructure.Read_Only = False
                _oFieldStructure.SectionType = "E"c
                _oFieldStructure.TabIndex = 8
                _oFieFKTpoMovInvXAlm.Add(_oFieldStructure)

                _oFieldStructure = New CLS_Template_Fields
                _oFieldStructure.Coord_X = 5
                _oFieldStructure.Coord_Y = 65
                ' Clave sits fourth (Y 65, TabIndex 12), after the optional Observaciones, so tab
                ' order does not group mandatory fields first.
                _oFieldStructure.Description = "Clave"
                _oFieldStructure.FieldName = "Clave"
                _oFieldStructure.FieldType = TypeCode.String
                _oFieldStructure.isMandatory = True
                _oFieldStructure.Length = 50
                _oFieldStructure.Letter = String.Empty
                _oFieldStructure.Read_Only = False
                _oFieldStructure.SectionType = "E"c
                _oFieldStructure.TabIndex = 12
                _oFieFKTpoMovInvXAlm.Add(_oFieldStructure)

                _oFieldStructure = New CLS_Template_Fields
                _oFieldStructure.Coord_X = 5
                _oFieldStructure.Coord_Y = 85
                ' The label keeps the ñ, while FieldName is spelled Ano, so the stored name is
                ' plain ASCII.
                _oFieldStructure.Description = "Año"
                _oFieldStructure.FieldName = "Ano"
                ' The year is held as a String field, not a numeric TypeCode.
                _oFieldStructure.FieldType = TypeCode.String
                _oFieldStructure.isMandatory = False
                _oFieldStructure.Length = 50
                _oFieldStructure.Letter = String.Empty
                _oFieldStructure.Read_Only = False
                _oFieldStructure.SectionType = "E"c
                _oFieldStructure.TabIndex = 16
                _oFieFKTpoMovInvXAlm.Add(_oFieldStructure)

                _oFieldStructure = New CLS_Template_Fields
                _oFieldStructure.Coord_X = 5
                ' Sixth row: Y = 5 + 20 × 5 = 105 and TabIndex = 4 × 5 = 20, the largest values in
                ' this book.
                _oFieldStructure.Coord_Y = 105
                _oFieldStructure.Description = "Tipo"
                _oFieldStructure.FieldName = "Tipo"
                _oFieldStructure.FieldType = TypeCode.String
                _oFieldStructure.isMandatory = False
                _oFieldStructure.Length = 50
                _oFieldStructure.Letter = String.Empty
                _oFieldStructure.Read_Only = False
                _oFieldStructure.SectionType = "E"c
                _oFieldStructure.TabIndex = 20
                _oFieFKTpoMovInvXAlm.Add(_oFieldStructure)

                ' Returned only when all six fields were added without error.
                Return _oFieFKTpoMovInvXAlm

            Catch ex As Exception
                ' The failure path logs ex.Message to the console and rethrows to the caller.
                Console.WriteLine("Error al obtener la definición de las columnas del catalogo: " & ex.Message)
                Throw ex
            End Try
        End Function

    End Class
End Namespace
