' Builds the book definition named "Polizas" from a fixed, hard-coded list of template fields,
' with no database or file lookup in the code shown. GetTemplateFieldCollection creates one
' CLS_Template_Fields per column, fills every layout property from literals and adds it to a new
' CLS_Template_Field_Collection in a fixed order. GetBookStructure wraps that collection in a
' CLS_Template, pairs it with a CLS_BookInfo and hands both to the CLS_BookStructure constructor
' with the caller's assembly name. Both methods are Overridable and the second calls the first
' through Me, so a derived class can change the field list without touching how the structure is
' assembled. Neither method keeps state between calls; each call builds new objects.
Imports System.Data.SqlClient
Imports LORVAVEX.Minetra.Satelites.FacturaK.Business
Imports LORVAVEX.MINETRA.Satelites
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects

Namespace Business
Partial Public Class CLS_PolizasBAL


#Region "Métodos de Libros"

    ''' <summary>
    ''' Returns a newly built collection on every call, so a caller may change the result without
    ''' affecting later calls. There are 51 entries, added in the order written; callers see them in
    ''' that order unless CLS_Template_Field_Collection itself reorders them. Every entry sets the
    ''' same thirteen properties. Only FieldName, Description, FieldType, position, Length, Width,
    ''' Hide, Letter and TabIndex vary. Description always repeats FieldName.
    ''' </summary>
    Public Overridable Function GetTemplateFieldCollection() As CLS_Template_Field_Collection

        ' Everything up to the final assignment runs inside this Try, so any failure while setting
        ' a property or adding an entry stops the build and goes to the Catch below.
        Try

            ' Holds the result. It is returned only after the last Add succeeds, so a caller never
            ' receives a partly filled collection.
            Dim pTemplateFields As New CLS_Template_Field_Collection
            Dim ObjTemplateField As New CLS_Template_Fields

            ' Each block starts by pointing the variable at a fresh instance. This keeps later
            ' property writes from reaching an entry that was already added. Blocks can be
            ' reordered, removed or copied as whole units, as long as this New stays at the head
            ' of each one.
            ObjTemplateField = New CLS_Template_Fields()
            ' Positions are integer pairs. Visible entries use X = 0 for the left column and X =
            ' 305 or 306 for the right column. This hidden first entry sits at (5, 5).
            ObjTemplateField.Coord_X = 5
            ObjTemplateField.Coord_Y = 5
            ObjTemplateField.Description = "EFACID"
            ObjTemplateField.FieldName = "EFACID"
            ' FieldType is a .NET type name held as a string, not a Type object. It must stay
            ' spelled exactly like "System.Decimal", because the string is passed through
            ' unchecked.
            ObjTemplateField.FieldType = "System.Decimal"
            ' Hidden entries still take part in the layout. This one has coordinates, a width and
            ' a TabIndex like any visible field.
            ObjTemplateField.Hide = True
            ObjTemplateField.Length = 100
            ' Only six entries set Letter to a non-empty value: EFACID, Serie, PolNum, Prima and
            ' EfectoOriginal, from "A" to "K". Every other entry sets String.Empty explicitly
            ' rather than leaving the property unset.
            ObjTemplateField.Letter = "A"
            ' Read_Only is False on every entry in this list.
            ObjTemplateField.Read_Only = False
            ' SectionType is a Char literal (the c suffix). Every entry in this method uses "E"c,
            ' so all 51 fields belong to the same section.
            ObjTemplateField.SectionType = "E"c
            ' TabIndex values are not unique in this list. For example, EFACID and uuid both use
            ' 1, and about a dozen hidden entries share 15 or 16. Where indexes tie, only the
            ' order of the Add calls tells the entries apart.
            ObjTemplateField.TabIndex = 1
            ObjTemplateField.Width = 112
            ' The order of Add calls is the only ordering this method gives the collection.
            pTemplateFields.Add(ObjTemplateField)

            ' Matches EFACID in position (5, 5), TabIndex 1, width 112 and Hide = True. It differs
            ' in being a String of Length 255 with an empty Letter.
            ObjTemplateField = New CLS_Template_Fields()
            ObjTemplateField.Coord_X = 5
            ObjTemplateField.Coord_Y = 5
            ObjTemplateField.Description = "uuid"
            ObjTemplateField.FieldName = "uuid"
            ObjTemplateField.FieldType = "System.String"
            ObjTemplateField.Hide = True
            ObjTemplateField.Length = 255
            ObjTemplateField.Letter = String.Empty
            ObjTemplateField.Read_Only = False
            ObjTemplateField.SectionType = "E"c
            ObjTemplateField.TabIndex = 1
            ObjTemplateField.Width = 112
            pTemplateFields.Add(ObjTemplateField)

            ' First visible entry and the only visible DateTime. It sits at the top of the right
            ' column at (305, 23) with TabIndex 2.
            ObjTemplateField = New CLS_Template_Fields()
            ObjTemplateField.Coord_X = 305
            ObjTemplateField.Coord_Y = 23
            ObjTemplateField.Description = "Fecha"
            ObjTemplateField.FieldName = "Fecha"
            ObjTemplateField.FieldType = "System.DateTime"
            ObjTemplateField.Hide = False
            ObjTemplateField.Length = 100
            ObjTemplateField.Letter = String.Empty
            ObjTemplateField.Read_Only = False
            ObjTemplateField.SectionType = "E"c
            ObjTemplateField.TabIndex = 2
            ObjTemplateField.Width = 112
            pTemplateFields.Add(ObjTemplateField)

            ' Starts the left column at X = 0. Its Y of 95 puts it below Cliente (25), Nombre (47)
            ' and RFC (71), although its TabIndex of 3 is lower than theirs. Screen order and tab
            ' order are therefore set independently.
            ObjTemplateField = New CLS_Template_Fields()
            ObjTemplateField.Coord_X = 0
            ObjTemplateField.Coord_Y = 95
            ObjTemplateField.Description = "Referencia"
            ObjTemplateField.FieldName = "Referencia"
            ObjTemplateField.FieldType = "System.String"
            ObjTemplateField.Hide = False
            ObjTemplateField.Length = 100
            ObjTemplateField.Letter = String.Empty
            ObjTemplateField.Read_Only = False
            ObjTemplateField.SectionType = "E"c
            ObjTemplateField.TabIndex = 3
            ObjTemplateField.Width = 112
            pTemplateFields.Add(ObjTemplateField)

            ' Hidden Decimal at (5, 65) with Letter "D". Like EFACID, it uses X = 5 rather than
            ' the visible column values of 0 or 305/306.
            ObjTemplateField = New CLS_Template_Fields()
            ObjTemplateField.Coord_X = 5
            ObjTemplateField.Coord_Y = 65
            ObjTemplateField.Description = "Serie"
            ObjTemplateField.FieldName = "Serie"
            ObjTemplateField.FieldType = "System.Decimal"
            ObjTemplateField.Hide = True
            ObjTemplateField.Length = 100
            ObjTemplateField.Letter = "D"
            ObjTemplateField.Read_Only = False
            ObjTemplateField.SectionType = "E"c
            ObjTemplateField.TabIndex = 4
            ObjTemplateField.Width = 112
            pTemplateFields.Add(ObjTemplateField)

            ' Visible right-column Decimal at (306, 118). In the right column, Y runs Fecha 23,
            ' Prima 95, PolNum 118, EfectoOriginal 141 and Concepto/Origen 300. Its TabIndex of 5
            ' is still lower than Prima's 13, even though Prima sits above it.
            ObjTemplateField = New CLS_Template_Fields()
            ObjTemplateField.Coord_X = 306
            ObjTemplateField.Coord_Y = 118
            ObjTemplateField.Description = "PolNum"
            ObjTemplateField.FieldName = "PolNum"
            ObjTemplateField.FieldType = "System.Decimal"
            ObjTemplateField.Hide = False
            ObjTemplateField.Length = 100
            ObjTemplateField.Letter = "I"
            ObjTemplateField.Read_Only = False
            ObjTemplateField.SectionType = "E"c
            ObjTemplateField.TabIndex = 5
            ObjTemplateField.Width = 112
            pTemplateFields.Add(ObjTemplateField)

            ' Top of the left column at (0, 25). In this list Y = 25 is the smallest Y of any
            ' visible field.
            ObjTemplateField = New CLS_Template_Fields()
            ObjTemplateField.Coord_X = 0
            ObjTemplateField.Coord_Y = 25
            ObjTemplateField.Description = "Cliente"
            ObjTemplateField.FieldName = "Cliente"
            ObjTemplateField.FieldType = "System.String"
            ObjTemplateField.Hide = False
            ObjTemplateField.Length = 100
            ObjTemplateField.Letter = String.Empty
            ObjTemplateField.Read_Only = False
            ObjTemplateField.SectionType = "E"c
            ObjTemplateField.TabIndex = 6
            ObjTemplateField.Width = 112
            pTemplateFields.Add(ObjTemplateField)

            ' Wider than the default 112 (250), with Length 255. It shares the exact position
            ' (305, 300), Length and Width with Origen, which follows; only TabIndex 7 versus 8
            ' separates them.
            ObjTemplateField = New CLS_Template_Fields()
            ObjTemplateField.Coord_X = 305
            ObjTemplateField.Coord_Y = 300
            ObjTemplateField.Description = "Concepto"
            ObjTemplateField.FieldName = "Concepto"
            ObjTemplateField.FieldType = "System.String"
            ObjTemplateField.Hide = False
            ObjTemplateField.Length = 255
            ObjTemplateField.Letter = String.Empty
            ObjTemplateField.Read_Only = False
            ObjTemplateField.SectionType = "E"c
            ObjTemplateField.TabIndex = 7
            ObjTemplateField.Width = 250
            pTemplateFields.Add(ObjTemplateField)

            ' Same geometry as Concepto. If either coordinate is changed, check the other, because
            ' the two occupy the same rectangle.
            ObjTemplateField = New CLS_Template_Fields()
            ObjTemplateField.Coord_X = 305
            ObjTemplateField.Coord_Y = 300
            ObjTemplateField.Description = "Origen"
            ObjTemplateField.FieldName = "Origen"
            ObjTemplateField.FieldType = "System.String"
            ObjTemplateField.Hide = False
            ObjTemplateField.Length = 255
            ObjTemplateField.Letter = String.Empty
            ObjTemplateField.Read_Only = False
            ObjTemplateField.SectionType = "E"c
            ObjTemplateField.TabIndex = 8
            ObjTemplateField.Width = 250
            pTemplateFields.Add(ObjTemplateField)

            ' Left column at Y = 47, between Cliente (25) and RFC (71). It uses Width 170 and
            ' Length 300, the same sizes as RFC, which follows.
            ObjTemplateField = New CLS_Template_Fields()
            ObjTemplateField.Coord_X = 0
            ObjTemplateField.Coord_Y = 47
            ObjTemplateField.Description = "Nombre"
            ObjTemplateField.FieldName = "Nombre"
            ObjTemplateField.FieldType = "System.String"
            ObjTemplateField.Hide = False
            ObjTemplateField.Length = 300
            ObjTemplateField.Letter = String.Empty
            ObjTemplateField.Read_Only = False
            ObjTemplateField.SectionType = "E"c
            ObjTemplateField.TabIndex = 9
            ObjTemplateField.Width = 170
            pTemplateFields.Add(ObjTemplateField)

            ' Left-column String at (0, 71) with TabIndex 10. Another entry later in the list uses
            ' the same FieldName with different type and visibility, so code that looks fields up
            ' by name should be checked against both.
            ObjTemplateField = New CLS_Template_Fields()
            ObjTemplateField.Coord_X = 0
            ObjTemplateField.Coord_Y = 71
            ObjTemplateField.Description = "RFC"
            ObjTemplateField.FieldName = "RFC"
            ObjTemplateField.FieldType = "System.String"
            ObjTemplateField.Hide = False
            ObjTemplateField.Length = 300
            ObjTemplateField.Letter = String.Empty
            ObjTemplateField.Read_Only = False
            ObjTemplateField.SectionType = "E"c
            ObjTemplateField.TabIndex = 10
            ObjTemplateField.Width = 170
            pTemplateFields.Add(ObjTemplateField)

            ' TabIndex moves from 10 to 12 here; no entry in this list takes 11. Position (0, 117)
            ' places it right below Referencia (95).
            ObjTemplateField = New CLS_Template_Fields()
            ObjTemplateField.Coord_X = 0
            ObjTemplateField.Coord_Y = 117
            ObjTemplateField.Description = "Moneda"
            ObjTemplateField.FieldName = "Moneda"
            ObjTemplateField.FieldType = "System.String"
            ObjTemplateField.Hide = False
            ObjTemplateField.Length = 100
            ObjTemplateField.Letter = String.Empty
            ObjTemplateField.Read_Only = False
            ObjTemplateField.SectionType = "E"c
            ObjTemplateField.TabIndex = 12
            ObjTemplateField.Width = 112
            pTemplateFields.Add(ObjTemplateField)

            ' Right-column Decimal at (306, 95) with Letter "J". Its Y equals Referencia's, so the
            ' two sit side by side across the columns.
            ObjTemplateField = New CLS_Template_Fields()
            ObjTemplateField.Coord_X = 306
            ObjTemplateField.Coord_Y = 95
            ObjTemplateField.Description = "Prima"
            ObjTemplateField.FieldName = "Prima"
            ObjTemplateField.FieldType = "System.Decimal"
            ObjTemplateField.Hide = False
            ObjTemplateField.Length = 100
            ObjTemplateField.Letter = "J"
            ObjTemplateField.Read_Only = False
            ObjTemplateField.SectionType = "E"c
            ObjTemplateField.TabIndex = 13
            ObjTemplateField.Width = 112
            pTemplateFields.Add(ObjTemplateField)

            ' Right-column Decimal at (306, 141) with Letter "K", the last entry that sets a
            ' Letter. It is 23 units below PolNum (118), the same gap as between Prima (95) and
            ' PolNum.
            ObjTemplateField = New CLS_Template_Fields()
            ObjTemplateField.Coord_X = 306
            ObjTemplateField.Coord_Y = 141
            ObjTemplateField.Description = "EfectoOriginal"
            ObjTemplateField.FieldName = "EfectoOriginal"
            ObjTemplateField.FieldType = "System.Decimal"
            ObjTemplateField.Hide = False
            ObjTemplateField.Length = 100
            ObjTemplateField.Letter = "K"
            ObjTemplateField.Read_Only = False
            ObjTemplateField.SectionType = "E"c
            ObjTemplateField.TabIndex = 14
            ObjTemplateField.Width = 112
            pTemplateFields.Add(ObjTemplateField)

            ' Last visible entry before the hidden block. At Width 420 it spans most of the row at
            ' (0, 180) and has TabIndex 15.
            ObjTemplateField = New CLS_Template_Fields()
            ObjTemplateField.Coord_X = 0
            ObjTemplateField.Coord_Y = 180
            ObjTemplateField.Description = "ComprobanteServicio"
            ObjTemplateField.FieldName = "ComprobanteServicio"
            ObjTemplateField.FieldType = "System.String"
            ObjTemplateField.Hide = False
            ObjTemplateField.Length = 300
            ObjTemplateField.Letter = String.Empty
            ObjTemplateField.Read_Only = False
            ObjTemplateField.SectionType = "E"c
            ObjTemplateField.TabIndex = 15
            ObjTemplateField.Width = 420
            pTemplateFields.Add(ObjTemplateField)

            ' Starts a run of hidden entries. This one shares ComprobanteServicio's position (0,
            ' 180), Width 420 and TabIndex 15, but allows Length 4000.
            ObjTemplateField = New CLS_Template_Fields()
            ObjTemplateField.Coord_X = 0
            ObjTemplateField.Coord_Y = 180
            ObjTemplateField.Description = "TXT_RFC_EMISOR"
            ObjTemplateField.FieldName = "TXT_RFC_EMISOR"
            ObjTemplateField.FieldType = "System.String"
            ObjTemplateField.Hide = True
            ObjTemplateField.Length = 4000
            ObjTemplateField.Letter = String.Empty
            ObjTemplateField.Read_Only = False
            ObjTemplateField.SectionType = "E"c
            ObjTemplateField.TabIndex = 15
            ObjTemplateField.Width = 420
            pTemplateFields.Add(ObjTemplateField)

            ' From here, the hidden entries mostly stack on the same point (0, 200) with Width
            ' 150. FieldType alternates between System.String and System.Decimal from entry to
            ' entry, so each type must be read from its own block.
            ObjTemplateField = New CLS_Template_Fields()
            ObjTemplateField.Coord_X = 0
            ObjTemplateField.Coord_Y = 200
            ObjTemplateField.Description = "TXT_NOMBRE_EMISOR"
            ObjTemplateField.FieldName = "TXT_NOMBRE_EMISOR"
            ObjTemplateField.FieldType = "System.Decimal"
            ObjTemplateField.Hide = True
            ObjTemplateField.Length = 255
            ObjTemplateField.Letter = String.Empty
            ObjTemplateField.Read_Only = False
            ObjTemplateField.SectionType = "E"c
            ObjTemplateField.TabIndex = 15
            ObjTemplateField.Width = 150
            pTemplateFields.Add(ObjTemplateField)

            ' Same position, width and TabIndex 15 as the entry before it. Length is 255, as for
            ' most of this hidden run.
            ObjTemplateField = New CLS_Template_Fields()
            ObjTemplateField.Coord_X = 0
            ObjTemplateField.Coord_Y = 200
            ObjTemplateField.Description = "TXT_CALLE_EMISOR"
            ObjTemplateField.FieldName = "TXT_CALLE_EMISOR"
            ObjTemplateField.FieldType = "System.String"
            ObjTemplateField.Hide = True
            ObjTemplateField.Length = 255
            ObjTemplateField.Letter = String.Empty
            ObjTemplateField.Read_Only = False
            ObjTemplateField.SectionType = "E"c
            ObjTemplateField.TabIndex = 15
            ObjTemplateField.Width = 150
            pTemplateFields.Add(ObjTemplateField)

            ' Decimal counterpart in the alternating run. Apart from name and type, its values
            ' match the String entries around it.
            ObjTemplateField = New CLS_Template_Fields()
            ObjTemplateField.Coord_X = 0
            ObjTemplateField.Coord_Y = 200
            ObjTemplateField.Description = "TXT_COLONIA_EMISOR"
            ObjTemplateField.FieldName = "TXT_COLONIA_EMISOR"
            ObjTemplateField.FieldType = "System.Decimal"
            ObjTemplateField.Hide = True
            ObjTemplateField.Length = 255
            ObjTemplateField.Letter = String.Empty
            ObjTemplateField.Read_Only = False
            ObjTemplateField.SectionType = "E"c
            ObjTemplateField.TabIndex = 15
            ObjTemplateField.Width = 150
            pTemplateFields.Add(ObjTemplateField)

            ' Same layout values as TXT_CALLE_EMISOR; only FieldName and Description differ.
            ObjTemplateField = New CLS_Template_Fields()
            ObjTemplateField.Coord_X = 0
            ObjTemplateField.Coord_Y = 200
            ObjTemplateField.Description = "TXT_LOCALIDAD_EMISOR"
            ObjTemplateField.FieldName = "TXT_LOCALIDAD_EMISOR"
            ObjTemplateField.FieldType = "System.String"
            ObjTemplateField.Hide = True
            ObjTemplateField.Length = 255
            ObjTemplateField.Letter = String.Empty
            ObjTemplateField.Read_Only = False
            ObjTemplateField.SectionType = "E"c
            ObjTemplateField.TabIndex = 15
            ObjTemplateField.Width = 150
            pTemplateFields.Add(ObjTemplateField)

            ' Decimal, hidden, at (0, 200) with TabIndex 15, like its neighbours in this run.
            ObjTemplateField = New CLS_Template_Fields()
            ObjTemplateField.Coord_X = 0
            ObjTemplateField.Coord_Y = 200
            ObjTemplateField.Description = "TXT_CIUDAD_EMISOR"
            ObjTemplateField.FieldName = "TXT_CIUDAD_EMISOR"
            ObjTemplateField.FieldType = "System.Decimal"
            ObjTemplateField.Hide = True
            ObjTemplateField.Length = 255
            ObjTemplateField.Letter = String.Empty
            ObjTemplateField.Read_Only = False
            ObjTemplateField.SectionType = "E"c
            ObjTemplateField.TabIndex = 15
            ObjTemplateField.Width = 150
            pTemplateFields.Add(ObjTemplateField)

            ' Differs from the 255-length entries around it: Length is 4000, matching
            ' TXT_RFC_EMISOR and FECHA_TIMBRADO as the largest hidden capacity.
            ObjTemplateField = New CLS_Template_Fields()
            ObjTemplateField.Coord_X = 0
            ObjTemplateField.Coord_Y = 200
            ObjTemplateField.Description = "TXT_PAIS_EMISOR"
            ObjTemplateField.FieldName = "TXT_PAIS_EMISOR"
            ObjTemplateField.FieldType = "System.String"
            ObjTemplateField.Hide = True
            ObjTemplateField.Length = 4000
            ObjTemplateField.Letter = String.Empty
            ObjTemplateField.Read_Only = False
            ObjTemplateField.SectionType = "E"c
            ObjTemplateField.TabIndex = 15
            ObjTemplateField.Width = 150
            pTemplateFields.Add(ObjTemplateField)

            ' Last entry with TabIndex 15. Counting ComprobanteServicio, nine entries share that
            ' index.
            ObjTemplateField = New CLS_Template_Fields()
            ObjTemplateField.Coord_X = 0
            ObjTemplateField.Coord_Y = 200
            ObjTemplateField.Description = "TXT_CODPOSTAL_EMISOR"
            ObjTemplateField.FieldName = "TXT_CODPOSTAL_EMISOR"
            ObjTemplateField.FieldType = "System.Decimal"
            ObjTemplateField.Hide = True
            ObjTemplateField.Length = 255
            ObjTemplateField.Letter = String.Empty
            ObjTemplateField.Read_Only = False
            ObjTemplateField.SectionType = "E"c
            ObjTemplateField.TabIndex = 15
            ObjTemplateField.Width = 150
            pTemplateFields.Add(ObjTemplateField)

            ' TabIndex moves to 16, which this entry and the next few share, along with
            ' SELLO_DIGITAL and NO_CERTIFICADO_SAT further down. Length rises to 300.
            ObjTemplateField = New CLS_Template_Fields()
            ObjTemplateField.Coord_X = 0
            ObjTemplateField.Coord_Y = 200
            ObjTemplateField.Description = "EMISOR"
            ObjTemplateField.FieldName = "EMISOR"
            ObjTemplateField.FieldType = "System.String"
            ObjTemplateField.Hide = True
            ObjTemplateField.Length = 300
            ObjTemplateField.Letter = String.Empty
            ObjTemplateField.Read_Only = False
            ObjTemplateField.SectionType = "E"c
            ObjTemplateField.TabIndex = 16
            ObjTemplateField.Width = 150
            pTemplateFields.Add(ObjTemplateField)

            ' Hidden String at (0, 200) with Length 300 and TabIndex 16, the same values as
            ' EMISOR.
            ObjTemplateField = New CLS_Template_Fields()
            ObjTemplateField.Coord_X = 0
            ObjTemplateField.Coord_Y = 200
            ObjTemplateField.Description = "DIRECTOREXPEDICION"
            ObjTemplateField.FieldName = "DIRECTOREXPEDICION"
            ObjTemplateField.FieldType = "System.String"
            ObjTemplateField.Hide = True
            ObjTemplateField.Length = 300
            ObjTemplateField.Letter = String.Empty
            ObjTemplateField.Read_Only = False
            ObjTemplateField.SectionType = "E"c
            ObjTemplateField.TabIndex = 16
            ObjTemplateField.Width = 150
            pTemplateFields.Add(ObjTemplateField)

            ' Same layout values as the two entries before it; only the names differ.
            ObjTemplateField = New CLS_Template_Fields()
            ObjTemplateField.Coord_X = 0
            ObjTemplateField.Coord_Y = 200
            ObjTemplateField.Description = "TXT_REGIMENFISCAL"
            ObjTemplateField.FieldName = "TXT_REGIMENFISCAL"
            ObjTemplateField.FieldType = "System.String"
            ObjTemplateField.Hide = True
            ObjTemplateField.Length = 300
            ObjTemplateField.Letter = String.Empty
            ObjTemplateField.Read_Only = False
            ObjTemplateField.SectionType = "E"c
            ObjTemplateField.TabIndex = 16
            ObjTemplateField.Width = 150
            pTemplateFields.Add(ObjTemplateField)

            ' Hidden, with FieldType "System.DateTime" but the same Length 300 as its String
            ' neighbours.
            ObjTemplateField = New CLS_Template_Fields()
            ObjTemplateField.Coord_X = 0
            ObjTemplateField.Coord_Y = 200
            ObjTemplateField.Description = "NOCERTIFICADO"
            ObjTemplateField.FieldName = "NOCERTIFICADO"
            ObjTemplateField.FieldType = "System.DateTime"
            ObjTemplateField.Hide = True
            ObjTemplateField.Length = 300
            ObjTemplateField.Letter = String.Empty
            ObjTemplateField.Read_Only = False
            ObjTemplateField.SectionType = "E"c
            ObjTemplateField.TabIndex = 16
            ObjTemplateField.Width = 150
            pTemplateFields.Add(ObjTemplateField)

            ' The only entry whose FieldType is System.Int32. It drops to Y = 220 and uses
            ' TabIndex 20, which CLAVEUNIDAD1 also uses.
            ObjTemplateField = New CLS_Template_Fields()
            ObjTemplateField.Coord_X = 0
            ObjTemplateField.Coord_Y = 220
            ObjTemplateField.Description = "TXT_FOLIO"
            ObjTemplateField.FieldName = "TXT_FOLIO"
            ObjTemplateField.FieldType = "System.Int32"
            ObjTemplateField.Hide = True
            ObjTemplateField.Length = 50
            ObjTemplateField.Letter = String.Empty
            ObjTemplateField.Read_Only = False
            ObjTemplateField.SectionType = "E"c
            ObjTemplateField.TabIndex = 20
            ObjTemplateField.Width = 112
            pTemplateFields.Add(ObjTemplateField)

            ' Hidden DateTime at (0, 240) with Length 50. Its TabIndex of 25 is shared with UNIDAD
            ' and PRECIOUNITARIO.
            ObjTemplateField = New CLS_Template_Fields()
            ObjTemplateField.Coord_X = 0
            ObjTemplateField.Coord_Y = 240
            ObjTemplateField.Description = "FECHA_GENERACION"
            ObjTemplateField.FieldName = "FECHA_GENERACION"
            ObjTemplateField.FieldType = "System.DateTime"
            ObjTemplateField.Hide = True
            ObjTemplateField.Length = 50
            ObjTemplateField.Letter = String.Empty
            ObjTemplateField.Read_Only = False
            ObjTemplateField.SectionType = "E"c
            ObjTemplateField.TabIndex = 25
            ObjTemplateField.Width = 112
            pTemplateFields.Add(ObjTemplateField)

            ' Returns to the common hidden point (0, 200) and TabIndex 16, even though the entries
            ' just before it used 220 and 240.
            ObjTemplateField = New CLS_Template_Fields()
            ObjTemplateField.Coord_X = 0
            ObjTemplateField.Coord_Y = 200
            ObjTemplateField.Description = "SELLO_DIGITAL"
            ObjTemplateField.FieldName = "SELLO_DIGITAL"
            ObjTemplateField.FieldType = "System.DateTime"
            ObjTemplateField.Hide = True
            ObjTemplateField.Length = 300
            ObjTemplateField.Letter = String.Empty
            ObjTemplateField.Read_Only = False
            ObjTemplateField.SectionType = "E"c
            ObjTemplateField.TabIndex = 16
            ObjTemplateField.Width = 150
            pTemplateFields.Add(ObjTemplateField)

            ' Hidden Decimal with Length 300 and TabIndex 16. It is the last entry placed at (0,
            ' 200).
            ObjTemplateField = New CLS_Template_Fields()
            ObjTemplateField.Coord_X = 0
            ObjTemplateField.Coord_Y = 200
            ObjTemplateField.Description = "NO_CERTIFICADO_SAT"
            ObjTemplateField.FieldName = "NO_CERTIFICADO_SAT"
            ObjTemplateField.FieldType = "System.Decimal"
            ObjTemplateField.Hide = True
            ObjTemplateField.Length = 300
            ObjTemplateField.Letter = String.Empty
            ObjTemplateField.Read_Only = False
            ObjTemplateField.SectionType = "E"c
            ObjTemplateField.TabIndex = 16
            ObjTemplateField.Width = 150
            pTemplateFields.Add(ObjTemplateField)

            ' Hidden String at (0, 220) with Length 4000 and Width 420, the widest hidden entry.
            ' TabIndex 17 falls between the 16 group and CANTIDAD1's 18.
            ObjTemplateField = New CLS_Template_Fields()
            ObjTemplateField.Coord_X = 0
            ObjTemplateField.Coord_Y = 220
            ObjTemplateField.Description = "FECHA_TIMBRADO"
            ObjTemplateField.FieldName = "FECHA_TIMBRADO"
            ObjTemplateField.FieldType = "System.String"
            ObjTemplateField.Hide = True
            ObjTemplateField.Length = 4000
            ObjTemplateField.Letter = String.Empty
            ObjTemplateField.Read_Only = False
            ObjTemplateField.SectionType = "E"c
            ObjTemplateField.TabIndex = 17
            ObjTemplateField.Width = 420
            pTemplateFields.Add(ObjTemplateField)

            ' Visible entries resume here in a single left column. Y mostly grows by 20 per entry:
            ' 240, 260, 280, 300, 320. Then come 341 and 362 (steps of 21), then 380 (a step of
            ' 18), and 20-unit steps again up to 600.
            ObjTemplateField = New CLS_Template_Fields()
            ObjTemplateField.Coord_X = 0
            ObjTemplateField.Coord_Y = 240
            ObjTemplateField.Description = "CANTIDAD1"
            ObjTemplateField.FieldName = "CANTIDAD1"
            ObjTemplateField.FieldType = "System.Decimal"
            ObjTemplateField.Hide = False
            ObjTemplateField.Length = 100
            ObjTemplateField.Letter = String.Empty
            ObjTemplateField.Read_Only = False
            ObjTemplateField.SectionType = "E"c
            ObjTemplateField.TabIndex = 18
            ObjTemplateField.Width = 112
            pTemplateFields.Add(ObjTemplateField)

            ' Visible Decimal at (0, 260) with TabIndex 19, one below CANTIDAD1's position.
            ObjTemplateField = New CLS_Template_Fields()
            ObjTemplateField.Coord_X = 0
            ObjTemplateField.Coord_Y = 260
            ObjTemplateField.Description = "UNIDAD1"
            ObjTemplateField.FieldName = "UNIDAD1"
            ObjTemplateField.FieldType = "System.Decimal"
            ObjTemplateField.Hide = False
            ObjTemplateField.Length = 100
            ObjTemplateField.Letter = String.Empty
            ObjTemplateField.Read_Only = False
            ObjTemplateField.SectionType = "E"c
            ObjTemplateField.TabIndex = 19
            ObjTemplateField.Width = 112
            pTemplateFields.Add(ObjTemplateField)

            ' Visible Decimal at (0, 280). Its TabIndex of 20 ties with the hidden TXT_FOLIO.
            ObjTemplateField = New CLS_Template_Fields()
            ObjTemplateField.Coord_X = 0
            ObjTemplateField.Coord_Y = 280
            ObjTemplateField.Description = "CLAVEUNIDAD1"
            ObjTemplateField.FieldName = "CLAVEUNIDAD1"
            ObjTemplateField.FieldType = "System.Decimal"
            ObjTemplateField.Hide = False
            ObjTemplateField.Length = 100
            ObjTemplateField.Letter = String.Empty
            ObjTemplateField.Read_Only = False
            ObjTemplateField.SectionType = "E"c
            ObjTemplateField.TabIndex = 20
            ObjTemplateField.Width = 112
            pTemplateFields.Add(ObjTemplateField)

            ' Shorter Length (50) than the preceding line entries (100). Every entry from here
            ' through PRECIOUNITARIO1 uses Length 50.
            ObjTemplateField = New CLS_Template_Fields()
            ObjTemplateField.Coord_X = 0
            ObjTemplateField.Coord_Y = 300
            ObjTemplateField.Description = "UNIDAD"
            ObjTemplateField.FieldName = "UNIDAD"
            ObjTemplateField.FieldType = "System.Decimal"
            ObjTemplateField.Hide = False
            ObjTemplateField.Length = 50
            ObjTemplateField.Letter = String.Empty
            ObjTemplateField.Read_Only = False
            ObjTemplateField.SectionType = "E"c
            ObjTemplateField.TabIndex = 25
            ObjTemplateField.Width = 112
            pTemplateFields.Add(ObjTemplateField)

            ' Declared as System.String even though the same base name with suffix 1 further down
            ' is declared System.Decimal. Keep each block's FieldType as written, because the two
            ' are separate entries.
            ObjTemplateField = New CLS_Template_Fields()
            ObjTemplateField.Coord_X = 0
            ObjTemplateField.Coord_Y = 320
            ObjTemplateField.Description = "PRECIOUNITARIO"
            ObjTemplateField.FieldName = "PRECIOUNITARIO"
            ObjTemplateField.FieldType = "System.String"
            ObjTemplateField.Hide = False
            ObjTemplateField.Length = 50
            ObjTemplateField.Letter = String.Empty
            ObjTemplateField.Read_Only = False
            ObjTemplateField.SectionType = "E"c
            ObjTemplateField.TabIndex = 25
            ObjTemplateField.Width = 112
            pTemplateFields.Add(ObjTemplateField)

            ' Y = 341, the first of the 21-unit steps. TabIndex jumps from 25 to 30.
            ObjTemplateField = New CLS_Template_Fields()
            ObjTemplateField.Coord_X = 0
            ObjTemplateField.Coord_Y = 341
            ObjTemplateField.Description = "IMPORTE"
            ObjTemplateField.FieldName = "IMPORTE"
            ObjTemplateField.FieldType = "System.String"
            ObjTemplateField.Hide = False
            ObjTemplateField.Length = 50
            ObjTemplateField.Letter = String.Empty
            ObjTemplateField.Read_Only = False
            ObjTemplateField.SectionType = "E"c
            ObjTemplateField.TabIndex = 30
            ObjTemplateField.Width = 112
            pTemplateFields.Add(ObjTemplateField)

            ' Y = 362 with TabIndex 35. From here to PAIS, TabIndex rises by exactly 1 per entry:
            ' 35, 36, 37 and so on up to 47.
            ObjTemplateField = New CLS_Template_Fields()
            ObjTemplateField.Coord_X = 0
            ObjTemplateField.Coord_Y = 362
            ObjTemplateField.Description = "DESCRIPCION"
            ObjTemplateField.FieldName = "DESCRIPCION"
            ObjTemplateField.FieldType = "System.String"
            ObjTemplateField.Hide = False
            ObjTemplateField.Length = 50
            ObjTemplateField.Letter = String.Empty
            ObjTemplateField.Read_Only = False
            ObjTemplateField.SectionType = "E"c
            ObjTemplateField.TabIndex = 35
            ObjTemplateField.Width = 112
            pTemplateFields.Add(ObjTemplateField)

            ' Y = 380, only 18 below DESCRIPCION, after which the 20-unit spacing returns.
            ObjTemplateField = New CLS_Template_Fields()
            ObjTemplateField.Coord_X = 0
            ObjTemplateField.Coord_Y = 380
            ObjTemplateField.Description = "VALORUNITARIO1"
            ObjTemplateField.FieldName = "VALORUNITARIO1"
            ObjTemplateField.FieldType = "System.String"
            ObjTemplateField.Hide = False
            ObjTemplateField.Length = 50
            ObjTemplateField.Letter = String.Empty
            ObjTemplateField.Read_Only = False
            ObjTemplateField.SectionType = "E"c
            ObjTemplateField.TabIndex = 36
            ObjTemplateField.Width = 112
            pTemplateFields.Add(ObjTemplateField)

            ' Visible String at (0, 400) with TabIndex 37.
            ObjTemplateField = New CLS_Template_Fields()
            ObjTemplateField.Coord_X = 0
            ObjTemplateField.Coord_Y = 400
            ObjTemplateField.Description = "IMPORTE1"
            ObjTemplateField.FieldName = "IMPORTE1"
            ObjTemplateField.FieldType = "System.String"
            ObjTemplateField.Hide = False
            ObjTemplateField.Length = 50
            ObjTemplateField.Letter = String.Empty
            ObjTemplateField.Read_Only = False
            ObjTemplateField.SectionType = "E"c
            ObjTemplateField.TabIndex = 37
            ObjTemplateField.Width = 112
            pTemplateFields.Add(ObjTemplateField)

            ' Visible String at (0, 420) with TabIndex 38.
            ObjTemplateField = New CLS_Template_Fields()
            ObjTemplateField.Coord_X = 0
            ObjTemplateField.Coord_Y = 420
            ObjTemplateField.Description = "DESCRIPCION1"
            ObjTemplateField.FieldName = "DESCRIPCION1"
            ObjTemplateField.FieldType = "System.String"
            ObjTemplateField.Hide = False
            ObjTemplateField.Length = 50
            ObjTemplateField.Letter = String.Empty
            ObjTemplateField.Read_Only = False
            ObjTemplateField.SectionType = "E"c
            ObjTemplateField.TabIndex = 38
            ObjTemplateField.Width = 112
            pTemplateFields.Add(ObjTemplateField)

            ' Visible Decimal at (0, 440) with TabIndex 39. It is the last entry with Length 50.
            ObjTemplateField = New CLS_Template_Fields()
            ObjTemplateField.Coord_X = 0
            ObjTemplateField.Coord_Y = 440
            ObjTemplateField.Description = "PRECIOUNITARIO1"
            ObjTemplateField.FieldName = "PRECIOUNITARIO1"
            ObjTemplateField.FieldType = "System.Decimal"
            ObjTemplateField.Hide = False
            ObjTemplateField.Length = 50
            ObjTemplateField.Letter = String.Empty
            ObjTemplateField.Read_Only = False
            ObjTemplateField.SectionType = "E"c
            ObjTemplateField.TabIndex = 39
            ObjTemplateField.Width = 112
            pTemplateFields.Add(ObjTemplateField)

            ' Hidden DateTime at (0, 460) with TabIndex 40. Its FieldName is also used by the
            ' visible left-column String entry near the top of the list.
            ObjTemplateField = New CLS_Template_Fields()
            ObjTemplateField.Coord_X = 0
            ObjTemplateField.Coord_Y = 460
            ObjTemplateField.Description = "RFC"
            ObjTemplateField.FieldName = "RFC"
            ObjTemplateField.FieldType = "System.DateTime"
            ObjTemplateField.Hide = True
            ObjTemplateField.Length = 300
            ObjTemplateField.Letter = String.Empty
            ObjTemplateField.Read_Only = False
            ObjTemplateField.SectionType = "E"c
            ObjTemplateField.TabIndex = 40
            ObjTemplateField.Width = 150
            pTemplateFields.Add(ObjTemplateField)

            ' Hidden DateTime at (0, 480). FieldName differs from the earlier "Nombre" only in
            ' letter case.
            ObjTemplateField = New CLS_Template_Fields()
            ObjTemplateField.Coord_X = 0
            ObjTemplateField.Coord_Y = 480
            ObjTemplateField.Description = "NOMBRE"
            ObjTemplateField.FieldName = "NOMBRE"
            ObjTemplateField.FieldType = "System.DateTime"
            ObjTemplateField.Hide = True
            ObjTemplateField.Length = 300
            ObjTemplateField.Letter = String.Empty
            ObjTemplateField.Read_Only = False
            ObjTemplateField.SectionType = "E"c
            ObjTemplateField.TabIndex = 41
            ObjTemplateField.Width = 150
            pTemplateFields.Add(ObjTemplateField)

            ' Back to visible Strings with Width 112. Length rises to 500 for CALLE, CIUDAD,
            ' ESTADO and PAIS.
            ObjTemplateField = New CLS_Template_Fields()
            ObjTemplateField.Coord_X = 0
            ObjTemplateField.Coord_Y = 500
            ObjTemplateField.Description = "CALLE"
            ObjTemplateField.FieldName = "CALLE"
            ObjTemplateField.FieldType = "System.String"
            ObjTemplateField.Hide = False
            ObjTemplateField.Length = 500
            ObjTemplateField.Letter = String.Empty
            ObjTemplateField.Read_Only = False
            ObjTemplateField.SectionType = "E"c
            ObjTemplateField.TabIndex = 42
            ObjTemplateField.Width = 112
            pTemplateFields.Add(ObjTemplateField)

            ' Length is 5000 here and for LOCALIDAD, ten times the 500 used by the other
            ' address-like entries at the end of the list.
            ObjTemplateField = New CLS_Template_Fields()
            ObjTemplateField.Coord_X = 0
            ObjTemplateField.Coord_Y = 520
            ObjTemplateField.Description = "COLONIA"
            ObjTemplateField.FieldName = "COLONIA"
            ObjTemplateField.FieldType = "System.String"
            ObjTemplateField.Hide = False
            ObjTemplateField.Length = 5000
            ObjTemplateField.Letter = String.Empty
            ObjTemplateField.Read_Only = False
            ObjTemplateField.SectionType = "E"c
            ObjTemplateField.TabIndex = 43
            ObjTemplateField.Width = 112
            pTemplateFields.Add(ObjTemplateField)

            ' Visible String at (0, 540) with Length 5000, the same as COLONIA.
            ObjTemplateField = New CLS_Template_Fields()
            ObjTemplateField.Coord_X = 0
            ObjTemplateField.Coord_Y = 540
            ObjTemplateField.Description = "LOCALIDAD"
            ObjTemplateField.FieldName = "LOCALIDAD"
            ObjTemplateField.FieldType = "System.String"
            ObjTemplateField.Hide = False
            ObjTemplateField.Length = 5000
            ObjTemplateField.Letter = String.Empty
            ObjTemplateField.Read_Only = False
            ObjTemplateField.SectionType = "E"c
            ObjTemplateField.TabIndex = 44
            ObjTemplateField.Width = 112
            pTemplateFields.Add(ObjTemplateField)

            ' Visible String at (0, 560) with Length 500.
            ObjTemplateField = New CLS_Template_Fields()
            ObjTemplateField.Coord_X = 0
            ObjTemplateField.Coord_Y = 560
            ObjTemplateField.Description = "CIUDAD"
            ObjTemplateField.FieldName = "CIUDAD"
            ObjTemplateField.FieldType = "System.String"
            ObjTemplateField.Hide = False
            ObjTemplateField.Length = 500
            ObjTemplateField.Letter = String.Empty
            ObjTemplateField.Read_Only = False
            ObjTemplateField.SectionType = "E"c
            ObjTemplateField.TabIndex = 45
            ObjTemplateField.Width = 112
            pTemplateFields.Add(ObjTemplateField)

            ' Visible String at (0, 580) with TabIndex 46.
            ObjTemplateField = New CLS_Template_Fields()
            ObjTemplateField.Coord_X = 0
            ObjTemplateField.Coord_Y = 580
            ObjTemplateField.Description = "ESTADO"
            ObjTemplateField.FieldName = "ESTADO"
            ObjTemplateField.FieldType = "System.String"
            ObjTemplateField.Hide = False
            ObjTemplateField.Length = 500
            ObjTemplateField.Letter = String.Empty
            ObjTemplateField.Read_Only = False
            ObjTemplateField.SectionType = "E"c
            ObjTemplateField.TabIndex = 46
            ObjTemplateField.Width = 112
            pTemplateFields.Add(ObjTemplateField)

            ' Last entry. It has the largest Y (600) and the largest TabIndex (47) in the list.
            ObjTemplateField = New CLS_Template_Fields()
            ObjTemplateField.Coord_X = 0
            ObjTemplateField.Coord_Y = 600
            ObjTemplateField.Description = "PAIS"
            ObjTemplateField.FieldName = "PAIS"
            ObjTemplateField.FieldType = "System.String"
            ObjTemplateField.Hide = False
            ObjTemplateField.Length = 500
            ObjTemplateField.Letter = String.Empty
            ObjTemplateField.Read_Only = False
            ObjTemplateField.SectionType = "E"c
            ObjTemplateField.TabIndex = 47
            ObjTemplateField.Width = 112
            pTemplateFields.Add(ObjTemplateField)

            ' Assigning to the function name sets the return value. Execution then falls through
            ' past the Catch and returns this collection.
            GetTemplateFieldCollection = pTemplateFields
        Catch ex As Exception
            ' A failure is rethrown as a plain Exception that carries only the message text. The
            ' original type, stack and inner exception are not attached, unlike in
            ' GetBookStructure below.
            Throw New Exception(ex.Message)
        End Try

    End Function

    ''' <summary>
    ''' Assembles the book definition. AssemblyName is passed to the CLS_BookStructure constructor
    ''' unchanged and is not checked here, so Nothing or an empty string reaches the constructor as
    ''' given. Calling this method twice builds two independent structures, each with its own field
    ''' collection.
    ''' </summary>
    Public Overridable Function GetBookStructure(ByVal AssemblyName As String) As CLS_BookStructure

        ' Starts as Nothing. Every failure inside the Try is rethrown, so the Return below is
        ' reached only after the constructor has run without throwing.
        Dim pBookStructure As CLS_BookStructure = Nothing
        Dim ObjTemplate As CLS_Template
        Dim pBookInfo As CLS_BookInfo
        Try

            ' The book info object is fully populated inside the With block before the structure
            ' is built, so the constructor receives it complete.
            pBookInfo = New CLS_BookInfo()
            With pBookInfo
                ' The same literal is passed as a separate constructor argument below. If one is
                ' changed, check whether the other must match.
                .Description = "CTS_FACTURAK"
                .IsForModule = True
                .Name = "Polizas"
                ' The template is created inside the outer With, but the inner With switches the
                ' implicit target. From the next line, the leading-dot members refer to
                ' ObjTemplate, not pBookInfo.
                ObjTemplate = New CLS_Template()
                With ObjTemplate
                    .Description = "Polizas"
                    ' Called through Me, so a derived class that overrides
                    ' GetTemplateFieldCollection supplies its own fields here. Because that method
                    ' builds a new collection on each call, this template does not share field
                    ' objects with any other template.
                    .Fields = Me.GetTemplateFieldCollection
                    ' A fixed string literal; nothing in this class computes or compares it.
                    .Version = "3.3.0.23"
                End With
                ' The constructor receives the assembly name, the filled book info, the repeated
                ' "CTS_FACTURAK" literal and the template, in that order. Any exception it raises
                ' is wrapped by the Catch below.
                pBookStructure = New CLS_BookStructure(AssemblyName, pBookInfo, "CTS_FACTURAK", ObjTemplate)
            End With

        Catch ex As Exception
            ' Wraps the failure with a Spanish message that includes the original message, and
            ' passes ex as the inner exception, so callers keep the original type and stack trace.
            Throw New Exception(String.Format("Error al obtener las estructuras del sistema. CLS_gMaestraBAL.vb GetBookStructure: {0}", ex.Message), ex)
        End Try

        ' Returns the structure built above. Because every failure path throws, the Nothing
        ' initial value is never what a caller receives.
        Return pBookStructure

    End Function

#End Region

End Class
End Namespace
