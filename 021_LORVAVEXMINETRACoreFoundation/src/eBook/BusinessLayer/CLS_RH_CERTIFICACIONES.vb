' Defines the book named RH_Cert_Sist as a CLS_InternalBook subclass and builds its template as a
' new CLS_Template_Field_Collection of thirteen field definitions on every call. Ten data fields
' run down a left column at X = 5. Three registration fields run down a right column at X = 305,
' and all are added in TabIndex order. The name accessors and the field builder keep no state
' between calls, so they can be called in any order and repeated.
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer

Namespace eBook.BusinessLayer
Public Class CLS_RH_CERTIFICACIONES

    Inherits CLS_InternalBook

    ''' <summary>
    ''' The constant, the shared getBookName and the BookName override each hold their own copy of
    ''' the same literal; renaming the book means changing all three, or the static and instance
    ''' lookups will disagree.
    ''' </summary>
    Public Const m_BookName As String = "RH_Cert_Sist"

    
    ''' <summary>
    ''' Gives the name without needing an instance, for callers that have only the type.
    ''' </summary>
    Public Shared Function getBookName() As String
        Return "RH_Cert_Sist"
    End Function

    ''' <summary>
    ''' Overrides the base member, so code holding a CLS_InternalBook reference to this object gets
    ''' this book's name.
    ''' </summary>
    Public Overrides ReadOnly Property BookName() As String
        Get
            Return "RH_Cert_Sist"
        End Get
    End Property

    ''' <summary>
    ''' Creates new collection and field objects on each call, so callers never share them; the
    ''' collection's order is the order of the Add calls below, which follows rising TabIndex.
    ''' </summary>
    Public Shared Function GetTemplateFieldStruct() As CLS_Template_Field_Collection

        Dim newFieldStruct As CLS_Template_Field_Collection = Nothing
        Try
            Dim CLS_Template_Field_Collection As New CLS_Template_Field_Collection

            ' ############################## DATOS DEL FORMATO ##############################
            ' Tipo de Certificación
            Dim field1 As New CLS_Template_Fields
            ' Left-column fields step Coord_Y by 20 from 5 and TabIndex by 4 from 0; the tenth
            ' field, for example, sits at Y = 5 + 9 × 20 = 185 with TabIndex 9 × 4 = 36, so
            ' inserting a field means shifting every later Y and TabIndex.
            With field1
                .Coord_X = 5
                .Coord_Y = 5
                .Description = "Tipo de Certificación"
                .FieldName = "CP_Tipo_Certificacion"
                .FieldType = "Numérica"
                ' Only four of the ten data fields are mandatory: this one, Vigencia, Operador and
                ' Proveedor.
                .isMandatory = True
                .Length = 50
                .Letter = String.Empty
                .Read_Only = False
                .SectionType = "E"
                .TabIndex = 0
                CLS_Template_Field_Collection.Add(field1)
            End With

            ' Vigencia
            Dim field2 As New CLS_Template_Fields
            With field2
                .Coord_X = 5
                .Coord_Y = 25
                .Description = "Vigencia"
                .FieldName = "CP_Vigencia"
                .FieldType = "Numérica"
                .isMandatory = True
                .Length = 50
                .Letter = String.Empty
                .Read_Only = False
                .SectionType = "E"
                .TabIndex = 4
                CLS_Template_Field_Collection.Add(field2)
            End With

            ' Operador
            Dim field3 As New CLS_Template_Fields
            ' Length is set per field to either 50 or 250 and does not follow FieldType; this
            ' Numérica field takes 250.
            With field3
                .Coord_X = 5
                .Coord_Y = 45
                .Description = "Operador"
                .FieldName = "CP_Operador"
                .FieldType = "Numérica"
                .isMandatory = True
                .Length = 250
                .Letter = String.Empty
                .Read_Only = False
                .SectionType = "E"
                .TabIndex = 8
                CLS_Template_Field_Collection.Add(field3)
            End With

            ' Nombre del operador
            Dim field4 As New CLS_Template_Fields
            With field4
                .Coord_X = 5
                .Coord_Y = 65
                .Description = "Nombre del operador"
                .FieldName = "CP_Nombre_Del_Operador"
                .FieldType = "Alfanumérica"
                .isMandatory = False
                .Length = 50
                .Letter = String.Empty
                .Read_Only = False
                .SectionType = "E"
                .TabIndex = 12
                CLS_Template_Field_Collection.Add(field4)
            End With

            ' Departamento / Area
            Dim field5 As New CLS_Template_Fields
            With field5
                .Coord_X = 5
                .Coord_Y = 85
                .Description = "Departamento / Area"
                .FieldName = "CP_Departamento_Area"
                .FieldType = "Numérica"
                .isMandatory = False
                .Length = 50
                .Letter = String.Empty
                .Read_Only = False
                .SectionType = "E"
                .TabIndex = 16
                CLS_Template_Field_Collection.Add(field5)
            End With

            ' Actividad
            Dim field6 As New CLS_Template_Fields
            With field6
                .Coord_X = 5
                .Coord_Y = 105
                .Description = "Actividad"
                .FieldName = "CP_Actividad"
                .FieldType = "Alfanumérica"
                .isMandatory = False
                .Length = 250
                .Letter = String.Empty
                .Read_Only = False
                .SectionType = "E"
                .TabIndex = 20
                CLS_Template_Field_Collection.Add(field6)
            End With

            ' Nombre del curso
            Dim field7 As New CLS_Template_Fields
            With field7
                .Coord_X = 5
                .Coord_Y = 125
                .Description = "Nombre del curso"
                .FieldName = "CP_Nombre_Del_Curso"
                .FieldType = "Alfanumérica"
                .isMandatory = False
                .Length = 250
                .Letter = String.Empty
                .Read_Only = False
                .SectionType = "E"
                .TabIndex = 24
                CLS_Template_Field_Collection.Add(field7)
            End With

            ' Proveedor
            Dim field8 As New CLS_Template_Fields
            ' Proveedor is mandatory even though the fields on either side of it are not.
            With field8
                .Coord_X = 5
                .Coord_Y = 145
                .Description = "Proveedor"
                .FieldName = "CP_Proveedor"
                .FieldType = "Numérica"
                .isMandatory = True
                .Length = 50
                .Letter = String.Empty
                .Read_Only = False
                .SectionType = "E"
                .TabIndex = 28
                CLS_Template_Field_Collection.Add(field8)
            End With

            ' Licencia
            Dim field9 As New CLS_Template_Fields
            With field9
                .Coord_X = 5
                .Coord_Y = 165
                .Description = "Licencia"
                .FieldName = "CP_Licencia"
                .FieldType = "Alfanumérica"
                .isMandatory = False
                .Length = 50
                .Letter = String.Empty
                .Read_Only = False
                .SectionType = "E"
                .TabIndex = 32
                CLS_Template_Field_Collection.Add(field9)
            End With

            ' Nombre del producto
            Dim field10 As New CLS_Template_Fields
            With field10
                .Coord_X = 5
                .Coord_Y = 185
                .Description = "Nombre del producto"
                .FieldName = "CP_Nombre_Del_Producto"
                .FieldType = "Alfanumérica"
                .isMandatory = False
                .Length = 250
                .Letter = String.Empty
                .Read_Only = False
                .SectionType = "E"
                .TabIndex = 36
                CLS_Template_Field_Collection.Add(field10)
            End With


            ' Aquí van las configuraciones que se agregan para la plantilla
            Dim field11 As New CLS_Template_Fields
            ' Registration fields start a second column at X = 305 and restart Coord_Y at 5, but
            ' TabIndex keeps counting on from the left column (40, 44, 48), so ordering by
            ' TabIndex visits every data field before these.
            With field11
                .Coord_X = 305
                .Coord_Y = 5
                .Description = "Folio_FK"
                .FieldName = "Folio_FK"
                .FieldType = "Numérica"
                .isMandatory = False
                .Length = 250
                ' Letter is set only on this field and FechaReg; every other field leaves it as
                ' String.Empty.
                .Letter = "P"
                .Read_Only = False
                .SectionType = "E"
                .TabIndex = 40
                CLS_Template_Field_Collection.Add(field11)
            End With

            Dim field12 As New CLS_Template_Fields
            With field12
                .Coord_X = 305
                .Coord_Y = 25
                .Description = "FechaReg"
                .FieldName = "FechaReg"
                ' FechaReg is the only field typed Fecha; the rest are Numérica or Alfanumérica.
                .FieldType = "Fecha"
                .isMandatory = False
                .Length = 50
                .Letter = "G"
                .Read_Only = False
                .SectionType = "E"
                .TabIndex = 44
                CLS_Template_Field_Collection.Add(field12)
            End With

            Dim field13 As New CLS_Template_Fields
            With field13
                .Coord_X = 305
                .Coord_Y = 45
                .Description = "UsuarioReg"
                .FieldName = "UsuarioReg"
                .FieldType = "Alfanumérica"
                .isMandatory = False
                .Length = 50
                .Letter = String.Empty
                .Read_Only = False
                .SectionType = "E"
                .TabIndex = 48
                CLS_Template_Field_Collection.Add(field13)
            End With

            ' Assigned only after all thirteen Add calls succeed, so an exception part-way leaves
            ' newFieldStruct as Nothing.
            newFieldStruct = CLS_Template_Field_Collection

        Catch ex As Exception
            ' Logs the message to the console and rethrows, so a failure reaches the caller as an
            ' exception rather than as a Nothing return.
            Console.WriteLine("Error: " & ex.Message)
            Throw ex
        End Try

        ' Reached only on success, so the returned collection is never Nothing.
        Return newFieldStruct

    End Function

End Class
End Namespace
