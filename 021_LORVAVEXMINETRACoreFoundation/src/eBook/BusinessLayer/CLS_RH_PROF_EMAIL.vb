' Names one internal book and defines three mandatory string columns for its template, stacked in
' tab order. The name is repeated as a constant, a shared function and an overriding property, so
' it can be read from the class or through a base-typed instance. GetTemplateFieldStruct builds a
' new collection and new field objects on each call and returns them whole, or logs and rethrows
' on error.
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer

Namespace eBook.BusinessLayer
    Public Class CLS_RH_PROF_EMAIL : Inherits CLS_InternalBook
        Public Const m_BookName As String = "RH_Prof_Email_Sist"

        Public Overloads Shared Function getBookName() As String
            Return "RH_Prof_Email_Sist"
        End Function

        'Properites
        Public Overloads Overrides ReadOnly Property BookName() As String
            Get
                Return "RH_Prof_Email_Sist"
            End Get
        End Property

        ''' <summary>
        ''' All three fields are mandatory strings and are added in tab order 0, 4, 8.
        ''' </summary>
        Public Overloads Shared Function GetTemplateFieldStruct() As CLS_Template_Field_Collection
            Try
                Dim _oFieFKTpoMovInvXAlm As New CLS_Template_Field_Collection
                Dim _oFieldStructure As CLS_Template_Fields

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

                ' Assigning New before filling keeps the Carrera entry from being overwritten by
                ' Profesor's values.
                _oFieldStructure = New CLS_Template_Fields
                _oFieldStructure.Coord_X = 5
                _oFieldStructure.Coord_Y = 25
                _oFieldStructure.Description = "Profesor"
                _oFieldStructure.FieldName = "Profesor"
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
                _oFieldStructure.Description = "E_mail"
                _oFieldStructure.FieldName = "E_mail"
                _oFieldStructure.FieldType = TypeCode.String
                _oFieldStructure.isMandatory = True
                ' E_mail allows 250 characters, five times the 50 given to Carrera and Profesor.
                _oFieldStructure.Length = 250
                _oFieldStructure.Letter = String.Empty
                _oFieldStructure.Read_Only = False
                _oFieldStructure.SectionType = "E"c
                _oFieldStructure.TabIndex = 8
                _oFieFKTpoMovInvXAlm.Add(_oFieldStructure)

                ' Returns a new three-field collection on every call.
                Return _oFieFKTpoMovInvXAlm

            Catch ex As Exception
                ' Console logging comes before the rethrow, and callers receive the same exception
                ' object.
                Console.WriteLine("Error al obtener la definición de las columnas del catalogo: " & ex.Message)
                Throw ex
            End Try
        End Function

    End Class
End Namespace
