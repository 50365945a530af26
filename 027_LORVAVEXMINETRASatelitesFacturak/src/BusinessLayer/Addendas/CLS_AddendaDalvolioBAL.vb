' Builds the definition of the addenda book named eFact_AddendaDalvolio.
' GetFieldCollectionStructure creates 34 template fields: 24 header fields with SectionType "E",
' followed by 10 detail fields with SectionType "D". GetBookStructure wraps that collection in a
' body template and pairs it with a new open book record whose folios start at 1, producing a
' CLS_BookStructure for the given assembly name. Each call builds fresh objects and shares no
' state, apart from reading the global gUsuario for the last user. Both methods write any failure
' to the console and rethrow it as a plain Exception that carries only the formatted message.
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects
Imports LORVAVEX.EVRERA.[GLOBAL]

Namespace BusinessLayer.Addendas
	Public Class CLS_AddendaDalvolioBAL


		''' <summary>
		''' GetBookStructure uses this same text as the book name and template description, but it
		''' declares its own local literal instead of this constant, so the two must be changed
		''' together.
		''' </summary>
		Public Const BookName As String = "eFact_AddendaDalvolio"
		Public Const AddendaTypeCode As String = "Dalvolio"


		''' <summary>
		''' Every call returns a new collection. Fields are added one block at a time, all header
		''' fields before any detail field. The header TabIndex runs 0, 0, then 10 to 115 in steps
		''' of 5, and the detail TabIndex starts again at 5 and runs to 50.
		''' </summary>
		Public Shared Function GetFieldCollectionStructure() As CLS_Template_Field_Collection

			Try
				' A new collection per call means a caller can add, remove or edit fields without
				' affecting the result of any other call.
				Dim lFieldCollection As New CLS_Template_Field_Collection
				' lField is reused for every block, but each block assigns a New instance before
				' setting properties, so each Add stores a separate object; dropping a New would
				' make later blocks overwrite a field already added.
				Dim lField As CLS_Template_Fields

				' -------------------------------------------------------------------------
				' Encabezado
				' -------------------------------------------------------------------------
				lField = New CLS_Template_Fields
				' Header fields sit on a grid of three columns at X = 5, 305 and 605, 300 apart,
				' with rows stepping 20 down from Y = 5. For example, the row at Y = 65 holds
				' TiendaRef, PurchaseOrder and Folio at X 5, 305 and 605. The last row, at Y =
				' 165, has only two fields.
				lField.Coord_X = 305
				lField.Coord_Y = 5
				lField.Description = "Version"
				lField.Documentation = ""
				lField.FieldName = "Version"
				lField.FieldType = "Text"
				lField.isMandatory = False
				' Hide is True only on this field and the next one. Their TabIndex of 0 is below
				' every visible header field, whose TabIndex starts at 10.
				lField.Hide = True
				lField.Length = 50
				lField.Letter = "Version"
				lField.Read_Only = False
				lField.SectionType = "E"
				lField.TabIndex = 0
				lFieldCollection.Add(lField)

				lField = New CLS_Template_Fields
				lField.Coord_X = 305
				lField.Coord_Y = 25
				lField.Description = "Version"
				lField.Documentation = ""
				lField.FieldName = "Version"
				lField.FieldType = "Text"
				lField.isMandatory = False
				lField.Hide = True
				lField.Length = 50
				lField.Letter = "Version"
				lField.Read_Only = False
				lField.SectionType = "E"
				lField.TabIndex = 0
				lFieldCollection.Add(lField)

				'2 RFC del Emisor
				lField = New CLS_Template_Fields
				lField.Coord_X = 5
				lField.Coord_Y = 5
				lField.DefaultValue = ""
				lField.Description = "ProveedorRFC"
				lField.Documentation = ""
				lField.FieldName = "ProveedorRFC"
				lField.FieldType = "Text"
				lField.isMandatory = True
				' No other field sets HelpId. Because the value comes from a call,
				' DefaultBooks.Client.GetOrCreateRFCHelp runs every time the field structure is
				' built, including through GetBookStructure.
				lField.HelpId = DefaultBooks.Client.GetOrCreateRFCHelp()
				lField.Length = 20
				lField.Letter = String.Empty
				lField.Read_Only = False
				lField.SectionType = "E"
				lField.TabIndex = 10
				lFieldCollection.Add(lField)

				'3 Nombre (Razon Social del Emisor)
				lField = New CLS_Template_Fields
				lField.Coord_X = 5
				lField.Coord_Y = 25
				lField.DefaultValue = ""
				lField.Description = "Razon Social"
				lField.Documentation = ""
				lField.FieldName = "Razonsocial"
				lField.FieldType = "Text"
				lField.isMandatory = True
				lField.Length = 100
				lField.Letter = String.Empty
				lField.Read_Only = False
				lField.SectionType = "E"
				lField.TabIndex = 15
				' Razonsocial is the only field that sets Width. Every other field keeps the Width
				' that CLS_Template_Fields starts with.
				lField.Width = 300
				lFieldCollection.Add(lField)

				'4 Nombre (Nombre Contacto)
				lField = New CLS_Template_Fields
				lField.Coord_X = 5
				lField.Coord_Y = 45
				lField.Description = "ContactoNombre"
				lField.Documentation = ""
				lField.FieldName = "ContactoNombre"
				lField.FieldType = "Text"
				lField.isMandatory = True
				lField.Length = 50
				lField.Letter = String.Empty
				lField.Read_Only = False
				lField.SectionType = "E"
				lField.TabIndex = 20
				lFieldCollection.Add(lField)

				'5 Cargo (cargo contacto)
				lField = New CLS_Template_Fields
				lField.Coord_X = 305
				lField.Coord_Y = 45
				lField.Description = "Cargo"
				lField.Documentation = ""
				lField.FieldName = "Cargo"
				' Only Cargo and IVA use the FieldType string "Select Case"; every other field in
				' the collection uses "Text".
				lField.FieldType = "Select Case"
				lField.isMandatory = True
				lField.Length = 50
				lField.Letter = String.Empty
				lField.Read_Only = False
				lField.SectionType = "E"
				lField.TabIndex = 25
				lFieldCollection.Add(lField)

				'5 Fecha de reporte
				lField = New CLS_Template_Fields
				lField.Coord_X = 605
				lField.Coord_Y = 45
				lField.Description = "Fecha de reporte"
				lField.Documentation = ""
				lField.FieldName = "Fecha de reporte"
				lField.FieldType = "Text"
				' The header fields marked mandatory are ProveedorRFC, Razonsocial,
				' ContactoNombre, Cargo, this date field, TiendaRef, PurchaseOrder, Folio,
				' UnidadMedida, Moneda, IVA, the notification-mail field, and the first Serie and
				' Serie Correo electronico fields. The two Version fields and all fields from
				' TabIndex 70 onward, except Moneda and IVA, are optional.
				lField.isMandatory = True
				lField.Length = 50
				lField.Letter = String.Empty
				lField.Read_Only = False
				lField.SectionType = "E"
				lField.TabIndex = 30
				lFieldCollection.Add(lField)

				'6 Sucursal(Destino de mercancia)
				lField = New CLS_Template_Fields
				lField.Coord_X = 5
				lField.Coord_Y = 65
				lField.DefaultValue = ""
				lField.Description = "Tienda"
				lField.Documentation = ""
				lField.FieldName = "TiendaRef"
				lField.FieldType = "Text"
				lField.isMandatory = True
				lField.Length = 50
				lField.Letter = String.Empty
				lField.Read_Only = False
				lField.SectionType = "E"
				lField.TabIndex = 35
				lFieldCollection.Add(lField)

				'7 Orden de compra
				lField = New CLS_Template_Fields
				lField.Coord_X = 305
				lField.Coord_Y = 65
				lField.DefaultValue = ""
				lField.Description = "Purchase Order"
				lField.Documentation = ""
				lField.FieldName = "PurchaseOrder"
				lField.FieldType = "Text"
				lField.isMandatory = True
				lField.Length = 50
				lField.Letter = String.Empty
				lField.Read_Only = False
				lField.SectionType = "E"
				lField.TabIndex = 40
				lFieldCollection.Add(lField)

				'8 Folio 
				lField = New CLS_Template_Fields
				lField.Coord_X = 605
				lField.Coord_Y = 65
				lField.Description = "Folio"
				lField.Documentation = ""
				lField.FieldName = "Folio"
				lField.FieldType = "Text"
				lField.isMandatory = True
				lField.Length = 50
				lField.Letter = String.Empty
				lField.Read_Only = False
				lField.SectionType = "E"
				lField.TabIndex = 45
				lFieldCollection.Add(lField)

				'9  Folio del Comx
				lField = New CLS_Template_Fields
				lField.Coord_X = 5
				lField.Coord_Y = 85
				lField.Description = "UnidadMedida"
				lField.Documentation = ""
				lField.FieldName = "UnidadMedida"
				lField.FieldType = "Text"
				lField.isMandatory = True
				lField.Length = 50
				lField.Letter = "UnidadMedida"
				lField.Read_Only = False
				lField.SectionType = "E"
				lField.TabIndex = 50
				lFieldCollection.Add(lField)

				'10 Serie del Emisor
				lField = New CLS_Template_Fields
				lField.Coord_X = 305
				lField.Coord_Y = 85
				' Several header and detail fields default to the literal "Serie", some set an
				' empty default, and the rest never assign DefaultValue and so keep the property's
				' initial value.
				lField.DefaultValue = "Serie"
				lField.Description = "Serie"
				lField.Documentation = "Serie"
				lField.FieldName = "Serie"
				lField.FieldType = "Text"
				lField.isMandatory = True
				lField.Length = 50
				lField.Letter = "Serie"
				lField.Read_Only = False
				lField.SectionType = "E"
				lField.TabIndex = 55
				lFieldCollection.Add(lField)

				'17 Correo electronico
				lField = New CLS_Template_Fields
				lField.Coord_X = 605
				lField.Coord_Y = 85
				lField.DefaultValue = "Serie"
				lField.Description = "Serie Correo electronico"
				lField.Documentation = "Serie"
				lField.FieldName = "Serie Correo electronico"
				lField.FieldType = "Text"
				lField.isMandatory = True
				lField.Length = 50
				lField.Letter = "Serie"
				lField.Read_Only = False
				lField.SectionType = "E"
				lField.TabIndex = 60
				lFieldCollection.Add(lField)

				'18 Correos de notificaci n 
				lField = New CLS_Template_Fields
				lField.Coord_X = 5
				lField.Coord_Y = 105
				lField.Description = "Correos de notificaci n"
				lField.Documentation = ""
				lField.FieldName = "Correos de notificaci n"
				lField.FieldType = "Text"
				lField.isMandatory = True
				lField.Length = 50
				lField.Letter = "Correos de notificaci n"
				lField.Read_Only = False
				lField.SectionType = "E"
				lField.TabIndex = 65
				lFieldCollection.Add(lField)

				lField = New CLS_Template_Fields
				lField.Coord_X = 305
				lField.Coord_Y = 105
				lField.DefaultValue = "Serie"
				lField.Description = "Serie"
				lField.Documentation = "Serie"
				lField.FieldName = "Serie"
				lField.FieldType = "Text"
				' This second Serie field, at TabIndex 70, differs from the one at TabIndex 55 in
				' being optional and in its grid position, at X = 305 and Y = 105.
				lField.isMandatory = False
				lField.Length = 50
				lField.Letter = "Serie"
				lField.Read_Only = False
				lField.SectionType = "E"
				lField.TabIndex = 70
				lFieldCollection.Add(lField)

				lField = New CLS_Template_Fields
				lField.Coord_X = 605
				lField.Coord_Y = 105
				lField.Description = "Serie Correo electronico"
				lField.Documentation = ""
				lField.FieldName = "Serie Correo electronico"
				lField.FieldType = "Text"
				lField.isMandatory = False
				lField.Length = 50
				lField.Letter = "Serie Correo electronico"
				lField.Read_Only = False
				lField.SectionType = "E"
				lField.TabIndex = 75
				lFieldCollection.Add(lField)

				'11 Tipo de cambio
				lField = New CLS_Template_Fields
				lField.Coord_X = 5
				lField.Coord_Y = 125
				lField.Description = "Tipo de cambio"
				lField.Documentation = ""
				lField.FieldName = "Tipo de cambio"
				lField.FieldType = "Text"
				' Tipo de cambio is optional while Moneda, on the same row, is mandatory, so the
				' form can be completed without an exchange rate.
				lField.isMandatory = False
				lField.Length = 50
				lField.Letter = String.Empty
				lField.Read_Only = False
				lField.SectionType = "E"
				lField.TabIndex = 80
				lFieldCollection.Add(lField)

				'12 Moneda
				lField = New CLS_Template_Fields
				lField.Coord_X = 305
				lField.Coord_Y = 125
				lField.Description = "Moneda"
				lField.Documentation = ""
				lField.FieldName = "Moneda"
				lField.FieldType = "Text"
				lField.isMandatory = True
				lField.Length = 50
				lField.Letter = String.Empty
				lField.Read_Only = False
				lField.SectionType = "E"
				lField.TabIndex = 85
				lFieldCollection.Add(lField)

				'13 Iva
				lField = New CLS_Template_Fields
				lField.Coord_X = 605
				lField.Coord_Y = 125
				lField.Description = "IVA"
				lField.Documentation = ""
				lField.FieldName = "IVA"
				lField.FieldType = "Select Case"
				lField.isMandatory = True
				lField.Length = 50
				lField.Letter = String.Empty
				lField.Read_Only = False
				lField.SectionType = "E"
				lField.TabIndex = 90
				lFieldCollection.Add(lField)

				'14 Referencia
				lField = New CLS_Template_Fields
				lField.Coord_X = 5
				lField.Coord_Y = 145
				lField.DefaultValue = "Serie"
				lField.Description = "Referencia"
				lField.Documentation = ""
				lField.FieldName = "Referencia"
				lField.FieldType = "Text"
				lField.isMandatory = False
				lField.Length = 50
				lField.Letter = String.Empty
				lField.Read_Only = False
				lField.SectionType = "E"
				lField.TabIndex = 95
				lFieldCollection.Add(lField)

				'15 TotalLetra
				lField = New CLS_Template_Fields
				lField.Coord_X = 305
				lField.Coord_Y = 145
				lField.Description = "TotalLetra"
				lField.Documentation = ""
				lField.FieldName = "TotalLetra"
				lField.FieldType = "Text"
				lField.isMandatory = False
				lField.Length = 50
				lField.Letter = String.Empty
				lField.Read_Only = False
				lField.SectionType = "E"
				lField.TabIndex = 100
				lFieldCollection.Add(lField)

				'16 Montooriginal
				lField = New CLS_Template_Fields
				lField.Coord_X = 605
				lField.Coord_Y = 145
				lField.Description = "Montooriginal"
				lField.Documentation = ""
				lField.FieldName = "Montooriginal"
				lField.FieldType = "Text"
				lField.isMandatory = False
				lField.Length = 50
				lField.Letter = String.Empty
				lField.Read_Only = False
				lField.SectionType = "E"
				lField.TabIndex = 105
				lFieldCollection.Add(lField)

				'17 ID de la Transferencia Electrónica de Fondos
				lField = New CLS_Template_Fields
				lField.Coord_X = 5
				lField.Coord_Y = 165
				lField.Description = "Faltante"
				lField.Documentation = ""
				lField.FieldName = "Faltante"
				lField.FieldType = "Text"
				lField.isMandatory = False
				lField.Length = 50
				lField.Letter = String.Empty
				lField.Read_Only = False
				lField.SectionType = "E"
				lField.TabIndex = 110
				lFieldCollection.Add(lField)

				lField = New CLS_Template_Fields
				lField.Coord_X = 305
				lField.Coord_Y = 165
				lField.DefaultValue = "Serie"
				lField.Description = "Referencia2"
				lField.Documentation = ""
				lField.FieldName = "Referencia2"
				lField.FieldType = "Text"
				lField.isMandatory = False
				lField.Length = 50
				lField.Letter = String.Empty
				lField.Read_Only = False
				lField.SectionType = "E"
				lField.TabIndex = 115
				lFieldCollection.Add(lField)

				' -------------------------------------------------------------------------
				' Detalles
				' -------------------------------------------------------------------------

				'18 GLN del Farmer
				lField = New CLS_Template_Fields
				' All detail fields are left at X = 0 and Y = 0, so their placement is not set per
				' field the way the header grid is. Their order comes only from the TabIndex,
				' which runs from 5 to 50 in steps of 5.
				lField.Coord_X = 0
				lField.Coord_Y = 0
				lField.DefaultValue = "Serie"
				lField.Description = "Farmer GLN"
				lField.Documentation = ""
				lField.FieldName = "Farmer GLN"
				lField.FieldType = "Text"
				lField.isMandatory = False
				lField.Length = 50
				lField.Letter = String.Empty
				lField.Read_Only = False
				lField.SectionType = "D"
				lField.TabIndex = 5
				lFieldCollection.Add(lField)

				lField = New CLS_Template_Fields
				lField.Coord_X = 0
				lField.Coord_Y = 0
				lField.Description = "Precio"
				lField.Documentation = ""
				lField.FieldName = "Precio"
				lField.FieldType = "Text"
				' The only mandatory detail fields are Precio, Costo and Importe; the other seven
				' detail fields are optional.
				lField.isMandatory = True
				lField.Length = 50
				lField.Letter = String.Empty
				lField.Read_Only = False
				lField.SectionType = "D"
				lField.TabIndex = 10
				lFieldCollection.Add(lField)

				'20 LIM1
				lField = New CLS_Template_Fields
				lField.Coord_X = 0
				lField.Coord_Y = 0
				lField.Description = "LIM1"
				lField.Documentation = ""
				lField.FieldName = "LIM1"
				lField.FieldType = "Text"
				lField.isMandatory = False
				lField.Length = 50
				lField.Letter = String.Empty
				lField.Read_Only = False
				lField.SectionType = "D"
				lField.TabIndex = 15
				lFieldCollection.Add(lField)

				'21 LIM2
				lField = New CLS_Template_Fields
				lField.Coord_X = 0
				lField.Coord_Y = 0
				lField.DefaultValue = "Serie"
				lField.Description = "LIM2"
				lField.Documentation = ""
				lField.FieldName = "LIM2"
				lField.FieldType = "Text"
				lField.isMandatory = False
				lField.Length = 50
				lField.Letter = String.Empty
				lField.Read_Only = False
				lField.SectionType = "D"
				lField.TabIndex = 20
				lFieldCollection.Add(lField)

				'22 Codigo de barras del producto
				lField = New CLS_Template_Fields
				lField.Coord_X = 0
				lField.Coord_Y = 0
				lField.Description = "Codigo de barras del producto"
				lField.Documentation = ""
				lField.FieldName = "Codigo de barras del producto"
				lField.FieldType = "Text"
				lField.isMandatory = False
				lField.Length = 50
				lField.Letter = String.Empty
				lField.Read_Only = False
				lField.SectionType = "D"
				lField.TabIndex = 25
				lFieldCollection.Add(lField)

				'23 Costo
				lField = New CLS_Template_Fields
				lField.Coord_X = 0
				lField.Coord_Y = 0
				lField.Description = "Costo"
				lField.Documentation = ""
				lField.FieldName = "Costo"
				lField.FieldType = "Text"
				lField.isMandatory = True
				lField.Length = 50
				lField.Letter = "Costo"
				lField.Read_Only = False
				lField.SectionType = "D"
				lField.TabIndex = 30
				lFieldCollection.Add(lField)

				'24 Importe 
				lField = New CLS_Template_Fields
				lField.Coord_X = 0
				lField.Coord_Y = 0
				lField.Description = "Importe"
				lField.Documentation = ""
				lField.FieldName = "Importe"
				lField.FieldType = "Text"
				lField.isMandatory = True
				lField.Length = 50
				lField.Letter = "Importe"
				lField.Read_Only = False
				lField.SectionType = "D"
				lField.TabIndex = 35
				' Importe and Existencias are the only fields marked isTotalizable; no other field
				' sets that flag.
				lField.isTotalizable = True
				lFieldCollection.Add(lField)

				'25 Codigo de barras del producto
				lField = New CLS_Template_Fields
				lField.Coord_X = 0
				lField.Coord_Y = 0
				lField.DefaultValue = "Serie"
				lField.Description = "Codigo de barras del producto"
				lField.Documentation = ""
				lField.FieldName = "Codigo de barras del producto"
				lField.FieldType = "Text"
				lField.isMandatory = False
				lField.Length = 50
				lField.Letter = "Codigo de barras del producto"
				lField.Read_Only = False
				lField.SectionType = "D"
				lField.TabIndex = 40
				lFieldCollection.Add(lField)

				'26 Descripcion de la mercancia
				lField = New CLS_Template_Fields
				lField.Coord_X = 0
				lField.Coord_Y = 0
				lField.DefaultValue = "Serie"
				lField.Description = "Descripcion de la mercancia"
				lField.Documentation = ""
				lField.FieldName = "Descripcion de la mercancia"
				lField.FieldType = "Text"
				lField.isMandatory = False
				lField.Length = 50
				lField.Letter = "Descripcion de la mercancia"
				lField.Read_Only = False
				lField.SectionType = "D"
				lField.TabIndex = 45
				lFieldCollection.Add(lField)

				'28 Existencias 
				lField = New CLS_Template_Fields
				lField.Coord_X = 0
				lField.Coord_Y = 0
				lField.DefaultValue = String.Empty
				lField.Description = "Existencias"
				lField.Documentation = ""
				lField.FieldName = "Existencias"
				lField.FieldType = "Text"
				' Existencias is the only field that assigns Formula, and it assigns an empty
				' string.
				lField.Formula = ""
				lField.isMandatory = False
				lField.isTotalizable = True
				lField.Length = 50
				lField.Letter = "Existencias"
				lField.Read_Only = False
				lField.SectionType = "D"
				lField.TabIndex = 50
				lFieldCollection.Add(lField)

				' The collection returned here holds 34 fields in the order they were added.
				Return lFieldCollection
			Catch ex As Exception
				' The format places the inner message directly after the text, so an inner message
				' "X" yields "Error al generar la estructura de campos X.". The new Exception
				' carries only this text, not the caught exception.
				Dim sError As String = String.Format("Error al generar la estructura de campos {0}.", ex.Message)
				Console.WriteLine(sError)
				Throw New Exception(sError)
			End Try
		End Function


		''' <summary>
		''' Produces a complete book definition: a new CLS_BookInfo, plus a CLS_Template whose
		''' Fields come from GetFieldCollectionStructure. AssemblyName is passed through unchanged
		''' to the CLS_BookStructure constructor.
		''' </summary>
		Public Shared Function GetBookStructure(AssemblyName As String) As CLS_BookStructure
			Try

				' This literal equals the BookName constant, and it becomes both the book name and
				' the body template description.
				Dim lBookName As String = "eFact_AddendaDalvolio"
				Dim lBookInfo As New CLS_BookInfo
				Dim lBodyTemplate As CLS_Template

				' ActualFolio and InitialFolio are both set to 1, so the new book begins numbering
				' at its first folio.
				lBookInfo.ActualFolio = 1
				lBookInfo.InitialFolio = 1
				' gUsuario is read at call time, so it must be set before this method runs.
				' Anything thrown while reading Login is wrapped by the Catch below, like every
				' other failure.
				lBookInfo.LastUser = gUsuario.Login
				lBookInfo.Name = lBookName
				lBookInfo.Description = ""
				lBookInfo.Status = CLS_BookInfo.eStatus.Open


				' The body template takes the book name as its description and a new field
				' collection on every call, so two book structures never share field objects.
				lBodyTemplate = New CLS_Template
				lBodyTemplate.Description = lBookName
				lBodyTemplate.Fields = GetFieldCollectionStructure()


				' The book name is passed both inside lBookInfo and as its own argument, and both
				' use the same local value.
				Return New CLS_BookStructure(AssemblyName, lBookInfo, lBookName, lBodyTemplate)
			Catch ex As Exception
				' Failures from GetFieldCollectionStructure arrive here already wrapped and are
				' wrapped again. An inner message "X" then becomes "Error al generar la estructura
				' del libro de addenda Error al generar la estructura de campos X..".
				Dim sError As String = String.Format("Error al generar la estructura del libro de addenda {0}.", ex.Message)
				Console.WriteLine(sError)
				Throw New Exception(sError)
			End Try
		End Function

	End Class
End Namespace
