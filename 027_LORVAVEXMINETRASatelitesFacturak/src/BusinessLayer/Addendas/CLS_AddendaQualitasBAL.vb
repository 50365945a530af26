' Describes the Qualitas addenda as fixed data: a list of 49 template fields and a book
' registration that wraps them. GetFieldCollectionStructure creates each field in turn and adds it
' to a new collection: 45 fields in section "E", then 4 in section "D", all in one column, with
' Coord_Y and TabIndex rising in block order. GetBookStructure combines that collection with a
' CLS_BookInfo and the keyreg string, and returns a CLS_BookStructure for the given assembly name.
' Neither method keeps state between calls. Both report a failure by writing a message to the
' console and throwing a new Exception that carries that text.
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer
Imports LORVAVEX.EVRERA
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects

Namespace BusinessLayer.Addendas
''' <summary>
''' This class holds the field layout and the book registration for the Qualitas addenda. Every
''' member is Shared, so no instance is needed.
''' </summary>
Public Class CLS_AddendaQualitasBAL

    ''' <summary>
    ''' GetBookStructure writes this same text as a literal for Name and for both Description
    ''' values. A change here has to be repeated in those three places, or they will no longer match
    ''' BookName.
    ''' </summary>
    Public Const BookName As String = "eFact_AddendaQualitas"
    Public Const AddendaTypeCode As String = "Qualitas"

    ''' <summary>
    ''' This method returns the field definitions for the Qualitas addenda: 45 fields in section "E"
    ''' followed by 4 in section "D". The order of the blocks matches rising Coord_Y and TabIndex.
    ''' </summary>
    Public Shared Function GetFieldCollectionStructure() As CLS_Template_Field_Collection
        ' One Try covers all 49 blocks. An exception from any constructor, setter or Add skips
        ' every later block and reaches the single Catch. Its message names the method but not the
        ' field being built, so the inner message is the only clue to which block failed.
        Try

            ' FieldsRet is a local created on each call, so two calls never share a collection or
            ' a field instance. Each block hands its field to FieldsRet with one Add, in block
            ' order, for 49 Adds in all.
            Dim FieldsRet As New CLS_Template_Field_Collection
            ' A new CLS_Template_Fields is created before each block, so a property that a block
            ' leaves unset, such as DefaultValue, Width or Hide, starts from the type's default.
            ' Reusing FieldTemp without New would leave the previous field's values in place.
            Dim FieldTemp As New CLS_Template_Fields

            ' With evaluates FieldTemp once, when the block starts. Every property line and the
            ' Add inside the block therefore refer to the instance that was current at that
            ' moment. The reassignment before each later With is what points the next block at a
            ' fresh object.
            With FieldTemp
                ' Every field uses Coord_X = 5, so the fields form one column. Coord_Y grows by 20
                ' per row: Organizacion is at 5, RFC at 45 and Descripcion at 945, which is 5 + 20
                ' × 47.
                .Coord_X = 5
                .Coord_Y = 5
                ' Description, Documentation and FieldName are three independent strings. Here all
                ' three differ, while many later blocks use one text for all three. Changing one
                ' of them in a block leaves the other two as they are.
                .Description = "Organizaci"
                .Documentation = "OrganizacionesQualitas"
                ' All 49 FieldName values are distinct, even when case is ignored, while
                ' Description and Documentation both repeat across blocks. FieldName is therefore
                ' the one text that tells every field apart.
                .FieldName = "Organizacion"
                .FieldType = "String"
                .isMandatory = False
                ' Only the first two fields are hidden, optional and without Width or
                ' DefaultValue. Every field after them has isMandatory = True.
                .Hide = True
                .Length = 50
                ' Letter is non-empty only on String fields: "t" here, "A" on Agrupador and "N" on
                ' Factura Tradicional. Tipo and Importe descuento are also String fields, but
                ' their Letter is empty.
                .Letter = "t"
                ' Read_Only is False in all 49 blocks, so this list marks no field as read-only.
                ' Making one read-only means changing only its own block.
                .Read_Only = False
                .SectionType = "E"
                ' The two hidden fields both use TabIndex 0. Every visible field has its own value
                ' of 10 or more.
                .TabIndex = 0
                FieldsRet.Add(FieldTemp)
            End With

            ' Each later block repeats the same three steps: create the instance, set its
            ' properties, then Add it. When inserting a field, keep its Coord_Y and TabIndex in
            ' step with its position among the blocks.
            FieldTemp = New CLS_Template_Fields
            With FieldTemp
                .Coord_X = 5
                ' Coord_Y 25 is also used by the next field. Agrupador is hidden and that field is
                ' not. From RFC on, each row has its own Coord_Y.
                .Coord_Y = 25
                ' Description and FieldName are both "Agrupador". Only Documentation adds a
                ' suffix.
                .Description = "Agrupador"
                .Documentation = "AgrupadorQualitas"
                .FieldName = "Agrupador"
                .FieldType = "String"
                .isMandatory = False
                .Hide = True
                .Length = 50
                .Letter = "A"
                .Read_Only = False
                .SectionType = "E"
                .TabIndex = 0
                FieldsRet.Add(FieldTemp)
            End With

            FieldTemp = New CLS_Template_Fields
            With FieldTemp
                .Coord_X = 5
                .Coord_Y = 25
                ' This is the first block that sets DefaultValue. Nine blocks give a non-empty
                ' default: "CC" here, "U01" on RFC and Iva, "DS" on the series field, "AUT" on
                ' Clave de la moneda, "N/A" on Observaciones, "COMP-" on the saxt code, and
                ' "Presupuesto" on Organismo and Metodo de pago. Every other visible field sets
                ' DefaultValue to "", and the two hidden fields leave it unset.
                .DefaultValue = "CC"
                .Description = "Nombre o Raz"
                .Documentation = "Nombre o Raz"
                ' FieldName is free text. This one holds spaces, parentheses and a slash, and
                ' several later ones have spaces or a slash too. Nothing in this method restricts
                ' which characters it may contain.
                .FieldName = "Nombre(s)/RazonSocial del Emisor"
                .FieldType = "String"
                .isMandatory = True
                ' Hide is set explicitly only in the first three blocks. From RFC on, it is left
                ' at the type's default.
                .Hide = False
                .Length = 100
                .Letter = "J"
                .Read_Only = False
                .SectionType = "E"
                ' TabIndex on visible fields starts at 10 and rises by 5 per field, up to 240 on
                ' Descripcion. That is 47 values for 47 visible fields. The step of 5 leaves four
                ' unused values between neighbours, so a field can be inserted without renumbering
                ' the rest.
                .TabIndex = 10
                .Width = 100
                FieldsRet.Add(FieldTemp)
            End With

            FieldTemp = New CLS_Template_Fields
            With FieldTemp
                .Coord_X = 5
                ' From the third block on, Coord_Y follows the block's position n, counted from 1,
                ' as 5 + 20 × (n − 2), and TabIndex follows it as 5 × (n − 1). RFC is block 4,
                ' which gives Coord_Y 45 and TabIndex 15. Descripcion is block 49, which gives 945
                ' and 240. Inserting a block without shifting the later values breaks this
                ' pattern.
                .Coord_Y = 45
                ' Each of the nine non-empty defaults fits within its block's Length. The tightest
                ' are "U01" here, "U01" on Iva and "AUT" on Clave de la moneda: three characters
                ' against a Length of 3. "COMP-" uses 5 of 10, and "Presupuesto" uses 11 of 50.
                .DefaultValue = "U01"
                .Description = "RFC del Emisor"
                .Documentation = "RFC sin letras o numeros extra Homoclave"
                .FieldName = "RFC"
                ' This is the first CatalogoDyn field. Of the 49 fields, 41 are CatalogoDyn, six
                ' are String and two are Catalogo. All four "D" fields are CatalogoDyn.
                .FieldType = "CatalogoDyn"
                .isMandatory = True
                ' Length and Width are set independently. Here Length is 3 while Width is 100.
                ' Across the list, Length runs from 2 to 500 and Width from 50 to 500.
                .Length = 3
                .Letter = ""
                .Read_Only = False
                .SectionType = "E"
                .TabIndex = 15
                .Width = 100
                FieldsRet.Add(FieldTemp)
            End With

            FieldTemp = New CLS_Template_Fields
            With FieldTemp
                .Coord_X = 5
                .Coord_Y = 65
                .DefaultValue = "DS"
                .Description = "Serie"
                .Documentation = "SerieID"
                .FieldName = "REGISTRO FISCAL/SERIE"
                .FieldType = "CatalogoDyn"
                .isMandatory = True
                .Length = 30
                .Letter = ""
                .Read_Only = False
                .SectionType = "E"
                .TabIndex = 20
                .Width = 200
                FieldsRet.Add(FieldTemp)
            End With

            FieldTemp = New CLS_Template_Fields
            With FieldTemp
                .Coord_X = 5
                .Coord_Y = 85
                .DefaultValue = ""
                .Description = "Folio"
                ' This Documentation text is repeated word for word on the Referencia field at
                ' Coord_Y 345, so Documentation alone cannot tell Folio and Referencia apart.
                .Documentation = "Folio asignado por Qualitas"
                .FieldName = "Folio"
                .FieldType = "CatalogoDyn"
                .isMandatory = True
                ' Width 400 is used only here. Five later blocks use 500, and every other Width is
                ' 300 or less.
                .Length = 200
                .Letter = ""
                .Read_Only = False
                .SectionType = "E"
                .TabIndex = 25
                .Width = 400
                FieldsRet.Add(FieldTemp)
            End With

            FieldTemp = New CLS_Template_Fields
            With FieldTemp
                .Coord_X = 5
                .Coord_Y = 105
                .DefaultValue = ""
                .Description = "Referencia de facturaci"
                .Documentation = "Referenciafacturacion"
                ' Description and FieldName are the same text here. Documentation is a different
                ' spelling without spaces.
                .FieldName = "Referencia de facturaci"
                .FieldType = "CatalogoDyn"
                .isMandatory = True
                .Length = 100
                .Letter = ""
                .Read_Only = False
                .SectionType = "E"
                .TabIndex = 30
                .Width = 300
                FieldsRet.Add(FieldTemp)
            End With

            FieldTemp = New CLS_Template_Fields
            With FieldTemp
                .Coord_X = 5
                .Coord_Y = 125
                .DefaultValue = ""
                .Description = "Ecnite"
                ' The same Documentation text is reused on the Promoter field at Coord_Y 385,
                ' although the two fields have different FieldName values.
                .Documentation = "Ecnite a quien va dirigido la factura (nombre del ramo)"
                .FieldName = "Ecnite a quien va dirigido la factura (nombre del ramo)"
                .FieldType = "CatalogoDyn"
                .isMandatory = True
                .Length = 100
                .Letter = ""
                .Read_Only = False
                .SectionType = "E"
                .TabIndex = 35
                .Width = 300
                FieldsRet.Add(FieldTemp)
            End With

            FieldTemp = New CLS_Template_Fields
            With FieldTemp
                .Coord_X = 5
                .Coord_Y = 145
                .DefaultValue = "AUT"
                .Description = "Clave de la moneda"
                .Documentation = "Clave de la moneda"
                .FieldName = "Clave de la moneda"
                .FieldType = "CatalogoDyn"
                .isMandatory = True
                .Length = 3
                .Letter = ""
                .Read_Only = False
                .SectionType = "E"
                .TabIndex = 40
                .Width = 100
                FieldsRet.Add(FieldTemp)
            End With

            FieldTemp = New CLS_Template_Fields
            With FieldTemp
                .Coord_X = 5
                .Coord_Y = 165
                .DefaultValue = ""
                .Description = "Numero de orden"
                .Documentation = "Numero de Orden"
                .FieldName = "Numero de Orden"
                .FieldType = "CatalogoDyn"
                .isMandatory = True
                .Length = 50
                .Letter = ""
                .Read_Only = False
                .SectionType = "E"
                .TabIndex = 45
                .Width = 300
                FieldsRet.Add(FieldTemp)
            End With

            FieldTemp = New CLS_Template_Fields
            With FieldTemp
                .Coord_X = 5
                .Coord_Y = 185
                .DefaultValue = ""
                .Description = "Clave del producto o servicio de Qualitas"
                .Documentation = "Clave del producto o servicio de Qualitas"
                .FieldName = "Clave del producto o servicio de Qualitas"
                .FieldType = "CatalogoDyn"
                .isMandatory = True
                .Length = 200
                .Letter = ""
                .Read_Only = False
                .SectionType = "E"
                .TabIndex = 50
                .Width = 500
                FieldsRet.Add(FieldTemp)
            End With

            FieldTemp = New CLS_Template_Fields
            With FieldTemp
                .Coord_X = 5
                .Coord_Y = 205
                .DefaultValue = ""
                ' Description ("Importe Base") and FieldName ("Importe base") differ only in the
                ' case of one letter, so an exact, case-sensitive comparison between them fails.
                .Description = "Importe Base"
                .Documentation = "Importe base"
                .FieldName = "Importe base"
                .FieldType = "CatalogoDyn"
                .isMandatory = True
                .Length = 20
                .Letter = ""
                .Read_Only = False
                .SectionType = "E"
                .TabIndex = 55
                .Width = 100
                FieldsRet.Add(FieldTemp)
            End With

            FieldTemp = New CLS_Template_Fields
            With FieldTemp
                .Coord_X = 5
                .Coord_Y = 225
                .DefaultValue = ""
                .Description = "Tip"
                .Documentation = "Tip"
                ' FieldName "Tip" is a prefix of "Tipo", "Tipo de cambio" and "Tipo CFDI" further
                ' down. A starts-with match on "Tip" therefore finds four fields, while an exact
                ' match finds only this block.
                .FieldName = "Tip"
                .FieldType = "CatalogoDyn"
                .isMandatory = True
                .Length = 100
                .Letter = ""
                .Read_Only = False
                .SectionType = "E"
                .TabIndex = 60
                .Width = 200
                FieldsRet.Add(FieldTemp)
            End With

            FieldTemp = New CLS_Template_Fields
            With FieldTemp
                .Coord_X = 5
                .Coord_Y = 245
                .DefaultValue = ""
                .Description = "Producto"
                ' Documentation "Servicio" here is the same text as both the FieldName and the
                ' Documentation of the block at Coord_Y 365.
                .Documentation = "Servicio"
                .FieldName = "Producto/Servicio"
                .FieldType = "CatalogoDyn"
                .isMandatory = True
                .Length = 100
                .Letter = ""
                .Read_Only = False
                .SectionType = "E"
                .TabIndex = 65
                .Width = 200
                FieldsRet.Add(FieldTemp)
            End With

            FieldTemp = New CLS_Template_Fields
            With FieldTemp
                .Coord_X = 5
                .Coord_Y = 265
                .DefaultValue = ""
                ' Description is the short text "Certi", while FieldName spells out "Especifica
                ' Clave certificado". The next block pairs "Vigentecliente" with "Especifica
                ' Vigente cliente" in the same way.
                .Description = "Certi"
                .Documentation = "EspecificaciClavecertificado"
                .FieldName = "Especifica Clave certificado"
                .FieldType = "CatalogoDyn"
                .isMandatory = True
                .Length = 100
                .Letter = ""
                .Read_Only = False
                .SectionType = "E"
                .TabIndex = 70
                .Width = 200
                FieldsRet.Add(FieldTemp)
            End With

            FieldTemp = New CLS_Template_Fields
            With FieldTemp
                .Coord_X = 5
                .Coord_Y = 285
                .DefaultValue = ""
                .Description = "Vigentecliente"
                .Documentation = "EspecificaVigentecliente"
                .FieldName = "Especifica Vigente cliente"
                .FieldType = "CatalogoDyn"
                .isMandatory = True
                .Length = 100
                .Letter = ""
                .Read_Only = False
                .SectionType = "E"
                .TabIndex = 75
                .Width = 200
                FieldsRet.Add(FieldTemp)
            End With

            FieldTemp = New CLS_Template_Fields
            With FieldTemp
                .Coord_X = 5
                .Coord_Y = 305
                .DefaultValue = ""
                .Description = "Vigente con el codigo de la oficina vigente"
                ' FieldName and Documentation share the shorter text, while Description carries a
                ' longer one.
                .Documentation = "Vigente con el c"
                .FieldName = "Vigente con el c"
                .FieldType = "CatalogoDyn"
                .isMandatory = True
                .Length = 20
                .Letter = ""
                .Read_Only = False
                .SectionType = "E"
                .TabIndex = 80
                .Width = 100
                FieldsRet.Add(FieldTemp)
            End With

            FieldTemp = New CLS_Template_Fields
            With FieldTemp
                .Coord_X = 5
                .Coord_Y = 325
                .DefaultValue = ""
                .Description = "Contratante"
                .Documentation = "Contratante"
                .FieldName = "Contratante"
                .FieldType = "CatalogoDyn"
                .isMandatory = True
                .Length = 50
                .Letter = ""
                .Read_Only = False
                .SectionType = "E"
                .TabIndex = 85
                .Width = 200
                FieldsRet.Add(FieldTemp)
            End With

            FieldTemp = New CLS_Template_Fields
            With FieldTemp
                .Coord_X = 5
                .Coord_Y = 345
                .DefaultValue = ""
                .Description = "Referencia"
                .Documentation = "Folio asignado por Qualitas"
                .FieldName = "Referencia"
                .FieldType = "CatalogoDyn"
                .isMandatory = True
                .Length = 100
                .Letter = ""
                .Read_Only = False
                .SectionType = "E"
                .TabIndex = 90
                .Width = 300
                FieldsRet.Add(FieldTemp)
            End With

            FieldTemp = New CLS_Template_Fields
            With FieldTemp
                .Coord_X = 5
                .Coord_Y = 365
                .DefaultValue = ""
                ' Description is the plural "Servicios", while FieldName is the singular
                ' "Servicio".
                .Description = "Servicios"
                .Documentation = "Servicio"
                .FieldName = "Servicio"
                .FieldType = "CatalogoDyn"
                .isMandatory = True
                .Length = 100
                .Letter = ""
                .Read_Only = False
                .SectionType = "E"
                .TabIndex = 95
                .Width = 200
                FieldsRet.Add(FieldTemp)
            End With

            FieldTemp = New CLS_Template_Fields
            With FieldTemp
                .Coord_X = 5
                .Coord_Y = 385
                .DefaultValue = ""
                ' Description starts in lower case ("promoter") and FieldName in upper case
                ' ("Promoter").
                .Description = "promoter"
                .Documentation = "Ecnite a quien va dirigido la factura (nombre del ramo)"
                .FieldName = "Promoter"
                .FieldType = "CatalogoDyn"
                .isMandatory = True
                .Length = 50
                .Letter = ""
                .Read_Only = False
                .SectionType = "E"
                .TabIndex = 100
                .Width = 100
                FieldsRet.Add(FieldTemp)
            End With

            FieldTemp = New CLS_Template_Fields
            With FieldTemp
                .Coord_X = 5
                .Coord_Y = 405
                ' Iva repeats the RFC field's default "U01" and its Length of 3. With Width 50 it
                ' is one of the six narrowest fields. Its FieldName "Iva" is also a prefix of
                ' "Iva1" and "Iva2" further down, so only an exact match singles it out.
                .DefaultValue = "U01"
                .Description = "Iva"
                .Documentation = "Iva"
                .FieldName = "Iva"
                .FieldType = "CatalogoDyn"
                .isMandatory = True
                .Length = 3
                .Letter = ""
                .Read_Only = False
                .SectionType = "E"
                .TabIndex = 105
                .Width = 50
                FieldsRet.Add(FieldTemp)
            End With

            FieldTemp = New CLS_Template_Fields
            With FieldTemp
                .Coord_X = 5
                .Coord_Y = 425
                .DefaultValue = ""
                .Description = "Factura Tradicional"
                .Documentation = "Factura Tradicional"
                .FieldName = "Factura Tradicional"
                ' This is the only String field between two runs of CatalogoDyn fields: one from
                ' RFC to Iva and one from Informaci to Cantidad.
                .FieldType = "String"
                .isMandatory = True
                .Length = 100
                .Letter = "N"
                .Read_Only = False
                .SectionType = "E"
                .TabIndex = 110
                .Width = 50
                FieldsRet.Add(FieldTemp)
            End With

            FieldTemp = New CLS_Template_Fields
            With FieldTemp
                .Coord_X = 5
                .Coord_Y = 445
                .DefaultValue = ""
                .Description = "Informaci"
                .Documentation = "Informaci"
                .FieldName = "Informaci"
                .FieldType = "CatalogoDyn"
                .isMandatory = True
                ' Length 500 is the largest in the list. Three fields use it, this one,
                ' Observaciones and Descripcion, and each of them also has Width 500.
                .Length = 500
                .Letter = ""
                .Read_Only = False
                .SectionType = "E"
                .TabIndex = 115
                .Width = 500
                FieldsRet.Add(FieldTemp)
            End With

            FieldTemp = New CLS_Template_Fields
            With FieldTemp
                .Coord_X = 5
                .Coord_Y = 465
                .DefaultValue = "N/A"
                .Description = "Observaciones"
                .Documentation = "Observaciones"
                .FieldName = "Observaciones"
                .FieldType = "CatalogoDyn"
                .isMandatory = True
                .Length = 500
                .Letter = ""
                .Read_Only = False
                .SectionType = "E"
                .TabIndex = 120
                .Width = 500
                FieldsRet.Add(FieldTemp)
            End With

            FieldTemp = New CLS_Template_Fields
            With FieldTemp
                .Coord_X = 5
                .Coord_Y = 485
                .DefaultValue = ""
                .Description = "Vigente codigo de Acreditaciones certificadas"
                .Documentation = "Acreditaciones Vigentes Certificadas"
                .FieldName = "Acreditaciones Vigentes Certificadas"
                .FieldType = "CatalogoDyn"
                .isMandatory = True
                .Length = 50
                .Letter = ""
                .Read_Only = False
                .SectionType = "E"
                .TabIndex = 125
                .Width = 500
                FieldsRet.Add(FieldTemp)
            End With

            FieldTemp = New CLS_Template_Fields
            With FieldTemp
                .Coord_X = 5
                .Coord_Y = 505
                .DefaultValue = "COMP-"
                .Description = "Agregar codigo saxt"
                .Documentation = "Agregar codigo saxt"
                .FieldName = "Agregar codigo saxt"
                .FieldType = "CatalogoDyn"
                .isMandatory = True
                .Length = 10
                .Letter = ""
                .Read_Only = False
                .SectionType = "E"
                .TabIndex = 130
                .Width = 50
                FieldsRet.Add(FieldTemp)
            End With

            FieldTemp = New CLS_Template_Fields
            With FieldTemp
                .Coord_X = 5
                .Coord_Y = 525
                .DefaultValue = ""
                .Description = "Origen"
                .Documentation = "Origen"
                .FieldName = "Origen"
                .FieldType = "CatalogoDyn"
                .isMandatory = True
                ' Length 2 on Origen is the smallest in the list. RFC, Clave de la moneda, Iva and
                ' CLaveProdServ come next with 3.
                .Length = 2
                .Letter = ""
                .Read_Only = False
                .SectionType = "E"
                .TabIndex = 135
                .Width = 50
                FieldsRet.Add(FieldTemp)
            End With

            FieldTemp = New CLS_Template_Fields
            With FieldTemp
                .Coord_X = 5
                .Coord_Y = 545
                .DefaultValue = ""
                .Description = "INICIO"
                .Documentation = "INICIO"
                .FieldName = "INICIO"
                .FieldType = "CatalogoDyn"
                .isMandatory = True
                .Length = 30
                .Letter = ""
                .Read_Only = False
                .SectionType = "E"
                .TabIndex = 140
                .Width = 300
                FieldsRet.Add(FieldTemp)
            End With

            FieldTemp = New CLS_Template_Fields
            With FieldTemp
                .Coord_X = 5
                .Coord_Y = 565
                .DefaultValue = ""
                .Description = "Importe"
                .Documentation = "Importe"
                ' FieldName "Importe" is also the start of "Importe base" and "Importe descuento",
                ' so only an exact match tells the three apart.
                .FieldName = "Importe"
                .FieldType = "CatalogoDyn"
                .isMandatory = True
                .Length = 30
                .Letter = ""
                .Read_Only = False
                .SectionType = "E"
                .TabIndex = 145
                .Width = 300
                FieldsRet.Add(FieldTemp)
            End With

            FieldTemp = New CLS_Template_Fields
            With FieldTemp
                .Coord_X = 5
                .Coord_Y = 585
                .DefaultValue = ""
                .Description = "VIGENCIA"
                .Documentation = "VIGENCIA"
                .FieldName = "VIGENCIA"
                .FieldType = "CatalogoDyn"
                .isMandatory = True
                .Length = 30
                .Letter = ""
                .Read_Only = False
                .SectionType = "E"
                .TabIndex = 150
                .Width = 300
                FieldsRet.Add(FieldTemp)
            End With

            FieldTemp = New CLS_Template_Fields
            With FieldTemp
                .Coord_X = 5
                .Coord_Y = 605
                .DefaultValue = ""
                .Description = "Renovacion"
                .Documentation = "Renovacion"
                .FieldName = "Renovacion"
                .FieldType = "CatalogoDyn"
                .isMandatory = True
                .Length = 50
                .Letter = ""
                .Read_Only = False
                .SectionType = "E"
                .TabIndex = 155
                .Width = 300
                FieldsRet.Add(FieldTemp)
            End With

            FieldTemp = New CLS_Template_Fields
            With FieldTemp
                .Coord_X = 5
                .Coord_Y = 625
                .DefaultValue = ""
                .Description = "Agenteadicional"
                .Documentation = "Agenteadicional"
                .FieldName = "Agenteadicional"
                .FieldType = "CatalogoDyn"
                .isMandatory = True
                .Length = 50
                .Letter = ""
                .Read_Only = False
                .SectionType = "E"
                .TabIndex = 160
                .Width = 300
                FieldsRet.Add(FieldTemp)
            End With

            FieldTemp = New CLS_Template_Fields
            With FieldTemp
                .Coord_X = 5
                .Coord_Y = 645
                .DefaultValue = ""
                .Description = "agentecomisiones"
                .Documentation = "agentecomisiones"
                .FieldName = "agentecomisiones"
                .FieldType = "CatalogoDyn"
                .isMandatory = True
                .Length = 4
                .Letter = ""
                .Read_Only = False
                .SectionType = "E"
                .TabIndex = 165
                .Width = 100
                FieldsRet.Add(FieldTemp)
            End With

            FieldTemp = New CLS_Template_Fields
            With FieldTemp
                .Coord_X = 5
                .Coord_Y = 665
                .DefaultValue = ""
                .Description = "Iva1"
                .Documentation = "Iva1"
                .FieldName = "Iva1"
                .FieldType = "CatalogoDyn"
                .isMandatory = True
                .Length = 50
                .Letter = ""
                .Read_Only = False
                .SectionType = "E"
                .TabIndex = 170
                .Width = 100
                FieldsRet.Add(FieldTemp)
            End With

            FieldTemp = New CLS_Template_Fields
            With FieldTemp
                .Coord_X = 5
                .Coord_Y = 685
                .DefaultValue = ""
                ' Description has a space ("Iva 2") that FieldName and Documentation ("Iva2")
                ' lack. The previous block uses "Iva1" for all three.
                .Description = "Iva 2"
                .Documentation = "Iva2"
                .FieldName = "Iva2"
                .FieldType = "CatalogoDyn"
                .isMandatory = True
                .Length = 50
                .Letter = ""
                .Read_Only = False
                .SectionType = "E"
                .TabIndex = 175
                .Width = 100
                FieldsRet.Add(FieldTemp)
            End With

            FieldTemp = New CLS_Template_Fields
            With FieldTemp
                .Coord_X = 5
                .Coord_Y = 705
                .DefaultValue = ""
                .Description = "Cantidad"
                .Documentation = "Cantidad"
                .FieldName = "Cantidad"
                .FieldType = "CatalogoDyn"
                .isMandatory = True
                .Length = 50
                .Letter = ""
                .Read_Only = False
                .SectionType = "E"
                .TabIndex = 180
                .Width = 100
                FieldsRet.Add(FieldTemp)
            End With

            FieldTemp = New CLS_Template_Fields
            With FieldTemp
                .Coord_X = 5
                .Coord_Y = 725
                .DefaultValue = ""
                .Description = "Tipo"
                .Documentation = "Tipo"
                .FieldName = "Tipo"
                .FieldType = "String"
                .isMandatory = True
                .Length = 50
                .Letter = ""
                .Read_Only = False
                .SectionType = "E"
                .TabIndex = 185
                .Width = 100
                FieldsRet.Add(FieldTemp)
            End With

            FieldTemp = New CLS_Template_Fields
            With FieldTemp
                .Coord_X = 5
                .Coord_Y = 745
                .DefaultValue = ""
                .Description = "Importe descuento"
                .Documentation = "Importe descuento"
                .FieldName = "Importe descuento"
                .FieldType = "String"
                .isMandatory = True
                .Length = 50
                .Letter = ""
                .Read_Only = False
                .SectionType = "E"
                .TabIndex = 190
                .Width = 100
                FieldsRet.Add(FieldTemp)
            End With

            FieldTemp = New CLS_Template_Fields
            With FieldTemp
                .Coord_X = 5
                .Coord_Y = 765
                .DefaultValue = ""
                .Description = "Forma de pago"
                .Documentation = "Forma de pago"
                .FieldName = "Forma de pago"
                ' The list uses three FieldType values: "String", "CatalogoDyn" and "Catalogo".
                ' Forma de pago and Tipo de cambio are the only "Catalogo" fields.
                .FieldType = "Catalogo"
                .isMandatory = True
                .Length = 50
                .Letter = ""
                .Read_Only = False
                .SectionType = "E"
                .TabIndex = 195
                .Width = 100
                FieldsRet.Add(FieldTemp)
            End With

            FieldTemp = New CLS_Template_Fields
            With FieldTemp
                .Coord_X = 5
                .Coord_Y = 785
                .DefaultValue = ""
                .Description = "Tipo de cambio"
                .Documentation = "Tipo de cambio"
                .FieldName = "Tipo de cambio"
                .FieldType = "Catalogo"
                .isMandatory = True
                .Length = 50
                .Letter = ""
                .Read_Only = False
                .SectionType = "E"
                .TabIndex = 200
                .Width = 100
                FieldsRet.Add(FieldTemp)
            End With

            FieldTemp = New CLS_Template_Fields
            With FieldTemp
                .Coord_X = 5
                .Coord_Y = 805
                .DefaultValue = ""
                .Description = "Tipo CFDI"
                .Documentation = "Tipo CFDI"
                .FieldName = "Tipo CFDI"
                .FieldType = "CatalogoDyn"
                .isMandatory = True
                .Length = 50
                .Letter = ""
                .Read_Only = False
                .SectionType = "E"
                .TabIndex = 205
                .Width = 100
                FieldsRet.Add(FieldTemp)
            End With

            FieldTemp = New CLS_Template_Fields
            With FieldTemp
                .Coord_X = 5
                .Coord_Y = 825
                .DefaultValue = ""
                .Description = "Moneda"
                .Documentation = "Moneda"
                .FieldName = "Moneda"
                ' This Moneda field and the earlier Clave de la moneda field are separate entries.
                ' They differ in Length (50 against 3) and in DefaultValue.
                .FieldType = "CatalogoDyn"
                .isMandatory = True
                .Length = 50
                .Letter = ""
                .Read_Only = False
                .SectionType = "E"
                .TabIndex = 210
                .Width = 100
                FieldsRet.Add(FieldTemp)
            End With

            FieldTemp = New CLS_Template_Fields
            With FieldTemp
                .Coord_X = 5
                .Coord_Y = 845
                .DefaultValue = "Presupuesto"
                .Description = "Organismo"
                .Documentation = "Organismo"
                .FieldName = "Organismo"
                .FieldType = "CatalogoDyn"
                .isMandatory = True
                .Length = 50
                .Letter = ""
                .Read_Only = False
                .SectionType = "E"
                .TabIndex = 215
                .Width = 100
                FieldsRet.Add(FieldTemp)
            End With

            FieldTemp = New CLS_Template_Fields
            With FieldTemp
                .Coord_X = 5
                .Coord_Y = 865
                ' Metodo de pago copies Organismo's DefaultValue "Presupuesto" and its
                ' Documentation "Organismo". Only Description, FieldName, Coord_Y and TabIndex
                ' separate the two blocks.
                .DefaultValue = "Presupuesto"
                .Description = "Metodo de pago"
                .Documentation = "Organismo"
                .FieldName = "Metodo de pago"
                .FieldType = "CatalogoDyn"
                .isMandatory = True
                .Length = 50
                .Letter = ""
                .Read_Only = False
                .SectionType = "E"
                .TabIndex = 220
                .Width = 100
                FieldsRet.Add(FieldTemp)
            End With

            FieldTemp = New CLS_Template_Fields
            With FieldTemp
                .Coord_X = 5
                .Coord_Y = 885
                .DefaultValue = ""
                ' This field has the same Description and Documentation as the "E" field at
                ' Coord_Y 185. Only FieldName ("CLaveProdServ"), SectionType, Length and Width
                ' tell the two apart.
                .Description = "Clave del producto o servicio de Qualitas"
                .Documentation = "Clave del producto o servicio de Qualitas"
                .FieldName = "CLaveProdServ"
                .FieldType = "CatalogoDyn"
                .isMandatory = True
                .Length = 3
                .Letter = ""
                .Read_Only = False
                ' From here to the end SectionType is "D", and all 45 earlier fields are "E".
                ' These four fields are last in both Coord_Y and TabIndex, so a new "E" field goes
                ' before this block and a new "D" field goes after it.
                .SectionType = "D"
                .TabIndex = 225
                .Width = 50
                FieldsRet.Add(FieldTemp)
            End With

            FieldTemp = New CLS_Template_Fields
            With FieldTemp
                .Coord_X = 5
                .Coord_Y = 905
                .DefaultValue = ""
                .Description = "ClaveUnidad"
                .Documentation = "ClaveUnidad"
                .FieldName = "ClaveUnidad"
                .FieldType = "CatalogoDyn"
                .isMandatory = True
                .Length = 10
                .Letter = ""
                .Read_Only = False
                .SectionType = "D"
                .TabIndex = 230
                .Width = 50
                FieldsRet.Add(FieldTemp)
            End With

            FieldTemp = New CLS_Template_Fields
            With FieldTemp
                .Coord_X = 5
                .Coord_Y = 925
                .DefaultValue = ""
                .Description = "Codigo de producto"
                ' Documentation is a different text from Description and FieldName, which both
                ' read "Codigo de producto".
                .Documentation = "Primer caracter del div"
                .FieldName = "Codigo de producto"
                .FieldType = "CatalogoDyn"
                .isMandatory = True
                .Length = 10
                .Letter = ""
                .Read_Only = False
                .SectionType = "D"
                .TabIndex = 235
                .Width = 100
                FieldsRet.Add(FieldTemp)
            End With

            FieldTemp = New CLS_Template_Fields
            With FieldTemp
                .Coord_X = 5
                .Coord_Y = 945
                .DefaultValue = ""
                .Description = "Descripcion"
                .Documentation = "Es exactamente igual con espacios"
                .FieldName = "Descripcion"
                .FieldType = "CatalogoDyn"
                .isMandatory = True
                .Length = 500
                .Letter = ""
                .Read_Only = False
                .SectionType = "D"
                .TabIndex = 240
                .Width = 500
                FieldsRet.Add(FieldTemp)
            End With

            ' Assigning to the function name sets the return value. This line runs only after
            ' every Add has succeeded, so the caller gets either the full set of 49 fields or an
            ' exception, never a partly filled collection.
            GetFieldCollectionStructure = FieldsRet
        Catch ex As Exception
            ' The message keeps only ex.Message, inserted through String.Format's {0}. For an
            ' inner message X, the text becomes "Error
            ' CLS_AddendaP1BAL.GetFieldCollectionStructure X".
            Dim msg As String = String.Format("Error CLS_AddendaP1BAL.GetFieldCollectionStructure {0}", ex.Message)
            ' Console.WriteLine writes the message to standard output before the throw, so it
            ' appears there even if a caller later catches and handles the exception.
            Console.WriteLine(msg)
            ' The new Exception is built from the message alone, with no inner exception. Callers
            ' receive a plain System.Exception, and the original exception's type and stack trace
            ' do not travel with it.
            Throw New Exception(msg)
        End Try
    End Function

    ''' <summary>
    ''' This method builds the registration for the book from three parts: the book info, the key in
    ''' keyreg and a template. The template's fields come from GetFieldCollectionStructure, which
    ''' builds a new collection on every call.
    ''' </summary>
    Public Shared Function GetBookStructure(ByVal AssemblyName As String) As CLS_BookStructure
        ' Constructor arguments are evaluated left to right. First comes AssemblyName, then the
        ' CLS_BookInfo initializer, which reads gUsuario.Login, then keyreg, and last the
        ' CLS_Template initializer, which calls GetFieldCollectionStructure. An exception while
        ' reading gUsuario.Login therefore stops the call before any field is built. Either kind
        ' of failure lands in the Catch below.
        Try
            ' keyreg is a local literal that is passed unchanged as the third constructor
            ' argument. This method does not derive it from AssemblyName or from the book info.
            ' AssemblyName is not checked either and reaches the constructor exactly as the caller
            ' gave it.
            Dim keyreg As String = "<REGISTRATION_KEY>"
            ' ActualFolio and InitialFolio are both 1, so the current folio starts equal to the
            ' initial one. LastUser takes gUsuario.Login at the moment of the call.
            GetBookStructure = New CLS_BookStructure(AssemblyName, New CLS_BookInfo() With {
                                                     .ActualFolio = 1,
                                                     .InitialFolio = 1,
                                                     .LastUser = gUsuario.Login,
                                                     .Name = "eFact_AddendaQualitas",
                                                     .Description = "eFact_AddendaQualitas",
                                                     .Status = CLS_BookInfo.eStatus.Activo
                                                     }, keyreg,
                                                     New CLS_Template With
                                                     {
                                                     .Description = "eFact_AddendaQualitas",
                                                     .Fields = GetFieldCollectionStructure()
                                                     })
        Catch ex As Exception
            ' A failure inside GetFieldCollectionStructure arrives here already wrapped once. It
            ' is wrapped again, so the final message holds both prefixes followed by the first
            ' exception's message.
            Dim msg As String = String.Format("Error en proceso CLS_CatalogosBal.GetBookStructure:{0}.", ex.Message)
            ' For a failure while building the fields with inner message X, this produces "Error
            ' en proceso CLS_CatalogosBal.GetBookStructure:Error
            ' CLS_AddendaP1BAL.GetFieldCollectionStructure X." with the trailing period added by
            ' this format string.
            Console.WriteLine(msg)
            ' The exception is thrown again as a plain Exception with no inner exception. After
            ' two wraps, a caller sees only the combined message text, not the original exception
            ' type.
            Throw New Exception(msg)
        End Try
    End Function

End Class
End Namespace
