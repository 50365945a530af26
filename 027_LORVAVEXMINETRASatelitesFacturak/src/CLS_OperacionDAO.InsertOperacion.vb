' Turns one operation, a header plus its detail lines, into lists of caption, value and field-type
' entries, and passes them to Functions.InsertinBook together with the series' book id. The header
' produces a single flat list. Each detail line produces its own list, and these are gathered into
' a list of lists in the same order as OperacionInfo.Detalle. Nothing is written until the final
' call, so an exception while the lists are being built means InsertinBook is never reached. The
' integer returned is whatever InsertinBook returns, passed on unchanged.
Imports System.Data.SqlClient
Imports LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer
Imports LORVAVEX.MINETRA.CoreFoundation
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.Enums
Imports LORVAVEX.MINETRA.Facturak.DataLayer.Enums
Imports LORVAVEX.MINETRA.Satelites.Enums
Imports LORVAVEX.MINETRA.CoreFoundation.Common
Imports LORVAVEX.MINETRA.Satelites
Imports System.Drawing
Imports LORVAVEX.MINETRA.Satelites.DataLayer
Imports LORVAVEX.MINETRA.Facturak
Imports System.Data.OleDb
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.Logic

Imports System.Windows


Partial Public Class CLS_OperacionDAO
	Inherits CLS_BaseDataObject

#Region "Methods"


	''' <summary>
	''' SerieInfo supplies only BookId. Everything else comes from OperacionInfo and its nested
	''' objects, and none of them is checked for Nothing. If OperacionInfo, ExpedidoEn, Receptor,
	''' Receptor.DomicilioFical, EntregarA or Detalle is Nothing, a NullReferenceException is thrown
	''' before anything is inserted.
	''' </summary>
	Public Function InsertOperacion(ByVal SerieInfo As CLS_SerieInfo, ByVal OperacionInfo As CLS_OperacionInfo) As Integer

		' Header entries, in the order they are added. Each pairs the Caption of an EnumFieldsHead
		' member with the value taken from OperacionInfo and a FieldType tag. The caption, not the
		' position, names the field that receives the value.
		Dim lst As New List(Of CLS_FieldValues)
		With OperacionInfo
			' Issuing-location address block. Its eleven values are passed as they come from
			' ExpedidoEn, all tagged Texto, with no CStr conversion.
			lst.Add(New CLS_FieldValues(CLS_OperacionInfo.EnumFieldsHead.ExpedidoEn_Nombre.Caption, .ExpedidoEn.Nombre, ModEnums.FieldType.Texto))
			lst.Add(New CLS_FieldValues(CLS_OperacionInfo.EnumFieldsHead.ExpedidoEn_Calle.Caption, .ExpedidoEn.Calle, ModEnums.FieldType.Texto))
			lst.Add(New CLS_FieldValues(CLS_OperacionInfo.EnumFieldsHead.ExpedidoEn_NoExterior.Caption, .ExpedidoEn.NoExterior, ModEnums.FieldType.Texto))
			lst.Add(New CLS_FieldValues(CLS_OperacionInfo.EnumFieldsHead.ExpedidoEn_NoInterior.Caption, .ExpedidoEn.NoInterior, ModEnums.FieldType.Texto))
			lst.Add(New CLS_FieldValues(CLS_OperacionInfo.EnumFieldsHead.ExpedidoEn_Referencia.Caption, .ExpedidoEn.Referencia, ModEnums.FieldType.Texto))
			lst.Add(New CLS_FieldValues(CLS_OperacionInfo.EnumFieldsHead.ExpedidoEn_Colonia.Caption, .ExpedidoEn.Colonia, ModEnums.FieldType.Texto))
			lst.Add(New CLS_FieldValues(CLS_OperacionInfo.EnumFieldsHead.ExpedidoEn_Localidad.Caption, .ExpedidoEn.Localidad, ModEnums.FieldType.Texto))
			lst.Add(New CLS_FieldValues(CLS_OperacionInfo.EnumFieldsHead.ExpedidoEn_Municipio.Caption, .ExpedidoEn.Municipio, ModEnums.FieldType.Texto))
			lst.Add(New CLS_FieldValues(CLS_OperacionInfo.EnumFieldsHead.ExpedidoEn_Estado.Caption, .ExpedidoEn.Estado, ModEnums.FieldType.Texto))
			lst.Add(New CLS_FieldValues(CLS_OperacionInfo.EnumFieldsHead.ExpedidoEn_Pais.Caption, .ExpedidoEn.Pais, ModEnums.FieldType.Texto))
			lst.Add(New CLS_FieldValues(CLS_OperacionInfo.EnumFieldsHead.ExpedidoEn_CP.Caption, .ExpedidoEn.CodigoPostal, ModEnums.FieldType.Texto))

			'El valor que ira como 'Cliente:' en el Documento Impreso
			lst.Add(New CLS_FieldValues(CLS_OperacionInfo.EnumFieldsHead.Cliente_Clave.Caption, .Receptor.ClaveCliente, ModEnums.FieldType.Texto))

			' The rest of the customer block comes from Receptor. The address parts are read
			' through Receptor.DomicilioFical.
			lst.Add(New CLS_FieldValues(CLS_OperacionInfo.EnumFieldsHead.Cliente_Rfc.Caption, .Receptor.Rfc, ModEnums.FieldType.Texto))
			lst.Add(New CLS_FieldValues(CLS_OperacionInfo.EnumFieldsHead.Cliente_NombreComercial.Caption, .Receptor.NombreComercial, ModEnums.FieldType.Texto))
			lst.Add(New CLS_FieldValues(CLS_OperacionInfo.EnumFieldsHead.Cliente_RazonSocial.Caption, .Receptor.RazonSocial, ModEnums.FieldType.Texto))
			lst.Add(New CLS_FieldValues(CLS_OperacionInfo.EnumFieldsHead.Cliente_Calle.Caption, .Receptor.DomicilioFical.Calle, ModEnums.FieldType.Texto))
			lst.Add(New CLS_FieldValues(CLS_OperacionInfo.EnumFieldsHead.Cliente_NoExterior.Caption, .Receptor.DomicilioFical.noExterior, ModEnums.FieldType.Texto))
			lst.Add(New CLS_FieldValues(CLS_OperacionInfo.EnumFieldsHead.Cliente_NoInterior.Caption, .Receptor.DomicilioFical.noInterior, ModEnums.FieldType.Texto))
			' ClaveCliente is stored a second time here under the Cliente_NumCliente caption. A
			' header built by this method therefore always has the same value in Cliente_Clave and
			' Cliente_NumCliente.
			lst.Add(New CLS_FieldValues(CLS_OperacionInfo.EnumFieldsHead.Cliente_NumCliente.Caption, .Receptor.ClaveCliente, ModEnums.FieldType.Texto))
			lst.Add(New CLS_FieldValues(CLS_OperacionInfo.EnumFieldsHead.Cliente_Colonia.Caption, .Receptor.DomicilioFical.Colonia, ModEnums.FieldType.Texto))
			lst.Add(New CLS_FieldValues(CLS_OperacionInfo.EnumFieldsHead.Cliente_Localidad.Caption, .Receptor.DomicilioFical.Localidad, ModEnums.FieldType.Texto))
			lst.Add(New CLS_FieldValues(CLS_OperacionInfo.EnumFieldsHead.Cliente_Municipio.Caption, .Receptor.DomicilioFical.Municipio, ModEnums.FieldType.Texto))
			lst.Add(New CLS_FieldValues(CLS_OperacionInfo.EnumFieldsHead.Cliente_Estado.Caption, .Receptor.DomicilioFical.Estado, ModEnums.FieldType.Texto))
			lst.Add(New CLS_FieldValues(CLS_OperacionInfo.EnumFieldsHead.Cliente_Pais.Caption, .Receptor.DomicilioFical.Pais, ModEnums.FieldType.Texto))
			lst.Add(New CLS_FieldValues(CLS_OperacionInfo.EnumFieldsHead.Cliente_CodigoPostal.Caption, .Receptor.DomicilioFical.CodigoPostal, ModEnums.FieldType.Texto))
			lst.Add(New CLS_FieldValues(CLS_OperacionInfo.EnumFieldsHead.Cliente_Email.Caption, .Receptor.Email, ModEnums.FieldType.Texto))

			' Payment terms, method, account number and form of payment are passed as given,
			' tagged Texto.
			lst.Add(New CLS_FieldValues(CLS_OperacionInfo.EnumFieldsHead.CondicionesPago.Caption, .CondicionesPago, ModEnums.FieldType.Texto))
			lst.Add(New CLS_FieldValues(CLS_OperacionInfo.EnumFieldsHead.MetodoPago.Caption, .MetodoPago, ModEnums.FieldType.Texto))
			lst.Add(New CLS_FieldValues(CLS_OperacionInfo.EnumFieldsHead.NumCtaPago.Caption, .NumCtaPago, ModEnums.FieldType.Texto))
			lst.Add(New CLS_FieldValues(CLS_OperacionInfo.EnumFieldsHead.FormaPago.Caption, .FormaPago, ModEnums.FieldType.Texto))

			lst.Add(New CLS_FieldValues(CLS_OperacionInfo.EnumFieldsHead.Moneda.Caption, .Moneda, ModEnums.FieldType.Texto))
			lst.Add(New CLS_FieldValues(CLS_OperacionInfo.EnumFieldsHead.NumeroControl.Caption, .NumeroControl, ModEnums.FieldType.Texto))
			lst.Add(New CLS_FieldValues(CLS_OperacionInfo.EnumFieldsHead.NumeroOrden.Caption, .NumeroOrden, ModEnums.FieldType.Texto))
			' Unlike its neighbours, NumeroRemision goes through CStr, yet it is still tagged
			' Texto rather than Numerico.
			lst.Add(New CLS_FieldValues(CLS_OperacionInfo.EnumFieldsHead.NumeroRemision.Caption, CStr(.NumeroRemision), ModEnums.FieldType.Texto))

			lst.Add(New CLS_FieldValues(CLS_OperacionInfo.EnumFieldsHead.MotivoDescuento.Caption, .MotivoDescuento, ModEnums.FieldType.Texto))
			' CStr follows the current culture's number formatting, so the text handed on depends
			' on the machine. For example, 12.5 becomes "12,5" under a comma-decimal culture. The
			' same applies to every CStr numeric value below.
			lst.Add(New CLS_FieldValues(CLS_OperacionInfo.EnumFieldsHead.DescuentoPorciento.Caption, CStr(.DescuentoPorciento), ModEnums.FieldType.Numerico))
			lst.Add(New CLS_FieldValues(CLS_OperacionInfo.EnumFieldsHead.DescuentoImporte.Caption, CStr(.DescuentoImporte), ModEnums.FieldType.Numerico))

			' Rate, subtotal and total are copied from OperacionInfo, not recalculated. Nothing
			' here checks that TotalImporte agrees with Subtotal, TotalIva or the detail lines, so
			' keeping them consistent is up to the code that filled OperacionInfo.
			lst.Add(New CLS_FieldValues(CLS_OperacionInfo.EnumFieldsHead.TasaIva.Caption, CStr(.TasaIva), ModEnums.FieldType.Numerico))
			lst.Add(New CLS_FieldValues(CLS_OperacionInfo.EnumFieldsHead.Subtotal.Caption, CStr(.Subtotal), ModEnums.FieldType.Numerico))
			lst.Add(New CLS_FieldValues(CLS_OperacionInfo.EnumFieldsHead.TotalImporte.Caption, CStr(.TotalImporte), ModEnums.FieldType.Numerico))

			lst.Add(New CLS_FieldValues(CLS_OperacionInfo.EnumFieldsHead.TotalIva.Caption, CStr(.TotalIva), ModEnums.FieldType.Numerico))

			' Ten free-text header slots, always added all ten, even when they are empty.
			lst.Add(New CLS_FieldValues(CLS_OperacionInfo.EnumFieldsHead.Observaciones1.Caption, .Observaciones1, ModEnums.FieldType.Texto))
			lst.Add(New CLS_FieldValues(CLS_OperacionInfo.EnumFieldsHead.Observaciones2.Caption, .Observaciones2, ModEnums.FieldType.Texto))
			lst.Add(New CLS_FieldValues(CLS_OperacionInfo.EnumFieldsHead.Observaciones3.Caption, .Observaciones3, ModEnums.FieldType.Texto))
			lst.Add(New CLS_FieldValues(CLS_OperacionInfo.EnumFieldsHead.Observaciones4.Caption, .Observaciones4, ModEnums.FieldType.Texto))
			lst.Add(New CLS_FieldValues(CLS_OperacionInfo.EnumFieldsHead.Observaciones5.Caption, .Observaciones5, ModEnums.FieldType.Texto))

			lst.Add(New CLS_FieldValues(CLS_OperacionInfo.EnumFieldsHead.Observaciones6.Caption, .Observaciones6, ModEnums.FieldType.Texto))
			lst.Add(New CLS_FieldValues(CLS_OperacionInfo.EnumFieldsHead.Observaciones7.Caption, .Observaciones7, ModEnums.FieldType.Texto))
			lst.Add(New CLS_FieldValues(CLS_OperacionInfo.EnumFieldsHead.Observaciones8.Caption, .Observaciones8, ModEnums.FieldType.Texto))
			lst.Add(New CLS_FieldValues(CLS_OperacionInfo.EnumFieldsHead.Observaciones9.Caption, .Observaciones9, ModEnums.FieldType.Texto))
			lst.Add(New CLS_FieldValues(CLS_OperacionInfo.EnumFieldsHead.Observaciones10.Caption, .Observaciones10, ModEnums.FieldType.Texto))

			' Ten numeric header slots, always added all ten and tagged Numerico.
			lst.Add(New CLS_FieldValues(CLS_OperacionInfo.EnumFieldsHead.ExtraNumerico1.Caption, CStr(.ExtraNumerico1), ModEnums.FieldType.Numerico))
			lst.Add(New CLS_FieldValues(CLS_OperacionInfo.EnumFieldsHead.ExtraNumerico2.Caption, CStr(.ExtraNumerico2), ModEnums.FieldType.Numerico))
			lst.Add(New CLS_FieldValues(CLS_OperacionInfo.EnumFieldsHead.ExtraNumerico3.Caption, CStr(.ExtraNumerico3), ModEnums.FieldType.Numerico))
			lst.Add(New CLS_FieldValues(CLS_OperacionInfo.EnumFieldsHead.ExtraNumerico4.Caption, CStr(.ExtraNumerico4), ModEnums.FieldType.Numerico))
			lst.Add(New CLS_FieldValues(CLS_OperacionInfo.EnumFieldsHead.ExtraNumerico5.Caption, CStr(.ExtraNumerico5), ModEnums.FieldType.Numerico))

			lst.Add(New CLS_FieldValues(CLS_OperacionInfo.EnumFieldsHead.ExtraNumerico6.Caption, CStr(.ExtraNumerico6), ModEnums.FieldType.Numerico))
			lst.Add(New CLS_FieldValues(CLS_OperacionInfo.EnumFieldsHead.ExtraNumerico7.Caption, CStr(.ExtraNumerico7), ModEnums.FieldType.Numerico))
			lst.Add(New CLS_FieldValues(CLS_OperacionInfo.EnumFieldsHead.ExtraNumerico8.Caption, CStr(.ExtraNumerico8), ModEnums.FieldType.Numerico))
			lst.Add(New CLS_FieldValues(CLS_OperacionInfo.EnumFieldsHead.ExtraNumerico9.Caption, CStr(.ExtraNumerico9), ModEnums.FieldType.Numerico))
			lst.Add(New CLS_FieldValues(CLS_OperacionInfo.EnumFieldsHead.ExtraNumerico10.Caption, CStr(.ExtraNumerico10), ModEnums.FieldType.Numerico))


			' SumaOfertas and SumaHoja are taken as stored. They are not summed from the detail
			' lines here.
			lst.Add(New CLS_FieldValues(CLS_OperacionInfo.EnumFieldsHead.SumaOfertas.Caption, CStr(.SumaOfertas), ModEnums.FieldType.Numerico))
			lst.Add(New CLS_FieldValues(CLS_OperacionInfo.EnumFieldsHead.SumaHoja.Caption, CStr(.SumaHoja), ModEnums.FieldType.Numerico))

			' AgenteClave is tagged Entero but passed without CStr, unlike the Numerico values.
			' Whatever conversion it needs happens beyond this method.
			lst.Add(New CLS_FieldValues(CLS_OperacionInfo.EnumFieldsHead.AgenteClave.Caption, .AgenteClave, ModEnums.FieldType.Entero))
			lst.Add(New CLS_FieldValues(CLS_OperacionInfo.EnumFieldsHead.AgenteNombre.Caption, .AgenteNombre, ModEnums.FieldType.Texto))
			lst.Add(New CLS_FieldValues(CLS_OperacionInfo.EnumFieldsHead.Ruta.Caption, .Ruta, ModEnums.FieldType.Texto))

			' Taxed totals come in three buckets: 0, 10 and 15. Only the 10 and 15 buckets get
			' their own IVA entry below, and the overall TotalIva is added separately above.
			lst.Add(New CLS_FieldValues(CLS_OperacionInfo.EnumFieldsHead.TotalGravado0.Caption, CStr(.TotalGravado0), ModEnums.FieldType.Numerico))
			lst.Add(New CLS_FieldValues(CLS_OperacionInfo.EnumFieldsHead.TotalGravado10.Caption, CStr(.TotalGravado10), ModEnums.FieldType.Numerico))
			lst.Add(New CLS_FieldValues(CLS_OperacionInfo.EnumFieldsHead.TotalGravado15.Caption, CStr(.TotalGravado15), ModEnums.FieldType.Numerico))

			lst.Add(New CLS_FieldValues(CLS_OperacionInfo.EnumFieldsHead.TotalIva10.Caption, CStr(.TotalIva10), ModEnums.FieldType.Numerico))
			lst.Add(New CLS_FieldValues(CLS_OperacionInfo.EnumFieldsHead.TotalIva15.Caption, CStr(.TotalIva15), ModEnums.FieldType.Numerico))


			' The special discount, Castigo and FalsoManejo each appear as an amount plus a
			' percentage. Both values are stored, and neither is derived from the other here.
			lst.Add(New CLS_FieldValues(CLS_OperacionInfo.EnumFieldsHead.DescuentoEspecialImporte.Caption, CStr(.DescuentoEspecialImporte), ModEnums.FieldType.Numerico))
			lst.Add(New CLS_FieldValues(CLS_OperacionInfo.EnumFieldsHead.DescuentoEspecialPorciento.Caption, CStr(.DescuentoEspecialPorciento), ModEnums.FieldType.Numerico))

			lst.Add(New CLS_FieldValues(CLS_OperacionInfo.EnumFieldsHead.CastigoImporte.Caption, CStr(.CastigoImporte), ModEnums.FieldType.Numerico))
			lst.Add(New CLS_FieldValues(CLS_OperacionInfo.EnumFieldsHead.CastigoPorciento.Caption, CStr(.CastigoPorciento), ModEnums.FieldType.Numerico))

			lst.Add(New CLS_FieldValues(CLS_OperacionInfo.EnumFieldsHead.FalsoManejoImporte.Caption, CStr(.FalsoManejoImporte), ModEnums.FieldType.Numerico))
			lst.Add(New CLS_FieldValues(CLS_OperacionInfo.EnumFieldsHead.FalsoManejoPorciento.Caption, CStr(.FalsoManejoPorciento), ModEnums.FieldType.Numerico))


			' Only the names, Colonia and Estado are taken from EntregarA. Its other address parts
			' are not sent.
			lst.Add(New CLS_FieldValues(CLS_OperacionInfo.EnumFieldsHead.EntregarA_NombreComercial.Caption, .EntregarA.NombreComercial, ModEnums.FieldType.Texto))
			lst.Add(New CLS_FieldValues(CLS_OperacionInfo.EnumFieldsHead.EntregarA_RazonSocial.Caption, .EntregarA.RazonSocial, ModEnums.FieldType.Texto))
			lst.Add(New CLS_FieldValues(CLS_OperacionInfo.EnumFieldsHead.EntregarA_Colonia.Caption, .EntregarA.DomicilioFical.Colonia, ModEnums.FieldType.Texto))
			lst.Add(New CLS_FieldValues(CLS_OperacionInfo.EnumFieldsHead.EntregarA_Estado.Caption, .EntregarA.DomicilioFical.Estado, ModEnums.FieldType.Texto))

			' Header IEPS percentage and amount. The caption member is IepsPorciento here, while
			' the detail uses IepsPorcentaje.
			lst.Add(New CLS_FieldValues(CLS_OperacionInfo.EnumFieldsHead.IepsPorciento.Caption, CStr(.IepsPorciento), ModEnums.FieldType.Numerico))
			lst.Add(New CLS_FieldValues(CLS_OperacionInfo.EnumFieldsHead.IepsImporte.Caption, CStr(.IepsImporte), ModEnums.FieldType.Numerico))

		End With

		' Holds one inner list per detail line. If Detalle is empty, this stays an empty list and
		' the header is still inserted without lines.
		Dim lstRecordDetalle As List(Of List(Of CLS_FieldValues)) = New List(Of List(Of CLS_FieldValues))
		For Each Detalle As CLS_OperacionDetalleInfo In OperacionInfo.Detalle
			Dim lstCampos As List(Of CLS_FieldValues) = New List(Of CLS_FieldValues)
			With Detalle
				' The Codigo caption receives .Identificacion, tagged Entero. The Prov caption
				' further down receives .Codigo. Captions and property names cross over here, so
				' keep this mapping when editing.
				lstCampos.Add(New CLS_FieldValues(CLS_OperacionDetalleInfo.EnumFieldsDetail.Codigo.Caption, .Identificacion, ModEnums.FieldType.Entero))
				lstCampos.Add(New CLS_FieldValues(CLS_OperacionDetalleInfo.EnumFieldsDetail.Cantidad.Caption, CStr(.Cantidad), ModEnums.FieldType.Numerico))
				' Every line gets the fixed unit text "PZ", whatever the detail contains.
				lstCampos.Add(New CLS_FieldValues(CLS_OperacionDetalleInfo.EnumFieldsDetail.Unidad.Caption, "PZ", ModEnums.FieldType.Texto))
				lstCampos.Add(New CLS_FieldValues(CLS_OperacionDetalleInfo.EnumFieldsDetail.Descripcion.Caption, .Descripcion, ModEnums.FieldType.Texto))
				' PrecioUnitario is filled from ValorUnitario, and Importe is taken as stored.
				' Importe is not recomputed as Cantidad times ValorUnitario here.
				lstCampos.Add(New CLS_FieldValues(CLS_OperacionDetalleInfo.EnumFieldsDetail.PrecioUnitario.Caption, CStr(.ValorUnitario), ModEnums.FieldType.Numerico))
				lstCampos.Add(New CLS_FieldValues(CLS_OperacionDetalleInfo.EnumFieldsDetail.Importe.Caption, CStr(.Importe), ModEnums.FieldType.Numerico))

				lstCampos.Add(New CLS_FieldValues(CLS_OperacionDetalleInfo.EnumFieldsDetail.ClaveGrupo.Caption, .ClaveGrupo, ModEnums.FieldType.Texto))
				lstCampos.Add(New CLS_FieldValues(CLS_OperacionDetalleInfo.EnumFieldsDetail.Laboratorio.Caption, .Laboratorio, ModEnums.FieldType.Texto))

				lstCampos.Add(New CLS_FieldValues(CLS_OperacionDetalleInfo.EnumFieldsDetail.DescripcionLarga.Caption, .DescripcionLarga, ModEnums.FieldType.Texto))

				' Per-line discount and IVA pairs are copied as stored. The header totals are not
				' rebuilt from these values.
				lstCampos.Add(New CLS_FieldValues(CLS_OperacionDetalleInfo.EnumFieldsDetail.DescuentoPorciento.Caption, CStr(.DescuentoPorciento), ModEnums.FieldType.Numerico))
				lstCampos.Add(New CLS_FieldValues(CLS_OperacionDetalleInfo.EnumFieldsDetail.DescuentoImporte.Caption, CStr(.DescuentoImporte), ModEnums.FieldType.Numerico))

				lstCampos.Add(New CLS_FieldValues(CLS_OperacionDetalleInfo.EnumFieldsDetail.IvaPorciento.Caption, CStr(.IvaPorciento), ModEnums.FieldType.Numerico))
				lstCampos.Add(New CLS_FieldValues(CLS_OperacionDetalleInfo.EnumFieldsDetail.IvaImporte.Caption, CStr(.IvaImporte), ModEnums.FieldType.Numerico))

				' Obsequio and Ubicacion are passed as they are, tagged Texto.
				lstCampos.Add(New CLS_FieldValues(CLS_OperacionDetalleInfo.EnumFieldsDetail.Obsequio.Caption, .Obsequio, ModEnums.FieldType.Texto))
				lstCampos.Add(New CLS_FieldValues(CLS_OperacionDetalleInfo.EnumFieldsDetail.Ubicacion.Caption, .Ubicacion, ModEnums.FieldType.Texto))

				' MargenFarmacia and PrecioPublico are numeric. Between them, Prov receives
				' .Codigo as text.
				lstCampos.Add(New CLS_FieldValues(CLS_OperacionDetalleInfo.EnumFieldsDetail.MargenFarmacia.Caption, CStr(.MargenFarmacia), ModEnums.FieldType.Numerico))
				lstCampos.Add(New CLS_FieldValues(CLS_OperacionDetalleInfo.EnumFieldsDetail.Prov.Caption, .Codigo, ModEnums.FieldType.Texto))
				lstCampos.Add(New CLS_FieldValues(CLS_OperacionDetalleInfo.EnumFieldsDetail.PrecioPublico.Caption, CStr(.PrecioPublico), ModEnums.FieldType.Numerico))
				' The two exclusion flags become "1" or "0". IIf returns the boxed 1 or 0, and
				' CStr turns it into text, so ExcluirDelCFD = True gives "1" and False gives "0".
				lstCampos.Add(New CLS_FieldValues(CLS_OperacionDetalleInfo.EnumFieldsDetail.ExcluirCfd.Caption, CStr(IIf(.ExcluirDelCFD, 1, 0)), ModEnums.FieldType.Numerico))
				lstCampos.Add(New CLS_FieldValues(CLS_OperacionDetalleInfo.EnumFieldsDetail.ExcluirImpresion.Caption, CStr(IIf(.ExcluirDeImpresion, 1, 0)), ModEnums.FieldType.Numerico))
				' Offer and discounted prices are copied per line as stored, tagged Numerico.
				lstCampos.Add(New CLS_FieldValues(CLS_OperacionDetalleInfo.EnumFieldsDetail.PrecioOferta.Caption, CStr(.PrecioOferta), ModEnums.FieldType.Numerico))
				lstCampos.Add(New CLS_FieldValues(CLS_OperacionDetalleInfo.EnumFieldsDetail.PrecioDescuento.Caption, CStr(.PrecioDescuento), ModEnums.FieldType.Numerico))

				' Per-line IEPS percentage and amount. Their captions come from EnumFieldsDetail,
				' not from the header enum.
				lstCampos.Add(New CLS_FieldValues(CLS_OperacionDetalleInfo.EnumFieldsDetail.IepsPorcentaje.Caption, CStr(.IepsPorcentaje), ModEnums.FieldType.Numerico))
				lstCampos.Add(New CLS_FieldValues(CLS_OperacionDetalleInfo.EnumFieldsDetail.IepsImporte.Caption, CStr(.IepsImporte), ModEnums.FieldType.Numerico))

				' Ten free-text slots per line, mirroring the header's Observaciones slots but
				' under EnumFieldsDetail captions.
				lstCampos.Add(New CLS_FieldValues(CLS_OperacionDetalleInfo.EnumFieldsDetail.Observaciones.Caption, .Observaciones, ModEnums.FieldType.Texto))
				lstCampos.Add(New CLS_FieldValues(CLS_OperacionDetalleInfo.EnumFieldsDetail.Observaciones2.Caption, .Observaciones2, ModEnums.FieldType.Texto))
				lstCampos.Add(New CLS_FieldValues(CLS_OperacionDetalleInfo.EnumFieldsDetail.Observaciones3.Caption, .Observaciones3, ModEnums.FieldType.Texto))
				lstCampos.Add(New CLS_FieldValues(CLS_OperacionDetalleInfo.EnumFieldsDetail.Observaciones4.Caption, .Observaciones4, ModEnums.FieldType.Texto))
				lstCampos.Add(New CLS_FieldValues(CLS_OperacionDetalleInfo.EnumFieldsDetail.Observaciones5.Caption, .Observaciones5, ModEnums.FieldType.Texto))

				lstCampos.Add(New CLS_FieldValues(CLS_OperacionDetalleInfo.EnumFieldsDetail.Observaciones6.Caption, .Observaciones6, ModEnums.FieldType.Texto))
				lstCampos.Add(New CLS_FieldValues(CLS_OperacionDetalleInfo.EnumFieldsDetail.Observaciones7.Caption, .Observaciones7, ModEnums.FieldType.Texto))
				lstCampos.Add(New CLS_FieldValues(CLS_OperacionDetalleInfo.EnumFieldsDetail.Observaciones8.Caption, .Observaciones8, ModEnums.FieldType.Texto))
				lstCampos.Add(New CLS_FieldValues(CLS_OperacionDetalleInfo.EnumFieldsDetail.Observaciones9.Caption, .Observaciones9, ModEnums.FieldType.Texto))
				lstCampos.Add(New CLS_FieldValues(CLS_OperacionDetalleInfo.EnumFieldsDetail.Observaciones10.Caption, .Observaciones10, ModEnums.FieldType.Texto))

				' Ten numeric slots per line, always added all ten, like the header's extra
				' numerics.
				lstCampos.Add(New CLS_FieldValues(CLS_OperacionDetalleInfo.EnumFieldsDetail.ExtraNumerico1.Caption, CStr(.ExtraNumerico1), ModEnums.FieldType.Numerico))
				lstCampos.Add(New CLS_FieldValues(CLS_OperacionDetalleInfo.EnumFieldsDetail.ExtraNumerico2.Caption, CStr(.ExtraNumerico2), ModEnums.FieldType.Numerico))
				lstCampos.Add(New CLS_FieldValues(CLS_OperacionDetalleInfo.EnumFieldsDetail.ExtraNumerico3.Caption, CStr(.ExtraNumerico3), ModEnums.FieldType.Numerico))
				lstCampos.Add(New CLS_FieldValues(CLS_OperacionDetalleInfo.EnumFieldsDetail.ExtraNumerico4.Caption, CStr(.ExtraNumerico4), ModEnums.FieldType.Numerico))
				lstCampos.Add(New CLS_FieldValues(CLS_OperacionDetalleInfo.EnumFieldsDetail.ExtraNumerico5.Caption, CStr(.ExtraNumerico5), ModEnums.FieldType.Numerico))

				lstCampos.Add(New CLS_FieldValues(CLS_OperacionDetalleInfo.EnumFieldsDetail.ExtraNumerico6.Caption, CStr(.ExtraNumerico6), ModEnums.FieldType.Numerico))
				lstCampos.Add(New CLS_FieldValues(CLS_OperacionDetalleInfo.EnumFieldsDetail.ExtraNumerico7.Caption, CStr(.ExtraNumerico7), ModEnums.FieldType.Numerico))
				lstCampos.Add(New CLS_FieldValues(CLS_OperacionDetalleInfo.EnumFieldsDetail.ExtraNumerico8.Caption, CStr(.ExtraNumerico8), ModEnums.FieldType.Numerico))
				lstCampos.Add(New CLS_FieldValues(CLS_OperacionDetalleInfo.EnumFieldsDetail.ExtraNumerico9.Caption, CStr(.ExtraNumerico9), ModEnums.FieldType.Numerico))
				lstCampos.Add(New CLS_FieldValues(CLS_OperacionDetalleInfo.EnumFieldsDetail.ExtraNumerico10.Caption, CStr(.ExtraNumerico10), ModEnums.FieldType.Numerico))

			End With
			' A new lstCampos is created on each pass, so each line's list is separate and is
			' added to the outer list only after all its fields are in.
			lstRecordDetalle.Add(lstCampos)

		Next


		' InsertinBook receives the header list and the per-line lists together. There is no Try
		' here, so any exception it raises reaches the caller, and its integer result is returned
		' as is.
		Return Functions.InsertinBook(SerieInfo.BookId, lst, lstRecordDetalle)

	End Function



#End Region

End Class
