' Defines, in code, the field layouts for the payment-receipt complement books: a "Complemento de
' Pago 1.0" header, the payment ("Pago") book and the related-document ("DoctoRelacionado") book.
' Each GetTemplateFieldCollection method builds its field list by creating a new
' CLS_Template_Fields for each field, setting its position, type, visibility, length and
' documentation, and adding it to the collection in order. GetBookStructure2 and GetBookStructure3
' put collections 2 and 3 into a CLS_Template, pair it with a CLS_BookInfo and pass both to the
' CLS_BookStructure constructor. These two methods read the class-level _BookName2, _BookName3 and
' _Version values, which are set elsewhere in the partial class. On failure, the field builders
' throw a new exception that carries only the original message, while the book builders add the
' method name to the message and attach the original exception.
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects

Namespace Global.LORVAVEX.MINETRA.Satelites.Guardata.Core.BusinessLayer.Complementos


	Partial Public Class CLS_RecepcionPagosBAL

#Region "Complemento de Pago 1.0"
		''' <summary>
		''' Builds the four header fields. Version is the only visible field here; it is mandatory
		''' and read-only, with default "1.0". OperacionID, OperacionBookId and OperacionGenericId
		''' are hidden fields that tie the complement to a prefactura. The order of the Add calls
		''' sets the order of the collection.
		''' </summary>
		Private Function GetTemplateFieldCollection() As CLS_Template_Field_Collection
			Try
				Dim _Result As New CLS_Template_Field_Collection
				' The object created here is replaced before it is used. Each block below assigns
				' a new instance before setting any properties, so a later block's settings never
				' change an object that was already added.
				Dim _Field As New CLS_Template_Fields

				_Field = New CLS_Template_Fields
				' Coord_Y grows by 20 per field (20, 40, 60, 80). Coord_X is 5 for the first two
				' fields and 50 for the last two.
				_Field.Coord_X = 5
				_Field.Coord_Y = 20
				_Field.Description = "Version"
				_Field.FieldName = "Version"
				_Field.FieldType = "TEXTO"
				_Field.Hide = False
				_Field.Length = 50
				_Field.isMandatory = True
				_Field.Letter = ""
				_Field.Read_Only = True
				_Field.SectionType = "E"
				_Field.TabIndex = 1
				_Field.Width = 112
				' This default is the string "1.0", whereas the two hidden Operacion id fields
				' below use the number 0 as their default.
				_Field.DefaultValue = "1.0"
				_Field.Documentation = "Version del complemento."

				_Result.Add(_Field)

				' OperacionID never sets Length or DefaultValue, so it keeps whatever
				' CLS_Template_Fields starts with. Its TabIndex of 29 places it after Version
				' (TabIndex 1) in tab order.
				_Field = New CLS_Template_Fields
				_Field.Coord_X = 5
				_Field.Coord_Y = 40
				_Field.Description = "OperacionID"
				_Field.Documentation = "Numero de documento de la prefactura con la cual se relaciona esta información del complemento."
				_Field.FieldName = "OperacionID"
				_Field.FieldType = "NUMERO"
				_Field.Hide = True
				_Field.isMandatory = False
				_Field.Letter = ""
				_Field.Read_Only = True
				_Field.SectionType = "E"
				_Field.TabIndex = 29
				_Field.Width = 112
				_Result.Add(_Field)


				_Field = New CLS_Template_Fields
				_Field.Coord_X = 50
				_Field.Coord_Y = 60
				_Field.Description = "OperacionBookId"
				_Field.Documentation = "Id del book de la prefactura a la que se relaciona este complemento."
				_Field.FieldName = "OperacionBookId"
				_Field.FieldType = "NUMERO"
				_Field.Hide = True
				_Field.Length = 50
				_Field.isMandatory = False
				_Field.Letter = ""
				_Field.Read_Only = False
				_Field.SectionType = "E"
				_Field.TabIndex = 30
				_Field.Width = 112
				' This is a numeric zero, not a string, so whatever reads DefaultValue gets an
				' integer for this field.
				_Field.DefaultValue = 0
				_Result.Add(_Field)

				_Field = New CLS_Template_Fields
				_Field.Coord_X = 50
				_Field.Coord_Y = 80
				_Field.Description = "OperacionGenericId"
				_Field.Documentation = "Numero de documento de la prefactura que se relaciona a este complemento."
				_Field.FieldName = "OperacionGenericId"
				_Field.FieldType = "NUMERO"
				_Field.Hide = True
				_Field.Length = 50
				_Field.isMandatory = False
				' "AC" is the only non-empty Letter set in this file; every other field, in all
				' three collections, uses "".
				_Field.Letter = "AC"
				_Field.Read_Only = False
				_Field.SectionType = "E"
				_Field.TabIndex = 31
				_Field.Width = 112
				_Field.DefaultValue = 0
				_Result.Add(_Field)

				Return _Result

			Catch ex As Exception
				' Only ex.Message is carried over. The original exception type and its inner
				' exception are not attached, unlike the wrapping in GetBookStructure2 and
				' GetBookStructure3.
				Throw New Exception(ex.Message)
			End Try
		End Function

#End Region

#Region "Recepcion de pagos"
		''' <summary>
		''' Assembles the payment book. The AssemblyName argument goes only to the CLS_BookStructure
		''' constructor, while BookInfo.ModuleName is always taken from the
		''' Facturak.My.Resources.AssemblyName resource. Because any failure is rethrown, a normal
		''' return always yields the newly constructed object and never Nothing.
		''' </summary>
		Public Function GetBookStructure2(ByVal AssemblyName As String) As CLS_BookStructure
			Dim o_Resultado As CLS_BookStructure = Nothing

			Try

				Dim o_BookInfo As New CLS_BookInfo
				With o_BookInfo
					.Description = "Complemento RecepcionPagos Pago"
					.IsForModule = True
					' _BookName2 is used both as the book name and as the template description
					' below, so the book and its template are named the same.
					.Name = _BookName2
					.ModuleName = Facturak.My.Resources.AssemblyName
				End With

				Dim o_Template As New CLS_Template
				With o_Template
					.Description = _BookName2
					' Builds the field list while the template is being set up. An error raised
					' inside GetTemplateFieldCollection2 reaches the Catch below as a plain
					' message; for example, "X" becomes "GetBookStructure2: X".
					.Fields = GetTemplateFieldCollection2()
					.Version = _Version
				End With

				' The description literal is repeated from BookInfo.Description above. Editing
				' only one of them makes the two descriptions differ.
				o_Resultado = New CLS_BookStructure(AssemblyName, o_BookInfo, "Complemento RecepcionPagos Pago", o_Template)

			Catch ex As Exception
				Dim s_Message As String = String.Format("GetBookStructure2: {0}", ex.Message)
				' Wraps the error with the method name as a prefix and keeps the original
				' exception as InnerException, so both the location and the cause stay available.
				Throw New Exception(s_Message, ex)
			End Try
			Return o_Resultado
		End Function

		''' <summary>
		''' Builds the 24 fields of the payment book. The first 16 fields, CuentaPago through
		''' SelloPago, are visible and all share TabIndex 1. The remaining 8 are hidden, with
		''' TabIndex values from 29 to 35. Coord_Y mostly steps by 20 from 0 to 460, but it jumps
		''' from 120 to 160 between NumOperacion and RfcEmisorCtaOrd.
		''' </summary>
		Private Function GetTemplateFieldCollection2() As CLS_Template_Field_Collection
			Try
				Dim _Result As New CLS_Template_Field_Collection
				Dim _Field As New CLS_Template_Fields

				_Field = New CLS_Template_Fields
				_Field.Coord_X = 5
				_Field.Coord_Y = 0
				_Field.Description = "Cuenta Pago"
				_Field.FieldName = "CuentaPago"
				' "CLAVE" appears only on this field. The other field types used in this file are
				' TEXTO, FECHA and NUMERO.
				_Field.FieldType = "CLAVE"
				_Field.Hide = False
				_Field.Length = 50
				_Field.isMandatory = False
				_Field.Letter = ""
				_Field.Read_Only = False
				_Field.SectionType = "E"
				_Field.TabIndex = 1
				_Field.Width = 112
				_Field.Documentation = "Cuenta donde se registrara el pago."
				_Result.Add(_Field)

				_Field = New CLS_Template_Fields
				_Field.Coord_X = 5
				_Field.Coord_Y = 20
				_Field.Description = "FechaPago"
				_Field.FieldName = "FechaPago"
				' FechaPago is the only field in this file typed "FECHA".
				_Field.FieldType = "FECHA"
				_Field.Hide = False
				_Field.Length = 50
				_Field.isMandatory = False
				_Field.Letter = ""
				_Field.Read_Only = False
				_Field.SectionType = "E"
				_Field.TabIndex = 1
				_Field.Width = 112
				_Field.Documentation = "Fecha de Pago"
				_Result.Add(_Field)

				_Field = New CLS_Template_Fields
				_Field.Coord_X = 5
				_Field.Coord_Y = 40
				_Field.Description = "FormaDePagoP"
				_Field.FieldName = "FormaDePagoP"
				_Field.FieldType = "TEXTO"
				_Field.Hide = False
				_Field.Length = 50
				_Field.isMandatory = False
				_Field.Letter = ""
				_Field.Read_Only = False
				_Field.SectionType = "E"
				_Field.TabIndex = 1
				_Field.Width = 112
				_Field.Documentation = "Forma de PagoP"
				_Result.Add(_Field)

				_Field = New CLS_Template_Fields
				_Field.Coord_X = 5
				_Field.Coord_Y = 60
				_Field.Description = "MonedaP"
				_Field.FieldName = "MonedaP"
				_Field.FieldType = "TEXTO"
				_Field.Hide = False
				_Field.Length = 50
				_Field.isMandatory = False
				_Field.Letter = ""
				_Field.Read_Only = False
				_Field.SectionType = "E"
				_Field.TabIndex = 1
				_Field.Width = 112
				_Field.Documentation = "MonedaP"
				_Result.Add(_Field)

				_Field = New CLS_Template_Fields
				_Field.Coord_X = 5
				_Field.Coord_Y = 80
				_Field.Description = "TipoCambioP"
				_Field.FieldName = "TipoCambioP"
				_Field.FieldType = "TEXTO"
				_Field.Hide = False
				_Field.Length = 50
				_Field.isMandatory = False
				_Field.Letter = ""
				_Field.Read_Only = False
				_Field.SectionType = "E"
				_Field.TabIndex = 1
				_Field.Width = 112
				_Field.Documentation = "TipoCambioP"
				_Result.Add(_Field)

				_Field = New CLS_Template_Fields
				_Field.Coord_X = 5
				_Field.Coord_Y = 100
				_Field.Description = "Monto"
				_Field.FieldName = "Monto"
				_Field.FieldType = "TEXTO"
				_Field.Hide = False
				_Field.Length = 50
				_Field.isMandatory = False
				_Field.Letter = ""
				_Field.Read_Only = False
				_Field.SectionType = "E"
				_Field.TabIndex = 1
				_Field.Width = 112
				_Field.Documentation = "Monto"
				_Result.Add(_Field)


				_Field = New CLS_Template_Fields
				_Field.Coord_X = 5
				_Field.Coord_Y = 120
				_Field.Description = "NumOperacion"
				_Field.FieldName = "NumOperacion"
				_Field.FieldType = "TEXTO"
				_Field.Hide = False
				' Length is set per field and is separate from Width. Every field keeps Width 112,
				' while Length is 50 for most fields and 100 here, 300 for NomBancoOrdExt, 500 for
				' CertPago and SelloPago, and 8200 for CadPago.
				_Field.Length = 100
				_Field.isMandatory = False
				_Field.Letter = ""
				_Field.Read_Only = False
				_Field.SectionType = "E"
				_Field.TabIndex = 1
				_Field.Width = 112
				_Field.Documentation = "NumOperacion"
				_Result.Add(_Field)

				_Field = New CLS_Template_Fields
				_Field.Coord_X = 5
				_Field.Coord_Y = 160
				_Field.Description = "RfcEmisorCtaOrd"
				_Field.FieldName = "RfcEmisorCtaOrd"
				_Field.FieldType = "TEXTO"
				_Field.Hide = False
				_Field.Length = 50
				_Field.isMandatory = False
				_Field.Letter = ""
				_Field.Read_Only = False
				_Field.SectionType = "E"
				_Field.TabIndex = 1
				_Field.Width = 112
				_Field.Documentation = "RfcEmisorCtaOrd"
				_Result.Add(_Field)

				_Field = New CLS_Template_Fields
				_Field.Coord_X = 5
				_Field.Coord_Y = 180
				_Field.Description = "NomBancoOrdExt"
				_Field.FieldName = "NomBancoOrdExt"
				_Field.FieldType = "TEXTO"
				_Field.Hide = False
				_Field.Length = 300
				_Field.isMandatory = False
				_Field.Letter = ""
				_Field.Read_Only = False
				_Field.SectionType = "E"
				_Field.TabIndex = 1
				_Field.Width = 112
				_Field.Documentation = "NomBancoOrdExt"
				_Result.Add(_Field)

				_Field = New CLS_Template_Fields
				_Field.Coord_X = 5
				_Field.Coord_Y = 200
				_Field.Description = "CtaOrdenante"
				_Field.FieldName = "CtaOrdenante"
				_Field.FieldType = "TEXTO"
				_Field.Hide = False
				_Field.Length = 50
				_Field.isMandatory = False
				_Field.Letter = ""
				_Field.Read_Only = False
				_Field.SectionType = "E"
				_Field.TabIndex = 1
				_Field.Width = 112
				_Field.Documentation = "CtaOrdenante"
				_Result.Add(_Field)

				_Field = New CLS_Template_Fields
				_Field.Coord_X = 5
				_Field.Coord_Y = 220
				_Field.Description = "RfcEmisorCtaBen"
				_Field.FieldName = "RfcEmisorCtaBen"
				_Field.FieldType = "TEXTO"
				_Field.Hide = False
				_Field.Length = 50
				_Field.isMandatory = False
				_Field.Letter = ""
				_Field.Read_Only = False
				_Field.SectionType = "E"
				_Field.TabIndex = 1
				_Field.Width = 112
				_Field.Documentation = "RfcEmisorCtaBen"
				_Result.Add(_Field)

				_Field = New CLS_Template_Fields
				_Field.Coord_X = 5
				_Field.Coord_Y = 240
				_Field.Description = "CtaBeneficiario"
				_Field.FieldName = "CtaBeneficiario"
				_Field.FieldType = "TEXTO"
				_Field.Hide = False
				_Field.Length = 50
				_Field.isMandatory = False
				_Field.Letter = ""
				_Field.Read_Only = False
				_Field.SectionType = "E"
				_Field.TabIndex = 1
				_Field.Width = 112
				_Field.Documentation = "CtaBeneficiario"
				_Result.Add(_Field)


				_Field = New CLS_Template_Fields
				_Field.Coord_X = 5
				_Field.Coord_Y = 260
				_Field.Description = "TipoCadPago"
				_Field.FieldName = "TipoCadPago"
				_Field.FieldType = "TEXTO"
				_Field.Hide = False
				_Field.Length = 50
				_Field.isMandatory = False
				_Field.Letter = ""
				_Field.Read_Only = False
				_Field.SectionType = "E"
				_Field.TabIndex = 1
				_Field.Width = 112
				_Field.Documentation = "TipoCadPago"
				_Result.Add(_Field)

				_Field = New CLS_Template_Fields
				_Field.Coord_X = 5
				_Field.Coord_Y = 280
				_Field.Description = "CertPago"
				_Field.FieldName = "CertPago"
				_Field.FieldType = "TEXTO"
				_Field.Hide = False
				_Field.Length = 500
				_Field.isMandatory = False
				_Field.Letter = ""
				_Field.Read_Only = False
				_Field.SectionType = "E"
				_Field.TabIndex = 1
				_Field.Width = 112
				_Field.Documentation = "CertPago"
				_Result.Add(_Field)

				_Field = New CLS_Template_Fields
				_Field.Coord_X = 5
				_Field.Coord_Y = 300
				_Field.Description = "CadPago"
				_Field.FieldName = "CadPago"
				_Field.FieldType = "TEXTO"
				_Field.Hide = False
				' 8200 is the largest Length in this file.
				_Field.Length = 8200
				_Field.isMandatory = False
				_Field.Letter = ""
				_Field.Read_Only = False
				_Field.SectionType = "E"
				_Field.TabIndex = 1
				_Field.Width = 112
				_Field.Documentation = "CadPago"
				_Result.Add(_Field)

				_Field = New CLS_Template_Fields
				_Field.Coord_X = 5
				_Field.Coord_Y = 320
				_Field.Description = "SelloPago"
				_Field.FieldName = "SelloPago"
				_Field.FieldType = "TEXTO"
				_Field.Hide = False
				_Field.Length = 500
				_Field.isMandatory = False
				_Field.Letter = ""
				_Field.Read_Only = False
				_Field.SectionType = "E"
				_Field.TabIndex = 1
				_Field.Width = 112
				_Field.Documentation = "SelloPago"
				_Result.Add(_Field)

				' Apart from Coord_Y, this OperacionID field has the same settings as the one in
				' the 1.0 header and in the related-document book: hidden, read-only, NUMERO,
				' TabIndex 29, and no Length set.
				_Field = New CLS_Template_Fields
				_Field.Coord_X = 5
				_Field.Coord_Y = 340
				_Field.Description = "OperacionID"
				_Field.Documentation = "Numero de documento de la prefactura con la cual se relaciona esta información del complemento."
				_Field.FieldName = "OperacionID"
				_Field.FieldType = "NUMERO"
				_Field.Hide = True
				_Field.isMandatory = False
				_Field.Letter = ""
				_Field.Read_Only = True
				_Field.SectionType = "E"
				_Field.TabIndex = 29
				_Field.Width = 112
				_Result.Add(_Field)

				' RFC, IsGenerated, ComprobanteId and ComprobanteBookId are hidden and read-only,
				' and they take TabIndex 30 through 33 in that order.
				_Field = New CLS_Template_Fields
				_Field.Coord_X = 5
				_Field.Coord_Y = 360
				_Field.Description = "RFC"
				_Field.Documentation = "RFC relacion de factura"
				_Field.FieldName = "RFC"
				_Field.FieldType = "TEXTO"
				_Field.Hide = True
				_Field.Length = 50
				_Field.isMandatory = False
				_Field.Letter = ""
				_Field.Read_Only = True
				_Field.SectionType = "E"
				_Field.TabIndex = 30
				_Field.Width = 112
				_Result.Add(_Field)

				_Field = New CLS_Template_Fields
				_Field.Coord_X = 5
				_Field.Coord_Y = 380
				_Field.Description = "IsGenerated"
				_Field.Documentation = "IsGenerated"
				_Field.FieldName = "IsGenerated"
				_Field.FieldType = "TEXTO"
				_Field.Hide = True
				_Field.Length = 50
				_Field.isMandatory = False
				_Field.Letter = ""
				_Field.Read_Only = True
				_Field.SectionType = "E"
				_Field.TabIndex = 31
				_Field.Width = 112
				_Result.Add(_Field)

				_Field = New CLS_Template_Fields
				_Field.Coord_X = 5
				_Field.Coord_Y = 400
				_Field.Description = "ComprobanteId"
				_Field.Documentation = "ComprobanteId"
				_Field.FieldName = "ComprobanteId"
				_Field.FieldType = "TEXTO"
				_Field.Hide = True
				_Field.Length = 50
				_Field.isMandatory = False
				_Field.Letter = ""
				_Field.Read_Only = True
				_Field.SectionType = "E"
				_Field.TabIndex = 32
				_Field.Width = 112
				_Result.Add(_Field)

				_Field = New CLS_Template_Fields
				_Field.Coord_X = 5
				_Field.Coord_Y = 420
				_Field.Description = "ComprobanteBookId"
				_Field.Documentation = "ComprobanteBookId"
				_Field.FieldName = "ComprobanteBookId"
				_Field.FieldType = "TEXTO"
				_Field.Hide = True
				_Field.Length = 50
				_Field.isMandatory = False
				_Field.Letter = ""
				_Field.Read_Only = True
				_Field.SectionType = "E"
				_Field.TabIndex = 33
				_Field.Width = 112
				_Result.Add(_Field)

				' TotalPropina and GranTotalPago are hidden but, unlike the Comprobante fields
				' above them, not read-only.
				_Field = New CLS_Template_Fields
				_Field.Coord_X = 5
				_Field.Coord_Y = 440
				_Field.Description = "TotalPropina"
				_Field.FieldName = "TotalPropina"
				_Field.FieldType = "TEXTO"
				_Field.Hide = True
				_Field.Length = 50
				_Field.isMandatory = False
				_Field.Letter = ""
				_Field.Read_Only = False
				_Field.SectionType = "E"
				_Field.TabIndex = 34
				_Field.Width = 112
				_Field.Documentation = "TotalPropina"
				_Result.Add(_Field)

				_Field = New CLS_Template_Fields
				_Field.Coord_X = 5
				_Field.Coord_Y = 460
				_Field.Description = "GranTotalPago"
				_Field.FieldName = "GranTotalPago"
				_Field.FieldType = "TEXTO"
				_Field.Hide = True
				_Field.Length = 50
				_Field.isMandatory = False
				_Field.Letter = ""
				_Field.Read_Only = False
				_Field.SectionType = "E"
				_Field.TabIndex = 35
				_Field.Width = 112
				_Field.Documentation = "GranTotalPago"
				_Result.Add(_Field)

				' NoDeControl has the same Coord_Y (460) and TabIndex (35) as GranTotalPago, so
				' these two entries do not differ by position or tab order.
				_Field = New CLS_Template_Fields
				_Field.Coord_X = 5
				_Field.Coord_Y = 460
				_Field.Description = "NoDeControl"
				_Field.FieldName = "NoDeControl"
				_Field.FieldType = "TEXTO"
				_Field.Hide = True
				_Field.Length = 50
				_Field.isMandatory = False
				_Field.Letter = ""
				_Field.Read_Only = False
				_Field.SectionType = "E"
				_Field.TabIndex = 35
				_Field.Width = 112
				_Field.Documentation = "NoDeControl"
				_Result.Add(_Field)


				Return _Result
			Catch ex As Exception
				' As in the 1.0 builder, the new exception carries only the message.
				' GetBookStructure2 then adds its own prefix to that message.
				Throw New Exception(ex.Message)
			End Try
		End Function
#End Region

#Region "Obtiene Estructura de Libro Docto. rel. de pago"

		''' <summary>
		''' Assembles the related-document book the same way GetBookStructure2 does, using
		''' _BookName3 and GetTemplateFieldCollection3. The error prefix here is "GetBookStructure3:
		''' ".
		''' </summary>
		Public Function GetBookStructure3(ByVal AssemblyName As String) As CLS_BookStructure
			Dim o_Resultado As CLS_BookStructure = Nothing

			Try

				Dim o_BookInfo As New CLS_BookInfo
				With o_BookInfo
					.Description = "Complemento RecepcionPagos DoctoRelacionado"
					.IsForModule = True
					' _BookName3 is used both here and as the template description, so the book
					' and its template are named the same.
					.Name = _BookName3
					.ModuleName = Facturak.My.Resources.AssemblyName
				End With

				Dim o_Template As New CLS_Template
				With o_Template
					.Description = _BookName3
					.Fields = GetTemplateFieldCollection3()
					.Version = _Version
				End With

				' The description literal matches BookInfo.Description above, and the two must be
				' edited together to stay alike.
				o_Resultado = New CLS_BookStructure(AssemblyName, o_BookInfo, "Complemento RecepcionPagos DoctoRelacionado", o_Template)

			Catch ex As Exception
				Dim s_Message As String = String.Format("GetBookStructure3: {0}", ex.Message)
				' Adds the method name to the message and keeps the original exception as
				' InnerException. For example, a failure "Y" in the field builder surfaces as
				' "GetBookStructure3: Y".
				Throw New Exception(s_Message, ex)
			End Try
			Return o_Resultado
		End Function

		''' <summary>
		''' Builds the 15 fields of the related-document book. The first 10, IdDocumento through
		''' ImpSaldoInsoluto, are visible TEXTO fields with TabIndex 1 at Coord_Y 20 through 200.
		''' The last 5 are hidden and read-only at Coord_Y 220 through 300.
		''' </summary>
		Private Function GetTemplateFieldCollection3() As CLS_Template_Field_Collection
			Try
				Dim _Result As New CLS_Template_Field_Collection
				Dim _Field As New CLS_Template_Fields

				_Field = New CLS_Template_Fields
				_Field.Coord_X = 5
				_Field.Coord_Y = 20
				_Field.Description = "IdDocumento"
				_Field.FieldName = "IdDocumento"
				_Field.FieldType = "TEXTO"
				_Field.Hide = False
				_Field.Length = 50
				_Field.isMandatory = False
				_Field.Letter = ""
				_Field.Read_Only = False
				_Field.SectionType = "E"
				_Field.TabIndex = 1
				_Field.Width = 112
				_Field.Documentation = "IdDocumento"
				_Result.Add(_Field)

				_Field = New CLS_Template_Fields
				_Field.Coord_X = 5
				_Field.Coord_Y = 40
				_Field.Description = "Serie"
				_Field.FieldName = "Serie"
				_Field.FieldType = "TEXTO"
				_Field.Hide = False
				_Field.Length = 50
				_Field.isMandatory = False
				_Field.Letter = ""
				_Field.Read_Only = False
				_Field.SectionType = "E"
				_Field.TabIndex = 1
				_Field.Width = 112
				_Field.Documentation = "Serie"
				_Result.Add(_Field)

				_Field = New CLS_Template_Fields
				_Field.Coord_X = 5
				_Field.Coord_Y = 60
				_Field.Description = "Folio"
				_Field.FieldName = "Folio"
				_Field.FieldType = "TEXTO"
				_Field.Hide = False
				_Field.Length = 50
				_Field.isMandatory = False
				_Field.Letter = ""
				_Field.Read_Only = False
				_Field.SectionType = "E"
				_Field.TabIndex = 1
				_Field.Width = 112
				_Field.Documentation = "Folio"
				_Result.Add(_Field)

				_Field = New CLS_Template_Fields
				_Field.Coord_X = 5
				_Field.Coord_Y = 80
				_Field.Description = "MonedaDR"
				_Field.FieldName = "MonedaDR"
				_Field.FieldType = "TEXTO"
				_Field.Hide = False
				_Field.Length = 50
				_Field.isMandatory = False
				_Field.Letter = ""
				_Field.Read_Only = False
				_Field.SectionType = "E"
				_Field.TabIndex = 1
				_Field.Width = 112
				_Field.Documentation = "MonedaDR"
				_Result.Add(_Field)

				_Field = New CLS_Template_Fields
				_Field.Coord_X = 5
				_Field.Coord_Y = 100
				_Field.Description = "TipoCambioDR"
				_Field.FieldName = "TipoCambioDR"
				_Field.FieldType = "TEXTO"
				_Field.Hide = False
				_Field.Length = 50
				_Field.isMandatory = False
				_Field.Letter = ""
				_Field.Read_Only = False
				_Field.SectionType = "E"
				_Field.TabIndex = 1
				_Field.Width = 112
				_Field.Documentation = "TipoCambioDR"
				_Result.Add(_Field)

				_Field = New CLS_Template_Fields
				_Field.Coord_X = 5
				_Field.Coord_Y = 120
				_Field.Description = "MetodoDePagoDR"
				_Field.FieldName = "MetodoDePagoDR"
				_Field.FieldType = "TEXTO"
				_Field.Hide = False
				_Field.Length = 50
				_Field.isMandatory = False
				_Field.Letter = ""
				_Field.Read_Only = False
				_Field.SectionType = "E"
				_Field.TabIndex = 1
				_Field.Width = 112
				_Field.Documentation = "MetodoDePagoDR"
				_Result.Add(_Field)

				_Field = New CLS_Template_Fields
				_Field.Coord_X = 5
				_Field.Coord_Y = 140
				_Field.Description = "NumParcialidad"
				_Field.FieldName = "NumParcialidad"
				_Field.FieldType = "TEXTO"
				_Field.Hide = False
				_Field.Length = 50
				_Field.isMandatory = False
				_Field.Letter = ""
				_Field.Read_Only = False
				_Field.SectionType = "E"
				_Field.TabIndex = 1
				_Field.Width = 112
				_Field.Documentation = "NumParcialidad"
				_Result.Add(_Field)

				' ImpSaldoAnt, ImpPagado and ImpSaldoInsoluto are plain TEXTO fields with Length
				' 50. Nothing in this file computes or checks any relation between them.
				_Field = New CLS_Template_Fields
				_Field.Coord_X = 5
				_Field.Coord_Y = 160
				_Field.Description = "ImpSaldoAnt"
				_Field.FieldName = "ImpSaldoAnt"
				_Field.FieldType = "TEXTO"
				_Field.Hide = False
				_Field.Length = 50
				_Field.isMandatory = False
				_Field.Letter = ""
				_Field.Read_Only = False
				_Field.SectionType = "E"
				_Field.TabIndex = 1
				_Field.Width = 112
				_Field.Documentation = "ImpSaldoAnt"
				_Result.Add(_Field)

				_Field = New CLS_Template_Fields
				_Field.Coord_X = 5
				_Field.Coord_Y = 180
				_Field.Description = "ImpPagado"
				_Field.FieldName = "ImpPagado"
				_Field.FieldType = "TEXTO"
				_Field.Hide = False
				_Field.Length = 50
				_Field.isMandatory = False
				_Field.Letter = ""
				_Field.Read_Only = False
				_Field.SectionType = "E"
				_Field.TabIndex = 1
				_Field.Width = 112
				_Field.Documentation = "ImpPagado"
				_Result.Add(_Field)

				_Field = New CLS_Template_Fields
				_Field.Coord_X = 5
				_Field.Coord_Y = 200
				_Field.Description = "ImpSaldoInsoluto"
				_Field.FieldName = "ImpSaldoInsoluto"
				_Field.FieldType = "TEXTO"
				_Field.Hide = False
				_Field.Length = 50
				_Field.isMandatory = False
				_Field.Letter = ""
				_Field.Read_Only = False
				_Field.SectionType = "E"
				_Field.TabIndex = 1
				_Field.Width = 112
				_Field.Documentation = "ImpSaldoInsoluto"
				_Result.Add(_Field)

				' This OperacionID repeats the settings used in the other two collections, so the
				' same field name appears in all three templates.
				_Field = New CLS_Template_Fields
				_Field.Coord_X = 5
				_Field.Coord_Y = 220
				_Field.Description = "OperacionID"
				_Field.Documentation = "Numero de documento de la prefactura con la cual se relaciona esta información del complemento."
				_Field.FieldName = "OperacionID"
				_Field.FieldType = "NUMERO"
				_Field.Hide = True
				_Field.isMandatory = False
				_Field.Letter = ""
				_Field.Read_Only = True
				_Field.SectionType = "E"
				_Field.TabIndex = 29
				_Field.Width = 112
				_Result.Add(_Field)

				' PropinaAnt, PropinaPagada, PropinaInsoluto and GranTotal never set Length or
				' DefaultValue, so they keep the values CLS_Template_Fields starts with.
				_Field = New CLS_Template_Fields
				_Field.Coord_X = 5
				_Field.Coord_Y = 240
				_Field.Description = "PropinaAnt"
				_Field.Documentation = "Propina anterior de la factura pagada."
				_Field.FieldName = "PropinaAnt"
				_Field.FieldType = "TEXTO"
				_Field.Hide = True
				_Field.isMandatory = False
				_Field.Letter = ""
				_Field.Read_Only = True
				_Field.SectionType = "E"
				_Field.TabIndex = 30
				_Field.Width = 112
				_Result.Add(_Field)

				_Field = New CLS_Template_Fields
				_Field.Coord_X = 5
				_Field.Coord_Y = 260
				_Field.Description = "PropinaPagada"
				_Field.Documentation = "Cantidad de propina pagado de la factura pagada."
				_Field.FieldName = "PropinaPagada"
				_Field.FieldType = "TEXTO"
				_Field.Hide = True
				_Field.isMandatory = False
				_Field.Letter = ""
				_Field.Read_Only = True
				_Field.SectionType = "E"
				_Field.TabIndex = 31
				_Field.Width = 112
				_Result.Add(_Field)

				_Field = New CLS_Template_Fields
				_Field.Coord_X = 5
				_Field.Coord_Y = 280
				_Field.Description = "PropinaInsoluto"
				_Field.Documentation = "Saldo de la propina de la factura pagada."
				_Field.FieldName = "PropinaInsoluto"
				_Field.FieldType = "TEXTO"
				_Field.Hide = True
				_Field.isMandatory = False
				_Field.Letter = ""
				_Field.Read_Only = True
				_Field.SectionType = "E"
				' PropinaInsoluto reuses TabIndex 31, which is also PropinaPagada's, so the two
				' are not ordered by tab index.
				_Field.TabIndex = 31
				_Field.Width = 112
				_Result.Add(_Field)

				_Field = New CLS_Template_Fields
				_Field.Coord_X = 5
				_Field.Coord_Y = 300
				_Field.Description = "GranTotal"
				_Field.Documentation = "GranTotal de la factura pagada."
				_Field.FieldName = "GranTotal"
				_Field.FieldType = "TEXTO"
				_Field.Hide = True
				_Field.isMandatory = False
				_Field.Letter = ""
				_Field.Read_Only = True
				_Field.SectionType = "E"
				' GranTotal takes TabIndex 32, the highest in this collection.
				_Field.TabIndex = 32
				_Field.Width = 112
				_Result.Add(_Field)

				Return _Result
			Catch ex As Exception
				' Only the message is passed on. GetBookStructure3 adds its prefix and attaches
				' this new exception, not the original one, as InnerException.
				Throw New Exception(ex.Message)
			End Try
		End Function
#End Region

	End Class

End Namespace
