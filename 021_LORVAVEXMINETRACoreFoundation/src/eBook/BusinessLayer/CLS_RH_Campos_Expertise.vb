' Defines the book named RH_Expertise_Sist as a CLS_InternalBook subclass and builds its
' three-field template anew on each call. The fields share one column at X = 5, stepping Coord_Y
' by 20 and TabIndex by 4. Unlike the certification book, it declares no Folio_FK, FechaReg or
' UsuarioReg fields.
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer

Namespace eBook.BusinessLayer
Public Class CLS_RH_Campos_Expertise
    Inherits CLS_InternalBook

    ''' <summary>
    ''' The constant, getBookName and BookName repeat the same literal and must be kept equal.
    ''' </summary>
    Public Const m_BookName As String = "RH_Expertise_Sist"


    Public Shared Function getBookName() As String
        Return "RH_Expertise_Sist"
    End Function

    Public Overrides ReadOnly Property BookName() As String
        Get
            Return "RH_Expertise_Sist"
        End Get
    End Property

    ''' <summary>
    ''' Builds a new collection per call and adds fields in TabIndex order; a failure is rethrown
    ''' rather than returned as Nothing.
    ''' </summary>
    Public Shared Function GetTemplateFieldStruct() As CLS_Template_Field_Collection

        Dim newFieldStruct As CLS_Template_Field_Collection = Nothing
        Try
            Dim CLS_Template_Field_Collection As New CLS_Template_Field_Collection

            Dim field1 As New CLS_Template_Fields
            With field1
                .Coord_X = 5
                .Coord_Y = 5
                .Description = "ID Empleado"
                .FieldName = "CP_ID_Empleado"
                .FieldType = "Numérica"
                ' The employee ID is the only mandatory field; the two Alfanumérica fields below
                ' are optional and take up to 250 characters.
                .isMandatory = True
                .Length = 50
                .Letter = String.Empty
                .Read_Only = False
                .SectionType = "E"
                .TabIndex = 0
                CLS_Template_Field_Collection.Add(field1)
            End With

            Dim field2 As New CLS_Template_Fields
            With field2
                .Coord_X = 5
                .Coord_Y = 25
                .Description = "Que estas haciendo?"
                .FieldName = "CP_Que_estas_haciendo_"
                .FieldType = "Alfanumérica"
                .isMandatory = False
                .Length = 250
                .Letter = String.Empty
                .Read_Only = False
                .SectionType = "E"
                .TabIndex = 4
                CLS_Template_Field_Collection.Add(field2)
            End With

            Dim field3 As New CLS_Template_Fields
            With field3
                .Coord_X = 5
                .Coord_Y = 45
                ' Description and FieldName are the same string here, and unlike the two fields
                ' above, the name has no CP_ prefix.
                .Description = "Mas_piensas_"
                .FieldName = "Mas_piensas_"
                .FieldType = "Alfanumérica"
                .isMandatory = False
                .Length = 250
                .Letter = String.Empty
                .Read_Only = False
                .SectionType = "E"
                .TabIndex = 8
                CLS_Template_Field_Collection.Add(field3)
            End With

            newFieldStruct = CLS_Template_Field_Collection

        Catch ex As Exception
            ' Logs and then rethrows, so callers still receive the exception.
            Console.WriteLine("Error: " & ex.Message)
            Throw ex
        End Try

        Return newFieldStruct

    End Function

End Class
End Namespace
