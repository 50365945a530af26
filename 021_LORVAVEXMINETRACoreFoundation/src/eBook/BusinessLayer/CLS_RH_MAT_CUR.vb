' Identifies one internal book by a fixed name and describes its three entry columns as template
' field definitions stacked in a single layout column. The name is exposed as a constant, a shared
' function and an overriding property, so it can be read with or without an instance.
' GetTemplateFieldStruct uses only locals: it builds a new collection on each call, fills it in
' tab order and hands it to the caller.
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer

Namespace eBook.BusinessLayer
    Public Class CLS_RH_MAT_CUR : Inherits CLS_InternalBook
        ''' <summary>
        ''' The same literal is repeated in getBookName and BookName instead of being read from this
        ''' constant, so a rename must change all three.
        ''' </summary>
        Public Const m_BookName As String = "RH_RelMatCur_Sist"

        Public Overloads Shared Function getBookName() As String
            Return "RH_RelMatCur_Sist"
        End Function

        'Properites
        Public Overloads Overrides ReadOnly Property BookName() As String
            Get
                Return "RH_RelMatCur_Sist"
            End Get
        End Property

        ''' <summary>
        ''' Fields are added in the order they should be visited, so the collection order matches
        ''' TabIndex 0, 4, 8.
        ''' </summary>
        Public Overloads Shared Function GetTemplateFieldStruct() As CLS_Template_Field_Collection
            Try
                Dim _oFieFKTpoMovInvXAlm As New CLS_Template_Field_Collection
                Dim _oFieldStructure As CLS_Template_Fields

                ' A new instance is assigned before each field is filled. Without it the same
                ' object would be added three times, and every entry would carry the last field's
                ' values.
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

                _oFieldStructure = New CLS_Template_Fields
                _oFieldStructure.Coord_X = 5
                ' Rows are spaced 20 apart from 5 (5, 25, 45), and TabIndex steps by 4.
                _oFieldStructure.Coord_Y = 25
                _oFieldStructure.Description = "Asignatura Prioritaria"
                _oFieldStructure.FieldName = "Asignatura_Prioritaria_col_nci"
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
                _oFieldStructure.Description = "Estado"
                _oFieldStructure.FieldName = "Estado"
                ' Estado is the only Int16 field here and the only one not marked mandatory. It
                ' alone carries a non-empty Letter.
                _oFieldStructure.FieldType = TypeCode.Int16
                _oFieldStructure.isMandatory = False
                _oFieldStructure.Length = 50
                _oFieldStructure.Letter = "CALIF_EST"
                _oFieldStructure.Read_Only = False
                _oFieldStructure.SectionType = "E"c
                _oFieldStructure.TabIndex = 8
                _oFieFKTpoMovInvXAlm.Add(_oFieldStructure)

                Return _oFieFKTpoMovInvXAlm

            Catch ex As Exception
                Console.WriteLine("Error al obtener la definición de las columnas del catalogo: " & ex.Message)
                Throw ex
            End Try
        End Function

    End Class
End Namespace
