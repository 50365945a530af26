' Names one internal book and defines four entry columns for its template, stacked vertically in
' tab order. The name is held as a constant and also returned as a literal by a shared function
' and by an overriding property, so it is reachable from the type or from an instance.
' GetTemplateFieldStruct assembles a new collection each time it is called and either returns it
' complete or logs and rethrows.
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer

Namespace eBook.BusinessLayer
    ''' <summary>
    ''' Inherits CLS_InternalBook and overrides its BookName property, so instances can be handled
    ''' through the base type.
    ''' </summary>
    Public Class CLS_RH_Nivel_Est : Inherits CLS_InternalBook
        ''' <summary>
        ''' Kept equal to the literals in getBookName and BookName; none of the three reads the
        ''' others.
        ''' </summary>
        Public Const m_BookName As String = "RH_Nivel_Est_Sist"

        Public Overloads Shared Function getBookName() As String
            Return "RH_Nivel_Est_Sist"
        End Function

        'Properites
        Public Overloads Overrides ReadOnly Property BookName() As String
            Get
                Return "RH_Nivel_Est_Sist"
            End Get
        End Property

        Public Overloads Shared Function GetTemplateFieldStruct() As CLS_Template_Field_Collection
            Try
                Dim _oFieFKTpoMovInvXAlm As New CLS_Template_Field_Collection
                Dim _oFieldStructure As CLS_Template_Fields

                ' Escuela is the only mandatory field; the three that follow are optional.
                _oFieldStructure = New CLS_Template_Fields
                _oFieldStructure.Coord_X = 5
                _oFieldStructure.Coord_Y = 5
                _oFieldStructure.Description = "Escuela"
                _oFieldStructure.FieldName = "Escuela"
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
                _oFieldStructure.Description = "Descripción"
                _oFieldStructure.FieldName = "Descripcion"
                _oFieldStructure.FieldType = TypeCode.String
                _oFieldStructure.isMandatory = False
                ' Descripción and Título allow 250 characters, while Escuela and Tipo allow 50.
                _oFieldStructure.Length = 250
                _oFieldStructure.Letter = String.Empty
                _oFieldStructure.Read_Only = False
                _oFieldStructure.SectionType = "E"c
                _oFieldStructure.TabIndex = 4
                _oFieFKTpoMovInvXAlm.Add(_oFieldStructure)

                _oFieldStructure = New CLS_Template_Fields
                _oFieldStructure.Coord_X = 5
                _oFieldStructure.Coord_Y = 45
                _oFieldStructure.Description = "Titulo"
                _oFieldStructure.FieldName = "Titulo"
                _oFieldStructure.FieldType = TypeCode.String
                _oFieldStructure.isMandatory = False
                _oFieldStructure.Length = 250
                _oFieldStructure.Letter = String.Empty
                _oFieldStructure.Read_Only = False
                _oFieldStructure.SectionType = "E"c
                _oFieldStructure.TabIndex = 8
                _oFieFKTpoMovInvXAlm.Add(_oFieldStructure)

                ' Last row, at Coord_Y 65 with TabIndex 12. The four fields occupy rows 0 to 3,
                ' each row 20 lower and 4 later in tab order than the one before.
                _oFieldStructure = New CLS_Template_Fields
                _oFieldStructure.Coord_X = 5
                _oFieldStructure.Coord_Y = 65
                _oFieldStructure.Description = "Tipo"
                _oFieldStructure.FieldName = "Tipo"
                _oFieldStructure.FieldType = TypeCode.String
                _oFieldStructure.isMandatory = False
                _oFieldStructure.Length = 50
                _oFieldStructure.Letter = String.Empty
                _oFieldStructure.Read_Only = False
                _oFieldStructure.SectionType = "E"c
                _oFieldStructure.TabIndex = 12
                _oFieFKTpoMovInvXAlm.Add(_oFieldStructure)

                ' The collection is returned only after all four fields are added; an exception
                ' during the build skips this return.
                Return _oFieFKTpoMovInvXAlm

            Catch ex As Exception
                Console.WriteLine("Error al obtener la definición de las columnas del catalogo: " & ex.Message)
                Throw ex
            End Try
        End Function

    End Class
End Namespace
