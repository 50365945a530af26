' Builds the default book and template definition for the Superneto addenda. The template is a
' collection of field descriptors, each setting position, length, section, tab order, and whether
' the field is hidden or required. GetBookStructure calls GetFieldCollectionStructure and wraps
' the result with a book header and the caller's assembly name. Both methods are shared and keep
' no state; each call builds fresh objects, and the only outside input is the login read from
' gUsuario. On failure, each method writes a Spanish message to the console and throws a new
' Exception whose message embeds the original one.
Option Strict On
Option Explicit On

Imports LORVAVEX.EVRERA.GLOBAL
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects

Namespace BusinessLayer.Addendas
Public Class CLS_AddendaSupernetoBAL

    Public Const BookName As String = "eFact_AddendaSuperneto"
    Public Const AddendaTypeCode As String = "Superneto"

    ''' <summary>
    ''' Adds 15 descriptors in a fixed order, and that order is the order of the returned
    ''' collection. TabIndex rises through the list: 0, 0, 10, 15, 20, 25, 30, 45, 50, then 55 to 80
    ''' in steps of 5. Most fields are stacked at Coord_X 5 with Coord_Y growing by 20 per field.
    ''' </summary>
    Public Shared Function GetFieldCollectionStructure() As CLS_Template_Field_Collection
        Try
            Dim Fields As New CLS_Template_Field_Collection
            ' One variable is reused, but it gets a New instance before each block, so each
            ' block's settings go into a separate entry.
            Dim Field As CLS_Template_Fields

            Field = New CLS_Template_Fields

            'These fields are used for storing temporal validation information
            Field.Coord_X = 5
            Field.Coord_Y = 5
            Field.Description = "Utilizado para almacenar cadenas temporales para las validaciones."
            Field.Documentation = "Utilizado para almacenar cadenas temporales para las validaciones."
            Field.FieldName = "CADENATEMPORALPADRE"
            Field.FieldType = "Sistema"
            Field.isMandatory = False
            ' The two scratch fields are hidden, optional and at TabIndex 0, so they sit outside
            ' the visible entry order.
            Field.Hide = True
            Field.Length = 50
            Field.Letter = "I"
            Field.Read_Only = False
            ' The c suffix makes this a Char literal, which Option Strict On requires because a
            ' String does not convert to Char implicitly. The first five fields use 'E' and the
            ' last ten use 'D'.
            Field.SectionType = "E"c
            Field.TabIndex = 0

            Fields.Add(Field)

            Field = New CLS_Template_Fields

            Field.Coord_X = 5
            Field.Coord_Y = 25
            Field.Description = "Dato temporal para almacenar valor de la partida."
            Field.Documentation = "Dato temporal para almacenar valor de la partida."
            Field.FieldName = "VALORTEMPORALDETAILTXRATE"
            Field.FieldType = "Sistema"
            Field.isMandatory = False
            Field.Hide = True
            Field.Length = 50
            Field.Letter = "W"
            Field.Read_Only = False
            Field.SectionType = "E"c
            Field.TabIndex = 0
            Fields.Add(Field)


            ' ESTOS SI SON NECESARIOS
            Field = New CLS_Template_Fields
            Field.Coord_X = 5
            ' This field shares Coord_Y 25 with the hidden field above, so it takes the first
            ' visible row.
            Field.Coord_Y = 25
            Field.DefaultValue = ""
            Field.Description = "Crédito Electrónico"
            Field.Documentation = ""
            Field.FieldName = "E_CREDITO_ELECTRONICO"
            Field.FieldType = "Cadena"
            Field.isMandatory = True
            Field.Hide = False
            ' At Length 1000 and Width 700, this is the longest and widest field in the
            ' collection.
            Field.Length = 1000
            Field.Letter = ""
            Field.Read_Only = False
            Field.SectionType = "E"c
            Field.TabIndex = 10
            Field.Width = 700

            Fields.Add(Field)

            Field = New CLS_Template_Fields
            Field.Coord_X = 5
            Field.Coord_Y = 45
            Field.Description = "Agente de Ventas"
            Field.Documentation = "Persona asociada al proceso de venta de esta factura."
            Field.FieldName = "SUPERNETO_VD_AGENTE"
            Field.FieldType = "Cadena"
            ' Hide is assigned only on the first three fields, so this field and every later one
            ' keep the class's own default for Hide.
            Field.isMandatory = True
            Field.Length = 100
            Field.Letter = ""
            Field.Read_Only = False
            Field.SectionType = "E"c
            Field.TabIndex = 15
            Field.Width = 300

            Fields.Add(Field)

            Field = New CLS_Template_Fields
            Field.Coord_X = 5
            Field.Coord_Y = 65
            ' The default "ZZ" fills the whole two-character Length, so the field starts out
            ' complete.
            Field.DefaultValue = "ZZ"
            Field.Description = "Qualifier del Agente de Ventas."
            Field.Documentation = "Código que identifica el tipo de información contenida en el elemento EnvidenciaVD."
            Field.FieldName = "SUPERNETO_VD_AGENTE_QUALIFIER"
            Field.FieldType = "Cadena"
            Field.isMandatory = True
            ' Length 2 matches the default above. A longer default would exceed this field's
            ' declared Length.
            Field.Length = 2
            Field.Letter = ""
            Field.Read_Only = False
            Field.SectionType = "E"c
            Field.TabIndex = 20
            Field.Width = 50

            Fields.Add(Field)

            Field = New CLS_Template_Fields
            Field.Coord_X = 5
            Field.Coord_Y = 85
            Field.Description = "Nota de Venta."
            Field.Documentation = "Identificador del nombre o abreviatura del comprador de la mercancía o servicio amparado en esta factura."
            Field.FieldName = "SUPERNETO_VD_NOTA_VENTA"
            Field.FieldType = "Cadena"
            Field.isMandatory = True
            Field.Length = 100
            Field.Letter = ""
            Field.Read_Only = False
            ' From this field to the end of the list, SectionType is 'D'.
            Field.SectionType = "D"c
            Field.TabIndex = 25
            Field.Width = 100

            Fields.Add(Field)

            Field = New CLS_Template_Fields
            Field.Coord_X = 5
            Field.Coord_Y = 105
            Field.Description = "Transportador."
            Field.Documentation = "Identificador del nombre o abreviatura del transportador de la mercancia o servicio amparado en esta factura."
            Field.FieldName = "SUPERNETO_VD_TRANSPORTADOR"
            ' This field is typed Sistema like the hidden scratch fields, but it is mandatory and
            ' is not marked hidden, and it has its own Letter.
            Field.FieldType = "Sistema"
            Field.isMandatory = True
            Field.Length = 10
            Field.Letter = "K"
            Field.Read_Only = False
            Field.SectionType = "D"c
            Field.TabIndex = 30
            Field.Width = 100

            Fields.Add(Field)

            Field = New CLS_Template_Fields
            Field.Coord_X = 5
            Field.Coord_Y = 125
            Field.Description = "Nota de Carga."
            Field.Documentation = "Identificador del nombre o abreviatura del documento de embarque asociado a los bienes o servicios amparados en esta factura."
            Field.FieldName = "SUPERNETO_VD_NOTA_CARGA"
            Field.FieldType = "Sistema"
            Field.isMandatory = True
            Field.Length = 10
            Field.Letter = "U"
            Field.Read_Only = False
            Field.SectionType = "D"c
            ' TabIndex jumps from 30 to 45 here. Ordering only depends on the values rising, so
            ' the gap leaves the sequence intact.
            Field.TabIndex = 45
            Field.Width = 100

            Fields.Add(Field)

            Field = New CLS_Template_Fields
            Field.Coord_X = 5
            Field.Coord_Y = 145
            Field.Description = "Tipo empaque."
            Field.Documentation = "Identificador del tipo de empaque o envase de los bienes o servicios amparados en esta factura."
            Field.FieldName = "SUPERNETO_VD_TIPO_EMPAQUE"
            Field.FieldType = "Sistema"
            Field.isMandatory = True
            Field.Length = 10
            Field.Letter = "T"
            Field.Read_Only = False
            Field.SectionType = "D"c
            Field.TabIndex = 50
            Field.Width = 100

            Fields.Add(Field)

            Field = New CLS_Template_Fields
            Field.Coord_X = 5
            Field.Coord_Y = 165
            Field.Description = "Contenedor."
            Field.Documentation = "Identificador del envase o recipiente asociado a los bienes o servicios amparados en esta factura."
            Field.FieldName = "SUPERNETO_VD_CONTENEDOR"
            Field.FieldType = "Sistema"
            Field.isMandatory = True
            Field.Length = 10
            Field.Letter = "C"
            Field.Read_Only = False
            Field.SectionType = "D"c
            Field.TabIndex = 55
            Field.Width = 150

            Fields.Add(Field)

            Field = New CLS_Template_Fields
            Field.Coord_X = 5
            Field.Coord_Y = 185
            Field.Description = "Numero Caja"
            Field.Documentation = "Identificador del número de envase asociado a los bienes o servicios enlistados en la factura."
            Field.FieldName = "SUPERNETO_VD_NO_CAJA"
            Field.FieldType = "Cadena"
            Field.isMandatory = True
            Field.Length = 100
            Field.Letter = ""
            Field.Read_Only = False
            Field.SectionType = "D"c
            Field.TabIndex = 60
            Field.Width = 150

            Fields.Add(Field)

            Field = New CLS_Template_Fields
            Field.Coord_X = 5
            Field.Coord_Y = 205
            Field.Description = "Pedido Emisor"
            Field.Documentation = "Identificador de la orden de compra referida para el suministro de bienes o servicios enlistados en esta factura (pedido) emitido por el Emisor del documento."
            Field.FieldName = "SUPERNETO_VD_PEDIDO_EMIS"
            Field.FieldType = "Sistema"
            Field.isMandatory = True
            ' Both order-number fields allow 12 characters, slightly more than the other
            ' 10-character Sistema fields.
            Field.Length = 12
            Field.Letter = "V"
            Field.Read_Only = False
            Field.SectionType = "D"c
            Field.TabIndex = 65
            Field.Width = 200

            Fields.Add(Field)

            Field = New CLS_Template_Fields
            Field.Coord_X = 5
            Field.Coord_Y = 225
            Field.Description = "Pedido Receptor"
            Field.Documentation = "Identificador de la orden de compra referida para el suministro de bienes o servicios enlistados en esta factura (pedido) emitido por el receptor del documento."
            Field.FieldName = "SUPERNETO_VD_PEDIDO_RECEP"
            Field.FieldType = "Sistema"
            Field.isMandatory = True
            Field.Length = 12
            Field.Letter = "L"
            Field.Read_Only = False
            Field.SectionType = "D"c
            Field.TabIndex = 70
            Field.Width = 100

            Fields.Add(Field)

            Field = New CLS_Template_Fields
            Field.Coord_X = 5
            Field.Coord_Y = 245
            Field.Description = "ISO Tipo C."
            Field.Documentation = "Código del pais de origen del comprador, de acuerdo a la norma ISO 3166."
            Field.FieldName = "SUPERNETO_VD_PAIS_COMP"
            Field.FieldType = "Sistema"
            Field.isMandatory = True
            ' Length 3 admits a three-character country code, matching the ISO 3166 reference in
            ' the documentation text.
            Field.Length = 3
            Field.Letter = "B"
            Field.Read_Only = False
            Field.SectionType = "D"c
            Field.TabIndex = 75
            Field.Width = 50

            Fields.Add(Field)

            Field = New CLS_Template_Fields
            Field.Coord_X = 5
            Field.Coord_Y = 265
            Field.Description = "Moneda"
            ' The default "$" is one character, well within the Length of 5.
            Field.DefaultValue = "$"
            Field.Documentation = "Símbolo, siglas o abreviatura de la moneda usada para expresar el monto de esta factura, de acuerdo a la norma ISO 4217."
            Field.FieldName = "SUPERNETO_VD_MONEDA_FAC"
            Field.FieldType = "Cadena"
            Field.isMandatory = True
            Field.Length = 5
            Field.Letter = "A"
            Field.Read_Only = False
            Field.SectionType = "D"c
            Field.TabIndex = 80
            Field.Width = 100

            Fields.Add(Field)

            ' The caller gets all 15 descriptors in insertion order, five in section 'E' and ten
            ' in section 'D'.
            Return Fields

        Catch ex As Exception
            ' The original message is kept inside brackets. For example, a failure reading "X"
            ' becomes "Ha ocurrido un error al generar la estructura de campos: [X]."
            Dim Message As String = String.Format("Ha ocurrido un error al generar la estructura de campos: [{0}].", ex.Message)
            Console.WriteLine(Message)
            ' Callers receive a plain Exception carrying the combined text, not the original
            ' exception type.
            Throw New Exception(Message)
        End Try
    End Function


    ''' <summary>
    ''' Builds the header and template and hands them to CLS_BookStructure together with
    ''' AssemblyName, which is passed through unchanged.
    ''' </summary>
    Public Shared Function GetBookStructure(ByVal AssemblyName As String) As CLS_BookStructure
        Try

            ' This local has the same name as the class constant BookName and hides it inside this
            ' method. So the structure receives "Addenda Superneto", not the constant's value.
            Dim BookName As String = "Addenda Superneto"
            Dim Book As CLS_BookInfo
            Dim Template As CLS_Template

            Book = New CLS_BookInfo
            ' Current and initial folio both start at 1, so a new book begins at its first folio.
            Book.ActualFolio = 1
            Book.InitialFolio = 1
            ' The login is read at call time. If that read throws, the catch below wraps the error
            ' like any other.
            Book.LastUser = gUsuario.Login
            ' This Name carries a trailing period, so it differs from both the local BookName
            ' string and the class constant.
            Book.Name = "Addenda Superneto."
            Book.Description = "Libro/Plantilla (Predeterminado) para el procesamiento de Addenda Superneto."
            Book.Status = CLS_BookInfo.eStatus.Active

            Template = New CLS_Template
            Template.Description = "Addenda Superneto."
            ' A failure here is wrapped twice: first by GetFieldCollectionStructure, then by the
            ' catch below. The result looks like "…estructura del libro: [Ha ocurrido un error al
            ' generar la estructura de campos: [X].]."
            Template.Fields = GetFieldCollectionStructure()

            ' The arguments go in the order assembly, book info, book name, template, and the
            ' constructor receives them in that order.
            Return New CLS_BookStructure(AssemblyName, Book, BookName, Template)

        Catch ex As Exception
            ' The message wraps the original text in brackets, just as the field-building method
            ' does. The only difference is the word libro in place of campos.
            Dim Message As String = String.Format("Ha ocurrido un error al generar la estructura del libro: [{0}].", ex.Message)
            Console.WriteLine(Message)
            Throw New Exception(Message)
        End Try
    End Function

End Class
End Namespace
