' Builds the definition of one addenda book. GetFieldCollectionStructure assembles a fixed,
' hard-coded list of field templates. GetBookStructure wraps that list in a template, pairs it
' with new book information and a version string, and returns a CLS_BookStructure for the assembly
' name it is given. The class holds no state: both methods are Shared and build new objects on
' every call, so they can be called at any time and in any order. Apart from the two constants,
' the only outside value read is gUsuario.Login. Either method, on failure, writes a Spanish
' message to the console and throws a plain Exception carrying it.
#Region " Namespace Imports "

Imports LORVAVEX.MINETRA.CoreFoundation.eBook.DataAccessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects
Imports LORVAVEX.EVRERA

#End Region

Namespace BusinessLayer.Addendas

    ''' <summary>
    ''' Holds only constants and Shared functions, so it is used without creating an instance.
    ''' BookName and AddendaTypeCode are the single source for the identifying texts that
    ''' GetBookStructure writes into the book information and the template.
    ''' </summary>
    Public Class CLS_AddendaLiverpoolBAL

#Region " Constantes "

        ''' <summary>
        ''' GetBookStructure uses this one constant for both BookInfo.Name and the template
        ''' Description, so the two always carry the same text. Any code that finds this book by
        ''' name must use the same value if it is changed.
        ''' </summary>
        Public Const BookName As String = "eFact_AddendaLiverpool"
        ''' <summary>
        ''' Within this class it is read only when composing the book description in
        ''' GetBookStructure, so changing it alters that description text and nothing else here.
        ''' </summary>
        Public Const AddendaTypeCode As String = "Liverpool"


#End Region 'Constantes 

#Region " Compatibilidades "



#End Region ' Compatibilidades

#Region " Properties "



#End Region ' Properties

#Region " Metodos Compartidos "

        ''' <summary>
        ''' Creates and returns a new collection holding every field template of the book, added in
        ''' the order the blocks appear. Nothing outside the method is read, so every call yields an
        ''' equal list made of fresh objects, and a caller may modify what it receives without
        ''' affecting later calls. GetBookStructure calls it to fill the template's Fields. Adding
        ''' or removing a field means adding or removing a whole block. Its FieldName, SectionType,
        ''' TabIndex and Coord_Y place it among the other fields.
        ''' </summary>
        Public Shared Function GetFieldCollectionStructure() As CLS_Template_Field_Collection
            ' Any exception raised while creating, filling or adding a template is caught below
            ' and the method then throws, so a caller never receives a partly built collection.
            Try
                ' Creamos la variable de retorno. 
                Dim Retorno As New CLS_Template_Field_Collection
                ' A single variable is reused for every field. Each later block first assigns a
                ' New CLS_Template_Fields to it, so each Add receives its own instance and no
                ' later block overwrites the values of a field that was already added.
                Dim Template As New CLS_Template_Fields

                ' The % suffix is Visual Basic's Integer type character, so 5% is simply the
                ' Integer 5 and not a percentage. The same holds for every Coord_X, Coord_Y,
                ' Length and Width written with % below: Width = 100% stores 100.
                Template.Coord_X = 5%
                Template.Coord_Y = 5%
                Template.Description = "Número Pedido Liverpool"
                Template.Documentation = "Número Pedido Liverpool"
                ' First hidden field. It sets neither DefaultValue nor Width, so both keep
                ' whatever value a newly constructed CLS_Template_Fields starts with.
                Template.FieldName = "Consecutivo"
                Template.FieldType = CoreFoundation.eBook.eFieldDataType.N_Numero
                ' This block and the next one are the only fields in the whole list with
                ' isMandatory set to False and Hide set to True. Every later field is mandatory.
                Template.isMandatory = False
                Template.Hide = True
                Template.Length = 50
                Template.Letter = ""
                Template.Read_Only = False                              ' Solo Lectura 
                Template.SectionType = "E"                              ' Seccion: (E)ncabezado, (D)etalle, (T)otales.
                ' Both hidden fields share TabIndex 0, which is below the 10 that starts the
                ' visible fields, so any ordering by TabIndex puts them first.
                Template.TabIndex = 0                                   ' Indice del Campo. 

                Retorno.Add(Template)

                ' Every later block repeats this pattern: a new instance, its properties, then
                ' Add. When adding a field, copy a whole block including this New line, so the
                ' field starts from a freshly constructed object and not from the previous field's
                ' values.
                Template = New CLS_Template_Fields
                Template.Coord_X = 5%
                Template.Coord_Y = 25%
                Template.Description = "Cantidad"
                Template.Documentation = "Cantidad"
                Template.FieldName = "FOLIO_PEDIDO"
                Template.FieldType = CoreFoundation.eBook.eFieldDataType.N_Numero
                Template.isMandatory = False
                Template.Hide = True
                Template.Length = 50
                Template.Letter = "Y"
                Template.Read_Only = False                              ' Solo Lectura 
                Template.SectionType = "E"                              ' Seccion: (E)ncabezado, (D)etalle, (T)otales.
                Template.TabIndex = 0                                   ' Indice del Campo. 

                Retorno.Add(Template)

                Template = New CLS_Template_Fields
                ' ENCABEZADO DEL ADDENDA DE LIVERPOOL
                Template.Coord_X = 5%
                Template.Coord_Y = 25%
                ' From this block onward, every field sets both DefaultValue and Width. The text
                ' given here is the value proposed for the field, and an empty string means no
                ' value is proposed.
                Template.DefaultValue = "COMPLEMENTO_DIGITAL"                              'Valor Pred. del Campo.
                Template.Description = "Folio del pedido."
                Template.Documentation = String.Empty
                Template.FieldName = "Folio_Pedido"
                Template.FieldType = CoreFoundation.eBook.eFieldDataType.N_Cadena
                Template.isMandatory = True
                ' This block is the only one that sets Hide to False explicitly. The blocks after
                ' it leave Hide unset, so they keep the constructed value.
                Template.Hide = False
                Template.Length = 50%
                Template.Letter = String.Empty                              'Letra de la Columna. 
                Template.Read_Only = False                              ' Solo Lectura 
                Template.SectionType = "E"                              ' Seccion: (E)ncabezado, (D)etalle, (T)otales.
                ' TabIndex starts at 10 for the visible fields and then rises in steps of 5 (15,
                ' 20, 25 …). The gaps let a new field go between two neighbours without
                ' renumbering the rest.
                Template.TabIndex = 10                                  ' Indice del Campo. 
                Template.Width = 100%
                Retorno.Add(Template)

                Template = New CLS_Template_Fields
                Template.Coord_X = 5%
                ' From here Coord_Y grows by 20 per block (25, 45, 65, 85 …) while Coord_X stays
                ' at 5, so these fields are stacked in one column in the order they are added.
                Template.Coord_Y = 45%
                Template.DefaultValue = "LIVERPOOL"                              'Valor Pred. del Campo. 
                Template.Description = "Nombre del Cliente que compra"
                Template.Documentation = String.Empty
                Template.FieldName = "Nombre_Cliente"
                Template.FieldType = CoreFoundation.eBook.eFieldDataType.N_Cadena
                Template.isMandatory = True
                Template.Length = 50%
                Template.Letter = String.Empty                              'Letra de la Columna. 
                Template.Read_Only = False                              ' Solo Lectura 
                Template.SectionType = "E"                              ' Seccion: (E)ncabezado, (D)etalle, (T)otales.
                Template.TabIndex = 15                                  ' Indice del Campo. 
                Template.Width = 100%
                Retorno.Add(Template)

                Template = New CLS_Template_Fields
                Template.Coord_X = 5%
                Template.Coord_Y = 65%
                ' The default COMPRAS has 7 characters, well within this field's Length of 20. Any
                ' default that is changed must still fit the Length set just below it.
                Template.DefaultValue = "COMPRAS"                              'Valor Pred. del Campo. 
                Template.Description = "Tipo de Compras a realizar."
                Template.Documentation = String.Empty
                Template.FieldName = "Tipo_Compra"
                Template.FieldType = CoreFoundation.eBook.eFieldDataType.N_Cadena
                Template.isMandatory = True
                Template.Length = 20
                Template.Letter = String.Empty                              'Letra de la Columna. 
                Template.Read_Only = False                              ' Solo Lectura 
                Template.SectionType = "E"                              ' Seccion: (E)ncabezado, (D)etalle, (T)otales.
                Template.TabIndex = 20                                  ' Indice del Campo. 
                Template.Width = 100%
                Retorno.Add(Template)

                Template = New CLS_Template_Fields
                Template.Coord_X = 5%
                Template.Coord_Y = 85%
                ' EMPAQUETADOS has 12 characters and fits Length 20. The Documentation text names
                ' the other packing forms a user may enter in place of this default.
                Template.DefaultValue = "EMPAQUETADOS"                              'Valor Pred. del Campo. 
                Template.Description = "Modo en que se Enviaran los Paquetes."
                Template.Documentation = "ENVIADOS EN EMPAQUES, PAQUETES O EN PALETAS DE CARGO"
                Template.FieldName = "Modo_Embarque"
                Template.FieldType = CoreFoundation.eBook.eFieldDataType.N_Cadena
                Template.isMandatory = True
                Template.Length = 20
                Template.Letter = String.Empty                              'Letra de la Columna. 
                Template.Read_Only = False                              ' Solo Lectura 
                Template.SectionType = "E"                              ' Seccion: (E)ncabezado, (D)etalle, (T)otales.
                Template.TabIndex = 25                                  ' Indice del Campo. 
                Template.Width = 100%
                Retorno.Add(Template)


                Template = New CLS_Template_Fields
                Template.Coord_X = 5%
                Template.Coord_Y = 105%
                ' This mandatory field starts empty, and nothing in this class fills it, so its
                ' value has to come from whoever completes the addenda.
                Template.DefaultValue = ""                              'Valor Pred. del Campo. 
                Template.Description = "CodigoPaquetes a Utilizar"
                Template.Documentation = "Tipo de Empaquetado que se Utilizara."
                Template.FieldName = "Codigo_Empaque"
                Template.FieldType = CoreFoundation.eBook.eFieldDataType.N_Cadena
                Template.isMandatory = True
                Template.Length = 30
                Template.Letter = String.Empty                              'Letra de la Columna. 
                Template.Read_Only = False                              ' Solo Lectura 
                Template.SectionType = "E"                              ' Seccion: (E)ncabezado, (D)etalle, (T)otales.
                Template.TabIndex = 30                                  ' Indice del Campo. 
                Template.Width = 100%
                Retorno.Add(Template)

                Template = New CLS_Template_Fields
                Template.Coord_X = 5%
                Template.Coord_Y = 125%
                Template.DefaultValue = ""                              'Valor Pred. del Campo. 
                Template.Description = "La regulación fiscal de este registro"
                Template.Documentation = "CODIGO CAMPO FIJO QUE DEBE SER DE TRES CHARS"
                Template.FieldName = "Codigo_Regulacion_Fiscal"
                Template.FieldType = CoreFoundation.eBook.eFieldDataType.N_Cadena
                Template.isMandatory = True
                ' Length 3 matches the fixed three-character code that the Documentation text asks
                ' for. The Width of 50 is independent of that limit.
                Template.Length = 3
                Template.Letter = String.Empty                              'Letra de la Columna. 
                Template.Read_Only = False                              ' Solo Lectura 
                Template.SectionType = "E"                              ' Seccion: (E)ncabezado, (D)etalle, (T)otales.
                Template.TabIndex = 35                                  ' Indice del Campo. 
                Template.Width = 50%
                Retorno.Add(Template)

                Template = New CLS_Template_Fields
                Template.Coord_X = 5%
                Template.Coord_Y = 145%
                Template.DefaultValue = String.Empty                      'Valor Pred. del Campo. 
                Template.Description = "Notas de pie de página"
                Template.Documentation = "NOTAS DEL LIBRO"
                Template.FieldName = "Notas_Pie_Pagina"
                Template.FieldType = CoreFoundation.eBook.eFieldDataType.N_Cadena
                Template.isMandatory = True
                ' Length and Width are set independently. Here both are 500, the largest Width in
                ' the list, while Codigo_Regulacion_Fiscal above pairs Length 3 with Width 50.
                Template.Length = 500
                Template.Letter = String.Empty       'Letra de la Columna. 
                Template.Read_Only = False                              ' Solo Lectura 
                Template.SectionType = "E"                              ' Seccion: (E)ncabezado, (D)etalle, (T)otales.
                Template.TabIndex = 40                                  ' Indice del Campo. 
                Template.Width = 500%
                Retorno.Add(Template)

                '' ENCABEZADO DEL ADDENDA
                Template = New CLS_Template_Fields
                ' The heading comment above starts a new group, but these fields keep SectionType
                ' E like the ones before them. Only SectionType assigns a section, not the comment
                ' headings.
                Template.Coord_X = 5%
                Template.Coord_Y = 165%
                Template.DefaultValue = String.Empty                      'Valor Pred. del Campo. 
                Template.Description = "Campo unívoco para identificar ciertos datos en el proveedor"
                Template.Documentation = "Valor alfanumérico proporcionado por Liverpool para identificar al proveedor"
                Template.FieldName = "Identificador_Campos"
                Template.FieldType = CoreFoundation.eBook.eFieldDataType.N_Cadena
                Template.isMandatory = True
                Template.Length = 20
                Template.Letter = String.Empty                              'Letra de la Columna. 
                Template.Read_Only = False                              ' Solo Lectura 
                Template.SectionType = "E"                              ' Seccion: (E)ncabezado, (D)etalle, (T)otales.
                Template.TabIndex = 45                                 ' Indice del Campo. 
                Template.Width = 300%
                Retorno.Add(Template)

                Template = New CLS_Template_Fields
                Template.Coord_X = 5%
                Template.Coord_Y = 185%
                ' The default OC fills Length 2 exactly, so a different default must also stay at
                ' two characters, or Length must grow with it.
                Template.DefaultValue = "OC"                      'Valor Pred. del Campo. 
                Template.Description = "CLAVE UNIVOCA PARA IDENTIFICAR CIERTO DATOS"
                Template.Documentation = String.Empty
                ' Valor_Campo1 to Valor_Campo8 are numbered in list order. Numbers 1 to 4 and 8
                ' are header fields, and 5 to 7 are detail fields.
                Template.FieldName = "Valor_Campo1"
                Template.FieldType = CoreFoundation.eBook.eFieldDataType.N_Cadena
                Template.isMandatory = True
                Template.Length = 2
                Template.Letter = String.Empty                              'Letra de la Columna. 
                Template.Read_Only = False                              ' Solo Lectura 
                Template.SectionType = "E"                              ' Seccion: (E)ncabezado, (D)etalle, (T)otales.
                Template.TabIndex = 50                                 ' Indice del Campo. 
                Template.Width = 50%
                Retorno.Add(Template)

                Template = New CLS_Template_Fields
                Template.Coord_X = 5%
                Template.Coord_Y = 205%
                Template.DefaultValue = String.Empty                      'Valor Pred. del Campo. 
                Template.Description = "numero de Registro de la Orden de Compra"
                Template.Documentation = "Numero de Control o en su Caso Codigo de Barras"
                Template.FieldName = "No_Orden_Compra"
                ' This field and Nombre_Sucursal are the only ones typed N_Alfa_Numerico. Every
                ' other text field in the list uses N_Cadena.
                Template.FieldType = CoreFoundation.eBook.eFieldDataType.N_Alfa_Numerico
                Template.isMandatory = True
                Template.Length = 20
                Template.Letter = String.Empty                              'Letra de la Columna. 
                Template.Read_Only = False                              ' Solo Lectura 
                Template.SectionType = "E"                              ' Seccion: (E)ncabezado, (D)etalle, (T)otales.
                Template.TabIndex = 55                                 ' Indice del Campo. 
                Template.Width = 100%
                Retorno.Add(Template)

                Template = New CLS_Template_Fields
                Template.Coord_X = 5%
                Template.Coord_Y = 225%
                ' OA1 fills Length 3 exactly, so the same rule applies here as for the
                ' two-character OC above: the default and the Length must change together.
                Template.DefaultValue = "OA1"                      'Valor Pred. del Campo. 
                Template.Description = "Clave para Identificar OTRO Numero de Orden"
                Template.Documentation = ""
                Template.FieldName = "Valor_Campo2"
                Template.FieldType = CoreFoundation.eBook.eFieldDataType.N_Cadena
                Template.isMandatory = True
                Template.Length = 3
                Template.Letter = String.Empty                              'Letra de la Columna. 
                Template.Read_Only = False                              ' Solo Lectura 
                Template.SectionType = "E"                              ' Seccion: (E)ncabezado, (D)etalle, (T)otales.
                Template.TabIndex = 60                                 ' Indice del Campo. 
                Template.Width = 50%
                Retorno.Add(Template)

                Template = New CLS_Template_Fields
                Template.Coord_X = 5%
                Template.Coord_Y = 245%
                Template.DefaultValue = String.Empty                      'Valor Pred. del Campo. 
                Template.Description = "Numero Otro de Orden"
                Template.Documentation = "Numero de Control, de Reporte o codigo de Barras a Utilizar"
                Template.FieldName = "Numero_Orden_Cliente"
                Template.FieldType = CoreFoundation.eBook.eFieldDataType.N_Cadena
                Template.isMandatory = True
                ' Length 5 caps this order number at five characters, while No_Orden_Compra above
                ' allows 20 for its own order number.
                Template.Length = 5
                Template.Letter = String.Empty                              'Letra de la Columna. 
                Template.Read_Only = False                              ' Solo Lectura 
                Template.SectionType = "E"                              ' Seccion: (E)ncabezado, (D)etalle, (T)otales.
                Template.TabIndex = 65                                 ' Indice del Campo. 
                Template.Width = 100%
                Retorno.Add(Template)


                Template = New CLS_Template_Fields
                Template.Coord_X = 5%
                Template.Coord_Y = 265%
                Template.DefaultValue = String.Empty                      'Valor Pred. del Campo. 
                Template.Description = "Numero de Remision del Albaran"
                Template.Documentation = "Numero de Control para que Liverpool lo Identifique"
                Template.FieldName = "Numero_Remision"
                Template.FieldType = CoreFoundation.eBook.eFieldDataType.N_Cadena
                Template.isMandatory = True
                Template.Length = 20
                Template.Letter = String.Empty                              'Letra de la Columna. 
                Template.Read_Only = False                              ' Solo Lectura 
                Template.SectionType = "E"                              ' Seccion: (E)ncabezado, (D)etalle, (T)otales.
                Template.TabIndex = 70                                  ' Indice del Campo. 
                Template.Width = 100%
                Retorno.Add(Template)

                Template = New CLS_Template_Fields
                Template.Coord_X = 5%
                Template.Coord_Y = 285%
                Template.DefaultValue = String.Empty                      'Valor Pred. del Campo. 
                Template.Description = "NOMBRE SUCURSAL LIVERPOOL"
                Template.Documentation = "Nombre de la Sucursal de Liverpool"
                Template.FieldName = "Nombre_Sucursal"
                Template.FieldType = CoreFoundation.eBook.eFieldDataType.N_Alfa_Numerico
                Template.isMandatory = True
                ' Length 100 together with Width 200 gives the branch name more room than most
                ' header fields, which use Length 50 and Width 100.
                Template.Length = 100
                Template.Letter = String.Empty                              'Letra de la Columna. 
                Template.Read_Only = False                              ' Solo Lectura 
                Template.SectionType = "E"                              ' Seccion: (E)ncabezado, (D)etalle, (T)otales.
                Template.TabIndex = 75                                  ' Indice del Campo. 
                Template.Width = 200%
                Retorno.Add(Template)

                Template = New CLS_Template_Fields
                Template.Coord_X = 5%
                Template.Coord_Y = 305%
                ' ENTREGA_PROVEEDOR has 17 characters, within Length 50. Like the other fixed
                ' defaults, it is proposed text that the user can still change because Read_Only
                ' is False.
                Template.DefaultValue = "ENTREGA_PROVEEDOR"                      'Valor Pred. del Campo. 
                Template.Description = "TEXTO A IMPRIMIR EN ADDENDA"
                Template.Documentation = ""
                Template.FieldName = "Texto_Addenda"
                Template.FieldType = CoreFoundation.eBook.eFieldDataType.N_Cadena
                Template.isMandatory = True
                Template.Length = 50
                Template.Letter = String.Empty                              'Letra de la Columna. 
                Template.Read_Only = False                              ' Solo Lectura 
                Template.SectionType = "E"                              ' Seccion: (E)ncabezado, (D)etalle, (T)otales.
                Template.TabIndex = 80                                  ' Indice del Campo. 
                Template.Width = 100%
                Retorno.Add(Template)

                Template = New CLS_Template_Fields
                Template.Coord_X = 5%
                Template.Coord_Y = 325%
                Template.DefaultValue = String.Empty                      'Valor Pred. del Campo. 
                Template.Description = "IDENTIFICADOR NUMERICO DEL ESTABLECIMIENTO"
                Template.Documentation = "IDENTIFICADOR NUMERICO LIVERPOOL NO TOCAR"
                Template.FieldName = "Codigo_Establecimiento"
                Template.FieldType = CoreFoundation.eBook.eFieldDataType.N_Cadena
                Template.isMandatory = True
                Template.Length = 10
                Template.Letter = String.Empty                              'Letra de la Columna. 
                Template.Read_Only = False                              ' Solo Lectura 
                Template.SectionType = "E"                              ' Seccion: (E)ncabezado, (D)etalle, (T)otales.
                Template.TabIndex = 85                                  ' Indice del Campo. 
                Template.Width = 100%
                Retorno.Add(Template)

                Template = New CLS_Template_Fields
                Template.Coord_X = 5%
                Template.Coord_Y = 345%
                Template.DefaultValue = String.Empty                      'Valor Pred. del Campo. 
                Template.Description = "Nombre Proveedor"
                Template.Documentation = "Nombre del Proveedor"
                Template.FieldName = "Nombre_Proveedor"
                Template.FieldType = CoreFoundation.eBook.eFieldDataType.N_Cadena
                Template.isMandatory = True
                Template.Length = 50
                Template.Letter = String.Empty                              'Letra de la Columna. 
                Template.Read_Only = False                              ' Solo Lectura 
                Template.SectionType = "E"                              ' Seccion: (E)ncabezado, (D)etalle, (T)otales.
                Template.TabIndex = 90                                  ' Indice del Campo. 
                Template.Width = 100%
                Retorno.Add(Template)

                Template = New CLS_Template_Fields
                Template.Coord_X = 5%
                Template.Coord_Y = 365%
                Template.DefaultValue = String.Empty                      'Valor Pred. del Campo. 
                Template.Description = "Segundo Nombre del Proveedor"
                Template.Documentation = "Segundo Nombre del Proveedor"
                Template.FieldName = "Segundo_Nombre_Proveedor"
                Template.FieldType = CoreFoundation.eBook.eFieldDataType.N_Cadena
                Template.isMandatory = True
                Template.Length = 50
                Template.Letter = String.Empty                              'Letra de la Columna. 
                Template.Read_Only = False                              ' Solo Lectura 
                Template.SectionType = "E"                              ' Seccion: (E)ncabezado, (D)etalle, (T)otales.
                Template.TabIndex = 95                                  ' Indice del Campo. 
                Template.Width = 100%
                Retorno.Add(Template)

                Template = New CLS_Template_Fields
                Template.Coord_X = 5%
                Template.Coord_Y = 385%
                ' PROVEEDOR_DE_OC has 15 characters and fits Length 50. Both this field and the
                ' one before it are mandatory with their own separate Length limits.
                Template.DefaultValue = "PROVEEDOR_DE_OC"                      'Valor Pred. del Campo. 
                Template.Description = "Nombre Entidad a la Cual Pertenece"
                Template.Documentation = "Nombre de Entidad del Proveedor"
                Template.FieldName = "Nombre_Entidad_Proveedor"
                Template.FieldType = CoreFoundation.eBook.eFieldDataType.N_Cadena
                Template.isMandatory = True
                Template.Length = 50
                Template.Letter = String.Empty                              'Letra de la Columna. 
                Template.Read_Only = False                              ' Solo Lectura 
                Template.SectionType = "E"                              ' Seccion: (E)ncabezado, (D)etalle, (T)otales.
                Template.TabIndex = 100                                  ' Indice del Campo. 
                Template.Width = 100%
                Retorno.Add(Template)

                Template = New CLS_Template_Fields
                Template.Coord_X = 5%
                Template.Coord_Y = 405%
                Template.DefaultValue = "FACTURACION"                      'Valor Pred. del Campo. 
                Template.Description = "Tipo de Operacion del Proveedor"
                Template.Documentation = "Tipo de Operacion del Provveedor"
                Template.FieldName = "Tipo_Operacion_Proveedor"
                Template.FieldType = CoreFoundation.eBook.eFieldDataType.N_Cadena
                Template.isMandatory = True
                Template.Length = 50
                Template.Letter = String.Empty                              'Letra de la Columna. 
                Template.Read_Only = False                              ' Solo Lectura 
                Template.SectionType = "E"                              ' Seccion: (E)ncabezado, (D)etalle, (T)otales.
                Template.TabIndex = 105                                  ' Indice del Campo. 
                Template.Width = 100%
                Retorno.Add(Template)

                Template = New CLS_Template_Fields
                Template.Coord_X = 5%
                Template.Coord_Y = 425%
                Template.DefaultValue = "BOGUS"                      'Valor Pred. del Campo. 
                Template.Description = "Numero de Proveedor Bogus"
                Template.Documentation = "Numero de Proveedor interno de Liverpool"
                Template.FieldName = "Numero_Proveedor"
                Template.FieldType = CoreFoundation.eBook.eFieldDataType.N_Cadena
                Template.isMandatory = True
                Template.Length = 50
                ' Letter holds two comma-separated names here, while every other field sets it to
                ' an empty string or a single letter. Any code that reads Letter must accept this
                ' form.
                Template.Letter = "Cheque,Pago_Cliente"                              'Letra de la Columna. 
                Template.Read_Only = False                              ' Solo Lectura 
                Template.SectionType = "E"                              ' Seccion: (E)ncabezado, (D)etalle, (T)otales.
                Template.TabIndex = 110                                  ' Indice del Campo. 
                Template.Width = 100%
                Retorno.Add(Template)

                Template = New CLS_Template_Fields
                Template.Coord_X = 5%
                Template.Coord_Y = 445%
                ' The two-character default ME fits Length 3 with one position to spare.
                Template.DefaultValue = "ME"                      'Valor Pred. del Campo. 
                Template.Description = "TIPO DE CLAVE INVARIABLE"
                Template.Documentation = ""
                Template.FieldName = "Valor_Campo3"
                Template.FieldType = CoreFoundation.eBook.eFieldDataType.N_Cadena
                Template.isMandatory = True
                Template.Length = 3
                Template.Letter = String.Empty                              'Letra de la Columna. 
                Template.Read_Only = False                              ' Solo Lectura 
                Template.SectionType = "E"                              ' Seccion: (E)ncabezado, (D)etalle, (T)otales.
                Template.TabIndex = 115                                  ' Indice del Campo. 
                Template.Width = 50%
                Retorno.Add(Template)

                Template = New CLS_Template_Fields
                Template.Coord_X = 5%
                Template.Coord_Y = 465%
                ' UNIDAD has 6 characters within Length 20. The Documentation text requires it to
                ' match the same text used in the XML.
                Template.DefaultValue = "UNIDAD"                      'Valor Pred. del Campo. 
                Template.Description = "NOMBRE UNIDAD DE MEDIDA"
                Template.Documentation = "TEXTO FIJO QUE DEBE SER DE LA MISMA DE XML"
                Template.FieldName = "Valor_Campo4"
                Template.FieldType = CoreFoundation.eBook.eFieldDataType.N_Cadena
                Template.isMandatory = True
                Template.Length = 20
                Template.Letter = String.Empty                              'Letra de la Columna. 
                Template.Read_Only = False                              ' Solo Lectura 
                Template.SectionType = "E"                              ' Seccion: (E)ncabezado, (D)etalle, (T)otales.
                Template.TabIndex = 120                                  ' Indice del Campo. 
                Template.Width = 50%
                Retorno.Add(Template)

                Template = New CLS_Template_Fields
                Template.Coord_X = 5%
                Template.Coord_Y = 485%
                Template.DefaultValue = String.Empty                      'Valor Pred. del Campo. 
                Template.Description = "Codigo de Comprador Liverpool"
                Template.Documentation = "Codigo que le asigna Liverpool al Proveedor"
                Template.FieldName = "Codigo_Comprador_Liverpool"
                ' This numeric field starts with an empty default, as do the later numeric fields.
                ' Días_Pago is the only numeric field in the list whose default is "0".
                Template.FieldType = CoreFoundation.eBook.eFieldDataType.N_Numero
                Template.isMandatory = True
                Template.Length = 50
                Template.Letter = String.Empty                              'Letra de la Columna. 
                Template.Read_Only = False                              ' Solo Lectura 
                Template.SectionType = "E"                              ' Seccion: (E)ncabezado, (D)etalle, (T)otales.
                Template.TabIndex = 125                                  ' Indice del Campo. 
                Template.Width = 100%
                Retorno.Add(Template)


                ' DETALLES DE LA ADDENDA
                Template = New CLS_Template_Fields
                ' The blocks from here through Cliente_Liverpool carry SectionType D, which the
                ' existing section comment marks as detail. The four blocks after them set E
                ' again, so each field's own SectionType decides its section.
                Template.Coord_X = 5%
                Template.Coord_Y = 505%
                Template.DefaultValue = ""                      'Valor Pred. del Campo. 
                Template.Description = "CODIGO PRECIO DE LIVERPOOL"
                Template.Documentation = "Codigo del precio que le corresponde al Producto"
                Template.FieldName = "Codigo_Precio"
                Template.FieldType = CoreFoundation.eBook.eFieldDataType.N_Cadena
                Template.isMandatory = True
                Template.Length = 50
                Template.Letter = String.Empty                              'Letra de la Columna. 
                Template.Read_Only = False                              ' Solo Lectura 
                Template.SectionType = "D"                              ' Seccion: (E)ncabezado, (D)etalle, (T)otales.
                Template.TabIndex = 130                                 ' Indice del Campo. 
                Template.Width = 50%
                Retorno.Add(Template)


                Template = New CLS_Template_Fields
                Template.Coord_X = 5%
                Template.Coord_Y = 525%
                ' Clave_GTIN is N_Cadena, so this "0" is kept as the one-character text "0" and
                ' not as a number.
                Template.DefaultValue = "0"                             'Valor Pred. del Campo. 
                Template.Description = "Codigo GTP del Producto en Liverpool"
                Template.Documentation = "Identificador Unico Liverpool para cada Producto. (Codigo)"
                Template.FieldName = "Clave_GTIN"
                Template.FieldType = CoreFoundation.eBook.eFieldDataType.N_Cadena
                Template.isMandatory = True
                Template.Length = 50
                Template.Letter = String.Empty                              'Letra de la Columna. 
                Template.Read_Only = False                              ' Solo Lectura 
                Template.SectionType = "D"                              ' Seccion: (E)ncabezado, (D)etalle, (T)otales.
                Template.TabIndex = 135                                 ' Indice del Campo. 
                Template.Width = 100%
                Retorno.Add(Template)

                Template = New CLS_Template_Fields
                Template.Coord_X = 5%
                Template.Coord_Y = 545%
                Template.DefaultValue = ""                      'Valor Pred. del Campo. 
                Template.Description = "Nombre Producto Liverpool"
                Template.Documentation = "Nombre con el cual lo identifica Liverpool"
                Template.FieldName = "Nombre_Producto"
                Template.FieldType = CoreFoundation.eBook.eFieldDataType.N_Cadena
                Template.isMandatory = True
                Template.Length = 50
                Template.Letter = String.Empty                              'Letra de la Columna. 
                Template.Read_Only = False                              ' Solo Lectura 
                Template.SectionType = "D"                              ' Seccion: (E)ncabezado, (D)etalle, (T)otales.
                Template.TabIndex = 140                                 ' Indice del Campo. 
                Template.Width = 300%
                Retorno.Add(Template)

                Template = New CLS_Template_Fields
                Template.Coord_X = 5%
                Template.Coord_Y = 565%
                Template.DefaultValue = String.Empty                      'Valor Pred. del Campo. 
                Template.Description = "ID DEL ARTICULO O PRODUCTO"
                Template.Documentation = ""
                Template.FieldName = "Valor_Campo5"
                Template.FieldType = CoreFoundation.eBook.eFieldDataType.N_Cadena
                Template.isMandatory = True
                Template.Length = 50
                Template.Letter = String.Empty                              'Letra de la Columna. 
                Template.Read_Only = False                              ' Solo Lectura 
                Template.SectionType = "D"                              ' Seccion: (E)ncabezado, (D)etalle, (T)otales.
                Template.TabIndex = 145                                 ' Indice del Campo. 
                Template.Width = 50%
                Retorno.Add(Template)

                Template = New CLS_Template_Fields
                Template.Coord_X = 5%
                Template.Coord_Y = 585%
                ' VN fills Length 2 exactly, so a different default must also be two characters
                ' long or come with a larger Length.
                Template.DefaultValue = "VN"                      'Valor Pred. del Campo. 
                Template.Description = "CODIGO DE GTIN VARIABLE"
                Template.Documentation = "Codigo de la Fecha Variable"
                Template.FieldName = "Valor_Campo6"
                Template.FieldType = CoreFoundation.eBook.eFieldDataType.N_Cadena
                Template.isMandatory = True
                Template.Length = 2
                Template.Letter = String.Empty                              'Letra de la Columna. 
                Template.Read_Only = False                              ' Solo Lectura 
                Template.SectionType = "D"                              ' Seccion: (E)ncabezado, (D)etalle, (T)otales.
                Template.TabIndex = 150                                 ' Indice del Campo. 
                Template.Width = 50%
                Retorno.Add(Template)


                Template = New CLS_Template_Fields
                Template.Coord_X = 5%
                Template.Coord_Y = 605%
                Template.DefaultValue = String.Empty                      'Valor Pred. del Campo. 
                Template.Description = "DESCRIPCION PRODUCTO"
                Template.Documentation = "Nombre del Producto por Alfanumerico"
                Template.FieldName = "Nombre_Producto_2"
                Template.FieldType = CoreFoundation.eBook.eFieldDataType.N_Cadena
                Template.isMandatory = True
                ' Length 1000 is the largest limit in the list. Width 500 matches the widest
                ' header field.
                Template.Length = 1000
                Template.Letter = String.Empty                              'Letra de la Columna. 
                Template.Read_Only = False                              ' Solo Lectura 
                Template.SectionType = "D"                              ' Seccion: (E)ncabezado, (D)etalle, (T)otales.
                Template.TabIndex = 155                                 ' Indice del Campo. 
                Template.Width = 500%
                Retorno.Add(Template)

                Template = New CLS_Template_Fields
                Template.Coord_X = 5%
                Template.Coord_Y = 645%
                Template.DefaultValue = String.Empty                      'Valor Pred. del Campo. 
                Template.Description = "Cantidad"
                Template.Documentation = "Cantidad Solicitada por el Cliente"
                Template.FieldName = "Cantidad"
                Template.FieldType = CoreFoundation.eBook.eFieldDataType.N_Numero
                Template.isMandatory = True
                Template.Length = 100
                Template.Letter = String.Empty                              'Letra de la Columna. 
                Template.Read_Only = False                              ' Solo Lectura 
                Template.SectionType = "D"                              ' Seccion: (E)ncabezado, (D)etalle, (T)otales.
                Template.TabIndex = 165                                 ' Indice del Campo. 
                Template.Width = 100%
                Retorno.Add(Template)

                Template = New CLS_Template_Fields
                Template.Coord_X = 5%
                Template.Coord_Y = 665%
                ' EA fits within Length 3. This is the third fixed code among the detail fields,
                ' after VN and before the numeric order fields.
                Template.DefaultValue = "EA"                    'Valor Pred. del Campo. 
                Template.Description = "ID MEVIDA FIJO"
                Template.Documentation = "Código para el ID MEDIDA"
                Template.FieldName = "Valor_Campo7"
                Template.FieldType = CoreFoundation.eBook.eFieldDataType.N_Cadena
                Template.isMandatory = True
                Template.Length = 3
                Template.Letter = String.Empty                              'Letra de la Columna. 
                Template.Read_Only = False                              ' Solo Lectura 
                Template.SectionType = "D"                              ' Seccion: (E)ncabezado, (D)etalle, (T)otales.
                Template.TabIndex = 170                                 ' Indice del Campo. 
                Template.Width = 50%
                Retorno.Add(Template)


                Template = New CLS_Template_Fields
                Template.Coord_X = 5%
                Template.Coord_Y = 685%
                Template.DefaultValue = String.Empty                      'Valor Pred. del Campo. 
                Template.Description = "Numero de Orden Compra"
                Template.Documentation = "Número de Orden de Compra para Liverpool."
                ' The _Detalle suffix keeps this detail field's name distinct from the header
                ' field No_Orden_Compra. The two also differ in type: this one is N_Numero and the
                ' header one is N_Alfa_Numerico.
                Template.FieldName = "No_Orden_Compra_Detalle"
                Template.FieldType = CoreFoundation.eBook.eFieldDataType.N_Numero
                Template.isMandatory = True
                Template.Length = 50
                Template.Letter = String.Empty                              'Letra de la Columna. 
                Template.Read_Only = False                              ' Solo Lectura 
                Template.SectionType = "D"                              ' Seccion: (E)ncabezado, (D)etalle, (T)otales.
                Template.TabIndex = 175                                 ' Indice del Campo. 
                Template.Width = 50%
                Retorno.Add(Template)


                Template = New CLS_Template_Fields
                Template.Coord_X = 5%
                Template.Coord_Y = 705%
                Template.DefaultValue = String.Empty                      'Valor Pred. del Campo. 
                Template.Description = "Clave Comprador Liverpool"
                Template.Documentation = "Clave de Comprador Liverpool."
                Template.FieldName = "Comprador_Liverpool"
                Template.FieldType = CoreFoundation.eBook.eFieldDataType.N_Numero
                Template.isMandatory = True
                Template.Length = 50
                Template.Letter = String.Empty                              'Letra de la Columna. 
                Template.Read_Only = False                              ' Solo Lectura 
                Template.SectionType = "D"                              ' Seccion: (E)ncabezado, (D)etalle, (T)otales.
                Template.TabIndex = 180                                 ' Indice del Campo. 
                Template.Width = 50%
                Retorno.Add(Template)


                Template = New CLS_Template_Fields
                Template.Coord_X = 5%
                Template.Coord_Y = 725%
                Template.DefaultValue = String.Empty                      'Valor Pred. del Campo. 
                Template.Description = "Clave Proveedor Liverpool"
                Template.Documentation = "Clave de Proveedor Liverpool."
                Template.FieldName = "Proveedor_Liverpool"
                Template.FieldType = CoreFoundation.eBook.eFieldDataType.N_Numero
                Template.isMandatory = True
                Template.Length = 50
                Template.Letter = String.Empty                              'Letra de la Columna. 
                Template.Read_Only = False                              ' Solo Lectura 
                Template.SectionType = "D"                              ' Seccion: (E)ncabezado, (D)etalle, (T)otales.
                Template.TabIndex = 185                                 ' Indice del Campo. 
                Template.Width = 100%
                Retorno.Add(Template)

                Template = New CLS_Template_Fields
                Template.Coord_X = 5%
                Template.Coord_Y = 745%
                Template.DefaultValue = String.Empty                      'Valor Pred. del Campo. 
                Template.Description = "Clave Cliente Liverpool"
                Template.Documentation = "Clave de Cliente Liverpool."
                Template.FieldName = "Cliente_Liverpool"
                Template.FieldType = CoreFoundation.eBook.eFieldDataType.N_Numero
                Template.isMandatory = True
                Template.Length = 50
                Template.Letter = String.Empty                              'Letra de la Columna. 
                Template.Read_Only = False                              ' Solo Lectura 
                Template.SectionType = "D"                              ' Seccion: (E)ncabezado, (D)etalle, (T)otales.
                Template.TabIndex = 190                                 ' Indice del Campo. 
                Template.Width = 100%
                Retorno.Add(Template)

                Template = New CLS_Template_Fields
                Template.Coord_X = 5%
                Template.Coord_Y = 505%
                Template.DefaultValue = String.Empty                      'Valor Pred. del Campo. 
                Template.Description = "NUMERO TIENDA DE LIVERPOOL"
                Template.Documentation = "Codigo de Barras numerico de la tienda Liverpool"
                ' The section is E again from here on. TabIndex keeps rising past the detail
                ' fields' 190 (195, 200, 205, 210), so any ordering by TabIndex puts these four
                ' header fields after every detail field.
                Template.FieldName = "No_Tienda_Liverpool"
                Template.FieldType = CoreFoundation.eBook.eFieldDataType.N_Numero
                Template.isMandatory = True
                Template.Length = 50
                Template.Letter = String.Empty                              'Letra de la Columna. 
                Template.Read_Only = False                              ' Solo Lectura 
                Template.SectionType = "E"                              ' Seccion: (E)ncabezado, (D)etalle, (T)otales.
                Template.TabIndex = 195                                 ' Indice del Campo. 
                Template.Width = 100%
                Retorno.Add(Template)

                Template = New CLS_Template_Fields
                Template.Coord_X = 5%
                Template.Coord_Y = 525%
                Template.DefaultValue = ""                      'Valor Pred. del Campo. 
                Template.Description = "NUMERO DEL ALMACEN"
                Template.Documentation = "Codigo de barras Numerico del Almacen Liverpool"
                Template.FieldName = "No_Almacen_Liverpool"
                Template.FieldType = CoreFoundation.eBook.eFieldDataType.N_Cadena
                Template.isMandatory = True
                Template.Length = 50
                Template.Letter = String.Empty                              'Letra de la Columna. 
                Template.Read_Only = False                              ' Solo Lectura 
                Template.SectionType = "E"                              ' Seccion: (E)ncabezado, (D)etalle, (T)otales.
                Template.TabIndex = 200                                 ' Indice del Campo. 
                Template.Width = 100%
                Retorno.Add(Template)

                Template = New CLS_Template_Fields
                Template.Coord_X = 5%
                Template.Coord_Y = 545%
                ' OAE fills Length 3 exactly, the same three-position rule that its Description
                ' states.
                Template.DefaultValue = "OAE"                      'Valor Pred. del Campo. 
                Template.Description = "CLAVE QUE DEBE SER DE TRES POSICIONES"
                Template.Documentation = ""
                Template.FieldName = "Valor_Campo8"
                Template.FieldType = CoreFoundation.eBook.eFieldDataType.N_Cadena
                Template.isMandatory = True
                Template.Length = 3
                Template.Letter = String.Empty                              'Letra de la Columna. 
                Template.Read_Only = False                              ' Solo Lectura 
                Template.SectionType = "E"                              ' Seccion: (E)ncabezado, (D)etalle, (T)otales.
                Template.TabIndex = 205                                 ' Indice del Campo. 
                Template.Width = 100%
                Retorno.Add(Template)


                Template = New CLS_Template_Fields
                Template.Coord_X = 5%
                Template.Coord_Y = 565%
                ' CStr(0) yields the string "0", the same text written as a literal for Clave_GTIN
                ' above.
                Template.DefaultValue = CStr(0)                      'Valor Pred. del Campo. 
                Template.Description = "DIAS EN PROMEDIO DE PAGO"
                Template.Documentation = "TEXTO QUE TIENE QUE SER DE LA MISMA SINTAXIS DEL XML."
                ' The name contains the accented í, so any code that looks this field up by name
                ' must use exactly the same characters. Dias_Pago without the accent is a
                ' different string.
                Template.FieldName = "Días_Pago"
                Template.FieldType = CoreFoundation.eBook.eFieldDataType.N_Numero
                Template.isMandatory = True
                Template.Length = 50
                Template.Letter = String.Empty                              'Letra de la Columna. 
                Template.Read_Only = False                              ' Solo Lectura 
                Template.SectionType = "E"                              ' Seccion: (E)ncabezado, (D)etalle, (T)otales.
                Template.TabIndex = 210                                 ' Indice del Campo. 
                Template.Width = 100%
                Retorno.Add(Template)

                ' Devolvemos la colección.
                Return Retorno

            Catch ex As Exception
                ' Manejo del error. 
                Dim Msg As String = String.Format("No es posible obtener la Estructura de los campos del libro. ERR: {0}", ex.Message)
                ' The message is written to the console before the throw, so it appears there even
                ' when the caller catches the exception and carries on.
                Console.WriteLine(Msg)
                ' Only the composed message travels onward. The caught exception is not attached
                ' as InnerException, so its type and stack trace do not reach the caller.
                Throw New Exception(Msg)

            End Try

        End Function

        ''' <summary>
        ''' Returns a new CLS_BookStructure built from four parts: the given AssemblyName, new book
        ''' information, the fixed version text and a template whose fields come from
        ''' GetFieldCollectionStructure. AssemblyName is passed to the constructor unchanged,
        ''' whatever it holds. Each call creates its own BookInfo and template, so two results never
        ''' share those objects.
        ''' </summary>
        Public Shared Function GetBookStructure(ByVal AssemblyName As String) As CLS_BookStructure

            Try
                ' This fixed version text goes only to the CLS_BookStructure constructor. It is a
                ' plain String and is not parsed or checked here.
                Dim Version As String = "1.0.0.0.00"

                ' Inicializar informacion del libro. 
                Dim BookInfo As New CLS_BookInfo
                ' A new book starts with its first folio and its current folio both at 1.
                ' ActualFolio records the last folio assigned, so no folio beyond the first has
                ' been handed out yet.
                BookInfo.ActualFolio = 1                                                ' Ultimo Folio Asignado 
                BookInfo.InitialFolio = 1                                               ' Primer folio Asignado 
                ' The login is read when this method is called. If reading gUsuario.Login throws,
                ' the catch below reports that as a failure to initialise the book.
                BookInfo.LastUser = gUsuario.Login                               ' Ultimo usuario que modifico 
                BookInfo.Name = BookName                                                ' Nombre del libro 
                ' The description is the fixed prefix followed by AddendaTypeCode, so changing
                ' that constant changes this text and nothing else here.
                BookInfo.Description = "Libro de Addendas - " & AddendaTypeCode         ' Descripcion del libro 
                ' Every book built here starts with status Activo. Nothing in this class sets any
                ' other status.
                BookInfo.Status = CLS_BookInfo.eStatus.Activo                           ' Estado del libro 

                ' Inicializar template 
                Dim Plantilla As New CLS_Template

                ' This is the same BookName used for BookInfo.Name, so the template and the book
                ' information carry identical identifying text.
                Plantilla.Description = BookName              ' Descripción de la Plantilla del Libro  
                ' A new field collection is built for every template. If it fails, its exception
                ' arrives here already wrapped once, and the catch below wraps it again.
                Plantilla.Fields = GetFieldCollectionStructure()

                ' Devolvemos la Estructura

                Return New CLS_BookStructure(AssemblyName, BookInfo, Version, Plantilla)

            Catch ex As Exception
                ' A failure in the field list reaches the caller wrapped twice. The message reads
                ' "No es posible inicializar el libro. ERR: No es posible obtener la Estructura de
                ' los campos del libro. ERR: " followed by the original message.
                Dim Msg As String = String.Format("No es posible inicializar el libro. ERR: {0}", ex.Message)
                Console.WriteLine(Msg)
                ' As in GetFieldCollectionStructure, a plain Exception with only the composed
                ' message is thrown, so callers can tell the failures apart only by the text of
                ' that message.
                Throw New Exception(Msg)

            End Try

        End Function

#End Region 'Metodos Compartidos 

    End Class 'Class  

End Namespace
