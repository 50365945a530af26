' Builds the field template for the "RH_Ctrl01" book, a CLS_InternalBook subclass that also
' exposes its name as a constant, a shared function and an overridden property.
' GetTemplateFieldStruct creates a new CLS_Template_Field_Collection on each call and adds five
' CLS_Template_Fields in tab order. A failure while building is written to the console and
' rethrown rather than returned.
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer

Namespace eBook.BusinessLayer
''' <summary>
''' Field layout for the "RH_Ctrl01" book: five fields in one column at X=5. Y follows 5 + 20 per
''' row and TabIndex rises by 4. For example, Hora Inicio is at Y=85 with TabIndex 16.
''' </summary>
Public Class CLS_RH_Ctrl01
    Inherits CLS_InternalBook

    ''' <summary>
    ''' Must equal the literals returned by getBookName and BookName.
    ''' </summary>
    Public Const m_BookName As String = "RH_Ctrl01"
    
    ''' <summary>
    ''' Shared, so callers can get the book name without an instance of the class.
    ''' </summary>
    Public Shared Function getBookName() As String
        Return "RH_Ctrl01"
    End Function

    ''' <summary>
    ''' Instance access to the same name through the base class, for code that holds a
    ''' CLS_InternalBook reference.
    ''' </summary>
    Public Overrides ReadOnly Property BookName() As String
        Get
            Return "RH_Ctrl01"
        End Get
    End Property

    ''' <summary>
    ''' Each call returns a newly built collection, so a caller that changes one result does not
    ''' affect the collection returned by any other call.
    ''' </summary>
    Public Shared Function GetTemplateFieldStruct() As CLS_Template_Field_Collection

        Dim newFieldStruct As CLS_Template_Field_Collection = Nothing
        Try
            ' The local variable has the same name as its type, so inside this Try block the name
            ' refers to the instance, and each Add call below goes to it.
            Dim CLS_Template_Field_Collection As New CLS_Template_Field_Collection

            Dim field1 As New CLS_Template_Fields
            With field1
                .Coord_X = 5
                .Coord_Y = 5
                .Description = "Folio Capacitacion"
                .FieldName = "CP_Folio"
                ' All five fields use this same FieldType string, Hora Inicio included.
                .FieldType = "Alfanumérica"
                ' The first four fields are required, and Hora Inicio is the only optional one.
                .isMandatory = True
                ' Folio and Clave allow 50 characters, while the two name and mode fields and Hora
                ' Inicio allow 250.
                .Length = 50
                .Letter = String.Empty
                .Read_Only = False
                ' Every field is in section "E", has an empty Letter and is editable, because
                ' Read_Only is False.
                .SectionType = "E"
                .TabIndex = 0
                CLS_Template_Field_Collection.Add(field1)
            End With

            Dim field2 As New CLS_Template_Fields
            With field2
                .Coord_X = 5
                .Coord_Y = 25
                .Description = "Clave Instructor / Responsable"
                .FieldName = "CP_Clave_Instructor_Responsable"
                .FieldType = "Alfanumérica"
                .isMandatory = True
                .Length = 50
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
                .Description = "Nombre Instructor / Responsable"
                .FieldName = "CP_Nombre_Instructor_Responsable"
                .FieldType = "Alfanumérica"
                .isMandatory = True
                .Length = 250
                .Letter = String.Empty
                .Read_Only = False
                .SectionType = "E"
                .TabIndex = 8
                CLS_Template_Field_Collection.Add(field3)
            End With

            Dim field4 As New CLS_Template_Fields
            With field4
                .Coord_X = 5
                .Coord_Y = 65
                .Description = "Modalidad"
                .FieldName = "CP_Modalidad"
                .FieldType = "Alfanumérica"
                .isMandatory = True
                .Length = 250
                .Letter = String.Empty
                .Read_Only = False
                .SectionType = "E"
                .TabIndex = 12
                CLS_Template_Field_Collection.Add(field4)
            End With

            Dim field5 As New CLS_Template_Fields
            With field5
                .Coord_X = 5
                .Coord_Y = 85
                .Description = "Hora Inicio"
                .FieldName = "CP_Hora_Inicio"
                .FieldType = "Alfanumérica"
                .isMandatory = False
                .Length = 250
                .Letter = String.Empty
                .Read_Only = False
                .SectionType = "E"
                .TabIndex = 16
                CLS_Template_Field_Collection.Add(field5)
            End With

            ' Assigned only if all five Adds succeed. Any exception is logged and rethrown
            ' instead, so Nothing is never returned.
            newFieldStruct = CLS_Template_Field_Collection

        Catch ex As Exception
            ' Logs the message to the console and then rethrows, so the caller still receives the
            ' exception.
            Console.WriteLine("Error: " & ex.Message)
            Throw ex
        End Try

        Return newFieldStruct

    End Function

End Class
End Namespace
