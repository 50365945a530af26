' Names another internal book and defines its two mandatory string columns for template entry. The
' name appears as a constant, a shared function and an overriding property, all holding the same
' literal. GetTemplateFieldStruct returns a newly built two-field collection on each call.
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer

Namespace eBook.BusinessLayer
    Public Class CLS_RH_MAT_EXP : Inherits CLS_InternalBook
        Public Const m_BookName As String = "RH_RelMatExp_Sist"

        ''' <summary>
        ''' Shared, so the name can be read through the class without an instance.
        ''' </summary>
        Public Overloads Shared Function getBookName() As String
            Return "RH_RelMatExp_Sist"
        End Function

        'Properites
        Public Overloads Overrides ReadOnly Property BookName() As String
            Get
                Return "RH_RelMatExp_Sist"
            End Get
        End Property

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

                ' The second row sits 20 below the first (Y moves from 5 to 25) and has TabIndex
                ' 4, keeping the 4-step tab order used by the other books here.
                _oFieldStructure = New CLS_Template_Fields
                _oFieldStructure.Coord_X = 5
                _oFieldStructure.Coord_Y = 25
                _oFieldStructure.Description = "Matricula"
                _oFieldStructure.FieldName = "Matricula_Col_nci"
                _oFieldStructure.FieldType = TypeCode.String
                _oFieldStructure.isMandatory = True
                _oFieldStructure.Length = 50
                _oFieldStructure.Letter = String.Empty
                _oFieldStructure.Read_Only = False
                _oFieldStructure.SectionType = "E"c
                _oFieldStructure.TabIndex = 4
                _oFieFKTpoMovInvXAlm.Add(_oFieldStructure)

                Return _oFieFKTpoMovInvXAlm

            Catch ex As Exception
                Console.WriteLine("Error al obtener la definición de las columnas del catalogo: " & ex.Message)
                Throw ex
            End Try
        End Function

    End Class
End Namespace
