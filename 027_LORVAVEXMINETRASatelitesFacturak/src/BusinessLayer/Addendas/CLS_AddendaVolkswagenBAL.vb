' Describes the Volkswagen addenda input book and hands it to callers as one CLS_BookStructure,
' built the same way as the Jalvavia book. GetBookStructure fills a book record, reads the
' logged-in user from [GLOBAL] and calls GetFieldCollectionStructure for a new field list each
' time, so no built object is shared between calls. The list holds Header fields stacked in one
' column at X 5, 20 units apart, followed by Detail fields that all sit at (0, 0). Header and
' Detail fields live in the same collection and on one tab-index sequence, and the Detail indices
' continue where the Header ones stop. Any failure is written to the console and rethrown as a
' plain Exception carrying only the original message.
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
    Public Class CLS_AddendaVolkswagenBAL


        ''' <summary>
        ''' Identifiers for this addenda, exposed as constants so callers can refer to the type and
        ''' the book without building the structure; neither is read inside this class.
        ''' </summary>
        Public Const AddendaTypeCode As String = "Volkswagen"
        Public Const BookName As String = "eFact_AddendaVolkswagen"
        ''' <summary>
        ''' Builds 23 fields in a fixed order: 15 Header fields, of which the first three set Hide =
        ''' True, then 8 Detail fields. Position in the collection follows the order of the Add
        ''' calls. TabIndex rises in that same order (0, 0, then 10 up to 120) except for a jump
        ''' from 30 to 45, so a field inserted between two blocks needs a TabIndex between its
        ''' neighbours' values to keep both orders in step.
        ''' </summary>
        Public Shared Function GetFieldCollectionStructure() As CoreFoundation.eBook.BusinessLayer.CLS_Template_Field_Collection
            Try
                Dim LOCAL_Basic_Columns_Fields As New CoreFoundation.eBook.BusinessLayer.CLS_Template_Field_Collection
                ' This variable is reused for every field from DocId onward; the comment at that
                ' block explains why each reuse starts with New.
                Dim FieldProperties As New CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields
                With FieldProperties
                    .Coord_X = 5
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
                ' Hidden like the field above, but declared with the numeric type code 2 instead
                ' of the enum value, and named STR_XML_name.
                Dim FieldProperties_1 As New CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields
                With FieldProperties_1
                    .Coord_X = 5
                    .Coord_Y = 25
                    .Description = "Nombre del XML a crear"
                    .Documentation = "Nombre del XML a crear"
                    .FieldName = "STR_XML_name"
                    .FieldType = 2
                    .isMandatory = False
                    .Hide = True
                    .Length = 50
                    .Letter = "LABEL_9"
                    .Read_Only = False
                    .SectionType = CoreFoundation.eBook.eSectionType.Header
                    .TabIndex = 0
                    LOCAL_Basic_Columns_Fields.Add(FieldProperties_1)
                End With
                ' Shares the position (5, 25) with the hidden XML-name field; both set Hide =
                ' True. The field is mandatory, and its one-space default means its value starts
                ' as a non-empty string even though the field is hidden. With Length 1000 and
                ' Width 700, it is the largest header field.
                Dim FieldProperties_24 As New CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields
                With FieldProperties_24
                    .Coord_X = 5
                    .Coord_Y = 25
                    .DefaultValue = " "
                    .Description = "Segundo_Idioma"
                    .Documentation = "Descripción requerida para el idioma seleccionado"
                    .FieldName = "Segundo_Idioma"
                    .FieldType = 6
                    .isMandatory = True
                    .Hide = True
                    .Length = 1000
                    .Letter = String.Empty
                    .Read_Only = False
                    .SectionType = CoreFoundation.eBook.eSectionType.Header
                    .TabIndex = 10
                    .Width = 700
                    LOCAL_Basic_Columns_Fields.Add(FieldProperties_24)
                End With
                ' The first header field that does not set Hide. From here, each Header field
                ' takes the next row 20 units below the previous one, from Y 45 down to Y 265,
                ' always at X 5 with Width 170.
                Dim FieldProperties_21 As New CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields
                With FieldProperties_21
                    .Coord_X = 5
                    .Coord_Y = 45
                    ' CStr converts the Double 0.00 as the number zero, so the stored default is
                    ' "0" with no decimals; that single character fits within the Length of 4.
                    .DefaultValue = CStr(0.00)
                    .Description = "Iva Tasa Cero"
                    .Documentation = "Importe"
                    .FieldName = "IVATasa0"
                    .FieldType = 6
                    .isMandatory = True
                    .Length = 4
                    .Letter = String.Empty
                    .Read_Only = False
                    .SectionType = CoreFoundation.eBook.eSectionType.Header
                    .TabIndex = 15
                    .Width = 170
                    LOCAL_Basic_Columns_Fields.Add(FieldProperties_21)
                End With

                Dim FieldProperties_20 As New CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields
                With FieldProperties_20
                    .Coord_X = 5
                    .Coord_Y = 65
                    ' Apart from the "0" above, this is the only header field whose default holds
                    ' text rather than being blank: it starts as "VAN".
                    .DefaultValue = "VAN"
                    .Description = "Dirección"
                    .Documentation = "Dirección"
                    .FieldName = "Direccion"
                    .FieldType = 6
                    .isMandatory = True
                    .Length = 100
                    .Letter = String.Empty
                    .Read_Only = False
                    .SectionType = CoreFoundation.eBook.eSectionType.Header
                    .TabIndex = 20
                    .Width = 170
                    LOCAL_Basic_Columns_Fields.Add(FieldProperties_20)
                End With

                ' Length 4 here and on the IVA field is the shortest limit in the header; plantVW,
                ' GRC and MDType below allow 10.
                Dim FieldProperties_1A As New CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields
                With FieldProperties_1A
                    .Coord_X = 5
                    .Coord_Y = 85
                    .Description = "Serie Precepera"
                    .Documentation = "Serie Precepera"
                    .FieldName = "SeriePrecepera"
                    .FieldType = 6
                    .isMandatory = True
                    .Length = 4
                    .Letter = String.Empty
                    .Read_Only = False
                    .SectionType = CoreFoundation.eBook.eSectionType.Header
                    .TabIndex = 25
                    .Width = 170
                    LOCAL_Basic_Columns_Fields.Add(FieldProperties_1A)
                End With

                Dim FieldProperties_4 As New CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields
                With FieldProperties_4
                    .Coord_X = 5
                    .Coord_Y = 105
                    .Description = "plantVW"
                    .Documentation = "Planta Volkswagen"
                    .FieldName = "plantVW"
                    .FieldType = 6
                    .isMandatory = True
                    .Length = 10
                    .Letter = String.Empty
                    .Read_Only = False
                    .SectionType = CoreFoundation.eBook.eSectionType.Header
                    .TabIndex = 30
                    .Width = 170
                    LOCAL_Basic_Columns_Fields.Add(FieldProperties_4)
                End With

                ' TabIndex jumps from 30 to 45 here, leaving 35 and 40 unused. The field still
                ' lands right after plantVW, because the Add calls, not TabIndex, set the
                ' collection order.
                Dim FieldProperties_5 As New CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields
                With FieldProperties_5
                    .Coord_X = 5
                    .Coord_Y = 125
                    .Description = "Gran Referencia de Compra"
                    .DefaultValue = String.Empty
                    .Documentation = String.Empty
                    .FieldName = "GRC"
                    .FieldType = 6
                    .isMandatory = True
                    .Length = 10
                    .Letter = String.Empty
                    .Read_Only = False
                    .SectionType = CoreFoundation.eBook.eSectionType.Header
                    .TabIndex = 45
                    .Width = 170
                    LOCAL_Basic_Columns_Fields.Add(FieldProperties_5)
                End With

                ' Description and FieldName are both MDType, and Documentation is left as
                ' String.Empty, as it is on several other fields in this list.
                Dim FieldProperties_6 As New CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields
                With FieldProperties_6
                    .Coord_X = 5
                    .Coord_Y = 145
                    .Description = "MDType"
                    .Documentation = String.Empty
                    .FieldName = "MDType"
                    .FieldType = 6
                    .isMandatory = True
                    .Length = 10
                    .Letter = String.Empty
                    .Read_Only = False
                    .SectionType = CoreFoundation.eBook.eSectionType.Header
                    .TabIndex = 50
                    .Width = 170
                    LOCAL_Basic_Columns_Fields.Add(FieldProperties_6)
                End With

                ' The supplier code and the document number below both allow 200 characters, far
                ' more than any other field that does not set Hide.
                Dim FieldProperties_7 As New CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields
                With FieldProperties_7
                    .Coord_X = 5
                    .Coord_Y = 165
                    .Description = "Código de Proveedor"
                    .Documentation = String.Empty
                    .FieldName = "NumProv"
                    .FieldType = 6
                    .isMandatory = True
                    .Length = 200
                    .Letter = String.Empty
                    .Read_Only = False
                    .SectionType = CoreFoundation.eBook.eSectionType.Header
                    .TabIndex = 55
                    .Width = 170
                    LOCAL_Basic_Columns_Fields.Add(FieldProperties_7)
                End With

                ' The first variable is reused here, always created anew with New. Without New,
                ' any property this block does not set would keep the earlier field's value: Hide
                ' = True from STR_Name, for example, would stay on DocId, which never sets Hide
                ' itself.
                FieldProperties = New CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields
                With FieldProperties
                    .Coord_X = 5
                    .Coord_Y = 185
                    .Description = "Número de Documento"
                    .Documentation = String.Empty
                    .FieldName = "DocId"
                    .FieldType = 6
                    .isMandatory = True
                    .Length = 200
                    .Letter = String.Empty
                    .Read_Only = False
                    .SectionType = CoreFoundation.eBook.eSectionType.Header
                    .TabIndex = 60
                    .Width = 170
                    LOCAL_Basic_Columns_Fields.Add(FieldProperties)
                End With

                ' The two delivery dates, the invoice date and the invoice time all use type code
                ' 6 with Length 12; this method sets no date or time format on them.
                FieldProperties = New CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields
                With FieldProperties
                    .Coord_X = 5
                    .Coord_Y = 205
                    .Description = "Maximum Delivery Date"
                    .Documentation = "Fecha Máxima de Entrega"
                    .FieldName = "MaxiDD"
                    .FieldType = 6
                    .isMandatory = True
                    .Length = 12
                    .Letter = String.Empty
                    .Read_Only = False
                    .SectionType = CoreFoundation.eBook.eSectionType.Header
                    .TabIndex = 65
                    .Width = 170
                    LOCAL_Basic_Columns_Fields.Add(FieldProperties)
                End With

                FieldProperties = New CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields
                With FieldProperties
                    .Coord_X = 5
                    .Coord_Y = 225
                    .Description = "Minimun Delivery Date"
                    .Documentation = "Fecha Mínima de Entrega"
                    .FieldName = "MiniDD"
                    .FieldType = 6
                    .isMandatory = True
                    .Length = 12
                    .Letter = String.Empty
                    .Read_Only = False
                    .SectionType = CoreFoundation.eBook.eSectionType.Header
                    .TabIndex = 70
                    .Width = 170
                    LOCAL_Basic_Columns_Fields.Add(FieldProperties)
                End With

                FieldProperties = New CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields
                With FieldProperties
                    .Coord_X = 5
                    .Coord_Y = 245
                    .Description = "Invoice Date"
                    .Documentation = "Fecha de Factura"
                    .FieldName = "InvoiceDate"
                    .FieldType = 6
                    .isMandatory = True
                    .Length = 12
                    .Letter = String.Empty
                    .Read_Only = False
                    .SectionType = CoreFoundation.eBook.eSectionType.Header
                    .TabIndex = 75
                    .Width = 170
                    LOCAL_Basic_Columns_Fields.Add(FieldProperties)
                End With

                ' The last Header field, at Y 265 with TabIndex 80; the Detail indices below
                ' continue from 85.
                FieldProperties = New CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields
                With FieldProperties
                    .Coord_X = 5
                    .Coord_Y = 265
                    .Description = "Invoice Time"
                    .Documentation = String.Empty
                    .FieldName = "InvoiceTime"
                    .FieldType = 6
                    .isMandatory = True
                    .Length = 12
                    .Letter = String.Empty
                    .Read_Only = False
                    .SectionType = CoreFoundation.eBook.eSectionType.Header
                    .TabIndex = 80
                    .Width = 170
                    LOCAL_Basic_Columns_Fields.Add(FieldProperties)
                End With


                ' Detail fields start here. All eight set Coord_X and Coord_Y to 0, so their
                ' position values do not separate them; they differ only in Width, TabIndex and
                ' their order in the collection.
                FieldProperties = New CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields
                With FieldProperties
                    .Coord_X = 0
                    .Coord_Y = 0
                    .Description = "Auxiliar Código de Impuesto"
                    .Documentation = "Auxiliar Código de Impuesto"
                    .FieldName = "COD_IMP"
                    .FieldType = 6
                    .isMandatory = True
                    .Length = 12
                    .Letter = String.Empty
                    .Read_Only = False
                    .SectionType = CoreFoundation.eBook.eSectionType.Detail
                    .TabIndex = 85
                    .Width = 100
                    LOCAL_Basic_Columns_Fields.Add(FieldProperties)
                End With

                FieldProperties = New CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields
                With FieldProperties
                    .Coord_X = 0
                    .Coord_Y = 0
                    .Description = "Auxiliar SAP Código Artículo"
                    .Documentation = "Auxiliar SAP Código Artículo"
                    .FieldName = "COD_SAP"
                    .FieldType = 6
                    .isMandatory = True
                    .Length = 12
                    .Letter = String.Empty
                    .Read_Only = False
                    .SectionType = CoreFoundation.eBook.eSectionType.Detail
                    .TabIndex = 90
                    .Width = 100
                    LOCAL_Basic_Columns_Fields.Add(FieldProperties)
                End With

                ' Width 400 makes this the widest Detail field; the other seven use 100, while its
                ' Length of 12 matches theirs.
                FieldProperties = New CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields
                With FieldProperties
                    .Coord_X = 0
                    .Coord_Y = 0
                    .Description = "Auxiliar SAP del Artículo"
                    .Documentation = "Auxiliar SAP del Artículo"
                    .FieldName = "SAP_ART"
                    .FieldType = 6
                    .isMandatory = True
                    .Length = 12
                    .Letter = String.Empty
                    .Read_Only = False
                    .SectionType = CoreFoundation.eBook.eSectionType.Detail
                    .TabIndex = 95
                    .Width = 400
                    LOCAL_Basic_Columns_Fields.Add(FieldProperties)
                End With

                ' COD_ART, TotalArt, LineaOrden and DescArt use type code 2, while the other four
                ' Detail fields use 6. Every Detail field is mandatory.
                FieldProperties = New CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields
                With FieldProperties
                    .Coord_X = 0
                    .Coord_Y = 0
                    .Description = "Auxiliar Código artículo"
                    .Documentation = String.Empty
                    .FieldName = "COD_ART"
                    .FieldType = 2
                    .isMandatory = True
                    .Length = 12
                    .Letter = String.Empty
                    .Read_Only = False
                    .SectionType = CoreFoundation.eBook.eSectionType.Detail
                    .TabIndex = 100
                    .Width = 100
                    LOCAL_Basic_Columns_Fields.Add(FieldProperties)
                End With

                FieldProperties = New CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields
                With FieldProperties
                    .Coord_X = 0
                    .Coord_Y = 0
                    .Description = "Auxiliar Número línea"
                    .Documentation = "Auxiliar Número línea del artículo en la factura"
                    .FieldName = "ID_LINEA"
                    .FieldType = 6
                    .isMandatory = True
                    .Length = 12
                    .Letter = String.Empty
                    .Read_Only = False
                    .SectionType = CoreFoundation.eBook.eSectionType.Detail
                    .TabIndex = 105
                    .Width = 100
                    LOCAL_Basic_Columns_Fields.Add(FieldProperties)
                End With

                FieldProperties = New CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields
                With FieldProperties
                    .Coord_X = 0
                    .Coord_Y = 0
                    .Description = "Total Article"
                    .Documentation = "Total por linea de artículo"
                    .FieldName = "TotalArt"
                    .FieldType = 2
                    .isMandatory = True
                    .Length = 12
                    .Letter = String.Empty
                    .Read_Only = False
                    .SectionType = CoreFoundation.eBook.eSectionType.Detail
                    .TabIndex = 110
                    .Width = 100
                    LOCAL_Basic_Columns_Fields.Add(FieldProperties)
                End With

                FieldProperties = New CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields
                With FieldProperties
                    .Coord_X = 0
                    .Coord_Y = 0
                    .Description = "Número línea orden"
                    .Documentation = String.Empty
                    .FieldName = "LineaOrden"
                    .FieldType = 2
                    .isMandatory = True
                    .Length = 12
                    .Letter = String.Empty
                    .Read_Only = False
                    .SectionType = CoreFoundation.eBook.eSectionType.Detail
                    .TabIndex = 115
                    .Width = 100
                    LOCAL_Basic_Columns_Fields.Add(FieldProperties)
                End With

                FieldProperties = New CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields
                With FieldProperties
                    .Coord_X = 0
                    .Coord_Y = 0
                    .Description = "Auxiliar Descripción del Artículo"
                    .Documentation = String.Empty
                    .FieldName = "DescArt"
                    .FieldType = 2
                    .isMandatory = True
                    .Length = 12
                    .Letter = String.Empty
                    .Read_Only = False
                    .SectionType = CoreFoundation.eBook.eSectionType.Detail
                    .TabIndex = 120
                    .Width = 100
                    LOCAL_Basic_Columns_Fields.Add(FieldProperties)
                End With

                ' Reached only after all 23 Add calls succeed, so a caller gets either the full
                ' collection or an exception, never a partial list.
                Return LOCAL_Basic_Columns_Fields
            Catch ex As Exception
                ' Only ex.Message is kept. The rethrown exception is always a plain Exception with
                ' no inner exception, so the original type and stack trace do not reach the
                ' caller.
                Dim ErrorMsg As String = String.Format("Error al definir la estructura de template de libro de dummi.:{0}", ex.Message)
                Console.WriteLine(ErrorMsg)
                Throw New Exception(ErrorMsg)
            End Try
            Return Nothing
        End Function
        ''' <summary>
        ''' Combines a book record, the letter constant and a template holding the field list into a
        ''' CLS_BookStructure; AssemblyName is passed through unchanged. Every path either returns
        ''' or throws, so no code follows the Try block.
        ''' </summary>
        Public Shared Function GetBookStructure(ByVal AssemblyName As String) As CoreFoundation.eBook.BusinessLayer.CLS_BookStructure
            Try
                Const letter As String = ""

                Dim Book As New eBook.EntityObjects.CLS_BookInfo
                With Book
                    ' A new book starts with the actual and the initial folio both at 1 and with
                    ' Status 0, the same starting values as the Jalvavia book.
                    .ActualFolio = 1
                    .InitialFolio = 1
                    ' The logged-in user in [GLOBAL].gUsuario must exist before this call. If it
                    ' is Nothing, reading Login raises a NullReferenceException, which the Catch
                    ' below reports and rethrows.
                    .LastUser = [GLOBAL].gUsuario.Login
                    .Name = "Addenda Volkswagen (VW)"
                    .Description = "Addenda Volkswagen (VW)"
                    .Status = 0
                End With
                Dim Template As New eBook.BusinessLayer.CLS_Template
                With Template
                    .Description = "Addenda Volkswagen (VW)"
                    ' A failure while building the fields is wrapped twice: first by
                    ' GetFieldCollectionStructure, then by the Catch below. The final message
                    ' holds this book's text, then the field-list text, then the original message,
                    ' and the console shows one line for each level.
                    .Fields = GetFieldCollectionStructure()
                End With
                ' Arguments go in the order AssemblyName, Book, letter, Template, with the letter
                ' constant passed exactly as declared above.
                Dim BookStructure As New eBook.BusinessLayer.CLS_BookStructure(AssemblyName, Book, letter, Template)
                Return BookStructure
            Catch ex As Exception
                Dim ErrorMsg As String = String.Format("Error al definir la estructura de template de libro de addenda Volkswagen: {0}", ex.Message)
                Console.WriteLine(ErrorMsg)
                Throw New Exception(ErrorMsg)
            End Try

        End Function
    End Class
End Namespace
