' Builds the fixed set of template field definitions that CLS_ReciboBAL hands out, one
' CLS_Template_Fields object per field. Each object gets a field name, a description, a control
' kind (COMBO, TEXT or LABEL), an X/Y position, a width, a length limit, a tab index, visibility
' and read-only flags, a section code and a Letter code. GetTemplateFieldCollection is the only
' member here and it keeps no state of its own, so every call starts from a new collection and new
' field objects and nothing carries over between calls. The 104 entries are added in a set
' sequence: a first column at X 300 from Y 745 down to 25, then a second column at X 5 from Y 665
' down to 25, then a run of 31 entries that all sit at X 5, Y 25. Any exception raised while
' building is caught and rethrown as a plain Exception that carries only the original message.
Imports LORVAVEX.MINETRA.CoreFoundation.BusinessLayer.DataLayerBase
Imports LORVAVEX.MINETRA.CoreFoundation.Logic.Messages
Imports LORVAVEX.MINETRA.CoreFoundation
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.Corporate.BusinessLayer
Namespace Business
Partial Public Class CLS_ReciboBAL

    ''' <summary>
    ''' Produces the whole list in one pass, with no parameters, no lookups and no branches. Every
    ''' value assigned below is a literal, so two calls return lists with identical contents.
    ''' Because the method is Overridable, a derived class can replace the list, but there is no
    ''' hook for adjusting a single entry. An override therefore has to build the full collection
    ''' itself or post-process the one returned by the base call.
    ''' </summary>
    Public Overridable Function GetTemplateFieldCollection() As CLS_Template_Field_Collection
        ' Everything up to and including the Return sits inside this Try. An exception from any
        ' property setter or from List.Add ends the build at that point, and no partially filled
        ' list reaches the caller.
        Try
            ' Holds the entries in the order the blocks below add them. Several entries share the
            ' same TabIndex and the same coordinates, so the order of the List.Add calls is the
            ' only sequence this method itself imposes on them.
            Dim List As New CLS_Template_Field_Collection
            Dim Item As New CLS_Template_Fields

            ' Every field block begins with its own New, so each entry handed to List.Add is a
            ' separate object. A new field should follow the same three steps: create a fresh
            ' instance, fill it in a With block, then add it.
            Item = New CLS_Template_Fields

            With Item
                ' Coord_X 300 marks the first column. Every entry from MARCA through unidad_5 uses
                ' it; the entries after unidad_5 switch to 5.
                .Coord_X = 300
                ' First-column rows step down by 20 from 745: 745, 725, 705 and so on to 25. That
                ' is 720 / 20 = 36 steps, giving 37 row positions for 40 entries. MARCA,
                ' NO_INTERNO and NO_COMERCIAL all share this top row.
                .Coord_Y = 745
                .Description = "MARCA"
                .FieldName = "MARCA"
                ' FieldType takes one of three literal strings in this method: COMBO, TEXT or
                ' LABEL. All three are spelled in upper case, and a new entry that uses any other
                ' text would carry a value no existing entry has.
                .FieldType = "COMBO"
                ' MARCA is one of exactly three entries that end up hidden; the other two are
                ' NO_INTERNO and valor_2. Every other block sets Hide to False.
                .Hide = True
                ' Length varies from entry to entry (30, 40, 50, 70, 100, 300, 500 or 4000 in this
                ' list), while Width is 112 on every entry. The two are set independently, so
                ' changing one never changes the other.
                .Length = 100
                ' Letter is String.Empty on most entries. Only some COMBO entries, plus the TEXT
                ' entry for the first DESCRIPCION, carry a code here.
                .Letter = String.Empty
                ' Read_Only is False on every entry in this method, LABEL entries included, so the
                ' list itself marks no field as read-only.
                .Read_Only = False
                ' SectionType is "E" on every one of the 104 entries, so the list describes a
                ' single section.
                .SectionType = "E"
                ' TabIndex counts downward through the list, from 66 here to 1 near the end, and
                ' the values are not unique. MARCA, NO_INTERNO and NO_COMERCIAL all use 66, and
                ' the last 31 entries all use 1. The values 58 and 54 never appear.
                .TabIndex = 66
                .Width = 112
            End With
            List.Add(Item)

            Item = New CLS_Template_Fields

            With Item
                .Coord_X = 300
                .Coord_Y = 745
                .Description = "NO_INTERNO"
                .FieldName = "NO_INTERNO"
                .FieldType = "TEXT"
                ' NO_INTERNO has the same position, width, length and tab index as MARCA. It
                ' differs only in being TEXT rather than COMBO, and both are hidden.
                .Hide = True
                .Length = 100
                .Letter = String.Empty
                .Read_Only = False
                .SectionType = "E"
                .TabIndex = 66
                .Width = 112
            End With
            List.Add(Item)

            Item = New CLS_Template_Fields

            With Item
                .Coord_X = 300
                .Coord_Y = 745
                .Description = "NO_COMERCIAL"
                .FieldName = "NO_COMERCIAL"
                .FieldType = "TEXT"
                ' NO_COMERCIAL is the one visible entry among the three placed at (300, 745) with
                ' TabIndex 66.
                .Hide = False
                .Length = 100
                .Letter = String.Empty
                .Read_Only = False
                .SectionType = "E"
                .TabIndex = 66
                .Width = 112
            End With
            List.Add(Item)

            Item = New CLS_Template_Fields

            With Item
                .Coord_X = 300
                ' From CAJA on, each first-column entry takes the next row down, 20 below the one
                ' before, so this row is 745 - 20 = 725.
                .Coord_Y = 725
                .Description = "CAJA"
                .FieldName = "CAJA"
                .FieldType = "COMBO"
                .Hide = False
                .Length = 100
                .Letter = String.Empty
                .Read_Only = False
                .SectionType = "E"
                ' CAJA and VENDEDOR share TabIndex 65 even though they sit on different rows (725
                ' and 705). Tab index and row therefore do not move in lockstep.
                .TabIndex = 65
                .Width = 112
            End With
            List.Add(Item)

            Item = New CLS_Template_Fields

            With Item
                .Coord_X = 300
                .Coord_Y = 705
                .Description = "VENDEDOR"
                .FieldName = "VENDEDOR"
                ' VENDEDOR is a COMBO with an empty Letter, as are CAJA and USO_CFDI. A COMBO
                ' entry does not have to carry a Letter code.
                .FieldType = "COMBO"
                .Hide = False
                .Length = 100
                .Letter = String.Empty
                .Read_Only = False
                .SectionType = "E"
                .TabIndex = 65
                .Width = 112
            End With
            List.Add(Item)

            Item = New CLS_Template_Fields

            With Item
                .Coord_X = 300
                .Coord_Y = 685
                .Description = "USO_CFDI"
                .FieldName = "USO_CFDI"
                .FieldType = "COMBO"
                .Hide = False
                .Length = 100
                .Letter = String.Empty
                .Read_Only = False
                .SectionType = "E"
                .TabIndex = 64
                .Width = 112
            End With
            List.Add(Item)

            Item = New CLS_Template_Fields

            With Item
                .Coord_X = 300
                .Coord_Y = 665
                .Description = "TIPO_MONEDA"
                .FieldName = "TIPO_MONEDA"
                ' TIPO_MONEDA is TEXT here, while the MONEDA entry near the end of the list is a
                ' COMBO with Letter L. They are separate entries with different names.
                .FieldType = "TEXT"
                .Hide = False
                .Length = 100
                .Letter = String.Empty
                .Read_Only = False
                .SectionType = "E"
                .TabIndex = 63
                .Width = 112
            End With
            List.Add(Item)

            Item = New CLS_Template_Fields

            With Item
                .Coord_X = 300
                .Coord_Y = 645
                .Description = "NO_FACTURA"
                .FieldName = "NO_FACTURA"
                .FieldType = "TEXT"
                .Hide = False
                ' NO_FACTURA allows a Length of 300, three times the 100 of the entries above it.
                .Length = 300
                .Letter = String.Empty
                .Read_Only = False
                .SectionType = "E"
                .TabIndex = 62
                .Width = 112
            End With
            List.Add(Item)

            Item = New CLS_Template_Fields

            With Item
                .Coord_X = 300
                .Coord_Y = 625
                .Description = "FECHA_FACTURA"
                .FieldName = "FECHA_FACTURA"
                .FieldType = "TEXT"
                .Hide = False
                ' FECHA_FACTURA, MONTO_TOTAL and SUBTOTAL_FACTURA each allow 40. FECHA_FACTURA and
                ' MONTO_TOTAL also share TabIndex 61.
                .Length = 40
                .Letter = String.Empty
                .Read_Only = False
                .SectionType = "E"
                .TabIndex = 61
                .Width = 112
            End With
            List.Add(Item)


            Item = New CLS_Template_Fields

            With Item
                .Coord_X = 300
                .Coord_Y = 605
                .Description = "MONTO_TOTAL"
                .FieldName = "MONTO_TOTAL"
                .FieldType = "TEXT"
                .Hide = False
                .Length = 40
                .Letter = String.Empty
                .Read_Only = False
                .SectionType = "E"
                .TabIndex = 61
                .Width = 112
            End With
            List.Add(Item)

            Item = New CLS_Template_Fields

            With Item
                .Coord_X = 300
                .Coord_Y = 585
                .Description = "SUBTOTAL_FACTURA"
                .FieldName = "SUBTOTAL_FACTURA"
                .FieldType = "TEXT"
                .Hide = False
                .Length = 40
                .Letter = String.Empty
                .Read_Only = False
                .SectionType = "E"
                .TabIndex = 60
                .Width = 112
            End With
            List.Add(Item)

            Item = New CLS_Template_Fields

            With Item
                .Coord_X = 300
                .Coord_Y = 565
                .Description = "DESCRIPCION_PAGO"
                .FieldName = "DESCRIPCION_PAGO"
                .FieldType = "TEXT"
                .Hide = False
                ' DESCRIPCION_PAGO has the largest Length in the list, 4000. The next largest are
                ' the 500 of ID_LOTE and OBSERVACIONES_1.
                .Length = 4000
                .Letter = String.Empty
                .Read_Only = False
                .SectionType = "E"
                .TabIndex = 59
                .Width = 112
            End With
            List.Add(Item)

            Item = New CLS_Template_Fields
            With Item
                .Coord_X = 300
                .Coord_Y = 545
                .Description = "FORMA_PAGO"
                .FieldName = "FORMA_PAGO"
                .FieldType = "TEXT"
                .Hide = False
                ' FORMA_PAGO has the smallest Length in the list, 30, and shares TabIndex 59 with
                ' DESCRIPCION_PAGO.
                .Length = 30
                .Letter = String.Empty
                .Read_Only = False
                .SectionType = "E"
                .TabIndex = 59
                .Width = 112
            End With
            List.Add(Item)

            Item = New CLS_Template_Fields
            With Item
                .Coord_X = 300
                .Coord_Y = 525
                ' From concepto_1 onward, the first column repeats a six-entry group per line:
                ' concepto, DESCRIPCION, unidad, cantidad, valor and importe, numbered 1 to 4. The
                ' fifth group is split. concepto_5, DESCRIPCION_5 and unidad_5 close this column,
                ' and cantidad_5, valor_5 and IMPORTE_5 open the second.
                .Description = "concepto_1"
                .FieldName = "concepto_1"
                .FieldType = "COMBO"
                .Hide = False
                .Length = 70
                ' concepto_1 carries Letter U. fechaentrega_1 in the second column carries the
                ' same U, so a Letter value is not unique to one entry.
                .Letter = "U"
                .Read_Only = False
                .SectionType = "E"
                .TabIndex = 57
                .Width = 112
            End With
            List.Add(Item)

            Item = New CLS_Template_Fields
            With Item
                .Coord_X = 300
                ' concepto_1 and the DESCRIPCION entry after it both sit at Y 525 with TabIndex
                ' 57. They share one row, which is why 40 first-column entries fit into 37 rows
                ' together with the shared top row.
                .Coord_Y = 525
                .Description = "DESCRIPCION"
                ' The FieldName DESCRIPCION, with no number suffix, is added four times, once in
                ' each of groups 1 to 4. The method adds all four without any check, so anything
                ' that looks a field up by this name has more than one entry to choose from.
                .FieldName = "DESCRIPCION"
                .FieldType = "TEXT"
                .Hide = False
                .Length = 70
                ' This is the only TEXT entry with a non-empty Letter. Its E is also the Letter of
                ' TELEFONO2 near the end of the list.
                .Letter = "E"
                .Read_Only = False
                .SectionType = "E"
                .TabIndex = 57
                .Width = 112
            End With
            List.Add(Item)




            Item = New CLS_Template_Fields
            With Item
                .Coord_X = 300
                .Coord_Y = 505
                .Description = "unidad_1"
                .FieldName = "unidad_1"
                .FieldType = "TEXT"
                .Hide = False
                .Length = 70
                .Letter = String.Empty
                .Read_Only = False
                .SectionType = "E"
                .TabIndex = 56
                .Width = 112
            End With
            List.Add(Item)

            Item = New CLS_Template_Fields
            With Item
                .Coord_X = 300
                .Coord_Y = 485
                .Description = "cantidad_1"
                .FieldName = "cantidad_1"
                .FieldType = "COMBO"
                ' cantidad_1 is the only entry that sets DefaultValue. Every other entry leaves
                ' DefaultValue at whatever a new CLS_Template_Fields starts with.
                .DefaultValue = 0
                .Hide = False
                .Length = 70
                ' cantidad_1, cantidad_2 and cantidad_3 are COMBO with Letters R, R2 and R3.
                ' cantidad_4 to cantidad_6 are TEXT with no Letter.
                .Letter = "R"
                .Read_Only = False
                .SectionType = "E"
                .TabIndex = 55
                .Width = 112
            End With
            List.Add(Item)

            Item = New CLS_Template_Fields
            With Item
                .Coord_X = 300
                .Coord_Y = 465
                .Description = "valor_1"
                .FieldName = "valor_1"
                .FieldType = "COMBO"
                .Hide = False
                .Length = 70
                .Letter = "Q"
                .Read_Only = False
                .SectionType = "E"
                ' valor_1 and importe_1 both use TabIndex 53. They are one row apart, at 465 and
                ' 445.
                .TabIndex = 53
                .Width = 112
            End With
            List.Add(Item)


            Item = New CLS_Template_Fields
            With Item
                .Coord_X = 300
                .Coord_Y = 445
                .Description = "importe_1"
                .FieldName = "importe_1"
                .FieldType = "TEXT"
                .Hide = False
                .Length = 70
                .Letter = String.Empty
                .Read_Only = False
                .SectionType = "E"
                .TabIndex = 53
                .Width = 112
            End With
            List.Add(Item)

            Item = New CLS_Template_Fields
            With Item
                .Coord_X = 300
                .Coord_Y = 425
                .Description = "concepto_2"
                .FieldName = "concepto_2"
                ' concepto_2 is TEXT, like concepto_3, concepto_5 and concepto_6. concepto_1,
                ' concepto_4 and concepto_7 are COMBO.
                .FieldType = "TEXT"
                .Hide = False
                .Length = 70
                .Letter = String.Empty
                .Read_Only = False
                .SectionType = "E"
                .TabIndex = 52
                .Width = 112
            End With
            List.Add(Item)

            Item = New CLS_Template_Fields
            With Item
                .Coord_X = 300
                .Coord_Y = 405
                .Description = "DESCRIPCION"
                .FieldName = "DESCRIPCION"
                .FieldType = "TEXT"
                .Hide = False
                .Length = 70
                .Letter = String.Empty
                .Read_Only = False
                .SectionType = "E"
                ' The DESCRIPCION of group 2 sits at 405 with TabIndex 51. Unlike the first
                ' DESCRIPCION, it does not share its row with its concepto entry.
                .TabIndex = 51
                .Width = 112
            End With
            List.Add(Item)

            Item = New CLS_Template_Fields
            With Item
                .Coord_X = 300
                .Coord_Y = 385
                .Description = "unidad_2"
                .FieldName = "unidad_2"
                .FieldType = "TEXT"
                .Hide = False
                .Length = 70
                .Letter = String.Empty
                .Read_Only = False
                .SectionType = "E"
                .TabIndex = 50
                .Width = 112
            End With
            List.Add(Item)


            Item = New CLS_Template_Fields
            With Item
                .Coord_X = 300
                .Coord_Y = 365
                .Description = "cantidad_2"
                .FieldName = "cantidad_2"
                .FieldType = "COMBO"
                .Hide = False
                .Length = 70
                ' cantidad_2 carries R2, following the R of cantidad_1.
                .Letter = "R2"
                .Read_Only = False
                .SectionType = "E"
                .TabIndex = 49
                .Width = 112
            End With
            List.Add(Item)

            Item = New CLS_Template_Fields
            With Item
                .Coord_X = 300
                .Coord_Y = 345
                .Description = "valor_2"
                .FieldName = "valor_2"
                .FieldType = "TEXT"
                .Hide = False
                .Length = 70
                .Letter = String.Empty
                ' Hide is assigned twice in this block. The later True is the value that holds
                ' when the With block ends, so valor_2 is built hidden.
                .Hide = True
                .Read_Only = False
                .SectionType = "E"
                .TabIndex = 48
                .Width = 112
            End With
            List.Add(Item)

            Item = New CLS_Template_Fields
            With Item
                .Coord_X = 300
                .Coord_Y = 325
                .Description = "importe_2"
                .FieldName = "importe_2"
                .FieldType = "COMBO"
                .Hide = False
                .Length = 70
                ' importe_2 and importe_3 are COMBO with Letters T and T3. importe_1 and importe_4
                ' are TEXT with no Letter.
                .Letter = "T"
                .Read_Only = False
                .SectionType = "E"
                .TabIndex = 47
                .Width = 112
            End With
            List.Add(Item)

            Item = New CLS_Template_Fields
            With Item
                .Coord_X = 300
                .Coord_Y = 305
                .Description = "concepto_3"
                .FieldName = "concepto_3"
                .FieldType = "TEXT"
                .Hide = False
                .Length = 70
                .Letter = String.Empty
                .Read_Only = False
                .SectionType = "E"
                .TabIndex = 46
                .Width = 112
            End With
            List.Add(Item)

            Item = New CLS_Template_Fields
            With Item
                .Coord_X = 300
                .Coord_Y = 285
                .Description = "DESCRIPCION"
                .FieldName = "DESCRIPCION"
                .FieldType = "TEXT"
                .Hide = False
                .Length = 70
                .Letter = String.Empty
                .Read_Only = False
                .SectionType = "E"
                .TabIndex = 45
                .Width = 112
            End With
            List.Add(Item)

            Item = New CLS_Template_Fields
            With Item
                .Coord_X = 300
                .Coord_Y = 265
                .Description = "unidad_3"
                .FieldName = "unidad_3"
                .FieldType = "TEXT"
                .Hide = False
                .Length = 70
                .Letter = String.Empty
                .Read_Only = False
                .SectionType = "E"
                ' unidad_3 shares TabIndex 45 with the DESCRIPCION above it, although they are on
                ' rows 285 and 265.
                .TabIndex = 45
                .Width = 112
            End With
            List.Add(Item)


            Item = New CLS_Template_Fields
            With Item
                .Coord_X = 300
                .Coord_Y = 245
                .Description = "cantidad_3"
                .FieldName = "cantidad_3"
                .FieldType = "COMBO"
                .Hide = False
                .Length = 70
                .Letter = "R3"
                .Read_Only = False
                .SectionType = "E"
                .TabIndex = 44
                .Width = 112
            End With
            List.Add(Item)

            Item = New CLS_Template_Fields
            With Item
                .Coord_X = 300
                .Coord_Y = 225
                .Description = "valor_3"
                .FieldName = "valor_3"
                .FieldType = "TEXT"
                .Hide = False
                .Length = 70
                .Letter = String.Empty
                .Read_Only = False
                .SectionType = "E"
                .TabIndex = 43
                .Width = 112
            End With
            List.Add(Item)

            Item = New CLS_Template_Fields
            With Item
                .Coord_X = 300
                .Coord_Y = 205
                .Description = "importe_3"
                .FieldName = "importe_3"
                .FieldType = "COMBO"
                .Hide = False
                .Length = 70
                ' importe_3 uses T3, matching the suffix style of cantidad_3's R3 in the same
                ' group.
                .Letter = "T3"
                .Read_Only = False
                .SectionType = "E"
                .TabIndex = 42
                .Width = 112
            End With
            List.Add(Item)

            Item = New CLS_Template_Fields
            With Item
                .Coord_X = 300
                .Coord_Y = 185
                .Description = "concepto_4"
                .FieldName = "concepto_4"
                .FieldType = "COMBO"
                .Hide = False
                .Length = 70
                ' concepto_4 carries P4. concepto_7 later carries P7, and the groups in between
                ' leave concepto without a Letter.
                .Letter = "P4"
                .Read_Only = False
                .SectionType = "E"
                .TabIndex = 41
                .Width = 112
            End With
            List.Add(Item)

            Item = New CLS_Template_Fields
            With Item
                .Coord_X = 300
                .Coord_Y = 165
                .Description = "DESCRIPCION"
                .FieldName = "DESCRIPCION"
                .FieldType = "TEXT"
                .Hide = False
                .Length = 70
                .Letter = String.Empty
                .Read_Only = False
                .SectionType = "E"
                .TabIndex = 40
                .Width = 112
            End With
            List.Add(Item)


            Item = New CLS_Template_Fields
            With Item
                .Coord_X = 300
                .Coord_Y = 145
                .Description = "unidad_4"
                .FieldName = "unidad_4"
                .FieldType = "TEXT"
                .Hide = False
                .Length = 70
                .Letter = String.Empty
                .Read_Only = False
                .SectionType = "E"
                .TabIndex = 39
                .Width = 112
            End With
            List.Add(Item)

            Item = New CLS_Template_Fields
            With Item
                .Coord_X = 300
                .Coord_Y = 125
                .Description = "cantidad_4"
                .FieldName = "cantidad_4"
                ' cantidad_4 and the rest of group 4 below it are plain TEXT with empty Letter.
                ' This group holds no COMBO except concepto_4.
                .FieldType = "TEXT"
                .Hide = False
                .Length = 70
                .Letter = String.Empty
                .Read_Only = False
                .SectionType = "E"
                .TabIndex = 38
                .Width = 112
            End With
            List.Add(Item)

            Item = New CLS_Template_Fields
            With Item
                .Coord_X = 300
                .Coord_Y = 105
                .Description = "valor_4"
                .FieldName = "valor_4"
                .FieldType = "TEXT"
                .Hide = False
                .Length = 70
                .Letter = String.Empty
                .Read_Only = False
                .SectionType = "E"
                .TabIndex = 37
                .Width = 112
            End With
            List.Add(Item)

            Item = New CLS_Template_Fields
            With Item
                .Coord_X = 300
                .Coord_Y = 85
                .Description = "importe_4"
                .FieldName = "importe_4"
                .FieldType = "TEXT"
                .Hide = False
                .Length = 70
                .Letter = String.Empty
                .Read_Only = False
                .SectionType = "E"
                .TabIndex = 36
                .Width = 112
            End With
            List.Add(Item)

            Item = New CLS_Template_Fields
            With Item
                .Coord_X = 300
                ' concepto_5 starts the fifth group at Y 65. Only three rows (65, 45, 25) remain
                ' in this column, so the group cannot finish here.
                .Coord_Y = 65
                .Description = "concepto_5"
                .FieldName = "concepto_5"
                .FieldType = "TEXT"
                .Hide = False
                .Length = 70
                .Letter = String.Empty
                .Read_Only = False
                .SectionType = "E"
                .TabIndex = 35
                .Width = 112
            End With
            List.Add(Item)

            Item = New CLS_Template_Fields
            With Item
                .Coord_X = 300
                .Coord_Y = 45
                .Description = "DESCRIPCION_5"
                ' DESCRIPCION_5 carries a number suffix, unlike the four DESCRIPCION entries
                ' above. It is therefore the only entry with that exact name.
                .FieldName = "DESCRIPCION_5"
                .FieldType = "TEXT"
                .Hide = False
                .Length = 70
                .Letter = String.Empty
                .Read_Only = False
                .SectionType = "E"
                .TabIndex = 34
                .Width = 112
            End With
            List.Add(Item)

            Item = New CLS_Template_Fields
            With Item
                .Coord_X = 300
                ' unidad_5 takes the last first-column row, Y 25. That is the same Y as SERIE and
                ' the closing run of entries, but at X 300 rather than 5.
                .Coord_Y = 25
                .Description = "unidad_5"
                .FieldName = "unidad_5"
                .FieldType = "TEXT"
                .Hide = False
                .Length = 70
                .Letter = String.Empty
                .Read_Only = False
                .SectionType = "E"
                .TabIndex = 33
                .Width = 112
            End With
            List.Add(Item)

            Item = New CLS_Template_Fields
            With Item
                ' The second column starts here. Coord_X drops to 5, and Y restarts at 665 rather
                ' than 745. It again steps down by 20 per entry (665, 645, 625 and so on) until
                ' SERIE reaches 25, giving 32 rows for 33 entries through CIUDAD.
                .Coord_X = 5
                .Coord_Y = 665
                .Description = "cantidad_5"
                .FieldName = "cantidad_5"
                .FieldType = "TEXT"
                .Hide = False
                .Length = 70
                .Letter = String.Empty
                .Read_Only = False
                .SectionType = "E"
                .TabIndex = 32
                .Width = 112
            End With
            List.Add(Item)

            Item = New CLS_Template_Fields
            With Item
                .Coord_X = 5
                .Coord_Y = 645
                .Description = "valor_5"
                .FieldName = "valor_5"
                .FieldType = "TEXT"
                .Hide = False
                .Length = 70
                .Letter = String.Empty
                .Read_Only = False
                .SectionType = "E"
                .TabIndex = 31
                .Width = 112
            End With
            List.Add(Item)

            Item = New CLS_Template_Fields
            With Item
                .Coord_X = 5
                .Coord_Y = 625
                .Description = "IMPORTE_5"
                .FieldName = "IMPORTE_5"
                ' IMPORTE_5 is spelled in upper case, unlike importe_1 to importe_4 and importe_6.
                ' It is a COMBO with Letter U5.
                .FieldType = "COMBO"
                .Hide = False
                .Length = 70
                .Letter = "U5"
                .Read_Only = False
                .SectionType = "E"
                .TabIndex = 30
                .Width = 112
            End With
            List.Add(Item)

            Item = New CLS_Template_Fields
            With Item
                .Coord_X = 5
                .Coord_Y = 605
                .Description = "concepto_6"
                .FieldName = "concepto_6"
                .FieldType = "TEXT"
                .Hide = False
                .Length = 70
                .Letter = String.Empty
                .Read_Only = False
                .SectionType = "E"
                .TabIndex = 29
                .Width = 112
            End With
            List.Add(Item)

            Item = New CLS_Template_Fields
            With Item
                .Coord_X = 5
                .Coord_Y = 585
                .Description = "DESCRIPCION_6"
                .FieldName = "DESCRIPCION_6"
                .FieldType = "TEXT"
                .Hide = False
                .Length = 100
                ' DESCRIPCION_6 is the only block that does not assign Letter at all, so its
                ' Letter keeps the starting value of a new CLS_Template_Fields. It also allows 100
                ' where its neighbours allow 70.
                .Read_Only = False
                .SectionType = "E"
                .TabIndex = 28
                .Width = 112
            End With
            List.Add(Item)

            Item = New CLS_Template_Fields
            With Item
                .Coord_X = 5
                .Coord_Y = 565
                .Description = "unidad_6"
                .FieldName = "unidad_6"
                .FieldType = "TEXT"
                .Hide = False
                .Length = 70
                .Letter = String.Empty
                .Read_Only = False
                .SectionType = "E"
                .TabIndex = 27
                .Width = 112
            End With
            List.Add(Item)

            Item = New CLS_Template_Fields
            With Item
                .Coord_X = 5
                .Coord_Y = 545
                .Description = "cantidad_6"
                .FieldName = "cantidad_6"
                .FieldType = "TEXT"
                .Hide = False
                .Length = 70
                .Letter = String.Empty
                .Read_Only = False
                .SectionType = "E"
                .TabIndex = 26
                .Width = 112
            End With
            List.Add(Item)

            Item = New CLS_Template_Fields
            With Item
                .Coord_X = 5
                .Coord_Y = 525
                .Description = "valor_6"
                .FieldName = "valor_6"
                .FieldType = "TEXT"
                .Hide = False
                .Length = 70
                .Letter = String.Empty
                .Read_Only = False
                .SectionType = "E"
                .TabIndex = 25
                .Width = 112
            End With
            List.Add(Item)

            Item = New CLS_Template_Fields
            With Item
                .Coord_X = 5
                .Coord_Y = 505
                .Description = "importe_6"
                .FieldName = "importe_6"
                .FieldType = "COMBO"
                .Hide = False
                .Length = 70
                ' importe_6 is a COMBO with Letter T6, continuing the T, T3 pattern of importe_2
                ' and importe_3.
                .Letter = "T6"
                .Read_Only = False
                .SectionType = "E"
                .TabIndex = 24
                .Width = 112
            End With
            List.Add(Item)

            Item = New CLS_Template_Fields
            With Item
                .Coord_X = 5
                .Coord_Y = 485
                .Description = "concepto_7"
                .FieldName = "concepto_7"
                .FieldType = "COMBO"
                .Hide = False
                .Length = 70
                ' concepto_7, DESCRIPCION_1 and DESCRIPCION_3 all carry the same Letter, P7, on
                ' three consecutive rows (485, 465, 445).
                .Letter = "P7"
                .Read_Only = False
                .SectionType = "E"
                .TabIndex = 23
                .Width = 112
            End With
            List.Add(Item)

            Item = New CLS_Template_Fields
            With Item
                .Coord_X = 5
                .Coord_Y = 465
                .Description = "DESCRIPCION_1"
                .FieldName = "DESCRIPCION_1"
                ' DESCRIPCION_1 and DESCRIPCION_3 are COMBO entries in the second column. They are
                ' separate from the four unsuffixed DESCRIPCION entries and from DESCRIPCION_5 and
                ' DESCRIPCION_6.
                .FieldType = "COMBO"
                .Hide = False
                .Length = 70
                .Letter = "P7"
                .Read_Only = False
                .SectionType = "E"
                .TabIndex = 22
                .Width = 112
            End With
            List.Add(Item)

            Item = New CLS_Template_Fields
            With Item
                .Coord_X = 5
                .Coord_Y = 445
                .Description = "DESCRIPCION_3"
                .FieldName = "DESCRIPCION_3"
                .FieldType = "COMBO"
                .Hide = False
                .Length = 70
                .Letter = "P7"
                .Read_Only = False
                .SectionType = "E"
                .TabIndex = 21
                .Width = 112
            End With
            List.Add(Item)

            Item = New CLS_Template_Fields
            With Item
                .Coord_X = 5
                .Coord_Y = 425
                .Description = "unidad_7"
                .FieldName = "unidad_7"
                .FieldType = "COMBO"
                .Hide = False
                .Length = 70
                ' unidad_7 is the only unidad entry that is a COMBO, and it carries Letter E7.
                .Letter = "E7"
                .Read_Only = False
                .SectionType = "E"
                .TabIndex = 20
                .Width = 112
            End With
            List.Add(Item)

            Item = New CLS_Template_Fields
            With Item
                .Coord_X = 5
                .Coord_Y = 405
                .Description = "cantidad_7"
                .FieldName = "cantidad_7"
                .FieldType = "COMBO"
                .Hide = False
                .Length = 70
                .Letter = String.Empty
                .Read_Only = False
                .SectionType = "E"
                .TabIndex = 19
                .Width = 112
            End With
            List.Add(Item)

            Item = New CLS_Template_Fields
            With Item
                .Coord_X = 5
                .Coord_Y = 385
                ' delegacion_7 is added twice with the same name, description, type and length.
                ' The two copies sit one row apart (385 and 365) with TabIndex 18 and 17, and the
                ' method keeps both.
                .Description = "delegacion_7"
                .FieldName = "delegacion_7"
                .FieldType = "COMBO"
                .Hide = False
                .Length = 70
                .Letter = String.Empty
                .Read_Only = False
                .SectionType = "E"
                .TabIndex = 18
                .Width = 112
            End With
            List.Add(Item)

            Item = New CLS_Template_Fields
            With Item
                .Coord_X = 5
                .Coord_Y = 365
                .Description = "delegacion_7"
                .FieldName = "delegacion_7"
                .FieldType = "COMBO"
                .Hide = False
                .Length = 70
                .Letter = String.Empty
                .Read_Only = False
                .SectionType = "E"
                .TabIndex = 17
                .Width = 112
            End With
            List.Add(Item)

            Item = New CLS_Template_Fields
            With Item
                .Coord_X = 5
                .Coord_Y = 345
                .Description = "cantidad_8"
                .FieldName = "cantidad_8"
                .FieldType = "COMBO"
                .Hide = False
                .Length = 70
                .Letter = String.Empty
                .Read_Only = False
                .SectionType = "E"
                .TabIndex = 16
                .Width = 112
            End With
            List.Add(Item)

            Item = New CLS_Template_Fields
            With Item
                .Coord_X = 5
                .Coord_Y = 325
                .Description = "precio_8"
                .FieldName = "precio_8"
                ' precio_8 and cantidad_8 are COMBO entries with empty Letter, continuing the
                ' downward tab order at 15 and 16.
                .FieldType = "COMBO"
                .Hide = False
                .Length = 70
                .Letter = String.Empty
                .Read_Only = False
                .SectionType = "E"
                .TabIndex = 15
                .Width = 112
            End With
            List.Add(Item)

            Item = New CLS_Template_Fields
            With Item
                .Coord_X = 5
                .Coord_Y = 305
                .Description = "nombre_6"
                .FieldName = "nombre_6"
                .FieldType = "TEXT"
                .Hide = False
                .Length = 70
                .Letter = String.Empty
                .Read_Only = False
                .SectionType = "E"
                .TabIndex = 14
                .Width = 112
            End With
            List.Add(Item)

            Item = New CLS_Template_Fields
            With Item
                .Coord_X = 5
                .Coord_Y = 285
                .Description = "correo"
                .FieldName = "correo"
                .FieldType = "TEXT"
                .Hide = False
                .Length = 70
                ' correo is the only entry that sets IsEmail. The separate email entry further
                ' down does not set it.
                .IsEmail = True
                .Letter = String.Empty
                .Read_Only = False
                .SectionType = "E"
                .TabIndex = 13
                .Width = 112
            End With
            List.Add(Item)

            Item = New CLS_Template_Fields
            With Item
                .Coord_X = 5
                .Coord_Y = 265
                .Description = "fechaentrega_1"
                .FieldName = "fechaentrega_1"
                .FieldType = "COMBO"
                .Hide = False
                .Length = 70
                ' fechaentrega_1 carries U and fechaentrega_2 carries N. Both share TabIndex 12,
                ' though they are on rows 265 and 245.
                .Letter = "U"
                .Read_Only = False
                .SectionType = "E"
                .TabIndex = 12
                .Width = 112
            End With
            List.Add(Item)

            Item = New CLS_Template_Fields
            With Item
                .Coord_X = 5
                .Coord_Y = 245
                .Description = "fechaentrega_2"
                .FieldName = "fechaentrega_2"
                .FieldType = "COMBO"
                .Hide = False
                .Length = 70
                .Letter = "N"
                .Read_Only = False
                .SectionType = "E"
                .TabIndex = 12
                .Width = 112
            End With
            List.Add(Item)

            Item = New CLS_Template_Fields
            With Item
                .Coord_X = 5
                .Coord_Y = 225
                .Description = "limite_credito"
                .FieldName = "limite_credito"
                .FieldType = "COMBO"
                .Hide = False
                .Length = 70
                ' limite_credito is a COMBO with Letter B, on row 225 with TabIndex 11.
                .Letter = "B"
                .Read_Only = False
                .SectionType = "E"
                .TabIndex = 11
                .Width = 112
            End With
            List.Add(Item)

            Item = New CLS_Template_Fields
            With Item
                .Coord_X = 5
                .Coord_Y = 205
                .Description = "CLABE"
                .FieldName = "CLABE"
                ' CLABE and RFC are plain TEXT entries with Length 70. Nothing in the list applies
                ' a format rule to them beyond that length.
                .FieldType = "TEXT"
                .Hide = False
                .Length = 70
                .Letter = String.Empty
                .Read_Only = False
                .SectionType = "E"
                .TabIndex = 10
                .Width = 112
            End With
            List.Add(Item)

            Item = New CLS_Template_Fields
            With Item
                .Coord_X = 5
                .Coord_Y = 185
                .Description = "RFC"
                .FieldName = "RFC"
                .FieldType = "TEXT"
                .Hide = False
                .Length = 70
                .Letter = String.Empty
                .Read_Only = False
                .SectionType = "E"
                .TabIndex = 9
                .Width = 112
            End With
            List.Add(Item)

            Item = New CLS_Template_Fields
            With Item
                .Coord_X = 5
                .Coord_Y = 165
                .Description = "email"
                .FieldName = "email"
                .FieldType = "TEXT"
                .Hide = False
                ' email allows 100, while most second-column entries allow 70, and it does not set
                ' IsEmail.
                .Length = 100
                .Letter = String.Empty
                .Read_Only = False
                .SectionType = "E"
                .TabIndex = 8
                .Width = 112
            End With
            List.Add(Item)

            Item = New CLS_Template_Fields
            With Item
                .Coord_X = 5
                .Coord_Y = 145
                .Description = "notas"
                .FieldName = "notas"
                .FieldType = "TEXT"
                .Hide = False
                .Length = 70
                .Letter = String.Empty
                .Read_Only = False
                .SectionType = "E"
                .TabIndex = 7
                .Width = 112
            End With
            List.Add(Item)

            Item = New CLS_Template_Fields
            With Item
                .Coord_X = 5
                .Coord_Y = 125
                .Description = "numero_int"
                .FieldName = "numero_int"
                .FieldType = "TEXT"
                .Hide = False
                .Length = 70
                .Letter = String.Empty
                .Read_Only = False
                .SectionType = "E"
                .TabIndex = 6
                .Width = 112
            End With
            List.Add(Item)

            Item = New CLS_Template_Fields
            With Item
                .Coord_X = 5
                .Coord_Y = 105
                .Description = "numero_ext"
                .FieldName = "numero_ext"
                .FieldType = "TEXT"
                .Hide = False
                .Length = 70
                .Letter = String.Empty
                .Read_Only = False
                .SectionType = "E"
                .TabIndex = 5
                .Width = 112
            End With
            List.Add(Item)

            Item = New CLS_Template_Fields
            With Item
                .Coord_X = 5
                .Coord_Y = 85
                .Description = "nombre_3"
                .FieldName = "nombre_3"
                .FieldType = "TEXT"
                .Hide = False
                .Length = 70
                .Letter = String.Empty
                .Read_Only = False
                .SectionType = "E"
                .TabIndex = 4
                .Width = 112
            End With
            List.Add(Item)


            Item = New CLS_Template_Fields
            With Item
                .Coord_X = 5
                .Coord_Y = 65
                .Description = "cp"
                .FieldName = "cp"
                .FieldType = "TEXT"
                .Hide = False
                .Length = 70
                .Letter = String.Empty
                .Read_Only = False
                .SectionType = "E"
                .TabIndex = 3
                .Width = 112
            End With
            List.Add(Item)

            Item = New CLS_Template_Fields
            With Item
                .Coord_X = 5
                .Coord_Y = 45
                .Description = "no_cliente"
                ' no_cliente and CIUDAD share both position (5, 45) and TabIndex 2. They are the
                ' only pair in the second column that does so before the closing run.
                .FieldName = "no_cliente"
                .FieldType = "TEXT"
                .Hide = False
                .Length = 70
                .Letter = String.Empty
                .Read_Only = False
                .SectionType = "E"
                .TabIndex = 2
                .Width = 112
            End With
            List.Add(Item)

            Item = New CLS_Template_Fields
            With Item
                .Coord_X = 5
                .Coord_Y = 45
                .Description = "CIUDAD"
                .FieldName = "CIUDAD"
                .FieldType = "TEXT"
                .Hide = False
                .Length = 70
                .Letter = String.Empty
                .Read_Only = False
                .SectionType = "E"
                .TabIndex = 2
                .Width = 112
            End With
            List.Add(Item)

            Item = New CLS_Template_Fields
            With Item
                .Coord_X = 5
                .Coord_Y = 25
                ' SERIE ends the second column at Y 25 with TabIndex 1. Every entry after it
                ' reuses exactly X 5, Y 25 and TabIndex 1. From here on, position and tab index no
                ' longer tell entries apart; only their place in the order of List.Add calls does.
                .Description = "SERIE"
                .FieldName = "SERIE"
                .FieldType = "TEXT"
                .Hide = False
                .Length = 70
                .Letter = String.Empty
                .Read_Only = False
                .SectionType = "E"
                .TabIndex = 1
                .Width = 112
            End With
            List.Add(Item)

            Item = New CLS_Template_Fields
            With Item
                .Coord_X = 5
                .Coord_Y = 25
                .Description = "NO_CADENA"
                .FieldName = "NO_CADENA"
                ' NO_CADENA is the first LABEL entry. The LABEL entries are NO_CADENA,
                ' ERROR_CAPTURA, PROVEEDOR, RESOLUCION, ESTATUS, CONCEPTO_1 and CONCEPTO_2, and
                ' each of them has Read_Only False and a Length of 50.
                .FieldType = "LABEL"
                .Hide = False
                .Length = 50
                .Letter = String.Empty
                .Read_Only = False
                .SectionType = "E"
                .TabIndex = 1
                .Width = 112
            End With
            List.Add(Item)

            Item = New CLS_Template_Fields
            With Item
                .Coord_X = 5
                .Coord_Y = 25
                .Description = "ERROR_CAPTURA"
                .FieldName = "ERROR_CAPTURA"
                .FieldType = "LABEL"
                .Hide = False
                .Length = 50
                .Letter = String.Empty
                .Read_Only = False
                .SectionType = "E"
                .TabIndex = 1
                .Width = 112
            End With
            List.Add(Item)

            Item = New CLS_Template_Fields
            With Item
                .Coord_X = 5
                .Coord_Y = 25
                .Description = "ID_LOTE"
                .FieldName = "ID_LOTE"
                .FieldType = "TEXT"
                .Hide = False
                ' ID_LOTE is TEXT with Length 500, ten times the 50 used by the other entries in
                ' this closing run.
                .Length = 500
                .Letter = String.Empty
                .Read_Only = False
                .SectionType = "E"
                .TabIndex = 1
                .Width = 112
            End With
            List.Add(Item)
            Item = New CLS_Template_Fields
            With Item
                .Coord_X = 5
                .Coord_Y = 25
                .Description = "FOLIO"
                .FieldName = "FOLIO"
                .FieldType = "COMBO"
                .Hide = False
                .Length = 50
                ' FOLIO is a COMBO with Letter D, the only entry that uses D.
                .Letter = "D"
                .Read_Only = False
                .SectionType = "E"
                .TabIndex = 1
                .Width = 112
            End With
            List.Add(Item)
            Item = New CLS_Template_Fields
            With Item
                .Coord_X = 5
                .Coord_Y = 25
                .Description = "PROVEEDOR"
                .FieldName = "PROVEEDOR"
                .FieldType = "LABEL"
                .Hide = False
                .Length = 50
                .Letter = String.Empty
                .Read_Only = False
                .SectionType = "E"
                .TabIndex = 1
                .Width = 112
            End With
            List.Add(Item)
            Item = New CLS_Template_Fields
            With Item
                .Coord_X = 5
                .Coord_Y = 25
                .Description = "RESOLUCION"
                .FieldName = "RESOLUCION"
                .FieldType = "LABEL"
                .Hide = False
                .Length = 50
                .Letter = String.Empty
                .Read_Only = False
                .SectionType = "E"
                .TabIndex = 1
                .Width = 112
            End With
            List.Add(Item)

            Item = New CLS_Template_Fields
            With Item
                .Coord_X = 5
                .Coord_Y = 25
                .Description = "ESTATUS"
                .FieldName = "ESTATUS"
                .FieldType = "LABEL"
                .Hide = False
                .Length = 50
                .Letter = String.Empty
                .Read_Only = False
                .SectionType = "E"
                .TabIndex = 1
                .Width = 112
            End With
            List.Add(Item)

            Item = New CLS_Template_Fields
            With Item
                .Coord_X = 5
                .Coord_Y = 25
                .Description = "CELULAR"
                .FieldName = "CELULAR"
                .FieldType = "COMBO"
                .Hide = False
                .Length = 50
                ' CELULAR, TELEFONO1 and FAX carry L4, L1 and L2, while MONEDA later carries plain
                ' L. TELEFONO2 breaks the L pattern and carries E.
                .Letter = "L4"
                .Read_Only = False
                .SectionType = "E"
                .TabIndex = 1
                .Width = 112
            End With
            List.Add(Item)

            Item = New CLS_Template_Fields
            With Item
                .Coord_X = 5
                .Coord_Y = 25
                .Description = "TELEFONO2"
                .FieldName = "TELEFONO2"
                .FieldType = "COMBO"
                .Hide = False
                .Length = 50
                .Letter = "E"
                .Read_Only = False
                .SectionType = "E"
                .TabIndex = 1
                .Width = 112
            End With
            List.Add(Item)

            Item = New CLS_Template_Fields
            With Item
                .Coord_X = 5
                .Coord_Y = 25
                .Description = "TELEFONO1"
                .FieldName = "TELEFONO1"
                .FieldType = "COMBO"
                .Hide = False
                .Length = 50
                .Letter = "L1"
                .Read_Only = False
                .SectionType = "E"
                .TabIndex = 1
                .Width = 112
            End With
            List.Add(Item)
            Item = New CLS_Template_Fields
            With Item
                .Coord_X = 5
                .Coord_Y = 25
                .Description = "FAX"
                .FieldName = "FAX"
                .FieldType = "COMBO"
                .Hide = False
                .Length = 50
                .Letter = "L2"
                .Read_Only = False
                .SectionType = "E"
                .TabIndex = 1
                .Width = 112
            End With
            List.Add(Item)

            Item = New CLS_Template_Fields
            With Item
                .Coord_X = 5
                .Coord_Y = 25
                .Description = "CONTACTO"
                .FieldName = "CONTACTO"
                .FieldType = "COMBO"
                .Hide = False
                .Length = 50
                .Letter = "S"
                .Read_Only = False
                .SectionType = "E"
                .TabIndex = 1
                .Width = 112
            End With
            List.Add(Item)

            Item = New CLS_Template_Fields
            With Item
                .Coord_X = 5
                .Coord_Y = 25
                .Description = "NOMBRE"
                .FieldName = "NOMBRE"
                .FieldType = "COMBO"
                .Hide = False
                .Length = 50
                ' NOMBRE is a COMBO with Letter H. The second column's nombre_6 and nombre_3 are
                ' separate TEXT entries with no Letter.
                .Letter = "H"
                .Read_Only = False
                .SectionType = "E"
                .TabIndex = 1
                .Width = 112
            End With
            List.Add(Item)
            Item = New CLS_Template_Fields
            With Item
                .Coord_X = 5
                .Coord_Y = 25
                .Description = "PERIODO"
                .FieldName = "PERIODO"
                .FieldType = "COMBO"
                .Hide = False
                .Length = 50
                ' PERIODO is the only COMBO in the closing run that has no Letter code.
                .Letter = ""
                .Read_Only = False
                .SectionType = "E"
                .TabIndex = 1
                .Width = 112
            End With
            List.Add(Item)

            Item = New CLS_Template_Fields
            With Item
                .Coord_X = 5
                .Coord_Y = 25
                .Description = "CONCEPTO"
                .FieldName = "CONCEPTO"
                .FieldType = "COMBO"
                .Hide = False
                .Length = 50
                .Letter = "A"
                .Read_Only = False
                .SectionType = "E"
                .TabIndex = 1
                .Width = 112
            End With
            List.Add(Item)

            Item = New CLS_Template_Fields
            With Item
                .Coord_X = 5
                .Coord_Y = 25
                .Description = "CK_USO_PAQUETERIA"
                .FieldName = "CK_USO_PAQUETERIA"
                .FieldType = "COMBO"
                .Hide = False
                .Length = 50
                ' CK_USO_PAQUETERIA is a COMBO like its neighbours, with Letter M.
                .Letter = "M"
                .Read_Only = False
                .SectionType = "E"
                .TabIndex = 1
                .Width = 112
            End With
            List.Add(Item)
            Item = New CLS_Template_Fields
            With Item
                .Coord_X = 5
                .Coord_Y = 25
                .Description = "FECHA_CORTE"
                .FieldName = "FECHA_CORTE"
                .FieldType = "COMBO"
                .Hide = False
                .Length = 50
                .Letter = "J"
                .Read_Only = False
                .SectionType = "E"
                .TabIndex = 1
                .Width = 112
            End With
            List.Add(Item)

            Item = New CLS_Template_Fields
            With Item
                .Coord_X = 5
                .Coord_Y = 25
                ' VALOR is a distinct entry from valor_1 to valor_6, since their names differ in
                ' case and suffix. It carries Letter N, shared with fechaentrega_2.
                .Description = "VALOR"
                .FieldName = "VALOR"
                .FieldType = "COMBO"
                .Hide = False
                .Length = 50
                .Letter = "N"
                .Read_Only = False
                .SectionType = "E"
                .TabIndex = 1
                .Width = 112
            End With
            List.Add(Item)

            Item = New CLS_Template_Fields
            With Item
                .Coord_X = 5
                .Coord_Y = 25
                .Description = "SUCURSAL"
                .FieldName = "SUCURSAL"
                .FieldType = "COMBO"
                .Hide = False
                .Length = 50
                ' SUCURSAL, NO_LIQUIDACION and NO_CUENTA_INT all carry Letter G.
                .Letter = "G"
                .Read_Only = False
                .SectionType = "E"
                .TabIndex = 1
                .Width = 112
            End With
            List.Add(Item)

            Item = New CLS_Template_Fields
            With Item
                .Coord_X = 5
                .Coord_Y = 25
                .Description = "DESCUENTO"
                .FieldName = "DESCUENTO"
                .FieldType = "COMBO"
                .Hide = False
                .Length = 50
                ' DESCUENTO and NO_HOJA both carry Letter W.
                .Letter = "W"
                .Read_Only = False
                .SectionType = "E"
                .TabIndex = 1
                .Width = 112
            End With
            List.Add(Item)
            Item = New CLS_Template_Fields
            With Item
                .Coord_X = 5
                .Coord_Y = 25
                ' CONCEPTO_1 differs from the concepto_1 entry in the first column only by letter
                ' case. Whether the two are treated as one field depends on how FieldName is
                ' compared by whatever reads the list.
                .Description = "CONCEPTO_1"
                .FieldName = "CONCEPTO_1"
                .FieldType = "LABEL"
                .Hide = False
                .Length = 50
                .Letter = String.Empty
                .Read_Only = False
                .SectionType = "E"
                .TabIndex = 1
                .Width = 112
            End With
            List.Add(Item)

            Item = New CLS_Template_Fields
            With Item
                .Coord_X = 5
                .Coord_Y = 25
                .Description = "CONCEPTO_2"
                .FieldName = "CONCEPTO_2"
                .FieldType = "LABEL"
                .Hide = False
                .Length = 50
                .Letter = String.Empty
                .Read_Only = False
                .SectionType = "E"
                .TabIndex = 1
                .Width = 112
            End With
            List.Add(Item)

            Item = New CLS_Template_Fields
            With Item
                .Coord_X = 5
                .Coord_Y = 25
                .Description = "OBSERVACIONES_1"
                .FieldName = "OBSERVACIONES_1"
                .FieldType = "TEXT"
                .Hide = False
                ' OBSERVACIONES_1 is TEXT with Length 500, matching ID_LOTE as the second-largest
                ' length in the list.
                .Length = 500
                .Letter = String.Empty
                .Read_Only = False
                .SectionType = "E"
                .TabIndex = 1
                .Width = 112
            End With
            List.Add(Item)
            Item = New CLS_Template_Fields
            With Item
                .Coord_X = 5
                .Coord_Y = 25
                .Description = "NO_LIQUIDACION"
                .FieldName = "NO_LIQUIDACION"
                .FieldType = "COMBO"
                .Hide = False
                .Length = 50
                .Letter = "G"
                .Read_Only = False
                .SectionType = "E"
                .TabIndex = 1
                .Width = 112
            End With
            List.Add(Item)
            Item = New CLS_Template_Fields
            With Item
                .Coord_X = 5
                .Coord_Y = 25
                .Description = "BASE"
                .FieldName = "BASE"
                .FieldType = "COMBO"
                .Hide = False
                .Length = 50
                ' BASE carries Letter C, the only entry that uses C.
                .Letter = "C"
                .Read_Only = False
                .SectionType = "E"
                .TabIndex = 1
                .Width = 112
            End With
            List.Add(Item)
            Item = New CLS_Template_Fields
            With Item
                .Coord_X = 5
                .Coord_Y = 25
                .Description = "NO_HOJA"
                .FieldName = "NO_HOJA"
                .FieldType = "COMBO"
                .Hide = False
                .Length = 50
                .Letter = "W"
                .Read_Only = False
                .SectionType = "E"
                .TabIndex = 1
                .Width = 112
            End With
            List.Add(Item)
            Item = New CLS_Template_Fields
            With Item
                .Coord_X = 5
                .Coord_Y = 25
                .Description = "MONEDA"
                .FieldName = "MONEDA"
                .FieldType = "COMBO"
                .Hide = False
                .Length = 50
                .Letter = "L"
                .Read_Only = False
                .SectionType = "E"
                .TabIndex = 1
                .Width = 112
            End With
            List.Add(Item)
            Item = New CLS_Template_Fields
            With Item
                .Coord_X = 5
                .Coord_Y = 25
                .Description = "NO_CUENTA_INT"
                .FieldName = "NO_CUENTA_INT"
                .FieldType = "COMBO"
                .Hide = False
                .Length = 50
                .Letter = "G"
                .Read_Only = False
                .SectionType = "E"
                .TabIndex = 1
                .Width = 112
            End With
            List.Add(Item)
            Item = New CLS_Template_Fields
            With Item
                .Coord_X = 5
                .Coord_Y = 25
                .Description = "NO_PEDIMENTO"
                .FieldName = "NO_PEDIMENTO"
                .FieldType = "COMBO"
                .Hide = False
                .Length = 50
                .Letter = "I"
                .Read_Only = False
                .SectionType = "E"
                .TabIndex = 1
                .Width = 112
            End With
            List.Add(Item)
            Item = New CLS_Template_Fields
            With Item
                .Coord_X = 5
                .Coord_Y = 25
                .Description = "CUENTA"
                .FieldName = "CUENTA"
                .FieldType = "COMBO"
                .Hide = False
                .Length = 50
                .Letter = "F"
                .Read_Only = False
                .SectionType = "E"
                .TabIndex = 1
                .Width = 112
            End With
            List.Add(Item)
            ' Return is the last statement inside the Try, so a caller only ever receives the list
            ' after all 104 entries are added. Any earlier failure leaves through the Catch
            ' instead.
            Return List
        Catch ex As Exception
            ' Rethrowing as New Exception(ex.Message) keeps only the message text. Callers see
            ' System.Exception rather than the original exception type, and the original exception
            ' is not attached as InnerException, so its stack trace does not travel with the new
            ' one.
            Throw New Exception(ex.Message)
        End Try
    End Function

End Class
End Namespace
