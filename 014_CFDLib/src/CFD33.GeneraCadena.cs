/*
 * Flattens a Comprobante object graph into one delimited string. GeneraCadena walks the header,
 * issuer, receiver, each concept with its taxes and parts, the invoice-level taxes, and then every
 * supplement that is present, calling AgregaMensaje once per emitted value. Those values collect
 * in the instance list lista, which the final join reads in insertion order, so emission order is
 * the string's field order. Presence rules differ per field: some values are skipped when null,
 * empty, zero, non-positive or default, and others are written unconditionally. Numbers go through
 * a few patterns obtained from h.a, and exceptions from null nested objects or unparsable text
 * escape to the caller.
 */
using System;
using System.Collections.Generic;
using System.Text.RegularExpressions;
namespace CFDLib 
{
	public partial class CFD33
	{
		/// <summary>
		/// Builds the pipe-style original string from the invoice. Each present field is appended
		/// in a fixed order through AgregaMensaje, collected in lista, and then joined and wrapped. The
		/// result is what gets signed, so reordering fields, adding or dropping one, or changing
		/// any number format changes the string and therefore the signature. Amounts use a pattern
		/// derived from CantidadDecimales. Several fields switch to the decimal's own ToString when
		/// a payment or payroll supplement is present.
		/// </summary>
		public string GeneraCadena(CFDLib.Entities.Cfd33.Comprobante comprobante, short CantidadDecimales, CFDLib.Entities.ConfiguracionEntity configuracion)
		{
			// result is assigned only at the very end of the try block; if any step throws, the
			// return is never reached, so a caller never receives a partly built string.
			string result;
			try
			{
				// Fills the template returned by h.a with CantidadDecimales through string.Format.
				// The resulting pattern is the one handed to decimal.ToString and double.ToString
				// for most money amounts below, so changing this argument changes every such field
				// at once.
				string format = string.Format(h.a(1650513340), CantidadDecimales);
				// importe is a scratch decimal reused for each decimal value just before it is
				// formatted; it carries no meaning from one step to the next, and the
				// exchange-rate line assigns it inside a conditional expression.
				decimal importe;
				// A fresh list is created on every call before the first AgregaMensaje, so values
				// from an earlier invoice never reach this string. Because it is an instance field
				// that the final join reads, one instance should not build two strings at the same
				// time.
				this.lista = new List<string>();
				// Version is emitted with no presence check, which makes it the first value of the
				// string.
				this.AgregaMensaje(comprobante.Version);
				// Serie and Folio are skipped only when null; an empty string passes this test and
				// is still handed to AgregaMensaje.
				if (comprobante.Serie != null)
				{
					this.AgregaMensaje(comprobante.Serie);
				}
				if (comprobante.Folio != null)
				{
					this.AgregaMensaje(comprobante.Folio.ToString());
				}
				// Only two characters of the pattern's output are touched: every space becomes 'T'
				// and every '/' becomes '-'. The field's final shape therefore depends on both the
				// h.a pattern and these two replacements.
				string text = comprobante.Fecha.ToString(h.a(1650508847)).Replace(' ', 'T').Replace('/', '-');
				this.AgregaMensaje(text);
				// FormaPago is written only when it is non-empty and TipoDeComprobante matches
				// neither of the two h.a type codes. string.Compare with ignoreCase true makes the
				// match case-insensitive, so a lower-case code is excluded as well.
				if (!string.IsNullOrEmpty(comprobante.FormaPago) && string.Compare(comprobante.TipoDeComprobante, h.a(1650491491), true) != 0 && string.Compare(comprobante.TipoDeComprobante, h.a(1650491483), true) != 0)
				{
					this.AgregaMensaje(comprobante.FormaPago);
				}
				// NoCertificado follows the optional FormaPago and is emitted unconditionally.
				this.AgregaMensaje(comprobante.NoCertificado);
				// With a payment supplement, SubTotal uses decimal's parameterless ToString, which
				// keeps the scale stored in the value (10.50m keeps two decimals, 10.5m keeps
				// one). The test only checks RecepcionPagos for null, not whether it holds any
				// payments.
				if (comprobante.Complemento != null && comprobante.Complemento.RecepcionPagos != null)
				{
					importe = comprobante.SubTotal;
					// Replace deletes every occurrence of one h.a string from the rendered number;
					// the same removal follows most numeric fields below. Both ToString forms
					// follow the current thread culture, so the caller's culture affects the
					// separators produced before this removal.
					this.AgregaMensaje(importe.ToString().Replace(h.a(1650513307), string.Empty));
				}
				else
				{
					importe = comprobante.SubTotal;
					// Without a payment supplement, SubTotal uses the pattern built from
					// CantidadDecimales. SubTotal, Total and each concept Importe switch together
					// between the two renderings whenever RecepcionPagos is set.
					this.AgregaMensaje(importe.ToString(format).Replace(h.a(1650513307), string.Empty));
				}
				// The discount is emitted only for a strictly positive value; a zero or negative
				// discount writes nothing, so the number of fields in the string changes with it.
				bool hasDescuento = comprobante.Descuento > 0.0m;
				if (hasDescuento)
				{
					importe = comprobante.Descuento;
					this.AgregaMensaje(importe.ToString(format).Replace(h.a(1650513307), string.Empty));
				}
				// Moneda is trimmed before emission, so surrounding spaces never reach the string;
				// a null Moneda throws here, and the exception leaves through the catch.
				this.AgregaMensaje(comprobante.Moneda.Trim());
				// A zero or negative TipoCambio leaves the field out entirely.
				bool hasTipoCambio = comprobante.TipoCambio > 0.0m;
				if (hasTipoCambio)
				{
					// A rate of exactly one uses its own h.a pattern, and any other positive rate
					// uses the pattern shared with concept quantities and tax rates. 1.00m
					// compares equal to 1.0m, so it also takes the first branch. Neither branch
					// applies the Replace.
					this.AgregaMensaje((comprobante.TipoCambio == 1.0m) ? (importe = comprobante.TipoCambio).ToString(h.a(1650492300)) : (importe = comprobante.TipoCambio).ToString(h.a(1650518474)));
				}
				// Total follows the same switch as SubTotal: raw ToString when RecepcionPagos is
				// non-null, and the CantidadDecimales pattern otherwise.
				if (comprobante.Complemento != null && comprobante.Complemento.RecepcionPagos != null)
				{
					importe = comprobante.Total;
					this.AgregaMensaje(importe.ToString().Replace(h.a(1650513307), string.Empty));
				}
				else
				{
					importe = comprobante.Total;
					this.AgregaMensaje(importe.ToString(format).Replace(h.a(1650513307), string.Empty));
				}
				// TipoDeComprobante is emitted as given; it is also the value that every type
				// check in this method compares against.
				this.AgregaMensaje(comprobante.TipoDeComprobante);
				// MetodoPago uses the same two-code exclusion as FormaPago, so for either of those
				// types both fields are absent from the string.
				if (!string.IsNullOrEmpty(comprobante.MetodoPago) && string.Compare(comprobante.TipoDeComprobante, h.a(1650491491), true) != 0 && string.Compare(comprobante.TipoDeComprobante, h.a(1650491483), true) != 0)
				{
					this.AgregaMensaje(comprobante.MetodoPago);
				}
				// LugarExpedicion is written unconditionally; Confirmacion below is skipped only
				// when null.
				this.AgregaMensaje(comprobante.LugarExpedicion);
				if (comprobante.Confirmacion != null)
				{
					this.AgregaMensaje(comprobante.Confirmacion);
				}
				// When CfdiRelacionados exists, TipoRelacion is written even if the related list
				// is null or empty, and then each UUID is written in list order. Reordering that
				// list changes the string.
				if (comprobante.CfdiRelacionados != null)
				{
					this.AgregaMensaje(comprobante.CfdiRelacionados.TipoRelacion);
					if (comprobante.CfdiRelacionados.CfdiRelacionado != null && comprobante.CfdiRelacionados.CfdiRelacionado.Count > 0)
					{
						foreach (CFDLib.Entities.Cfd33.CfdiRelacionado item in comprobante.CfdiRelacionados.CfdiRelacionado)
						{
							this.AgregaMensaje(item.UUID);
						}
					}
				}
				// Emisor and Receptor are dereferenced without a null check, so a missing one
				// throws. Within them, only Nombre and, for Receptor, ResidenciaFiscal and
				// NumRegIdTrib are optional, each by a null test.
				this.AgregaMensaje(comprobante.Emisor.Rfc);
				if (comprobante.Emisor.Nombre != null)
				{
					this.AgregaMensaje(comprobante.Emisor.Nombre);
				}
				this.AgregaMensaje(comprobante.Emisor.RegimenFiscal);
				this.AgregaMensaje(comprobante.Receptor.Rfc);
				if (comprobante.Receptor.Nombre != null)
				{
					this.AgregaMensaje(comprobante.Receptor.Nombre);
				}
				if (comprobante.Receptor.ResidenciaFiscal != null)
				{
					this.AgregaMensaje(comprobante.Receptor.ResidenciaFiscal);
				}
				if (comprobante.Receptor.NumRegIdTrib != null)
				{
					this.AgregaMensaje(comprobante.Receptor.NumRegIdTrib);
				}
				// UsoCFDI is emitted unconditionally and closes the receiver section before the
				// concepts start.
				this.AgregaMensaje(comprobante.Receptor.UsoCFDI);
				// Concepts are written one after another in list order. Each concept emits its own
				// fields, taxes, customs numbers, property account, third-party data and parts
				// before the next one begins. A null Conceptos object or Concepto list throws.
				foreach (CFDLib.Entities.Cfd33.Concepto concepto in comprobante.Conceptos.Concepto)
				{
					this.AgregaMensaje(concepto.ClaveProdServ);
					if (concepto.NoIdentificacion != null)
					{
						this.AgregaMensaje(concepto.NoIdentificacion);
					}
					// Cantidad switches to raw ToString when either a payment or a payroll
					// supplement exists. This raw branch applies no Replace, while the raw
					// ValorUnitario branch below does.
					if (comprobante.Complemento != null && (comprobante.Complemento.RecepcionPagos != null || comprobante.Complemento.NominaEntity12 != null))
					{
						importe = concepto.Cantidad;
						this.AgregaMensaje(importe.ToString());
					}
					else
					{
						importe = concepto.Cantidad;
						// Otherwise Cantidad uses the same h.a pattern as non-unit exchange rates
						// and tax rates, not the CantidadDecimales pattern.
						this.AgregaMensaje(importe.ToString(h.a(1650518474)).Replace(h.a(1650513307), string.Empty));
					}
					this.AgregaMensaje(concepto.ClaveUnidad);
					if (concepto.Unidad != null)
					{
						this.AgregaMensaje(concepto.Unidad);
					}
					// Descripcion is emitted without any null or empty check.
					this.AgregaMensaje(concepto.Descripcion);
					// ValorUnitario follows the same two-supplement test as Cantidad, so the two
					// fields always switch together.
					if (comprobante.Complemento != null && (comprobante.Complemento.RecepcionPagos != null || comprobante.Complemento.NominaEntity12 != null))
					{
						importe = concepto.ValorUnitario;
						this.AgregaMensaje(importe.ToString().Replace(h.a(1650513307), string.Empty));
					}
					else
					{
						importe = concepto.ValorUnitario;
						this.AgregaMensaje(importe.ToString(h.a(1650518474)).Replace(h.a(1650513307), string.Empty));
					}
					// Importe switches only on the payment supplement. A payroll invoice therefore
					// gets raw Cantidad and ValorUnitario but an Importe formatted with
					// CantidadDecimales.
					if (comprobante.Complemento != null && comprobante.Complemento.RecepcionPagos != null)
					{
						importe = concepto.Importe;
						this.AgregaMensaje(importe.ToString().Replace(h.a(1650513307), string.Empty));
					}
					else
					{
						importe = concepto.Importe;
						this.AgregaMensaje(importe.ToString(format).Replace(h.a(1650513307), string.Empty));
					}
					// As with the invoice discount, only a positive concept discount is emitted.
					bool hasDescuentoConcepto = concepto.Descuento > 0.0m;
					if (hasDescuentoConcepto)
					{
						importe = concepto.Descuento;
						this.AgregaMensaje(importe.ToString(format).Replace(h.a(1650513307), string.Empty));
					}
					// Concept taxes are written only when TipoDeComprobante is not the first of
					// the two excluded codes and at least one transfer or withholding is listed.
					// Reading Traslado.Count or Retencion.Count throws when a container exists but
					// its inner list is null. Transfers are emitted before withholdings.
					if (string.Compare(comprobante.TipoDeComprobante, h.a(1650491491), true) != 0 && concepto.Impuestos != null && ((concepto.Impuestos.Traslados != null && concepto.Impuestos.Traslados.Traslado.Count > 0) || (concepto.Impuestos.Retenciones != null && concepto.Impuestos.Retenciones.Retencion.Count > 0)))
					{
						if (concepto.Impuestos.Traslados != null)
						{
							foreach (CFDLib.Entities.Cfd33.Traslado traslado in concepto.Impuestos.Traslados.Traslado)
							{
								// A transfer base of zero or less is omitted, whereas withholding
								// bases below are written regardless of value.
								if (traslado.Base > 0.0m)
								{
									importe = traslado.Base;
									this.AgregaMensaje(importe.ToString(format).Replace(h.a(1650513307), string.Empty));
								}
								this.AgregaMensaje(traslado.Impuesto);
								this.AgregaMensaje(traslado.TipoFactor);
								// The rate is written when it is positive or when TipoFactor
								// differs from the h.a factor code. With that code and a zero
								// rate, nothing is written; with any other factor, even 0 is
								// written, using the rate pattern.
								if (traslado.TasaOCuota > 0.0m || traslado.TipoFactor != h.a(1650492127))
								{
									importe = traslado.TasaOCuota;
									this.AgregaMensaje(importe.ToString(h.a(1650518474)).Replace(h.a(1650513307), string.Empty));
								}
								// Traced by factor: if TipoFactor equals the code tested at the
								// rate step, Importe is never written; if it equals the code
								// tested here, Importe is written even when zero; for any other
								// factor, only a positive Importe is written.
								if (traslado.Importe > 0.0m || traslado.TipoFactor == h.a(1650492108))
								{
									if (traslado.TipoFactor != h.a(1650492127))
									{
										importe = traslado.Importe;
										this.AgregaMensaje(importe.ToString(format).Replace(h.a(1650513307), string.Empty));
									}
								}
							}
						}
						if (concepto.Impuestos.Retenciones != null)
						{
							// Each withholding emits five values in a fixed order with no presence
							// checks: base, tax, factor, rate in the rate pattern, and amount in
							// the CantidadDecimales pattern.
							foreach (CFDLib.Entities.Cfd33.Retencion retencion in concepto.Impuestos.Retenciones.Retencion)
							{
								importe = retencion.Base;
								this.AgregaMensaje(importe.ToString(format).Replace(h.a(1650513307), string.Empty));
								this.AgregaMensaje(retencion.Impuesto);
								this.AgregaMensaje(retencion.TipoFactor);
								importe = retencion.TasaOCuota;
								this.AgregaMensaje(importe.ToString(h.a(1650518474)).Replace(h.a(1650513307), string.Empty));
								importe = retencion.Importe;
								this.AgregaMensaje(importe.ToString(format).Replace(h.a(1650513307), string.Empty));
							}
						}
					}
					// Customs entries follow the taxes. In each NumeroPedimento, one h.a string is
					// replaced by another before emission, and a null NumeroPedimento throws.
					if (concepto.InformacionAduanera != null && concepto.InformacionAduanera.Count > 0)
					{
						foreach (CFDLib.Entities.Cfd33.InformacionAduanera informacionAduanera in concepto.InformacionAduanera)
						{
							this.AgregaMensaje(informacionAduanera.NumeroPedimento.Replace(h.a(1650515817), h.a(1650513344)));
						}
					}
					// Only the Numero of the property account is emitted; a non-null CuentaPredial
					// with a null Numero still passes that null to AgregaMensaje.
					if (concepto.CuentaPredial != null)
					{
						this.AgregaMensaje(concepto.CuentaPredial.Numero);
					}
					// In the third-party block, unlike the core fields, each string is emitted
					// only when non-empty, so absent values simply shorten the string rather than
					// leaving a placeholder.
					if (concepto.ComplementoConcepto != null && concepto.ComplementoConcepto.PorCuentadeTerceros != null)
					{
						CFDLib.Entities.Complementos.PagoTerceros.CLS_PorCuentadeTerceros porCuentadeTerceros = concepto.ComplementoConcepto.PorCuentadeTerceros;
						if (!string.IsNullOrEmpty(porCuentadeTerceros.Version))
						{
							this.AgregaMensaje(porCuentadeTerceros.Version);
						}
						if (!string.IsNullOrEmpty(porCuentadeTerceros.RFC))
						{
							this.AgregaMensaje(porCuentadeTerceros.RFC);
						}
						if (!string.IsNullOrEmpty(porCuentadeTerceros.Nombre))
						{
							this.AgregaMensaje(porCuentadeTerceros.Nombre);
						}
						// The fiscal-address pieces go out in the fixed order Calle, NoExterior,
						// NoInterior, Colonia, Localidad, Referencia, Municipio, Estado, Pais,
						// CodigoPostal, and each is skipped when empty.
						if (porCuentadeTerceros.InformacionFiscalTercero != null)
						{
							if (!string.IsNullOrEmpty(porCuentadeTerceros.InformacionFiscalTercero.Calle))
							{
								this.AgregaMensaje(porCuentadeTerceros.InformacionFiscalTercero.Calle);
							}
							if (!string.IsNullOrEmpty(porCuentadeTerceros.InformacionFiscalTercero.NoExterior))
							{
								this.AgregaMensaje(porCuentadeTerceros.InformacionFiscalTercero.NoExterior);
							}
							if (!string.IsNullOrEmpty(porCuentadeTerceros.InformacionFiscalTercero.NoInterior))
							{
								this.AgregaMensaje(porCuentadeTerceros.InformacionFiscalTercero.NoInterior);
							}
							if (!string.IsNullOrEmpty(porCuentadeTerceros.InformacionFiscalTercero.Colonia))
							{
								this.AgregaMensaje(porCuentadeTerceros.InformacionFiscalTercero.Colonia);
							}
							if (!string.IsNullOrEmpty(porCuentadeTerceros.InformacionFiscalTercero.Localidad))
							{
								this.AgregaMensaje(porCuentadeTerceros.InformacionFiscalTercero.Localidad);
							}
							if (!string.IsNullOrEmpty(porCuentadeTerceros.InformacionFiscalTercero.Referencia))
							{
								this.AgregaMensaje(porCuentadeTerceros.InformacionFiscalTercero.Referencia);
							}
							if (!string.IsNullOrEmpty(porCuentadeTerceros.InformacionFiscalTercero.Municipio))
							{
								this.AgregaMensaje(porCuentadeTerceros.InformacionFiscalTercero.Municipio);
							}
							if (!string.IsNullOrEmpty(porCuentadeTerceros.InformacionFiscalTercero.Estado))
							{
								this.AgregaMensaje(porCuentadeTerceros.InformacionFiscalTercero.Estado);
							}
							if (!string.IsNullOrEmpty(porCuentadeTerceros.InformacionFiscalTercero.Pais))
							{
								this.AgregaMensaje(porCuentadeTerceros.InformacionFiscalTercero.Pais);
							}
							if (!string.IsNullOrEmpty(porCuentadeTerceros.InformacionFiscalTercero.CodigoPostal))
							{
								this.AgregaMensaje(porCuentadeTerceros.InformacionFiscalTercero.CodigoPostal);
							}
						}
						if (porCuentadeTerceros.InformacionAduanera != null)
						{
							if (!string.IsNullOrEmpty(porCuentadeTerceros.InformacionAduanera.Numero))
							{
								this.AgregaMensaje(porCuentadeTerceros.InformacionAduanera.Numero);
							}
							// A date left at default(DateTime) is treated as absent. A set date
							// uses the h.a date pattern that the payroll, notary and retail dates
							// also use.
							if (porCuentadeTerceros.InformacionAduanera.Fecha != default(DateTime))
							{
								this.AgregaMensaje(porCuentadeTerceros.InformacionAduanera.Fecha.ToString(h.a(1650513384)));
							}
							if (!string.IsNullOrEmpty(porCuentadeTerceros.InformacionAduanera.Aduana))
							{
								this.AgregaMensaje(porCuentadeTerceros.InformacionAduanera.Aduana);
							}
						}
						// Here the parts contribute only their customs entries. Each entry emits
						// Numero, Fecha and Aduana under the same empty and default rules as
						// above.
						if (porCuentadeTerceros.Parte != null && porCuentadeTerceros.Parte.Count > 0)
						{
							foreach (CFDLib.Entities.Complementos.PagoTerceros.CLS_Parte parte in porCuentadeTerceros.Parte)
							{
								if (parte.InformacionAduanera != null)
								{
									foreach (CFDLib.Entities.Complementos.PagoTerceros.CLS_InformacionAduanera informacionAduanera2 in parte.InformacionAduanera)
									{
										if (!string.IsNullOrEmpty(informacionAduanera2.Numero))
										{
											this.AgregaMensaje(informacionAduanera2.Numero);
										}
										if (informacionAduanera2.Fecha != default(DateTime))
										{
											this.AgregaMensaje(informacionAduanera2.Fecha.ToString(h.a(1650513384)));
										}
										if (!string.IsNullOrEmpty(informacionAduanera2.Aduana))
										{
											this.AgregaMensaje(informacionAduanera2.Aduana);
										}
									}
								}
							}
						}
						// The property account needs both a non-null object and a non-empty Numero
						// to be written.
						if (porCuentadeTerceros.CuentaPredial != null && !string.IsNullOrEmpty(porCuentadeTerceros.CuentaPredial.Numero))
						{
							this.AgregaMensaje(porCuentadeTerceros.CuentaPredial.Numero);
						}
						if (porCuentadeTerceros.Impuestos != null)
						{
							if (porCuentadeTerceros.Impuestos.Retenciones != null)
							{
								// Withholdings in this block hold Impuesto as an enum value.
								// Enum.GetName writes the member name from enumImpuestoRetencion
								// and yields null for a value that is not a defined member. Each
								// withholding emits that name and then its amount, with no
								// presence checks.
								foreach (CFDLib.Entities.Complementos.PagoTerceros.CLS_Retencion retencion2 in porCuentadeTerceros.Impuestos.Retenciones)
								{
									this.AgregaMensaje(Enum.GetName(typeof(CFDLib.Enumerations.enumImpuestoRetencion), retencion2.Impuesto));
									importe = retencion2.Importe;
									this.AgregaMensaje(importe.ToString(format).Replace(h.a(1650513307), string.Empty));
								}
							}
							// Here each transfer emits Impuesto, Tasa and Importe only when
							// present or positive. Tasa is formatted with the CantidadDecimales
							// amount pattern, not the rate pattern used for concept rates.
							if (porCuentadeTerceros.Impuestos.Traslados != null)
							{
								foreach (CFDLib.Entities.Complementos.PagoTerceros.CLS_Traslado traslado2 in porCuentadeTerceros.Impuestos.Traslados)
								{
									if (!string.IsNullOrEmpty(traslado2.Impuesto))
									{
										this.AgregaMensaje(traslado2.Impuesto);
									}
									if (traslado2.Tasa > 0.0m)
									{
										importe = traslado2.Tasa;
										this.AgregaMensaje(importe.ToString(format).Replace(h.a(1650513307), string.Empty));
									}
									if (traslado2.Importe > 0.0m)
									{
										importe = traslado2.Importe;
										this.AgregaMensaje(importe.ToString(format).Replace(h.a(1650513307), string.Empty));
									}
								}
							}
						}
					}
					// Parts close each concept. Their Cantidad is a double formatted with the rate
					// pattern and no Replace; ValorUnitario and Importe are written only when
					// positive; and their customs numbers get the same replacement as the
					// concept's own.
					if (concepto.Parte != null && concepto.Parte.Count > 0)
					{
						foreach (CFDLib.Entities.Cfd33.Parte parte2 in concepto.Parte)
						{
							this.AgregaMensaje(parte2.ClaveProdServ);
							if (parte2.NoIdentificacion != null)
							{
								this.AgregaMensaje(parte2.NoIdentificacion);
							}
							double cantidadParte = parte2.Cantidad;
							this.AgregaMensaje(cantidadParte.ToString(h.a(1650518474)));
							if (parte2.Unidad != null)
							{
								this.AgregaMensaje(parte2.Unidad);
							}
							this.AgregaMensaje(parte2.Descripcion);
							if (parte2.ValorUnitario > 0.0m)
							{
								importe = parte2.ValorUnitario;
								this.AgregaMensaje(importe.ToString(format).Replace(h.a(1650513307), string.Empty));
							}
							if (parte2.Importe > 0.0m)
							{
								importe = parte2.Importe;
								this.AgregaMensaje(importe.ToString(format).Replace(h.a(1650513307), string.Empty));
							}
							if (parte2.InformacionAduanera != null && parte2.InformacionAduanera.Count > 0)
							{
								foreach (CFDLib.Entities.Cfd33.InformacionAduanera informacionAduanera3 in parte2.InformacionAduanera)
								{
									this.AgregaMensaje(informacionAduanera3.NumeroPedimento.Replace(h.a(1650515817), h.a(1650513344)));
								}
							}
						}
					}
				}
				// Invoice-level taxes use the same type exclusion and at-least-one-item test as
				// concept taxes. Each inner list is also checked for null, so a container with a
				// null list is skipped instead of throwing.
				if (string.Compare(comprobante.TipoDeComprobante, h.a(1650491491), true) != 0 && comprobante.Impuestos != null && ((comprobante.Impuestos.Retenciones != null && comprobante.Impuestos.Retenciones.Retencion != null && comprobante.Impuestos.Retenciones.Retencion.Count > 0) || (comprobante.Impuestos.Traslados != null && comprobante.Impuestos.Traslados.Traslado != null && comprobante.Impuestos.Traslados.Traslado.Count > 0)))
				{
					// Withholdings come first, each as tax and amount; the withheld total follows,
					// and only when it is positive.
					if (comprobante.Impuestos.Retenciones != null && comprobante.Impuestos.Retenciones.Retencion != null)
					{
						foreach (CFDLib.Entities.Cfd33.Retencion retencion3 in comprobante.Impuestos.Retenciones.Retencion)
						{
							this.AgregaMensaje(retencion3.Impuesto);
							importe = retencion3.Importe;
							this.AgregaMensaje(importe.ToString(format).Replace(h.a(1650513307), string.Empty));
						}
					}
					bool hasTotalRetenidos = comprobante.Impuestos.TotalImpuestosRetenidos > 0.0m;
					if (hasTotalRetenidos)
					{
						importe = comprobante.Impuestos.TotalImpuestosRetenidos;
						this.AgregaMensaje(importe.ToString(format).Replace(h.a(1650513307), string.Empty));
					}
					// Each transfer emits tax, factor, the rate under the same rule as at concept
					// level, and then Importe with no condition, so a zero amount still appears,
					// unlike for concept transfers.
					if (comprobante.Impuestos.Traslados != null && comprobante.Impuestos.Traslados.Traslado != null)
					{
						foreach (CFDLib.Entities.Cfd33.Traslado traslado3 in comprobante.Impuestos.Traslados.Traslado)
						{
							this.AgregaMensaje(traslado3.Impuesto);
							this.AgregaMensaje(traslado3.TipoFactor);
							if (traslado3.TasaOCuota > 0.0m || traslado3.TipoFactor != h.a(1650492127))
							{
								importe = traslado3.TasaOCuota;
								this.AgregaMensaje(importe.ToString(h.a(1650518474)).Replace(h.a(1650513307), string.Empty));
							}
							importe = traslado3.Importe;
							this.AgregaMensaje(importe.ToString(format).Replace(h.a(1650513307), string.Empty));
						}
					}
					// TotalImpuestosTraslados is tied to there being at least one transfer, not to
					// its own value, so a zero total is still written when transfers exist.
					if (comprobante.Impuestos.Traslados != null && comprobante.Impuestos.Traslados.Traslado != null && comprobante.Impuestos.Traslados.Traslado.Count > 0)
					{
						importe = comprobante.Impuestos.TotalImpuestosTraslados;
						this.AgregaMensaje(importe.ToString(format).Replace(h.a(1650513307), string.Empty));
					}
				}
				// Local taxes recompute both totals and store them back into
				// comprobante.Complemento.ImpuestosLocales, replacing whatever the caller had set;
				// building the string changes the caller's object.
				if (comprobante.Complemento != null && comprobante.Complemento.ImpuestosLocales != null)
				{
					// Starting from 0.0 instead of null means the null branch of the sum never
					// runs. Example: entries with Importe 10.5, 0 and 3, where the third has an
					// empty ImpLocRetenido, sum to 10.5, because only named entries with a
					// positive amount count.
					comprobante.Complemento.ImpuestosLocales.TotaldeRetenciones = new double?(0.0);
					if (comprobante.Complemento.ImpuestosLocales.RetencionesLocales != null && comprobante.Complemento.ImpuestosLocales.RetencionesLocales.Count > 0)
					{
						foreach (CFDLib.Entities.RetencionLocalEntity retencionLocalEntity in comprobante.Complemento.ImpuestosLocales.RetencionesLocales)
						{
							if (!string.IsNullOrEmpty(retencionLocalEntity.ImpLocRetenido) && retencionLocalEntity.Importe > 0.0)
							{
								CFDLib.Entities.ImpuestosLocalesEntity impuestosLocales = comprobante.Complemento.ImpuestosLocales;
								double? totaldeRetenciones = impuestosLocales.TotaldeRetenciones;
								double value = retencionLocalEntity.Importe;
								impuestosLocales.TotaldeRetenciones = ((totaldeRetenciones != null) ? new double?(totaldeRetenciones.GetValueOrDefault() + value) : default(double?));
							}
						}
					}
					// Transfers are summed the same way, starting from 0.0 with the same filter on
					// name and positive amount.
					comprobante.Complemento.ImpuestosLocales.TotaldeTraslados = new double?(0.0);
					if (comprobante.Complemento.ImpuestosLocales.TrasladosLocales != null && comprobante.Complemento.ImpuestosLocales.TrasladosLocales.Count > 0)
					{
						foreach (CFDLib.Entities.TrasladoLocalEntity trasladoLocalEntity in comprobante.Complemento.ImpuestosLocales.TrasladosLocales)
						{
							if (!string.IsNullOrEmpty(trasladoLocalEntity.ImpLocTrasladado) && trasladoLocalEntity.Importe > 0.0)
							{
								CFDLib.Entities.ImpuestosLocalesEntity impuestosLocales2 = comprobante.Complemento.ImpuestosLocales;
								double? totaldeTraslados = impuestosLocales2.TotaldeTraslados;
								double value = trasladoLocalEntity.Importe;
								impuestosLocales2.TotaldeTraslados = ((totaldeTraslados != null) ? new double?(totaldeTraslados.GetValueOrDefault() + value) : default(double?));
							}
						}
					}
					// Both totals were just given non-null values, so this block runs whenever
					// ImpuestosLocales exists. Version and both totals are then written, with a
					// total of 0.0 when no entry qualified.
					if (comprobante.Complemento.ImpuestosLocales.TotaldeRetenciones != null || comprobante.Complemento.ImpuestosLocales.TotaldeTraslados != null)
					{
						this.AgregaMensaje(comprobante.Complemento.ImpuestosLocales.Version);
						if (comprobante.Complemento.ImpuestosLocales.TotaldeRetenciones != null)
						{
							double totalRetenciones = comprobante.Complemento.ImpuestosLocales.TotaldeRetenciones.Value;
							// Local totals, rates and amounts are doubles rendered with the h.a
							// pattern also used for the foreign-trade dollar values, not the
							// CantidadDecimales pattern.
							this.AgregaMensaje(totalRetenciones.ToString(h.a(1650513407)).Replace(h.a(1650513307), string.Empty));
						}
						if (comprobante.Complemento.ImpuestosLocales.TotaldeTraslados != null)
						{
							double totalTraslados = comprobante.Complemento.ImpuestosLocales.TotaldeTraslados.Value;
							this.AgregaMensaje(totalTraslados.ToString(h.a(1650513407)).Replace(h.a(1650513307), string.Empty));
						}
						// The listed entries use the same filter as the sums, so every amount
						// written here is part of the total written above. Each qualifying entry
						// emits its name, rate and amount, and all withholdings come before all
						// transfers.
						if (comprobante.Complemento.ImpuestosLocales.RetencionesLocales != null && comprobante.Complemento.ImpuestosLocales.RetencionesLocales.Count > 0)
						{
							foreach (CFDLib.Entities.RetencionLocalEntity retencionLocalEntity2 in comprobante.Complemento.ImpuestosLocales.RetencionesLocales)
							{
								if (!string.IsNullOrEmpty(retencionLocalEntity2.ImpLocRetenido) && retencionLocalEntity2.Importe > 0.0)
								{
									this.AgregaMensaje(retencionLocalEntity2.ImpLocRetenido);
									double valorRetencion = retencionLocalEntity2.TasadeRetencion;
									this.AgregaMensaje(valorRetencion.ToString(h.a(1650513407)).Replace(h.a(1650513307), string.Empty));
									valorRetencion = retencionLocalEntity2.Importe;
									this.AgregaMensaje(valorRetencion.ToString(h.a(1650513407)).Replace(h.a(1650513307), string.Empty));
								}
							}
						}
						if (comprobante.Complemento.ImpuestosLocales.TrasladosLocales != null && comprobante.Complemento.ImpuestosLocales.TrasladosLocales.Count > 0)
						{
							foreach (CFDLib.Entities.TrasladoLocalEntity trasladoLocalEntity2 in comprobante.Complemento.ImpuestosLocales.TrasladosLocales)
							{
								if (!string.IsNullOrEmpty(trasladoLocalEntity2.ImpLocTrasladado) && trasladoLocalEntity2.Importe > 0.0)
								{
									this.AgregaMensaje(trasladoLocalEntity2.ImpLocTrasladado);
									double valorTraslado = trasladoLocalEntity2.TasadeTraslado;
									this.AgregaMensaje(valorTraslado.ToString(h.a(1650513407)).Replace(h.a(1650513307), string.Empty));
									valorTraslado = trasladoLocalEntity2.Importe;
									this.AgregaMensaje(valorTraslado.ToString(h.a(1650513407)).Replace(h.a(1650513307), string.Empty));
								}
							}
						}
					}
				}
				// The retail supplement is emitted only when its total amount is non-zero. Inside
				// it, referenceDate is written unconditionally with the shared date pattern.
				if (comprobante.ComplementoDetallista != null && comprobante.ComplementoDetallista.amountTotalAmount != 0.0 && comprobante.ComplementoDetallista.amountTotalAmount != 0.0)
				{
					CFDLib.Entities.Cfd33.ComplementoDetallista complementoDetallista = comprobante.ComplementoDetallista;
					if (!string.IsNullOrEmpty(complementoDetallista.documentStructureVersion))
					{
						this.AgregaMensaje(complementoDetallista.documentStructureVersion);
					}
					if (!string.IsNullOrEmpty(complementoDetallista.referenceIdentification))
					{
						this.AgregaMensaje(complementoDetallista.referenceIdentification);
					}
					this.AgregaMensaje(complementoDetallista.referenceDate.ToString(h.a(1650513384)));
					if (!string.IsNullOrEmpty(complementoDetallista.glnBuyer))
					{
						this.AgregaMensaje(complementoDetallista.glnBuyer);
					}
					if (!string.IsNullOrEmpty(complementoDetallista.glnOfSeller))
					{
						this.AgregaMensaje(complementoDetallista.glnOfSeller);
					}
					if (!string.IsNullOrEmpty(complementoDetallista.alternatePartyIdentification))
					{
						this.AgregaMensaje(complementoDetallista.alternatePartyIdentification);
					}
					// amountTotalAmount and amountOfTotalAllowanceCharge are doubles formatted
					// with the CantidadDecimales pattern; the allowance amount is written even
					// when it is zero.
					double montoDetallista = complementoDetallista.amountTotalAmount;
					this.AgregaMensaje(montoDetallista.ToString(format).Replace(h.a(1650513307), string.Empty));
					if (!string.IsNullOrEmpty(complementoDetallista.specialServicesTypeOfTotalAllowanceCharge))
					{
						this.AgregaMensaje(complementoDetallista.specialServicesTypeOfTotalAllowanceCharge);
					}
					montoDetallista = complementoDetallista.amountOfTotalAllowanceCharge;
					this.AgregaMensaje(montoDetallista.ToString(format).Replace(h.a(1650513307), string.Empty));
				}
				// The payments block needs a non-empty Pagos list. A supplement with no payments
				// has still switched the header and concept amounts to raw ToString above, but
				// adds nothing here.
				if (comprobante.Complemento != null && comprobante.Complemento.RecepcionPagos != null && comprobante.Complemento.RecepcionPagos.Pagos != null && comprobante.Complemento.RecepcionPagos.Pagos.Count > 0)
				{
					if (!string.IsNullOrEmpty(comprobante.Complemento.RecepcionPagos.Version))
					{
						this.AgregaMensaje(comprobante.Complemento.RecepcionPagos.Version);
					}
					// Payment fields are stored as strings, and each is emitted only when
					// non-empty, in the fixed order below; most pass through as the stored text.
					foreach (CFDLib.Entities.Complementos.RecepcionPagos.CLS_Pago pago in comprobante.Complemento.RecepcionPagos.Pagos)
					{
						if (!string.IsNullOrEmpty(pago.FechaPago))
						{
							this.AgregaMensaje(pago.FechaPago);
						}
						if (!string.IsNullOrEmpty(pago.FormaDePagoP))
						{
							this.AgregaMensaje(pago.FormaDePagoP);
						}
						if (!string.IsNullOrEmpty(pago.MonedaP))
						{
							this.AgregaMensaje(pago.MonedaP);
						}
						if (!string.IsNullOrEmpty(pago.TipoCambioP))
						{
							// Convert.ToDecimal parses with the current culture and throws on text
							// that is not a number; the exception leaves through the catch. The
							// parsed value is then reformatted with the rate pattern, so the
							// string carries the formatted number rather than the stored text.
							importe = Convert.ToDecimal(pago.TipoCambioP);
							this.AgregaMensaje(importe.ToString(h.a(1650518474)).Replace(h.a(1650513307), string.Empty).Trim());
						}
						if (!string.IsNullOrEmpty(pago.Monto))
						{
							// Monto is parsed and reformatted with the CantidadDecimales pattern
							// and then trimmed, so its digits come from the pattern, not from how
							// the text was stored.
							importe = Convert.ToDecimal(pago.Monto);
							this.AgregaMensaje(importe.ToString(format).Replace(h.a(1650513307), string.Empty).Trim());
						}
						if (!string.IsNullOrEmpty(pago.NumOperacion))
						{
							this.AgregaMensaje(pago.NumOperacion);
						}
						if (!string.IsNullOrEmpty(pago.RfcEmisorCtaOrd))
						{
							this.AgregaMensaje(pago.RfcEmisorCtaOrd);
						}
						if (!string.IsNullOrEmpty(pago.NomBancoOrdExt))
						{
							this.AgregaMensaje(pago.NomBancoOrdExt);
						}
						if (!string.IsNullOrEmpty(pago.CtaOrdenante))
						{
							this.AgregaMensaje(pago.CtaOrdenante);
						}
						if (!string.IsNullOrEmpty(pago.RfcEmisorCtaBen))
						{
							this.AgregaMensaje(pago.RfcEmisorCtaBen);
						}
						if (!string.IsNullOrEmpty(pago.CtaBeneficiario))
						{
							this.AgregaMensaje(pago.CtaBeneficiario);
						}
						if (!string.IsNullOrEmpty(pago.TipoCadPago))
						{
							this.AgregaMensaje(pago.TipoCadPago);
						}
						if (!string.IsNullOrEmpty(pago.CertPago))
						{
							this.AgregaMensaje(pago.CertPago);
						}
						if (!string.IsNullOrEmpty(pago.CadPago))
						{
							this.AgregaMensaje(pago.CadPago);
						}
						if (!string.IsNullOrEmpty(pago.SelloPago))
						{
							this.AgregaMensaje(pago.SelloPago);
						}
						// Each related document follows its payment's own fields. Its exchange
						// rate and three balance amounts are parsed and reformatted like the
						// payment's, while the other fields pass through as text.
						if (pago.Documentos != null)
						{
							foreach (CFDLib.Entities.Complementos.RecepcionPagos.CLS_DoctoRelacionado doctoRelacionado in pago.Documentos)
							{
								if (!string.IsNullOrEmpty(doctoRelacionado.IdDocumento))
								{
									this.AgregaMensaje(doctoRelacionado.IdDocumento);
								}
								if (!string.IsNullOrEmpty(doctoRelacionado.Serie))
								{
									this.AgregaMensaje(doctoRelacionado.Serie);
								}
								if (!string.IsNullOrEmpty(doctoRelacionado.Folio))
								{
									this.AgregaMensaje(doctoRelacionado.Folio);
								}
								if (!string.IsNullOrEmpty(doctoRelacionado.MonedaDR))
								{
									this.AgregaMensaje(doctoRelacionado.MonedaDR);
								}
								if (!string.IsNullOrEmpty(doctoRelacionado.TipoCambioDR))
								{
									importe = Convert.ToDecimal(doctoRelacionado.TipoCambioDR);
									this.AgregaMensaje(importe.ToString(h.a(1650518474)).Replace(h.a(1650513307), string.Empty).Trim());
								}
								if (!string.IsNullOrEmpty(doctoRelacionado.MetodoDePagoDR))
								{
									this.AgregaMensaje(doctoRelacionado.MetodoDePagoDR);
								}
								if (!string.IsNullOrEmpty(doctoRelacionado.NumParcialidad))
								{
									this.AgregaMensaje(doctoRelacionado.NumParcialidad);
								}
								if (!string.IsNullOrEmpty(doctoRelacionado.ImpSaldoAnt))
								{
									importe = Convert.ToDecimal(doctoRelacionado.ImpSaldoAnt);
									this.AgregaMensaje(importe.ToString(format).Replace(h.a(1650513307), string.Empty).Trim());
								}
								if (!string.IsNullOrEmpty(doctoRelacionado.ImpPagado))
								{
									importe = Convert.ToDecimal(doctoRelacionado.ImpPagado);
									this.AgregaMensaje(importe.ToString(format).Replace(h.a(1650513307), string.Empty).Trim());
								}
								if (!string.IsNullOrEmpty(doctoRelacionado.ImpSaldoInsoluto))
								{
									importe = Convert.ToDecimal(doctoRelacionado.ImpSaldoInsoluto);
									this.AgregaMensaje(importe.ToString(format).Replace(h.a(1650513307), string.Empty).Trim());
								}
							}
						}
						// Payment tax values are emitted exactly as stored, with no parsing or
						// formatting, so whatever rounding or separators the stored text has reach
						// the string unchanged.
						if (pago.Impuestos != null)
						{
							foreach (CFDLib.Entities.Complementos.RecepcionPagos.CLS_Impuestos cls_Impuestos in pago.Impuestos)
							{
								if (!string.IsNullOrEmpty(cls_Impuestos.TotalImpuestosRetenidos))
								{
									this.AgregaMensaje(cls_Impuestos.TotalImpuestosRetenidos);
								}
								if (!string.IsNullOrEmpty(cls_Impuestos.TotalImpuestosTrasladados))
								{
									this.AgregaMensaje(cls_Impuestos.TotalImpuestosTrasladados);
								}
								if (cls_Impuestos.Retenciones != null)
								{
									foreach (CFDLib.Entities.Complementos.RecepcionPagos.CLS_Retencion retencion4 in cls_Impuestos.Retenciones)
									{
										if (!string.IsNullOrEmpty(retencion4.Impuesto))
										{
											this.AgregaMensaje(retencion4.Impuesto);
										}
										if (!string.IsNullOrEmpty(retencion4.Importe))
										{
											this.AgregaMensaje(retencion4.Importe);
										}
									}
								}
								if (cls_Impuestos.Traslados != null)
								{
									foreach (CFDLib.Entities.Complementos.RecepcionPagos.CLS_Traslado traslado4 in cls_Impuestos.Traslados)
									{
										if (!string.IsNullOrEmpty(traslado4.Impuesto))
										{
											this.AgregaMensaje(traslado4.Impuesto);
										}
										if (!string.IsNullOrEmpty(traslado4.TipoFactor))
										{
											this.AgregaMensaje(traslado4.TipoFactor);
										}
										if (!string.IsNullOrEmpty(traslado4.TasaOCuota))
										{
											this.AgregaMensaje(traslado4.TasaOCuota);
										}
										if (!string.IsNullOrEmpty(traslado4.Importe))
										{
											this.AgregaMensaje(traslado4.Importe);
										}
									}
								}
							}
						}
					}
				}
				// Foreign-trade entries may repeat. Each one emits its header, its dollar values,
				// the issuer, owner, receiver and recipient data, and then its goods, in that
				// order.
				if (comprobante.Complemento != null && comprobante.Complemento.ComercioExterior != null)
				{
					RegexOptions options = RegexOptions.None;
					// The regex is built once from an h.a pattern and reused for every address
					// piece and for Destinatario.Nombre. Matches in the trimmed text are replaced
					// with the same h.a string used for customs numbers; postal codes skip the
					// regex.
					Regex regex = new Regex(h.a(1650513362), options);
					foreach (CFDLib.Entities.ComercioExteriorConstruccion.CLS_ComercioExteriorEntity cls_ComercioExteriorEntity in comprobante.Complemento.ComercioExterior)
					{
						if (!string.IsNullOrEmpty(cls_ComercioExteriorEntity.Version))
						{
							this.AgregaMensaje(cls_ComercioExteriorEntity.Version);
						}
						if (!string.IsNullOrEmpty(cls_ComercioExteriorEntity.MotivoTraslado))
						{
							this.AgregaMensaje(cls_ComercioExteriorEntity.MotivoTraslado);
						}
						if (!string.IsNullOrEmpty(cls_ComercioExteriorEntity.TipoOperacion))
						{
							this.AgregaMensaje(cls_ComercioExteriorEntity.TipoOperacion);
						}
						if (!string.IsNullOrEmpty(cls_ComercioExteriorEntity.ClaveDePedimento))
						{
							this.AgregaMensaje(cls_ComercioExteriorEntity.ClaveDePedimento);
						}
						// CertificadoOrigen and Subdivision are written through ToString when
						// non-null, so their text is whatever their type's ToString produces.
						if (cls_ComercioExteriorEntity.CertificadoOrigen != null)
						{
							this.AgregaMensaje(cls_ComercioExteriorEntity.CertificadoOrigen.ToString());
						}
						if (!string.IsNullOrEmpty(cls_ComercioExteriorEntity.NumCertificadoOrigen))
						{
							this.AgregaMensaje(cls_ComercioExteriorEntity.NumCertificadoOrigen);
						}
						if (!string.IsNullOrEmpty(cls_ComercioExteriorEntity.NumeroExportadorConfiable))
						{
							this.AgregaMensaje(cls_ComercioExteriorEntity.NumeroExportadorConfiable);
						}
						if (!string.IsNullOrEmpty(cls_ComercioExteriorEntity.Incoterm))
						{
							this.AgregaMensaje(cls_ComercioExteriorEntity.Incoterm);
						}
						if (cls_ComercioExteriorEntity.Subdivision != null)
						{
							this.AgregaMensaje(cls_ComercioExteriorEntity.Subdivision.ToString());
						}
						if (!string.IsNullOrEmpty(cls_ComercioExteriorEntity.Observaciones))
						{
							this.AgregaMensaje(cls_ComercioExteriorEntity.Observaciones);
						}
						// A non-zero TipoCambioUSD is written with raw ToString and no Replace.
						// TotalUSD is written regardless of value, using the dollar pattern, and
						// then trimmed.
						if (cls_ComercioExteriorEntity.TipoCambioUSD != 0.0m)
						{
							importe = cls_ComercioExteriorEntity.TipoCambioUSD;
							this.AgregaMensaje(importe.ToString());
						}
						importe = cls_ComercioExteriorEntity.TotalUSD;
						this.AgregaMensaje(importe.ToString(h.a(1650513407)).Replace(h.a(1650513307), string.Empty).Trim());
						// Emisor and its Domicilio, Receptor and Destinatario, each with its
						// Domicilio, are dereferenced without null checks, so all must exist for
						// every entry; only the string fields are optional.
						if (!string.IsNullOrEmpty(cls_ComercioExteriorEntity.Emisor.Curp))
						{
							this.AgregaMensaje(cls_ComercioExteriorEntity.Emisor.Curp);
						}
						if (!string.IsNullOrEmpty(cls_ComercioExteriorEntity.Emisor.Domicilio.Calle))
						{
							this.AgregaMensaje(regex.Replace(cls_ComercioExteriorEntity.Emisor.Domicilio.Calle.Trim(), h.a(1650513344)));
						}
						if (!string.IsNullOrEmpty(cls_ComercioExteriorEntity.Emisor.Domicilio.NumeroExterior))
						{
							this.AgregaMensaje(regex.Replace(cls_ComercioExteriorEntity.Emisor.Domicilio.NumeroExterior.Trim(), h.a(1650513344)));
						}
						if (!string.IsNullOrEmpty(cls_ComercioExteriorEntity.Emisor.Domicilio.NumeroInterior))
						{
							this.AgregaMensaje(regex.Replace(cls_ComercioExteriorEntity.Emisor.Domicilio.NumeroInterior.Trim(), h.a(1650513344)));
						}
						if (!string.IsNullOrEmpty(cls_ComercioExteriorEntity.Emisor.Domicilio.Colonia))
						{
							this.AgregaMensaje(regex.Replace(cls_ComercioExteriorEntity.Emisor.Domicilio.Colonia.Trim(), h.a(1650513344)));
						}
						if (!string.IsNullOrEmpty(cls_ComercioExteriorEntity.Emisor.Domicilio.Localidad))
						{
							this.AgregaMensaje(regex.Replace(cls_ComercioExteriorEntity.Emisor.Domicilio.Localidad.Trim(), h.a(1650513344)));
						}
						if (!string.IsNullOrEmpty(cls_ComercioExteriorEntity.Emisor.Domicilio.Referencia))
						{
							this.AgregaMensaje(regex.Replace(cls_ComercioExteriorEntity.Emisor.Domicilio.Referencia.Trim(), h.a(1650513344)));
						}
						if (!string.IsNullOrEmpty(cls_ComercioExteriorEntity.Emisor.Domicilio.Municipio))
						{
							this.AgregaMensaje(regex.Replace(cls_ComercioExteriorEntity.Emisor.Domicilio.Municipio.Trim(), h.a(1650513344)));
						}
						if (!string.IsNullOrEmpty(cls_ComercioExteriorEntity.Emisor.Domicilio.Estado))
						{
							this.AgregaMensaje(regex.Replace(cls_ComercioExteriorEntity.Emisor.Domicilio.Estado.Trim(), h.a(1650513344)));
						}
						if (!string.IsNullOrEmpty(cls_ComercioExteriorEntity.Emisor.Domicilio.Pais))
						{
							this.AgregaMensaje(regex.Replace(cls_ComercioExteriorEntity.Emisor.Domicilio.Pais.Trim(), h.a(1650513344)));
						}
						if (!string.IsNullOrEmpty(cls_ComercioExteriorEntity.Emisor.Domicilio.CodigoPostal))
						{
							this.AgregaMensaje(cls_ComercioExteriorEntity.Emisor.Domicilio.CodigoPostal);
						}
						// Only an empty PropietarioNumRegIdTrib skips the owner block. A null one
						// passes the outer test and is then skipped by the inner test, and
						// ResidenciaFiscal may still be written.
						if (cls_ComercioExteriorEntity.Propietario != null && cls_ComercioExteriorEntity.Propietario.PropietarioNumRegIdTrib != string.Empty)
						{
							if (!string.IsNullOrEmpty(cls_ComercioExteriorEntity.Propietario.PropietarioNumRegIdTrib))
							{
								this.AgregaMensaje(cls_ComercioExteriorEntity.Propietario.PropietarioNumRegIdTrib);
							}
							if (!string.IsNullOrEmpty(cls_ComercioExteriorEntity.Propietario.ResidenciaFiscal))
							{
								this.AgregaMensaje(cls_ComercioExteriorEntity.Propietario.ResidenciaFiscal);
							}
						}
						if (!string.IsNullOrEmpty(cls_ComercioExteriorEntity.Receptor.NumRegIdTrib))
						{
							this.AgregaMensaje(cls_ComercioExteriorEntity.Receptor.NumRegIdTrib);
						}
						if (!string.IsNullOrEmpty(cls_ComercioExteriorEntity.Receptor.Domicilio.Calle))
						{
							this.AgregaMensaje(regex.Replace(cls_ComercioExteriorEntity.Receptor.Domicilio.Calle.Trim(), h.a(1650513344)));
						}
						if (!string.IsNullOrEmpty(cls_ComercioExteriorEntity.Receptor.Domicilio.NumeroExterior))
						{
							this.AgregaMensaje(regex.Replace(cls_ComercioExteriorEntity.Receptor.Domicilio.NumeroExterior.Trim(), h.a(1650513344)));
						}
						if (!string.IsNullOrEmpty(cls_ComercioExteriorEntity.Receptor.Domicilio.NumeroInterior))
						{
							this.AgregaMensaje(regex.Replace(cls_ComercioExteriorEntity.Receptor.Domicilio.NumeroInterior.Trim(), h.a(1650513344)));
						}
						if (!string.IsNullOrEmpty(cls_ComercioExteriorEntity.Receptor.Domicilio.Colonia))
						{
							this.AgregaMensaje(regex.Replace(cls_ComercioExteriorEntity.Receptor.Domicilio.Colonia.Trim(), h.a(1650513344)));
						}
						if (!string.IsNullOrEmpty(cls_ComercioExteriorEntity.Receptor.Domicilio.Localidad))
						{
							this.AgregaMensaje(regex.Replace(cls_ComercioExteriorEntity.Receptor.Domicilio.Localidad.Trim(), h.a(1650513344)));
						}
						if (!string.IsNullOrEmpty(cls_ComercioExteriorEntity.Receptor.Domicilio.Referencia))
						{
							this.AgregaMensaje(regex.Replace(cls_ComercioExteriorEntity.Receptor.Domicilio.Referencia.Trim(), h.a(1650513344)));
						}
						if (!string.IsNullOrEmpty(cls_ComercioExteriorEntity.Receptor.Domicilio.Municipio))
						{
							this.AgregaMensaje(regex.Replace(cls_ComercioExteriorEntity.Receptor.Domicilio.Municipio.Trim(), h.a(1650513344)));
						}
						if (!string.IsNullOrEmpty(cls_ComercioExteriorEntity.Receptor.Domicilio.Estado))
						{
							this.AgregaMensaje(regex.Replace(cls_ComercioExteriorEntity.Receptor.Domicilio.Estado.Trim(), h.a(1650513344)));
						}
						if (!string.IsNullOrEmpty(cls_ComercioExteriorEntity.Receptor.Domicilio.Pais))
						{
							this.AgregaMensaje(regex.Replace(cls_ComercioExteriorEntity.Receptor.Domicilio.Pais.Trim(), h.a(1650513344)));
						}
						if (!string.IsNullOrEmpty(cls_ComercioExteriorEntity.Receptor.Domicilio.CodigoPostal))
						{
							this.AgregaMensaje(cls_ComercioExteriorEntity.Receptor.Domicilio.CodigoPostal);
						}
						if (!string.IsNullOrEmpty(cls_ComercioExteriorEntity.Destinatario.NumRegIdTrib))
						{
							this.AgregaMensaje(cls_ComercioExteriorEntity.Destinatario.NumRegIdTrib);
						}
						if (!string.IsNullOrEmpty(cls_ComercioExteriorEntity.Destinatario.Nombre))
						{
							this.AgregaMensaje(regex.Replace(cls_ComercioExteriorEntity.Destinatario.Nombre.Trim(), h.a(1650513344)));
						}
						if (!string.IsNullOrEmpty(cls_ComercioExteriorEntity.Destinatario.Domicilio.Calle))
						{
							this.AgregaMensaje(regex.Replace(cls_ComercioExteriorEntity.Destinatario.Domicilio.Calle.Trim(), h.a(1650513344)));
						}
						if (!string.IsNullOrEmpty(cls_ComercioExteriorEntity.Destinatario.Domicilio.NumeroExterior))
						{
							this.AgregaMensaje(regex.Replace(cls_ComercioExteriorEntity.Destinatario.Domicilio.NumeroExterior.Trim(), h.a(1650513344)));
						}
						if (!string.IsNullOrEmpty(cls_ComercioExteriorEntity.Destinatario.Domicilio.NumeroInterior))
						{
							this.AgregaMensaje(regex.Replace(cls_ComercioExteriorEntity.Destinatario.Domicilio.NumeroInterior.Trim(), h.a(1650513344)));
						}
						if (!string.IsNullOrEmpty(cls_ComercioExteriorEntity.Destinatario.Domicilio.Colonia))
						{
							this.AgregaMensaje(regex.Replace(cls_ComercioExteriorEntity.Destinatario.Domicilio.Colonia.Trim(), h.a(1650513344)));
						}
						if (!string.IsNullOrEmpty(cls_ComercioExteriorEntity.Destinatario.Domicilio.Localidad))
						{
							this.AgregaMensaje(regex.Replace(cls_ComercioExteriorEntity.Destinatario.Domicilio.Localidad.Trim(), h.a(1650513344)));
						}
						if (!string.IsNullOrEmpty(cls_ComercioExteriorEntity.Destinatario.Domicilio.Referencia))
						{
							this.AgregaMensaje(regex.Replace(cls_ComercioExteriorEntity.Destinatario.Domicilio.Referencia.Trim(), h.a(1650513344)));
						}
						if (!string.IsNullOrEmpty(cls_ComercioExteriorEntity.Destinatario.Domicilio.Municipio))
						{
							this.AgregaMensaje(regex.Replace(cls_ComercioExteriorEntity.Destinatario.Domicilio.Municipio.Trim(), h.a(1650513344)));
						}
						if (!string.IsNullOrEmpty(cls_ComercioExteriorEntity.Destinatario.Domicilio.Estado))
						{
							this.AgregaMensaje(regex.Replace(cls_ComercioExteriorEntity.Destinatario.Domicilio.Estado.Trim(), h.a(1650513344)));
						}
						if (!string.IsNullOrEmpty(cls_ComercioExteriorEntity.Destinatario.Domicilio.Pais))
						{
							this.AgregaMensaje(regex.Replace(cls_ComercioExteriorEntity.Destinatario.Domicilio.Pais.Trim(), h.a(1650513344)));
						}
						if (!string.IsNullOrEmpty(cls_ComercioExteriorEntity.Destinatario.Domicilio.CodigoPostal))
						{
							this.AgregaMensaje(cls_ComercioExteriorEntity.Destinatario.Domicilio.CodigoPostal);
						}
						// Mercancias and each DescripcionesEspecificas list are iterated without a
						// null check. CantidadAduana uses raw ToString with Replace and Trim,
						// ValorUnitarioAduana uses raw ToString with neither, and ValorDolares is
						// always written with the dollar pattern.
						foreach (CFDLib.Entities.ComercioExteriorConstruccion.CLS_Mercancia cls_Mercancia in cls_ComercioExteriorEntity.Mercancias)
						{
							if (!string.IsNullOrEmpty(cls_Mercancia.NoIdentificacion))
							{
								this.AgregaMensaje(cls_Mercancia.NoIdentificacion);
							}
							if (!string.IsNullOrEmpty(cls_Mercancia.FraccionArancelaria))
							{
								this.AgregaMensaje(cls_Mercancia.FraccionArancelaria);
							}
							if (cls_Mercancia.CantidadAduana != 0.0m)
							{
								importe = cls_Mercancia.CantidadAduana;
								this.AgregaMensaje(importe.ToString().Replace(h.a(1650513307), string.Empty).Trim());
							}
							if (!string.IsNullOrEmpty(cls_Mercancia.UnidadAduana))
							{
								this.AgregaMensaje(cls_Mercancia.UnidadAduana);
							}
							if (cls_Mercancia.ValorUnitarioAduana != 0.0m)
							{
								importe = cls_Mercancia.ValorUnitarioAduana;
								this.AgregaMensaje(importe.ToString());
							}
							importe = cls_Mercancia.ValorDolares;
							this.AgregaMensaje(importe.ToString(h.a(1650513407)).Replace(h.a(1650513307), string.Empty).Trim());
							foreach (CFDLib.Entities.ComercioExteriorConstruccion.CLS_DescripcionEspecifica descripcionEspecifica in cls_Mercancia.DescripcionesEspecificas)
							{
								if (!string.IsNullOrEmpty(descripcionEspecifica.Marca))
								{
									this.AgregaMensaje(descripcionEspecifica.Marca);
								}
								if (!string.IsNullOrEmpty(descripcionEspecifica.Modelo))
								{
									this.AgregaMensaje(descripcionEspecifica.Modelo);
								}
								if (!string.IsNullOrEmpty(descripcionEspecifica.SubModelo))
								{
									this.AgregaMensaje(descripcionEspecifica.SubModelo);
								}
								if (!string.IsNullOrEmpty(descripcionEspecifica.NumeroSerie))
								{
									this.AgregaMensaje(descripcionEspecifica.NumeroSerie);
								}
							}
						}
					}
				}
				// Each INE entry emits its version, process and committee when non-empty, and
				// IdContabilidad only when non-zero. Its Entidad list and each Contabilidad list
				// are iterated without null checks.
				if (comprobante.Complemento != null && comprobante.Complemento.INEConstruccion != null)
				{
					foreach (CFDLib.Entities.INEConstruccion.CLS_INEEntity cls_INEEntity in comprobante.Complemento.INEConstruccion)
					{
						if (!string.IsNullOrEmpty(cls_INEEntity.Version))
						{
							this.AgregaMensaje(cls_INEEntity.Version);
						}
						if (!string.IsNullOrEmpty(cls_INEEntity.TipoProceso))
						{
							this.AgregaMensaje(cls_INEEntity.TipoProceso);
						}
						if (!string.IsNullOrEmpty(cls_INEEntity.TipoComite))
						{
							this.AgregaMensaje(cls_INEEntity.TipoComite);
						}
						if (cls_INEEntity.IdContabilidad != 0)
						{
							int idContabilidad = cls_INEEntity.IdContabilidad;
							this.AgregaMensaje(idContabilidad.ToString());
						}
						foreach (CFDLib.Entities.INEConstruccion.CLS_Entidad entidad in cls_INEEntity.Entidad)
						{
							if (!string.IsNullOrEmpty(entidad.ClaveEntidad))
							{
								this.AgregaMensaje(entidad.ClaveEntidad);
							}
							if (!string.IsNullOrEmpty(entidad.Ambito))
							{
								this.AgregaMensaje(entidad.Ambito);
							}
							foreach (CFDLib.Entities.INEConstruccion.CLS_Contabilidad contabilidad in entidad.Contabilidad)
							{
								if (contabilidad.IdContabilidad != 0)
								{
									int idContabilidad = contabilidad.IdContabilidad;
									this.AgregaMensaje(idContabilidad.ToString());
								}
							}
						}
					}
				}
				// Each payroll entry writes Version, TipoNomina and the three payment dates
				// unconditionally, and NumDiasPagados uses its own h.a pattern. A payroll entry
				// also switched concept Cantidad and ValorUnitario to raw ToString earlier.
				if (comprobante.Complemento != null && comprobante.Complemento.NominaEntity12 != null)
				{
					foreach (CFDLib.Entities.Complementos.Nomina12.NominaEntity nominaEntity in comprobante.Complemento.NominaEntity12)
					{
						this.AgregaMensaje(nominaEntity.Version);
						this.AgregaMensaje(nominaEntity.TipoNomina);
						this.AgregaMensaje(nominaEntity.FechaPago.ToString(h.a(1650513384)));
						this.AgregaMensaje(nominaEntity.FechaInicialPago.ToString(h.a(1650513384)));
						this.AgregaMensaje(nominaEntity.FechaFinalPago.ToString(h.a(1650513384)));
						importe = nominaEntity.NumDiasPagados;
						this.AgregaMensaje(importe.ToString(h.a(1650513369)).Replace(h.a(1650513307), string.Empty));
						// The perception and deduction totals are written only when non-zero.
						if (nominaEntity.TotalPercepciones != 0.0m)
						{
							importe = nominaEntity.TotalPercepciones;
							this.AgregaMensaje(importe.ToString(format).Replace(h.a(1650513307), string.Empty));
						}
						if (nominaEntity.TotalDeducciones != 0.0m)
						{
							importe = nominaEntity.TotalDeducciones;
							this.AgregaMensaje(importe.ToString(format).Replace(h.a(1650513307), string.Empty));
						}
						// TotalOtrosPagos depends on the list. With no other payments, nothing is
						// written even if a total is set; a non-zero total is written; and a zero
						// total is written only when the list has exactly one entry whose
						// TipoOtroPago equals the h.a code. Example: one such entry with total 0
						// writes the zero, but two entries with total 0 write nothing.
						if (nominaEntity.OtrosPagos != null && nominaEntity.OtrosPagos.Count > 0)
						{
							if (nominaEntity.TotalOtrosPagos != 0.0m)
							{
								importe = nominaEntity.TotalOtrosPagos;
								this.AgregaMensaje(importe.ToString(format).Replace(h.a(1650513307), string.Empty));
							}
							else
							{
								if (nominaEntity.OtrosPagos.Count == 1 && nominaEntity.OtrosPagos[0].TipoOtroPago == h.a(1650491907) && nominaEntity.TotalOtrosPagos == 0.0m)
								{
									importe = nominaEntity.TotalOtrosPagos;
									this.AgregaMensaje(importe.ToString(format).Replace(h.a(1650513307), string.Empty));
								}
							}
						}
						// nominaEntity.Emisor is dereferenced without a null check, whereas
						// Receptor below is guarded.
						if (!string.IsNullOrEmpty(nominaEntity.Emisor.Curp))
						{
							this.AgregaMensaje(nominaEntity.Emisor.Curp);
						}
						if (!string.IsNullOrEmpty(nominaEntity.Emisor.RegistroPatronal))
						{
							this.AgregaMensaje(nominaEntity.Emisor.RegistroPatronal);
						}
						if (!string.IsNullOrEmpty(nominaEntity.Emisor.RfcPatronOrigen))
						{
							this.AgregaMensaje(nominaEntity.Emisor.RfcPatronOrigen);
						}
						// When EntidadSNCF exists, MontoRecursoPropio is written even when it is
						// zero, after the optional OrigenRecurso.
						if (nominaEntity.Emisor.EntidadSNCF != null)
						{
							if (!string.IsNullOrEmpty(nominaEntity.Emisor.EntidadSNCF.OrigenRecurso))
							{
								this.AgregaMensaje(nominaEntity.Emisor.EntidadSNCF.OrigenRecurso);
							}
							importe = nominaEntity.Emisor.EntidadSNCF.MontoRecursoPropio;
							this.AgregaMensaje(importe.ToString(format).Replace(h.a(1650513307), string.Empty));
						}
						if (nominaEntity.Receptor != null)
						{
							if (!string.IsNullOrEmpty(nominaEntity.Receptor.Curp))
							{
								this.AgregaMensaje(nominaEntity.Receptor.Curp);
							}
							if (!string.IsNullOrEmpty(nominaEntity.Receptor.NumSeguridadSocial))
							{
								this.AgregaMensaje(nominaEntity.Receptor.NumSeguridadSocial);
							}
							// A FechaInicioRelLaboral left at default(DateTime) is treated as
							// absent.
							if (nominaEntity.Receptor.FechaInicioRelLaboral != default(DateTime))
							{
								this.AgregaMensaje(nominaEntity.Receptor.FechaInicioRelLaboral.ToString(h.a(1650513384)));
							}
							if (!string.IsNullOrEmpty(nominaEntity.Receptor.Antigüedad))
							{
								this.AgregaMensaje(nominaEntity.Receptor.Antigüedad.ToString());
							}
							if (!string.IsNullOrEmpty(nominaEntity.Receptor.TipoContrato))
							{
								this.AgregaMensaje(nominaEntity.Receptor.TipoContrato);
							}
							if (!string.IsNullOrEmpty(nominaEntity.Receptor.Sindicalizado))
							{
								this.AgregaMensaje(nominaEntity.Receptor.Sindicalizado.ToString());
							}
							if (!string.IsNullOrEmpty(nominaEntity.Receptor.TipoJornada))
							{
								this.AgregaMensaje(nominaEntity.Receptor.TipoJornada);
							}
							// TipoRegimen and ClaveEntFed are written through ToString with no
							// presence check, so they appear for every receiver.
							this.AgregaMensaje(nominaEntity.Receptor.TipoRegimen.ToString());
							if (!string.IsNullOrEmpty(nominaEntity.Receptor.NumEmpleado))
							{
								this.AgregaMensaje(nominaEntity.Receptor.NumEmpleado);
							}
							if (!string.IsNullOrEmpty(nominaEntity.Receptor.Departamento))
							{
								this.AgregaMensaje(nominaEntity.Receptor.Departamento);
							}
							if (!string.IsNullOrEmpty(nominaEntity.Receptor.Puesto))
							{
								this.AgregaMensaje(nominaEntity.Receptor.Puesto);
							}
							if (!string.IsNullOrEmpty(nominaEntity.Receptor.RiesgoPuesto))
							{
								this.AgregaMensaje(nominaEntity.Receptor.RiesgoPuesto.ToString());
							}
							if (!string.IsNullOrEmpty(nominaEntity.Receptor.PeriodicidadPago))
							{
								this.AgregaMensaje(nominaEntity.Receptor.PeriodicidadPago);
							}
							if (!string.IsNullOrEmpty(nominaEntity.Receptor.Banco))
							{
								this.AgregaMensaje(nominaEntity.Receptor.Banco.ToString());
							}
							if (!string.IsNullOrEmpty(nominaEntity.Receptor.CuentaBancaria))
							{
								this.AgregaMensaje(nominaEntity.Receptor.CuentaBancaria.ToString());
							}
							// The two salary fields are written only when non-zero.
							if (nominaEntity.Receptor.SalarioBaseCotApor != 0.0m)
							{
								importe = nominaEntity.Receptor.SalarioBaseCotApor;
								this.AgregaMensaje(importe.ToString(format).Replace(h.a(1650513307), string.Empty));
							}
							if (nominaEntity.Receptor.SalarioDiarioIntegrado != 0.0m)
							{
								importe = nominaEntity.Receptor.SalarioDiarioIntegrado;
								this.AgregaMensaje(importe.ToString(format).Replace(h.a(1650513307), string.Empty));
							}
							this.AgregaMensaje(nominaEntity.Receptor.ClaveEntFed.ToString());
							// Each subcontracting entry writes RfcLabora through ToString and
							// PorcentajeTiempo with the CantidadDecimales amount pattern.
							if (nominaEntity.Receptor.SubContrataciones != null && nominaEntity.Receptor.SubContrataciones.Count > 0)
							{
								foreach (CFDLib.Entities.Complementos.Nomina12.SubContratacionEntity subContratacionEntity in nominaEntity.Receptor.SubContrataciones)
								{
									this.AgregaMensaje(subContratacionEntity.RfcLabora.ToString());
									importe = subContratacionEntity.PorcentajeTiempo;
									this.AgregaMensaje(importe.ToString(format).Replace(h.a(1650513307), string.Empty));
								}
							}
						}
						if (nominaEntity.Percepciones != null)
						{
							// The three category totals depend on a non-zero test, but
							// TotalGravado and TotalExento are written regardless, so a
							// perceptions block always adds at least those two values.
							if (nominaEntity.Percepciones.TotalSueldos != 0.0m)
							{
								importe = nominaEntity.Percepciones.TotalSueldos;
								this.AgregaMensaje(importe.ToString(format).Replace(h.a(1650513307), string.Empty));
							}
							if (nominaEntity.Percepciones.TotalSeparacionIndemnizacion != 0.0m)
							{
								importe = nominaEntity.Percepciones.TotalSeparacionIndemnizacion;
								this.AgregaMensaje(importe.ToString(format).Replace(h.a(1650513307), string.Empty));
							}
							if (nominaEntity.Percepciones.TotalJubilacionPensionRetiro != 0.0m)
							{
								importe = nominaEntity.Percepciones.TotalJubilacionPensionRetiro;
								this.AgregaMensaje(importe.ToString(format).Replace(h.a(1650513307), string.Empty));
							}
							importe = nominaEntity.Percepciones.TotalGravado;
							this.AgregaMensaje(importe.ToString(format).Replace(h.a(1650513307), string.Empty));
							importe = nominaEntity.Percepciones.TotalExento;
							this.AgregaMensaje(importe.ToString(format).Replace(h.a(1650513307), string.Empty));
							if (nominaEntity.Percepciones.Percepciones != null && nominaEntity.Percepciones.Percepciones.Count > 0)
							{
								// Each perception writes its optional codes, then its taxed and
								// exempt amounts with no condition, followed by the stock block
								// and the overtime entries. Overtime Dias and HorasExtra use raw
								// ToString with Replace, and TipoHoras uses raw ToString.
								foreach (CFDLib.Entities.Complementos.Nomina12.PercepcionEntity percepcionEntity in nominaEntity.Percepciones.Percepciones)
								{
									if (!string.IsNullOrEmpty(percepcionEntity.TipoPercepcion))
									{
										this.AgregaMensaje(percepcionEntity.TipoPercepcion);
									}
									if (!string.IsNullOrEmpty(percepcionEntity.Clave))
									{
										this.AgregaMensaje(percepcionEntity.Clave);
									}
									if (!string.IsNullOrEmpty(percepcionEntity.Concepto))
									{
										this.AgregaMensaje(percepcionEntity.Concepto);
									}
									importe = percepcionEntity.ImporteGravado;
									this.AgregaMensaje(importe.ToString(format).Replace(h.a(1650513307), string.Empty));
									importe = percepcionEntity.ImporteExento;
									this.AgregaMensaje(importe.ToString(format).Replace(h.a(1650513307), string.Empty));
									if (percepcionEntity.AccionesOTitulos != null)
									{
										importe = percepcionEntity.AccionesOTitulos.ValorMercado;
										this.AgregaMensaje(importe.ToString(format).Replace(h.a(1650513307), string.Empty));
										importe = percepcionEntity.AccionesOTitulos.PrecioAlOtorgarse;
										this.AgregaMensaje(importe.ToString(format).Replace(h.a(1650513307), string.Empty));
									}
									if (percepcionEntity.HorasExtra != null && percepcionEntity.HorasExtra.Count > 0)
									{
										foreach (CFDLib.Entities.Complementos.Nomina12.HorasExtraEntity horasExtraEntity in percepcionEntity.HorasExtra)
										{
											this.AgregaMensaje(horasExtraEntity.Dias.ToString().Replace(h.a(1650513307), string.Empty));
											this.AgregaMensaje(horasExtraEntity.TipoHoras.ToString());
											this.AgregaMensaje(horasExtraEntity.HorasExtra.ToString().Replace(h.a(1650513307), string.Empty));
											importe = horasExtraEntity.ImportePagado;
											this.AgregaMensaje(importe.ToString(format).Replace(h.a(1650513307), string.Empty));
										}
									}
								}
							}
							// When present, the retirement and severance blocks write all their
							// amounts unconditionally; NumAñosServicio uses raw ToString with
							// Replace.
							if (nominaEntity.Percepciones.JubilacionPensionRetiro != null)
							{
								importe = nominaEntity.Percepciones.JubilacionPensionRetiro.TotalUnaExhibicion;
								this.AgregaMensaje(importe.ToString(format).Replace(h.a(1650513307), string.Empty));
								importe = nominaEntity.Percepciones.JubilacionPensionRetiro.TotalParcialidad;
								this.AgregaMensaje(importe.ToString(format).Replace(h.a(1650513307), string.Empty));
								importe = nominaEntity.Percepciones.JubilacionPensionRetiro.MontoDiario;
								this.AgregaMensaje(importe.ToString(format).Replace(h.a(1650513307), string.Empty));
								importe = nominaEntity.Percepciones.JubilacionPensionRetiro.IngresoAcumulable;
								this.AgregaMensaje(importe.ToString(format).Replace(h.a(1650513307), string.Empty));
								importe = nominaEntity.Percepciones.JubilacionPensionRetiro.IngresoNoAcumulable;
								this.AgregaMensaje(importe.ToString(format).Replace(h.a(1650513307), string.Empty));
							}
							if (nominaEntity.Percepciones.SeparacionIndemnizacion != null)
							{
								importe = nominaEntity.Percepciones.SeparacionIndemnizacion.TotalPagado;
								this.AgregaMensaje(importe.ToString(format).Replace(h.a(1650513307), string.Empty));
								this.AgregaMensaje(nominaEntity.Percepciones.SeparacionIndemnizacion.NumAñosServicio.ToString().Replace(h.a(1650513307), string.Empty));
								importe = nominaEntity.Percepciones.SeparacionIndemnizacion.UltimoSueldoMensOrd;
								this.AgregaMensaje(importe.ToString(format).Replace(h.a(1650513307), string.Empty));
								importe = nominaEntity.Percepciones.SeparacionIndemnizacion.IngresoAcumulable;
								this.AgregaMensaje(importe.ToString(format).Replace(h.a(1650513307), string.Empty));
								importe = nominaEntity.Percepciones.SeparacionIndemnizacion.IngresoNoAcumulable;
								this.AgregaMensaje(importe.ToString(format).Replace(h.a(1650513307), string.Empty));
							}
						}
						// For deductions, the totals appear only when non-zero. Each deduction
						// writes TipoDeduccion and Importe regardless, with Clave and Concepto
						// optional.
						if (nominaEntity.Deducciones != null)
						{
							if (nominaEntity.Deducciones.TotalOtrasDeducciones != 0.0m)
							{
								importe = nominaEntity.Deducciones.TotalOtrasDeducciones;
								this.AgregaMensaje(importe.ToString(format).Replace(h.a(1650513307), string.Empty));
							}
							if (nominaEntity.Deducciones.TotalImpuestosRetenidos != 0.0m)
							{
								importe = nominaEntity.Deducciones.TotalImpuestosRetenidos;
								this.AgregaMensaje(importe.ToString(format).Replace(h.a(1650513307), string.Empty));
							}
							if (nominaEntity.Deducciones.Deducciones != null)
							{
								foreach (CFDLib.Entities.Complementos.Nomina12.DeduccionEntity deduccionEntity in nominaEntity.Deducciones.Deducciones)
								{
									this.AgregaMensaje(deduccionEntity.TipoDeduccion.ToString());
									if (!string.IsNullOrEmpty(deduccionEntity.Clave))
									{
										this.AgregaMensaje(deduccionEntity.Clave);
									}
									if (!string.IsNullOrEmpty(deduccionEntity.Concepto))
									{
										this.AgregaMensaje(deduccionEntity.Concepto);
									}
									importe = deduccionEntity.Importe;
									this.AgregaMensaje(importe.ToString(format).Replace(h.a(1650513307), string.Empty));
								}
							}
						}
						// Each other payment writes TipoOtroPago, Clave and Concepto with no
						// presence test, then Importe, and then the subsidy and
						// balance-compensation amounts when those objects exist.
						if (nominaEntity.OtrosPagos != null && nominaEntity.OtrosPagos.Count > 0)
						{
							foreach (CFDLib.Entities.Complementos.Nomina12.OtroPagoEntity otroPagoEntity in nominaEntity.OtrosPagos)
							{
								this.AgregaMensaje(otroPagoEntity.TipoOtroPago);
								this.AgregaMensaje(otroPagoEntity.Clave);
								this.AgregaMensaje(otroPagoEntity.Concepto);
								importe = otroPagoEntity.Importe;
								this.AgregaMensaje(importe.ToString(format).Replace(h.a(1650513307), string.Empty));
								if (otroPagoEntity.SubsidioAlEmpleo != null)
								{
									importe = otroPagoEntity.SubsidioAlEmpleo.SubsidioCausado;
									this.AgregaMensaje(importe.ToString(format).Replace(h.a(1650513307), string.Empty));
								}
								if (otroPagoEntity.CompensacionSaldosAFavor != null)
								{
									importe = otroPagoEntity.CompensacionSaldosAFavor.SaldoAFavor;
									this.AgregaMensaje(importe.ToString(format).Replace(h.a(1650513307), string.Empty));
									// Año goes through the decimal scratch variable and is printed
									// with raw ToString, not with an amount pattern.
									importe = otroPagoEntity.CompensacionSaldosAFavor.Año;
									this.AgregaMensaje(importe.ToString().Replace(h.a(1650513307), string.Empty));
									importe = otroPagoEntity.CompensacionSaldosAFavor.RemanenteSalFav;
									this.AgregaMensaje(importe.ToString(format).Replace(h.a(1650513307), string.Empty));
								}
							}
						}
						// Each incapacity writes its days with Replace, its type through ToString
						// and its amount with the CantidadDecimales pattern.
						if (nominaEntity.Incapacidades != null && nominaEntity.Incapacidades.Count > 0)
						{
							foreach (CFDLib.Entities.Complementos.Nomina12.IncapacidadEntity incapacidadEntity in nominaEntity.Incapacidades)
							{
								this.AgregaMensaje(incapacidadEntity.DiasIncapacidad.ToString().Replace(h.a(1650513307), string.Empty));
								this.AgregaMensaje(incapacidadEntity.TipoIncapacidad.ToString());
								importe = incapacidadEntity.ImporteMonetario;
								this.AgregaMensaje(importe.ToString(format).Replace(h.a(1650513307), string.Empty));
							}
						}
					}
				}
				// The notary block writes every field of its sub-objects without empty checks, so
				// null or empty values are still handed to AgregaMensaje; only Version is tested.
				if (comprobante.Complemento != null && comprobante.Complemento.NotariosPublicos != null)
				{
					CFDLib.Entities.NotariosPublicosEntity.NotariosPublicosEntity notariosPublicos = comprobante.Complemento.NotariosPublicos;
					if (!string.IsNullOrEmpty(notariosPublicos.Version))
					{
						this.AgregaMensaje(notariosPublicos.Version);
					}
					if (notariosPublicos.DescInmuebles != null)
					{
						foreach (CFDLib.Entities.NotariosPublicosEntity.DescInmueble descInmueble in notariosPublicos.DescInmuebles)
						{
							this.AgregaMensaje(descInmueble.TipoInmueble);
							this.AgregaMensaje(descInmueble.Calle);
							this.AgregaMensaje(descInmueble.NoExterior);
							this.AgregaMensaje(descInmueble.NoInterior);
							this.AgregaMensaje(descInmueble.Colonia);
							this.AgregaMensaje(descInmueble.Localidad);
							this.AgregaMensaje(descInmueble.Referencia);
							this.AgregaMensaje(descInmueble.Municipio);
							this.AgregaMensaje(descInmueble.Estado);
							this.AgregaMensaje(descInmueble.Pais);
							this.AgregaMensaje(descInmueble.CodigoPostal);
						}
					}
					if (notariosPublicos.DatosOeracion != null)
					{
						// The instrument and notary numbers are turned into text with
						// Convert.ToString, and the three operation amounts use the
						// CantidadDecimales pattern.
						this.AgregaMensaje(Convert.ToString(notariosPublicos.DatosOeracion.NumInstrumentoNotarial));
						this.AgregaMensaje(notariosPublicos.DatosOeracion.FechaInstNotarial.ToString(h.a(1650513384)));
						importe = notariosPublicos.DatosOeracion.MontoOperacion;
						this.AgregaMensaje(importe.ToString(format).Replace(h.a(1650513307), string.Empty));
						importe = notariosPublicos.DatosOeracion.Subtotal;
						this.AgregaMensaje(importe.ToString(format).Replace(h.a(1650513307), string.Empty));
						importe = notariosPublicos.DatosOeracion.IVA;
						this.AgregaMensaje(importe.ToString(format).Replace(h.a(1650513307), string.Empty));
					}
					if (notariosPublicos.DatosNotario != null)
					{
						this.AgregaMensaje(notariosPublicos.DatosNotario.CURP);
						this.AgregaMensaje(Convert.ToString(notariosPublicos.DatosNotario.NumNotaria));
						this.AgregaMensaje(notariosPublicos.DatosNotario.EntidadFederativa);
						this.AgregaMensaje(notariosPublicos.DatosNotario.Adscripcion);
					}
					// The seller block writes the co-ownership value first, then the single
					// seller, then each co-owner with Porcentaje formatted as an amount; the buyer
					// block below follows the same layout.
					if (notariosPublicos.DatosEnajenante != null)
					{
						this.AgregaMensaje(notariosPublicos.DatosEnajenante.CoproSocConyugalE);
						if (notariosPublicos.DatosEnajenante.DatosUnEnajenante != null)
						{
							this.AgregaMensaje(notariosPublicos.DatosEnajenante.DatosUnEnajenante.Nombre);
							this.AgregaMensaje(notariosPublicos.DatosEnajenante.DatosUnEnajenante.ApellidoPaterno);
							this.AgregaMensaje(notariosPublicos.DatosEnajenante.DatosUnEnajenante.ApellidoMaterno);
							this.AgregaMensaje(notariosPublicos.DatosEnajenante.DatosUnEnajenante.RFC);
							this.AgregaMensaje(notariosPublicos.DatosEnajenante.DatosUnEnajenante.CURP);
						}
						if (notariosPublicos.DatosEnajenante.DatosEnajenanteCopSC != null)
						{
							foreach (CFDLib.Entities.NotariosPublicosEntity.DatosEnajenanteCopSC datosEnajenanteCopSC in notariosPublicos.DatosEnajenante.DatosEnajenanteCopSC)
							{
								this.AgregaMensaje(datosEnajenanteCopSC.Nombre);
								this.AgregaMensaje(datosEnajenanteCopSC.ApellidoPaterno);
								this.AgregaMensaje(datosEnajenanteCopSC.ApellidoMaterno);
								this.AgregaMensaje(datosEnajenanteCopSC.RFC);
								this.AgregaMensaje(datosEnajenanteCopSC.CURP);
								importe = datosEnajenanteCopSC.Porcentaje;
								this.AgregaMensaje(importe.ToString(format).Replace(h.a(1650513307), string.Empty));
							}
						}
					}
					if (notariosPublicos.DatosAdquiriente != null)
					{
						this.AgregaMensaje(notariosPublicos.DatosAdquiriente.CoproSocConyugalE);
						if (notariosPublicos.DatosAdquiriente.DatosUnAdquiriente != null)
						{
							this.AgregaMensaje(notariosPublicos.DatosAdquiriente.DatosUnAdquiriente.Nombre);
							this.AgregaMensaje(notariosPublicos.DatosAdquiriente.DatosUnAdquiriente.ApellidoPaterno);
							this.AgregaMensaje(notariosPublicos.DatosAdquiriente.DatosUnAdquiriente.ApellidoMaterno);
							this.AgregaMensaje(notariosPublicos.DatosAdquiriente.DatosUnAdquiriente.RFC);
							this.AgregaMensaje(notariosPublicos.DatosAdquiriente.DatosUnAdquiriente.CURP);
						}
						if (notariosPublicos.DatosAdquiriente.DatosAdquirientesCopSC != null)
						{
							foreach (CFDLib.Entities.NotariosPublicosEntity.DatosAdquirientesCopSC datosAdquirientesCopSC in notariosPublicos.DatosAdquiriente.DatosAdquirientesCopSC)
							{
								this.AgregaMensaje(datosAdquirientesCopSC.Nombre);
								this.AgregaMensaje(datosAdquirientesCopSC.ApellidoPaterno);
								this.AgregaMensaje(datosAdquirientesCopSC.ApellidoMaterno);
								this.AgregaMensaje(datosAdquirientesCopSC.RFC);
								this.AgregaMensaje(datosAdquirientesCopSC.CURP);
								importe = datosAdquirientesCopSC.Porcentaje;
								this.AgregaMensaje(importe.ToString(format).Replace(h.a(1650513307), string.Empty));
							}
						}
					}
				}
				// Each partial-services entry writes Version and NumPerLicoAut when non-empty and
				// then the property address pieces; Inmueble is dereferenced without a null check.
				if (comprobante.Complemento != null && comprobante.Complemento.ServiciosParciales != null)
				{
					foreach (CFDLib.Entities.Servicios_parciales_construccion.CLS_ServiciosParcialesEntity cls_ServiciosParcialesEntity in comprobante.Complemento.ServiciosParciales)
					{
						if (!string.IsNullOrEmpty(cls_ServiciosParcialesEntity.Version))
						{
							this.AgregaMensaje(cls_ServiciosParcialesEntity.Version);
						}
						if (!string.IsNullOrEmpty(cls_ServiciosParcialesEntity.NumPerLicoAut))
						{
							this.AgregaMensaje(cls_ServiciosParcialesEntity.NumPerLicoAut);
						}
						if (!string.IsNullOrEmpty(cls_ServiciosParcialesEntity.Inmueble.Calle))
						{
							this.AgregaMensaje(cls_ServiciosParcialesEntity.Inmueble.Calle);
						}
						if (!string.IsNullOrEmpty(cls_ServiciosParcialesEntity.Inmueble.NoExterior))
						{
							this.AgregaMensaje(cls_ServiciosParcialesEntity.Inmueble.NoExterior);
						}
						if (!string.IsNullOrEmpty(cls_ServiciosParcialesEntity.Inmueble.NoInterior))
						{
							this.AgregaMensaje(cls_ServiciosParcialesEntity.Inmueble.NoInterior);
						}
						if (!string.IsNullOrEmpty(cls_ServiciosParcialesEntity.Inmueble.Colonia))
						{
							this.AgregaMensaje(cls_ServiciosParcialesEntity.Inmueble.Colonia);
						}
						if (!string.IsNullOrEmpty(cls_ServiciosParcialesEntity.Inmueble.Localidad))
						{
							this.AgregaMensaje(cls_ServiciosParcialesEntity.Inmueble.Localidad);
						}
						if (!string.IsNullOrEmpty(cls_ServiciosParcialesEntity.Inmueble.Referencia))
						{
							this.AgregaMensaje(cls_ServiciosParcialesEntity.Inmueble.Referencia);
						}
						if (!string.IsNullOrEmpty(cls_ServiciosParcialesEntity.Inmueble.Municipio))
						{
							this.AgregaMensaje(cls_ServiciosParcialesEntity.Inmueble.Municipio);
						}
						if (!string.IsNullOrEmpty(cls_ServiciosParcialesEntity.Inmueble.Estado))
						{
							this.AgregaMensaje(cls_ServiciosParcialesEntity.Inmueble.Estado);
						}
						if (!string.IsNullOrEmpty(cls_ServiciosParcialesEntity.Inmueble.CodigoPostal))
						{
							this.AgregaMensaje(cls_ServiciosParcialesEntity.Inmueble.CodigoPostal);
						}
					}
				}
				// The used-vehicle block writes both amounts and Valor unconditionally. The
				// customs values appear only when AduanaNumero is non-empty, and in that case
				// AduanaFecha is written with the date pattern regardless of its value.
				if (comprobante.Complemento != null && comprobante.Complemento.VehiculoUsado != null)
				{
					CFDLib.Entities.Complementos.VehiculoUsadoEntity vehiculoUsado = comprobante.Complemento.VehiculoUsado;
					if (!string.IsNullOrEmpty(vehiculoUsado.Version))
					{
						this.AgregaMensaje(vehiculoUsado.Version);
					}
					importe = vehiculoUsado.MontoAdquisicion;
					this.AgregaMensaje(importe.ToString(format).Replace(h.a(1650513307), string.Empty));
					importe = vehiculoUsado.MontoEnajenacion;
					this.AgregaMensaje(importe.ToString(format).Replace(h.a(1650513307), string.Empty));
					if (!string.IsNullOrEmpty(vehiculoUsado.ClaveVehicular))
					{
						this.AgregaMensaje(vehiculoUsado.ClaveVehicular);
					}
					if (!string.IsNullOrEmpty(vehiculoUsado.Marca))
					{
						this.AgregaMensaje(vehiculoUsado.Marca);
					}
					if (!string.IsNullOrEmpty(vehiculoUsado.Tipo))
					{
						this.AgregaMensaje(vehiculoUsado.Tipo);
					}
					if (!string.IsNullOrEmpty(vehiculoUsado.Modelo))
					{
						this.AgregaMensaje(vehiculoUsado.Modelo);
					}
					if (!string.IsNullOrEmpty(vehiculoUsado.NumeroMotor))
					{
						this.AgregaMensaje(vehiculoUsado.NumeroMotor);
					}
					if (!string.IsNullOrEmpty(vehiculoUsado.NumeroSerie))
					{
						this.AgregaMensaje(vehiculoUsado.NumeroSerie);
					}
					if (!string.IsNullOrEmpty(vehiculoUsado.NIV))
					{
						this.AgregaMensaje(vehiculoUsado.NIV);
					}
					importe = vehiculoUsado.Valor;
					this.AgregaMensaje(importe.ToString(format).Replace(h.a(1650513307), string.Empty));
					if (!string.IsNullOrEmpty(vehiculoUsado.AduanaNumero))
					{
						if (!string.IsNullOrEmpty(vehiculoUsado.AduanaNumero))
						{
							this.AgregaMensaje(vehiculoUsado.AduanaNumero);
						}
						this.AgregaMensaje(vehiculoUsado.AduanaFecha.ToString(h.a(1650513384)));
						if (!string.IsNullOrEmpty(vehiculoUsado.Aduana))
						{
							this.AgregaMensaje(vehiculoUsado.Aduana);
						}
					}
				}
				// Legends need a non-empty list. Version is trimmed before the empty test, so a
				// null Version throws here.
				if (comprobante.Complemento != null && comprobante.Complemento.LeyendasFiscales != null && comprobante.Complemento.LeyendasFiscales.Leyendas != null && comprobante.Complemento.LeyendasFiscales.Leyendas.Count > 0)
				{
					if (!string.IsNullOrEmpty(comprobante.Complemento.LeyendasFiscales.Version.Trim()))
					{
						this.AgregaMensaje(comprobante.Complemento.LeyendasFiscales.Version.Trim());
					}
					// Each legend part is trimmed and written only when something remains, so text
					// made only of whitespace is dropped, and the trimmed text is what goes into
					// the string.
					foreach (CFDLib.Entities.Complementos.CLS_Leyenda cls_Leyenda in comprobante.Complemento.LeyendasFiscales.Leyendas)
					{
						if (cls_Leyenda.disposicionFiscal != null && !string.IsNullOrEmpty(cls_Leyenda.disposicionFiscal.Trim()))
						{
							this.AgregaMensaje(cls_Leyenda.disposicionFiscal.Trim());
						}
						if (cls_Leyenda.norma != null && !string.IsNullOrEmpty(cls_Leyenda.norma.Trim()))
						{
							this.AgregaMensaje(cls_Leyenda.norma.Trim());
						}
						if (cls_Leyenda.textoLeyenda != null && !string.IsNullOrEmpty(cls_Leyenda.textoLeyenda.Trim()))
						{
							this.AgregaMensaje(cls_Leyenda.textoLeyenda.Trim());
						}
					}
				}
				// The entries are joined with one h.a separator and wrapped with the same h.a
				// string at both ends. With entries A, B, C, wrapper W and separator S, the result
				// is W, A, S, B, S, C, W concatenated.
				result = h.a(1650513208) + string.Join(h.a(1650513201), this.lista.ToArray()) + h.a(1650513208);
			}
			catch (Exception ex)
			{
				// The catch adds nothing and rethrows, so any exception from a null object, a
				// failed conversion or the regex leaves the method without a result.
				throw ex;
			}
			return result;
		}
	}
}
