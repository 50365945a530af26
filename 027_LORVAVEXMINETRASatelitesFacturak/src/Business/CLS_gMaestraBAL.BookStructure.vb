Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects

Namespace Business
    Partial Public Class CLS_gMaestraBAL
        ''' <summary>
        ''' Builds the field layout of the gMaestra book. Every call creates new field objects, so a
        ''' caller can change the returned collection without affecting later calls. The collection
        ''' keeps the order in which fields are added here, whatever their TabIndex values say.
        ''' TabIndex repeats (15, 16 and 25 each appear several times), skips 11, and is not
        ''' ascending in add order.
        ''' </summary>
        Public Overridable Function GetTemplateFieldCollection() As CLS_Template_Field_Collection
            Try
                Dim FieldCollection As New CLS_Template_Field_Collection
                Dim Field As New LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields

                Field = New LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields()
                Field.Coord_X = 5
                Field.Coord_Y = 5
                Field.Description = "AgrupacionId"
                Field.FieldName = "AgrupacionId"
                Field.FieldType = "NUMERO"
                Field.Hide = True
                Field.Length = 100
                ' Letters A to E go only to AgrupacionId, IdPDF, Iva, Subtotal and Total, all of
                ' them NUMERO fields. Every other field in this book leaves Letter empty.
                Field.Letter = "A"
                Field.Read_Only = False
                ' Every field in both books uses SectionType "E" and Read_Only False.
                Field.SectionType = "E"
                Field.TabIndex = 1
                Field.Width = 112
                FieldCollection.Add(Field)

                Field = New LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields()
                Field.Coord_X = 5
                ' AgrupacionId and TipoComprobante share the same position, width and TabIndex 1.
                ' They differ only in name, type, length and letter.
                Field.Coord_Y = 5
                Field.Description = "TipoComprobante"
                Field.FieldName = "TipoComprobante"
                Field.FieldType = "TEXTO"
                Field.Hide = True
                Field.Length = 255
                Field.Letter = ""
                Field.Read_Only = False
                Field.SectionType = "E"
                Field.TabIndex = 1
                Field.Width = 112
                FieldCollection.Add(Field)

                'TIMBRADO
                Field = New LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields()
                Field.Coord_X = 305
                Field.Coord_Y = 23
                Field.Description = "FechaTimbrado"
                Field.FieldName = "FechaTimbrado"
                Field.FieldType = "FECHA"
                Field.Hide = False
                Field.Length = 100
                Field.Letter = ""
                Field.Read_Only = False
                Field.SectionType = "E"
                Field.TabIndex = 2
                Field.Width = 112
                FieldCollection.Add(Field)

                'GENERALES
                'serie y folio, fechatimbrado, rfc emisor, razonsocial emisor, rfc cliente, razonsocial cliente
                'Total e IVA


                Field = New LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields()
                Field.Coord_X = 0
                Field.Coord_Y = 95
                Field.Description = "Folio"
                Field.FieldName = "Folio"
                Field.FieldType = "TEXTO"
                Field.Hide = False
                Field.Length = 100
                Field.Letter = ""
                Field.Read_Only = False
                Field.SectionType = "E"
                Field.TabIndex = 3
                Field.Width = 112
                FieldCollection.Add(Field)

                Field = New LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields()
                Field.Coord_X = 5
                Field.Coord_Y = 65
                Field.Description = "IdPDF"
                Field.FieldName = "IdPDF"
                Field.FieldType = "NUMERO"
                Field.Hide = True
                Field.Length = 100
                Field.Letter = "B"
                Field.Read_Only = False
                Field.SectionType = "E"
                Field.TabIndex = 4
                Field.Width = 112
                FieldCollection.Add(Field)

                Field = New LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields()
                Field.Coord_X = 306
                Field.Coord_Y = 118
                Field.Description = "Iva"
                Field.FieldName = "Iva"
                Field.FieldType = "NUMERO"
                Field.Hide = False
                Field.Length = 100
                Field.Letter = "C"
                Field.Read_Only = False
                Field.SectionType = "E"
                Field.TabIndex = 5
                Field.Width = 112
                FieldCollection.Add(Field)

                Field = New LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields()
                Field.Coord_X = 0
                Field.Coord_Y = 25
                Field.Description = "Origen"
                Field.FieldName = "Origen"
                Field.FieldType = "TEXTO"
                Field.Hide = False
                Field.Length = 100
                Field.Letter = ""
                Field.Read_Only = False
                Field.SectionType = "E"
                Field.TabIndex = 6
                Field.Width = 112
                FieldCollection.Add(Field)

                Field = New LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields()
                Field.Coord_X = 305
                Field.Coord_Y = 300
                Field.Description = "RazonSocialEmisor"
                Field.FieldName = "RazonSocialEmisor"
                Field.FieldType = "TEXTO"
                Field.Hide = False
                Field.Length = 255
                Field.Letter = ""
                Field.Read_Only = False
                Field.SectionType = "E"
                Field.TabIndex = 7
                Field.Width = 250
                FieldCollection.Add(Field)

                Field = New LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields()
                ' This is the same position and width as RazonSocialEmisor. In layout terms only
                ' TabIndex separates the two.
                Field.Coord_X = 305
                Field.Coord_Y = 300
                Field.Description = "RazonSocialReceptor"
                Field.FieldName = "RazonSocialReceptor"
                Field.FieldType = "TEXTO"
                Field.Hide = False
                Field.Length = 255
                Field.Letter = ""
                Field.Read_Only = False
                Field.SectionType = "E"
                Field.TabIndex = 8
                Field.Width = 250
                FieldCollection.Add(Field)

                Field = New LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields()
                Field.Coord_X = 0
                Field.Coord_Y = 47
                Field.Description = "RFCEmisor"
                Field.FieldName = "RFCEmisor"
                Field.FieldType = "TEXTO"
                Field.Hide = False
                Field.Length = 300
                Field.Letter = ""
                Field.Read_Only = False
                Field.SectionType = "E"
                Field.TabIndex = 9
                Field.Width = 170
                FieldCollection.Add(Field)

                Field = New LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields()
                Field.Coord_X = 0
                Field.Coord_Y = 71
                Field.Description = "RFCReceptor"
                Field.FieldName = "RFCReceptor"
                Field.FieldType = "TEXTO"
                Field.Hide = False
                Field.Length = 300
                Field.Letter = ""
                Field.Read_Only = False
                Field.SectionType = "E"
                Field.TabIndex = 10
                Field.Width = 170
                FieldCollection.Add(Field)


                Field = New LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields()
                Field.Coord_X = 0
                Field.Coord_Y = 117
                Field.Description = "Serie"
                Field.FieldName = "Serie"
                Field.FieldType = "TEXTO"
                Field.Hide = False
                Field.Length = 100
                Field.Letter = ""
                Field.Read_Only = False
                Field.SectionType = "E"
                ' TabIndex jumps from 10 on RFCReceptor to 12 here. No field in this book uses 11.
                Field.TabIndex = 12
                Field.Width = 112
                FieldCollection.Add(Field)

                Field = New LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields()
                Field.Coord_X = 306
                Field.Coord_Y = 95
                Field.Description = "Subtotal"
                Field.FieldName = "Subtotal"
                Field.FieldType = "NUMERO"
                Field.Hide = False
                Field.Length = 100
                Field.Letter = "D"
                Field.Read_Only = False
                Field.SectionType = "E"
                Field.TabIndex = 13
                Field.Width = 112
                FieldCollection.Add(Field)

                Field = New LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields()
                Field.Coord_X = 306
                Field.Coord_Y = 141
                Field.Description = "Total"
                Field.FieldName = "Total"
                Field.FieldType = "NUMERO"
                Field.Hide = False
                Field.Length = 100
                Field.Letter = "E"
                Field.Read_Only = False
                Field.SectionType = "E"
                Field.TabIndex = 14
                Field.Width = 112
                FieldCollection.Add(Field)

                Field = New LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields()
                Field.Coord_X = 0
                Field.Coord_Y = 180
                Field.Description = "UUID"
                Field.FieldName = "UUID"
                Field.FieldType = "TEXTO"
                Field.Hide = False
                Field.Length = 300
                Field.Letter = ""
                Field.Read_Only = False
                Field.SectionType = "E"
                Field.TabIndex = 15
                Field.Width = 420
                FieldCollection.Add(Field)

                Field = New LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields()
                Field.Coord_X = 0
                Field.Coord_Y = 180
                Field.Description = "Xml"
                Field.FieldName = "Xml"
                Field.FieldType = "TEXTO"
                Field.Hide = True
                ' Xml allows 4000 characters, the same as Informacion and AcuseCancelado. Only
                ' Observaciones1 and Observaciones2 allow more, at 5000.
                Field.Length = 4000
                Field.Letter = ""
                Field.Read_Only = False
                Field.SectionType = "E"
                ' Xml shares its coordinates, width and TabIndex 15 with UUID above. It differs in
                ' name, Hide and length.
                Field.TabIndex = 15
                Field.Width = 420
                FieldCollection.Add(Field)

                Field = New LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields()
                Field.Coord_X = 0
                Field.Coord_Y = 200
                Field.Description = "Anio"
                Field.FieldName = "Anio"
                ' Anio is NUMERO while Mes just below is TEXTO, so the two halves of the period
                ' are not typed alike.
                Field.FieldType = "NUMERO"
                Field.Hide = True
                Field.Length = 255
                Field.Letter = ""
                Field.Read_Only = False
                Field.SectionType = "E"
                ' From Anio through IsValid every field sits at (0, 200) with width 150 and
                ' TabIndex 15. They are told apart only by name and type.
                Field.TabIndex = 15
                Field.Width = 150
                FieldCollection.Add(Field)


                Field = New LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields()
                Field.Coord_X = 0
                Field.Coord_Y = 200
                Field.Description = "Mes"
                Field.FieldName = "Mes"
                Field.FieldType = "TEXTO"
                Field.Hide = True
                Field.Length = 255
                Field.Letter = ""
                Field.Read_Only = False
                Field.SectionType = "E"
                Field.TabIndex = 15
                Field.Width = 150
                FieldCollection.Add(Field)


                Field = New LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields()
                Field.Coord_X = 0
                Field.Coord_Y = 200
                Field.Description = "Cancelado"
                Field.FieldName = "Cancelado"
                ' Cancelado is NUMERO, not SINO. The only SINO field in this book is
                ' PolizaGenerada.
                Field.FieldType = "NUMERO"
                Field.Hide = True
                Field.Length = 255
                Field.Letter = ""
                Field.Read_Only = False
                Field.SectionType = "E"
                Field.TabIndex = 15
                Field.Width = 150
                FieldCollection.Add(Field)


                Field = New LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields()
                Field.Coord_X = 0
                Field.Coord_Y = 200
                Field.Description = "Moneda"
                Field.FieldName = "Moneda"
                Field.FieldType = "TEXTO"
                Field.Hide = True
                Field.Length = 255
                Field.Letter = ""
                Field.Read_Only = False
                Field.SectionType = "E"
                Field.TabIndex = 15
                Field.Width = 150
                FieldCollection.Add(Field)


                Field = New LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields()
                Field.Coord_X = 0
                Field.Coord_Y = 200
                Field.Description = "TipoCambio"
                Field.FieldName = "TipoCambio"
                Field.FieldType = "NUMERO"
                Field.Hide = True
                Field.Length = 255
                Field.Letter = ""
                Field.Read_Only = False
                Field.SectionType = "E"
                Field.TabIndex = 15
                Field.Width = 150
                FieldCollection.Add(Field)


                Field = New LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields()
                Field.Coord_X = 0
                Field.Coord_Y = 200
                Field.Description = "Informacion"
                Field.FieldName = "Informacion"
                Field.FieldType = "TEXTO"
                Field.Hide = True
                Field.Length = 4000
                Field.Letter = ""
                Field.Read_Only = False
                Field.SectionType = "E"
                Field.TabIndex = 15
                Field.Width = 150
                FieldCollection.Add(Field)


                Field = New LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields()
                Field.Coord_X = 0
                Field.Coord_Y = 200
                Field.Description = "IsValid"
                Field.FieldName = "IsValid"
                Field.FieldType = "NUMERO"
                Field.Hide = True
                Field.Length = 255
                Field.Letter = ""
                Field.Read_Only = False
                Field.SectionType = "E"
                Field.TabIndex = 15
                Field.Width = 150
                FieldCollection.Add(Field)

                Field = New LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields()
                Field.Coord_X = 0
                Field.Coord_Y = 200
                Field.Description = "ClaveNomina"
                Field.FieldName = "ClaveNomina"
                Field.FieldType = "TEXTO"
                Field.Hide = True
                Field.Length = 300
                Field.Letter = ""
                Field.Read_Only = False
                Field.SectionType = "E"
                Field.TabIndex = 16
                Field.Width = 150
                FieldCollection.Add(Field)


                Field = New LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields()
                Field.Coord_X = 0
                Field.Coord_Y = 200
                Field.Description = "TipoNomina"
                Field.FieldName = "TipoNomina"
                Field.FieldType = "TEXTO"
                Field.Hide = True
                Field.Length = 300
                Field.Letter = ""
                Field.Read_Only = False
                Field.SectionType = "E"
                Field.TabIndex = 16
                Field.Width = 150
                FieldCollection.Add(Field)

                Field = New LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields()
                Field.Coord_X = 0
                Field.Coord_Y = 200
                Field.Description = "PeriodicidadPago"
                Field.FieldName = "PeriodicidadPago"
                Field.FieldType = "TEXTO"
                Field.Hide = True
                Field.Length = 300
                Field.Letter = ""
                Field.Read_Only = False
                Field.SectionType = "E"
                Field.TabIndex = 16
                Field.Width = 150
                FieldCollection.Add(Field)

                Field = New LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields()
                Field.Coord_X = 0
                Field.Coord_Y = 200
                Field.Description = "FechaPago"
                Field.FieldName = "FechaPago"
                Field.FieldType = "FECHA"
                Field.Hide = True
                Field.Length = 300
                Field.Letter = ""
                Field.Read_Only = False
                Field.SectionType = "E"
                Field.TabIndex = 16
                Field.Width = 150
                FieldCollection.Add(Field)

                Field = New LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields()
                Field.Coord_X = 0
                Field.Coord_Y = 220
                Field.Description = "PolizaGenerada"
                Field.FieldName = "PolizaGenerada"
                ' This is the only SINO field in either book.
                Field.FieldType = "SINO"
                Field.Hide = True
                Field.Length = 50
                Field.Letter = ""
                Field.Read_Only = False
                Field.SectionType = "E"
                Field.TabIndex = 20
                Field.Width = 112
                FieldCollection.Add(Field)

                Field = New LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields()
                Field.Coord_X = 0
                Field.Coord_Y = 240
                Field.Description = "FechaGeneracionPoliza"
                Field.FieldName = "FechaGeneracionPoliza"
                Field.FieldType = "FECHA"
                Field.Hide = True
                ' FechaGeneracionPoliza has a length of 50, while the other FECHA fields here use
                ' 100 or 300.
                Field.Length = 50
                Field.Letter = ""
                Field.Read_Only = False
                Field.SectionType = "E"
                Field.TabIndex = 25
                Field.Width = 112
                FieldCollection.Add(Field)

                Field = New LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields()
                Field.Coord_X = 0
                Field.Coord_Y = 200
                Field.Description = "FechaFacturacion"
                Field.FieldName = "FechaFacturacion"
                Field.FieldType = "FECHA"
                Field.Hide = True
                Field.Length = 300
                Field.Letter = ""
                Field.Read_Only = False
                Field.SectionType = "E"
                ' FechaFacturacion is added after FechaGeneracionPoliza but carries the lower
                ' TabIndex 16. Tab order and add order differ here.
                Field.TabIndex = 16
                Field.Width = 150
                FieldCollection.Add(Field)


                Field = New LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields()
                Field.Coord_X = 0
                Field.Coord_Y = 200
                Field.Description = "CanceladoContabilizado"
                Field.FieldName = "CanceladoContabilizado"
                ' CanceladoContabilizado is NUMERO like Cancelado, and is kept as a separate field
                ' from it.
                Field.FieldType = "NUMERO"
                Field.Hide = True
                Field.Length = 300
                Field.Letter = ""
                Field.Read_Only = False
                Field.SectionType = "E"
                Field.TabIndex = 16
                Field.Width = 150
                FieldCollection.Add(Field)


                Field = New LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields()
                Field.Coord_X = 0
                Field.Coord_Y = 220
                Field.Description = "AcuseCancelado"
                Field.FieldName = "AcuseCancelado"
                Field.FieldType = "TEXTO"
                Field.Hide = True
                Field.Length = 4000
                Field.Letter = ""
                Field.Read_Only = False
                Field.SectionType = "E"
                Field.TabIndex = 17
                Field.Width = 420
                FieldCollection.Add(Field)

                Field = New LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields()
                Field.Coord_X = 0
                Field.Coord_Y = 240
                Field.Description = "Descuento"
                Field.FieldName = "Descuento"
                Field.FieldType = "NUMERO"
                Field.Hide = False
                Field.Length = 100
                Field.Letter = ""
                Field.Read_Only = False
                Field.SectionType = "E"
                Field.TabIndex = 18
                Field.Width = 112
                FieldCollection.Add(Field)


                Field = New LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields()
                Field.Coord_X = 0
                Field.Coord_Y = 260
                Field.Description = "ISHPorcentaje"
                Field.FieldName = "ISHPorcentaje"
                ' ISHPorcentaje and ISHImporte are separate NUMERO fields. Nothing in this layout
                ' ties the amount to the percentage.
                Field.FieldType = "NUMERO"
                Field.Hide = False
                Field.Length = 100
                Field.Letter = ""
                Field.Read_Only = False
                Field.SectionType = "E"
                Field.TabIndex = 19
                Field.Width = 112
                FieldCollection.Add(Field)

                Field = New LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields()
                Field.Coord_X = 0
                Field.Coord_Y = 280
                Field.Description = "ISHImporte"
                Field.FieldName = "ISHImporte"
                Field.FieldType = "NUMERO"
                Field.Hide = False
                Field.Length = 100
                Field.Letter = ""
                Field.Read_Only = False
                Field.SectionType = "E"
                Field.TabIndex = 20
                Field.Width = 112
                FieldCollection.Add(Field)

                Field = New LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields()
                Field.Coord_X = 0
                Field.Coord_Y = 300
                Field.Description = "Sucursal"
                Field.FieldName = "Sucursal"
                ' Sucursal is NUMERO with a length of 50.
                Field.FieldType = "NUMERO"
                Field.Hide = False
                Field.Length = 50
                Field.Letter = ""
                Field.Read_Only = False
                Field.SectionType = "E"
                Field.TabIndex = 25
                Field.Width = 112
                FieldCollection.Add(Field)

                Field = New LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields()
                Field.Coord_X = 0
                Field.Coord_Y = 320
                Field.Description = "Version"
                Field.FieldName = "Version"
                Field.FieldType = "TEXTO"
                Field.Hide = False
                Field.Length = 50
                Field.Letter = ""
                Field.Read_Only = False
                Field.SectionType = "E"
                Field.TabIndex = 25
                Field.Width = 112
                FieldCollection.Add(Field)

                Field = New LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields()
                Field.Coord_X = 0
                Field.Coord_Y = 341
                Field.Description = "FormaDePago"
                Field.FieldName = "FormaDePago"
                Field.FieldType = "TEXTO"
                Field.Hide = False
                Field.Length = 50
                Field.Letter = ""
                Field.Read_Only = False
                Field.SectionType = "E"
                Field.TabIndex = 30
                Field.Width = 112
                FieldCollection.Add(Field)


                Field = New LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields()
                Field.Coord_X = 0
                Field.Coord_Y = 362
                Field.Description = "MetodoDePago"
                Field.FieldName = "MetodoDePago"
                Field.FieldType = "TEXTO"
                Field.Hide = False
                Field.Length = 50
                Field.Letter = ""
                Field.Read_Only = False
                Field.SectionType = "E"
                Field.TabIndex = 35
                Field.Width = 112
                FieldCollection.Add(Field)

                Field = New LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields()
                Field.Coord_X = 0
                Field.Coord_Y = 380
                Field.Description = "EstatusSAT"
                Field.FieldName = "EstatusSAT"
                Field.FieldType = "TEXTO"
                Field.Hide = False
                Field.Length = 50
                Field.Letter = ""
                Field.Read_Only = False
                Field.SectionType = "E"
                Field.TabIndex = 36
                Field.Width = 112
                FieldCollection.Add(Field)

                Field = New LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields()
                Field.Coord_X = 0
                Field.Coord_Y = 400
                Field.Description = "FechaIniSAT"
                Field.FieldName = "FechaIniSAT"
                ' FechaIniSAT is typed TEXTO, unlike the FECHA date fields in this book, so it
                ' holds whatever text is written to it.
                Field.FieldType = "TEXTO"
                Field.Hide = False
                Field.Length = 50
                Field.Letter = ""
                Field.Read_Only = False
                Field.SectionType = "E"
                Field.TabIndex = 37
                Field.Width = 112
                FieldCollection.Add(Field)

                Field = New LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields()
                Field.Coord_X = 0
                Field.Coord_Y = 420
                Field.Description = "FechaActualizacionSAT"
                Field.FieldName = "FechaActualizacionSAT"
                ' FechaActualizacionSAT is TEXTO for the same reason as FechaIniSAT, not FECHA.
                Field.FieldType = "TEXTO"
                Field.Hide = False
                Field.Length = 50
                Field.Letter = ""
                Field.Read_Only = False
                Field.SectionType = "E"
                Field.TabIndex = 38
                Field.Width = 112
                FieldCollection.Add(Field)

                Field = New LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields()
                Field.Coord_X = 0
                Field.Coord_Y = 440
                Field.Description = "MontoPago"
                Field.FieldName = "MontoPago"
                ' MontoPago is NUMERO with a length of 50, shorter than the 100 used by Subtotal,
                ' Iva and Total.
                Field.FieldType = "NUMERO"
                Field.Hide = False
                Field.Length = 50
                Field.Letter = ""
                Field.Read_Only = False
                Field.SectionType = "E"
                Field.TabIndex = 39
                Field.Width = 112
                FieldCollection.Add(Field)
                'Cancelacion
                Field = New LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields()
                Field.Coord_X = 0
                Field.Coord_Y = 460
                Field.Description = "FechaCancelacion"
                Field.FieldName = "FechaCancelacion"
                ' FechaCancelacion and FechaCambioEstatus are hidden FECHA fields, separate from
                ' the text status field EstatusSAT above.
                Field.FieldType = "FECHA"
                Field.Hide = True
                Field.Length = 300
                Field.Letter = ""
                Field.Read_Only = False
                Field.SectionType = "E"
                Field.TabIndex = 40
                Field.Width = 150
                FieldCollection.Add(Field)

                Field = New LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields()
                Field.Coord_X = 0
                Field.Coord_Y = 480
                Field.Description = "FechaCambioEstatus"
                Field.FieldName = "FechaCambioEstatus"
                Field.FieldType = "FECHA"
                Field.Hide = True
                Field.Length = 300
                Field.Letter = ""
                Field.Read_Only = False
                Field.SectionType = "E"
                Field.TabIndex = 41
                Field.Width = 150
                FieldCollection.Add(Field)
                'Campo lugar de expedicion
                Field = New LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields()
                Field.Coord_X = 0
                Field.Coord_Y = 500
                Field.Description = "LugarExpedicion"
                Field.FieldName = "LugarExpedicion"
                Field.FieldType = "TEXTO"
                Field.Hide = False
                ' LugarExpedicion allows 500 characters, the same as Observaciones3 to
                ' Observaciones5.
                Field.Length = 500
                Field.Letter = ""
                Field.Read_Only = False
                Field.SectionType = "E"
                Field.TabIndex = 42
                Field.Width = 112
                FieldCollection.Add(Field)

                Field = New LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields()
                Field.Coord_X = 0
                Field.Coord_Y = 520
                Field.Description = "Observaciones1"
                Field.FieldName = "Observaciones1"
                Field.FieldType = "TEXTO"
                Field.Hide = False
                ' Observaciones1 and Observaciones2 allow 5000 characters, the largest length in
                ' this book. Observaciones3 to Observaciones5 allow 500.
                Field.Length = 5000
                Field.Letter = ""
                Field.Read_Only = False
                Field.SectionType = "E"
                Field.TabIndex = 43
                Field.Width = 112
                FieldCollection.Add(Field)

                Field = New LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields()
                Field.Coord_X = 0
                Field.Coord_Y = 540
                Field.Description = "Observaciones2"
                Field.FieldName = "Observaciones2"
                Field.FieldType = "TEXTO"
                Field.Hide = False
                Field.Length = 5000
                Field.Letter = ""
                Field.Read_Only = False
                Field.SectionType = "E"
                Field.TabIndex = 44
                Field.Width = 112
                FieldCollection.Add(Field)

                Field = New LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields()
                Field.Coord_X = 0
                Field.Coord_Y = 560
                Field.Description = "Observaciones3"
                Field.FieldName = "Observaciones3"
                Field.FieldType = "TEXTO"
                Field.Hide = False
                Field.Length = 500
                Field.Letter = ""
                Field.Read_Only = False
                Field.SectionType = "E"
                Field.TabIndex = 45
                Field.Width = 112
                FieldCollection.Add(Field)

                Field = New LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields()
                Field.Coord_X = 0
                Field.Coord_Y = 580
                Field.Description = "Observaciones4"
                Field.FieldName = "Observaciones4"
                Field.FieldType = "TEXTO"
                Field.Hide = False
                Field.Length = 500
                Field.Letter = ""
                Field.Read_Only = False
                Field.SectionType = "E"
                Field.TabIndex = 46
                ' From LugarExpedicion on, Coord_Y rises by 20 per field and TabIndex by 1, so a
                ' new field added after Observaciones5 follows at 620 and 48.
                Field.Width = 112
                FieldCollection.Add(Field)

                Field = New LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields()
                Field.Coord_X = 0
                Field.Coord_Y = 600
                Field.Description = "Observaciones5"
                Field.FieldName = "Observaciones5"
                Field.FieldType = "TEXTO"
                Field.Hide = False
                Field.Length = 500
                Field.Letter = ""
                Field.Read_Only = False
                Field.SectionType = "E"
                Field.TabIndex = 47
                Field.Width = 112
                FieldCollection.Add(Field)

                ' The fields are returned in the order they were added above.
                Return FieldCollection
            Catch ex As Exception
                ' Only the message text is carried over. The original exception type and stack are
                ' not attached, so callers can only catch a plain Exception from this method.
                Throw New Exception(ex.Message)
            End Try
        End Function

        ''' <summary>
        ''' The gMaestra book as Guardata's installer (CLS_Guardata) makes it, the structure Guardata.Core's
        ''' CLS_gMaestraBAL gives the same book.
        ''' </summary>
        Public Overridable Function GetBookStructure(ByVal AssemblyName As String) As CLS_BookStructure
            Dim Template As New CLS_Template With {.Description = m_BookName, .Fields = GetTemplateFieldCollection(), .Version = m_Version}
            Dim BookInfo As New CLS_BookInfo With {.Description = "Tabla maestra de guardata", .IsForModule = True, .Name = m_BookName}
            Return New CLS_BookStructure(AssemblyName, BookInfo, "Tabla maestra de guardata", Template)
        End Function
    End Class
End Namespace
