' Describes the Jalvavia addenda input book and hands it to callers as one CLS_BookStructure.
' GetBookStructure fills a book record, reads the logged-in user from [GLOBAL] and asks
' GetFieldCollectionStructure for a new field list on every call, so no built object is shared
' between calls. Every field is a Header field, placed on a grid of three columns at X 5, 305 and
' 605 and rows 20 units apart from Y 5 to Y 65. Both methods write any failure to the console and
' then rethrow it as a plain Exception that carries only the original message.
Imports ClosedXML


Imports LORVAVEX.MINETRA
Imports System.Xml
Imports LORVAVEX.EVRERA
Imports LORVAVEX.MINETRA.CoreFoundation
Imports LORVAVEX.CFDLib
Imports LORVAVEX.CFDLib.LayoutEnginePdf
Imports LORVAVEX.Layout.FormatBuilder
Imports LORVAVEX.CFDLib.CFDi

Namespace BusinessLayer.Addendas

    ''' <summary>
    ''' Input form for the Jalvavia addenda. Unlike the Volkswagen form it defines header fields
    ''' only, with nothing in the Detail section.
    ''' </summary>
    Public Class CLS_AddendaJalvaviaBAL


        ''' <summary>
        ''' Identifiers for this addenda, exposed as constants so callers can name the book and the
        ''' addenda type without building the structure; neither is read inside this class.
        ''' </summary>
        Public Const BookName As String = "eFact_AddendaJalvavia"
        Public Const AddendaTypeCode As String = "Jalvavia"

        ''' <summary>
        ''' Builds ten template fields in a fixed order: two hidden fields first, then eight visible
        ''' ones. Position in the collection follows the order of the Add calls, and the tab indices
        ''' rise in that same order (0, 0, then 10 to 45 in steps of 5). A field inserted between
        ''' two blocks therefore needs a TabIndex between its neighbours' values to keep both orders
        ''' in step.
        ''' </summary>
        Public Shared Function GetFieldCollectionStructure() As CoreFoundation.eBook.BusinessLayer.CLS_Template_Field_Collection

            Try
                Dim LOCAL_Basic_Columns_Fields As New CoreFoundation.eBook.BusinessLayer.CLS_Template_Field_Collection


                ' The hidden fields use the enum value STRING_TYPE and a Letter label, while every
                ' visible field below uses the numeric type code 6 and an empty Letter.
                Dim FieldProperties As New CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields
                With FieldProperties
                    .Coord_X = 305
                    .Coord_Y = 5
                    .Description = "Nombre de la addenda"
                    .Documentation = "Nombre de la addenda"
                    .FieldName = "STR_Name"
                    .FieldType = CoreFoundation.eBook.eFieldDataType.STRING_TYPE
                    .isMandatory = False
                    .Hide = True
                    .Length = 50
                    .Letter = "LABEL_1"
                    .Read_Only = False
                    .SectionType = CoreFoundation.eBook.eSectionType.Header
                    .TabIndex = 0
                    LOCAL_Basic_Columns_Fields.Add(FieldProperties)
                End With

                ' Placed in the same column as the first hidden field, one row lower, and sharing
                ' its TabIndex of 0.
                Dim FieldProperties_1 As New CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields
                With FieldProperties_1
                    .Coord_X = 305
                    .Coord_Y = 25
                    .Description = "Nombre del XML a crear"
                    .Documentation = "Nombre del XML a crear"
                    .FieldName = "STR_Name"
                    .FieldType = CoreFoundation.eBook.eFieldDataType.STRING_TYPE
                    .isMandatory = False
                    .Hide = True
                    .Length = 50
                    .Letter = "LABEL_9"
                    .Read_Only = False
                    .SectionType = CoreFoundation.eBook.eSectionType.Header
                    .TabIndex = 0
                    LOCAL_Basic_Columns_Fields.Add(FieldProperties_1)
                End With

                ' Visible fields start here in the left column; each field's TabIndex is 5 above
                ' the previous field's, which leaves gaps of four values between neighbours.
                Dim FieldProperties_20 As New CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields
                With FieldProperties_20
                    .Coord_X = 5
                    .Coord_Y = 5
                    .Description = "Tipo de mensaje"
                    .Documentation = "Tipo de mensaje"
                    .FieldName = "AddendaJalvavia_TipoMensaje"
                    .FieldType = 6
                    .isMandatory = True
                    .Length = 50
                    .Letter = String.Empty
                    .Read_Only = False
                    .SectionType = CoreFoundation.eBook.eSectionType.Header
                    .TabIndex = 10
                    LOCAL_Basic_Columns_Fields.Add(FieldProperties_20)
                End With

                ' The only field in this list that sets Width; every other field keeps whatever
                ' Width a new CLS_Template_Fields starts with.
                Dim FieldProperties_21 As New CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields
                With FieldProperties_21
                    .Coord_X = 5
                    .Coord_Y = 25
                    .Description = "código de proveedor"
                    .Documentation = "código de proveedor"
                    .FieldName = "AddendaJalvavia_Codigo_Proveedor"
                    .FieldType = 6
                    .isMandatory = True
                    .Length = 50
                    .Letter = String.Empty
                    .Read_Only = False
                    .SectionType = CoreFoundation.eBook.eSectionType.Header
                    .TabIndex = 15
                    .Width = 300
                    LOCAL_Basic_Columns_Fields.Add(FieldProperties_21)
                End With

                ' Row Y 45 is the one row with a visible field in all three columns: store on the
                ' left, purchase number in the middle and purchase date on the right.
                Dim FieldProperties_24 As New CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields
                With FieldProperties_24
                    .Coord_X = 5
                    .Coord_Y = 45
                    .Description = "Tienda"
                    .Documentation = "Tienda/ubicación"
                    ' The field name is kept exactly as written. Its prefix differs from the
                    ' AddendaJalvavia_ prefix of its neighbours, so a search on that prefix will
                    ' not find it.
                    .FieldName = "AddenadJalvavia_Tienda"
                    .FieldType = 6
                    .isMandatory = True
                    .Length = 100
                    .Letter = String.Empty
                    .Read_Only = False
                    .SectionType = CoreFoundation.eBook.eSectionType.Header
                    .TabIndex = 20
                    LOCAL_Basic_Columns_Fields.Add(FieldProperties_24)
                End With

                ' The purchase number and the purchase date below are the only visible fields with
                ' isMandatory False; the six other visible fields are mandatory.
                Dim FieldProperties_22 As New CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields
                With FieldProperties_22
                    .Coord_X = 305
                    .Coord_Y = 45
                    .Description = "Número de compra"
                    .Documentation = "Número de compra"
                    .FieldName = "AddendaJalvavia_No_OC"
                    .FieldType = 6
                    .isMandatory = False
                    .Length = 50
                    .Letter = String.Empty
                    .Read_Only = False
                    .SectionType = CoreFoundation.eBook.eSectionType.Header
                    .TabIndex = 25
                    LOCAL_Basic_Columns_Fields.Add(FieldProperties_22)
                End With

                Dim FieldProperties_23 As New CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields
                With FieldProperties_23
                    .Coord_X = 605
                    .Coord_Y = 45
                    .Description = "Fecha de compra"
                    .Documentation = "Fecha de compra"
                    .FieldName = "AddendaJalvavia_FechaOC"
                    .FieldType = 6
                    .isMandatory = False
                    .Length = 100
                    .Letter = String.Empty
                    .Read_Only = False
                    .SectionType = CoreFoundation.eBook.eSectionType.Header
                    .TabIndex = 30
                    LOCAL_Basic_Columns_Fields.Add(FieldProperties_23)
                End With

                ' The variable suffixes do not match the fields' places on the form; only the
                ' order of the Add calls sets each field's position in the collection.
                Dim FieldProperties_2 As New CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields
                With FieldProperties_2
                    .Coord_X = 5
                    .Coord_Y = 65
                    .Description = "Lugar de la entrega"
                    .Documentation = "Lugar de la entrega"
                    .FieldName = "AddendaJalvavia_LugarEntrega"
                    .FieldType = 6
                    .isMandatory = True
                    .Length = 100
                    .Letter = String.Empty
                    .Read_Only = False
                    .SectionType = CoreFoundation.eBook.eSectionType.Header
                    .TabIndex = 35
                    LOCAL_Basic_Columns_Fields.Add(FieldProperties_2)
                End With

                ' Unlike its neighbours, this field has its Description and Documentation in
                ' English, and both texts differ from each other.
                Dim FieldProperties_25 As New CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields
                With FieldProperties_25
                    .Coord_X = 305
                    .Coord_Y = 65
                    .Description = "BuyersMainContactEmail"
                    .Documentation = "Address of this business partner to be used for communication."
                    .FieldName = "AddendaJalvavia_BuyersMainContactEmail"
                    .FieldType = 6
                    .isMandatory = True
                    .Length = 100
                    .Letter = String.Empty
                    .Read_Only = False
                    .SectionType = CoreFoundation.eBook.eSectionType.Header
                    .TabIndex = 40
                    LOCAL_Basic_Columns_Fields.Add(FieldProperties_25)
                End With

                Dim FieldProperties_26 As New CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields
                With FieldProperties_26
                    .Coord_X = 605
                    .Coord_Y = 65
                    .Description = "Código del centro de distribución de Jalvavia"
                    .Documentation = "Código del centro de distribución de Jalvavia"
                    .FieldName = "AddendaJalvavia_cd_distrib"
                    .FieldType = 6
                    .isMandatory = True
                    .Length = 50
                    .Letter = String.Empty
                    .Read_Only = False
                    .SectionType = CoreFoundation.eBook.eSectionType.Header
                    .TabIndex = 45
                    LOCAL_Basic_Columns_Fields.Add(FieldProperties_26)
                End With
                ' Reached only after all ten Add calls succeed, so a caller gets either the full
                ' collection or an exception, never a partial list.
                Return LOCAL_Basic_Columns_Fields
            Catch ex As Exception
                ' Only ex.Message is carried into the new exception. The rethrown exception is
                ' always a plain Exception with no inner exception attached, so the original type
                ' and stack trace do not reach the caller.
                Dim ErrorMsg As String = String.Format("Error al definir la estructura de template de libro de documentos de exportación tipo VITA.:{0}", ex.Message)
                Console.WriteLine(ErrorMsg)
                Throw New Exception(ErrorMsg)
            End Try
            Return Nothing
        End Function
        ''' <summary>
        ''' Combines a book record, the letter constant and a template holding the field list into a
        ''' CLS_BookStructure; AssemblyName is passed through unchanged.
        ''' </summary>
        Public Shared Function GetBookStructure(ByVal AssemblyName As String) As CoreFoundation.eBook.BusinessLayer.CLS_BookStructure
            Try
                Const letter As String = ""

                Dim Book As New eBook.EntityObjects.CLS_BookInfo
                With Book
                    ' A new book starts with both the actual and the initial folio at 1 and with
                    ' Status 0.
                    .ActualFolio = 1
                    .InitialFolio = 1
                    ' [GLOBAL].gUsuario must be set before this call. If it is Nothing, reading
                    ' Login throws a NullReferenceException, which the Catch below reports and
                    ' rethrows.
                    .LastUser = [GLOBAL].gUsuario.Login
                    .Name = "Addenda Jalvavia Mexico/Canada"
                    .Description = "Addenda Jalvavia Mexico/Canada"
                    .Status = 0
                End With
                Dim Template As New eBook.BusinessLayer.CLS_Template
                With Template
                    .Description = "Addenda Jalvavia Mexico/Canada"
                    ' If building the fields fails, its already wrapped message is wrapped again
                    ' by the Catch below. The final message then holds the Jalvavia book text,
                    ' followed by the field-list text and the original message, and the console
                    ' shows one line for each level.
                    .Fields = GetFieldCollectionStructure()
                End With
                Dim BookStructure As New eBook.BusinessLayer.CLS_BookStructure(AssemblyName, Book, letter, Template)
                Return BookStructure
            Catch ex As Exception
                Dim ErrorMsg As String = String.Format("Error al definir la estructura de template de libro de addenda Jalvavia Mexico/Canada.: {0}", ex.Message)
                Console.WriteLine(ErrorMsg)
                Throw New Exception(ErrorMsg)
            End Try
            Return Nothing

        End Function
    End Class
End Namespace
