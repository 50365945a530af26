' Names one internal book and defines four mandatory string columns that make up its template. The
' book name is repeated as a constant, a shared function and an overriding property.
' GetTemplateFieldStruct builds a fresh field object for each column, adds them in tab order to a
' new collection and returns it. On error it writes the message to the console and rethrows.
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer

Namespace eBook.BusinessLayer
    Public Class CLS_RH_POSIBILIDAD_IMPARTIR : Inherits CLS_InternalBook
        Public Const m_BookName As String = "RH_PosImp_Sist"

        ''' <summary>
        ''' Returns the same literal as m_BookName and BookName, repeated here rather than shared.
        ''' </summary>
        Public Overloads Shared Function getBookName() As String
            Return "RH_PosImp_Sist"
        End Function

        'Properites
        Public Overloads Overrides ReadOnly Property BookName() As String
            Get
                Return "RH_PosImp_Sist"
            End Get
        End Property

        ''' <summary>
        ''' All four fields are flagged mandatory and are strings of length 50. They differ only in
        ''' label, name, position and tab order.
        ''' </summary>
        Public Overloads Shared Function GetTemplateFieldStruct() As CLS_Template_Field_Collection
            Try
                Dim _oFieFKTpoMovInvXAlm As New CLS_Template_Field_Collection
                Dim _oFieldStructure As CLS_Template_Fields

                ' Creating a new CLS_Template_Fields for each block keeps every added entry
                ' independent of later assignments to the shared variable.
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
                ' FieldName is Nivel_estudio, with a lowercase e and an underscore, which differs
                ' from the label Nivel Estudio.
                _oFieldStructure.Description = "Nivel Estudio"
                _oFieldStructure.FieldName = "Nivel_estudio"
                _oFieldStructure.FieldType = TypeCode.String
                _oFieldStructure.isMandatory = True
                _oFieldStructure.Length = 50
                _oFieldStructure.Letter = String.Empty
                _oFieldStructure.Read_Only = False
                _oFieldStructure.SectionType = "E"c
                _oFieldStructure.TabIndex = 8
                _oFieFKTpoMovInvXAlm.Add(_oFieldStructure)

                _oFieldStructure = New CLS_Template_Fields
                _oFieldStructure.Coord_X = 5
                ' Fourth row: Y = 5 + 20 × 3 = 65 and TabIndex = 4 × 3 = 12.
                _oFieldStructure.Coord_Y = 65
                _oFieldStructure.Description = "Escuela"
                _oFieldStructure.FieldName = "Escuela"
                _oFieldStructure.FieldType = TypeCode.String
                _oFieldStructure.isMandatory = True
                _oFieldStructure.Length = 50
                _oFieldStructure.Letter = String.Empty
                _oFieldStructure.Read_Only = False
                _oFieldStructure.SectionType = "E"c
                _oFieldStructure.TabIndex = 12
                _oFieFKTpoMovInvXAlm.Add(_oFieldStructure)

                ' Each call returns a freshly built collection with new field objects, so a caller
                ' may modify it without affecting what other calls return.
                Return _oFieFKTpoMovInvXAlm

            Catch ex As Exception
                ' The console line carries only ex.Message; the exception is then rethrown to the
                ' caller.
                Console.WriteLine("Error al obtener la definición de las columnas del catalogo: " & ex.Message)
                Throw ex
            End Try
        End Function

    End Class
End Namespace
