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
			string result;
			try
			{
				// This is the numeric format used for most money fields. It is built from the
				// h.a(1650513340) template with CantidadDecimales substituted. Changing
				// CantidadDecimales changes every amount formatted with it, but not the fields
				// that use fixed patterns such as h.a(1650518474) or h.a(1650513407).
				string format = string.Format(h.a(1650513340), CantidadDecimales);
				decimal num;
				// A fresh list is created on every call so fields from an earlier invoice never
				// carry over. Because the list lives on the instance, two calls on the same
				// instance must not overlap.
				this.lista = new List<string>();
				this.AgregaMensaje(comprobante.Version);
				if (comprobante.Serie != null)
				{
					this.AgregaMensaje(comprobante.Serie);
				}
				if (comprobante.Folio != null)
				{
					this.AgregaMensaje(comprobante.Folio.ToString());
				}
				// The date is formatted with h.a(1650508847), and then every space becomes 'T' and
				// every slash becomes '-'. This relies on the output of that pattern; a pattern
				// producing other separators would pass through unchanged.
				string text = comprobante.Fecha.ToString(h.a(1650508847)).Replace(' ', 'T').Replace('/', '-');
				this.AgregaMensaje(text);
				// FormaPago is left out for the two TipoDeComprobante values h.a(1650491491) and
				// h.a(1650491483), compared case-insensitively, even when it is filled in.
				if (!string.IsNullOrEmpty(comprobante.FormaPago) && string.Compare(comprobante.TipoDeComprobante, h.a(1650491491), true) != 0 && string.Compare(comprobante.TipoDeComprobante, h.a(1650491483), true) != 0)
				{
					this.AgregaMensaje(comprobante.FormaPago);
				}
				this.AgregaMensaje(comprobante.NoCertificado);
				// With a payment supplement, SubTotal is written with the decimal's own ToString,
				// which keeps the scale the value already carries (0m gives "0", 0.00m gives
				// "0.00"). Otherwise the CantidadDecimales format applies.
				if (comprobante.Complemento != null && comprobante.Complemento.RecepcionPagos != null)
				{
					num = comprobante.SubTotal;
					this.AgregaMensaje(num.ToString().Replace(h.a(1650513307), string.Empty));
				}
				else
				{
					num = comprobante.SubTotal;
					this.AgregaMensaje(num.ToString(format).Replace(h.a(1650513307), string.Empty));
				}
				// Descuento appears only when it is above zero. Zero or negative values produce no
				// field at all.
				bool hasDescuento = comprobante.Descuento > 0.0m;
				if (hasDescuento)
				{
					num = comprobante.Descuento;
					this.AgregaMensaje(num.ToString(format).Replace(h.a(1650513307), string.Empty));
				}
				this.AgregaMensaje(comprobante.Moneda.Trim());
				bool hasTipoCambio = comprobante.TipoCambio > 0.0m;
				if (hasTipoCambio)
				{
					// A TipoCambio of exactly 1 uses the h.a(1650492300) pattern. Any other
					// positive value uses h.a(1650518474). A zero or negative TipoCambio is
					// omitted entirely.
					this.AgregaMensaje((comprobante.TipoCambio == 1.0m) ? (num = comprobante.TipoCambio).ToString(h.a(1650492300)) : (num = comprobante.TipoCambio).ToString(h.a(1650518474)));
				}
				// This is the same split as SubTotal: payments keep the decimal's own scale, and
				// everything else uses the CantidadDecimales format.
				bool flag = comprobante.Complemento != null && comprobante.Complemento.RecepcionPagos != null;
				if (flag)
				{
					num = comprobante.Total;
					this.AgregaMensaje(num.ToString().Replace(h.a(1650513307), string.Empty));
				}
				else
				{
					num = comprobante.Total;
					this.AgregaMensaje(num.ToString(format).Replace(h.a(1650513307), string.Empty));
				}
				this.AgregaMensaje(comprobante.TipoDeComprobante);
				// MetodoPago follows exactly the same exclusion as FormaPago, so the two fields
				// appear or disappear together for those invoice types.
				bool flag2 = !string.IsNullOrEmpty(comprobante.MetodoPago) && string.Compare(comprobante.TipoDeComprobante, h.a(1650491491), true) != 0 && string.Compare(comprobante.TipoDeComprobante, h.a(1650491483), true) != 0;
				if (flag2)
				{
					this.AgregaMensaje(comprobante.MetodoPago);
				}
				this.AgregaMensaje(comprobante.LugarExpedicion);
				bool flag3 = comprobante.Confirmacion != null;
				if (flag3)
				{
					this.AgregaMensaje(comprobante.Confirmacion);
				}
				bool flag4 = comprobante.CfdiRelacionados != null;
				if (flag4)
				{
					this.AgregaMensaje(comprobante.CfdiRelacionados.TipoRelacion);
					bool flag5 = comprobante.CfdiRelacionados.CfdiRelacionado != null && comprobante.CfdiRelacionados.CfdiRelacionado.Count > 0;
					if (flag5)
					{
						foreach (CFDLib.Entities.Cfd33.CfdiRelacionado item in comprobante.CfdiRelacionados.CfdiRelacionado)
						{
							this.AgregaMensaje(item.UUID);
						}
					}
				}
				this.AgregaMensaje(comprobante.Emisor.Rfc);
				bool flag6 = comprobante.Emisor.Nombre != null;
				if (flag6)
				{
					this.AgregaMensaje(comprobante.Emisor.Nombre);
				}
				this.AgregaMensaje(comprobante.Emisor.RegimenFiscal);
				this.AgregaMensaje(comprobante.Receptor.Rfc);
				bool flag7 = comprobante.Receptor.Nombre != null;
				if (flag7)
				{
					this.AgregaMensaje(comprobante.Receptor.Nombre);
				}
				bool flag8 = comprobante.Receptor.ResidenciaFiscal != null;
				if (flag8)
				{
					this.AgregaMensaje(comprobante.Receptor.ResidenciaFiscal);
				}
				bool flag9 = comprobante.Receptor.NumRegIdTrib != null;
				if (flag9)
				{
					this.AgregaMensaje(comprobante.Receptor.NumRegIdTrib);
				}
				this.AgregaMensaje(comprobante.Receptor.UsoCFDI);
				foreach (CFDLib.Entities.Cfd33.Concepto concepto in comprobante.Conceptos.Concepto)
				{
					this.AgregaMensaje(concepto.ClaveProdServ);
					bool flag10 = concepto.NoIdentificacion != null;
					if (flag10)
					{
						this.AgregaMensaje(concepto.NoIdentificacion);
					}
					// Cantidad is unformatted when either payments or payroll is present. Compare
					// with Importe below, which stays unformatted only for payments.
					bool flag11 = comprobante.Complemento != null && (comprobante.Complemento.RecepcionPagos != null || comprobante.Complemento.NominaEntity12 != null);
					if (flag11)
					{
						num = concepto.Cantidad;
						this.AgregaMensaje(num.ToString());
					}
					else
					{
						num = concepto.Cantidad;
						this.AgregaMensaje(num.ToString(h.a(1650518474)).Replace(h.a(1650513307), string.Empty));
					}
					this.AgregaMensaje(concepto.ClaveUnidad);
					bool flag12 = concepto.Unidad != null;
					if (flag12)
					{
						this.AgregaMensaje(concepto.Unidad);
					}
					this.AgregaMensaje(concepto.Descripcion);
					// ValorUnitario follows the same payments-or-payroll rule as Cantidad.
					bool flag13 = comprobante.Complemento != null && (comprobante.Complemento.RecepcionPagos != null || comprobante.Complemento.NominaEntity12 != null);
					if (flag13)
					{
						num = concepto.ValorUnitario;
						this.AgregaMensaje(num.ToString().Replace(h.a(1650513307), string.Empty));
					}
					else
					{
						num = concepto.ValorUnitario;
						this.AgregaMensaje(num.ToString(h.a(1650518474)).Replace(h.a(1650513307), string.Empty));
					}
					// Only the payment supplement leaves Importe unformatted. Payroll invoices
					// still format Importe with CantidadDecimales even though Cantidad and
					// ValorUnitario are raw.
					bool flag14 = comprobante.Complemento != null && comprobante.Complemento.RecepcionPagos != null;
					if (flag14)
					{
						num = concepto.Importe;
						this.AgregaMensaje(num.ToString().Replace(h.a(1650513307), string.Empty));
					}
					else
					{
						num = concepto.Importe;
						this.AgregaMensaje(num.ToString(format).Replace(h.a(1650513307), string.Empty));
					}
					// Item Descuento uses the same rule: only a positive value is written.
					bool hasDescuentoConcepto = concepto.Descuento > 0.0m;
					if (hasDescuentoConcepto)
					{
						num = concepto.Descuento;
						this.AgregaMensaje(num.ToString(format).Replace(h.a(1650513307), string.Empty));
					}
					// Item taxes are skipped entirely for TipoDeComprobante h.a(1650491491), even
					// if the item carries them. When Traslados or Retenciones is set, its inner
					// list must be non-null, because Count is read without a check.
					bool flag15 = string.Compare(comprobante.TipoDeComprobante, h.a(1650491491), true) != 0 && concepto.Impuestos != null && ((concepto.Impuestos.Traslados != null && concepto.Impuestos.Traslados.Traslado.Count > 0) || (concepto.Impuestos.Retenciones != null && concepto.Impuestos.Retenciones.Retencion.Count > 0));
					if (flag15)
					{
						bool flag16 = concepto.Impuestos.Traslados != null;
						if (flag16)
						{
							foreach (CFDLib.Entities.Cfd33.Traslado traslado in concepto.Impuestos.Traslados.Traslado)
							{
								// Base is written only when it is positive. A transfer with a zero
								// base contributes only its Impuesto, TipoFactor and any rate or
								// amount fields.
								bool flag17 = traslado.Base > 0.0m;
								if (flag17)
								{
									num = traslado.Base;
									this.AgregaMensaje(num.ToString(format).Replace(h.a(1650513307), string.Empty));
								}
								this.AgregaMensaje(traslado.Impuesto);
								this.AgregaMensaje(traslado.TipoFactor);
								// The rate is written when it is positive or when TipoFactor is
								// anything other than h.a(1650492127). So only that factor with a
								// zero rate drops the field. A zero rate under any other factor is
								// still written.
								bool flag18 = traslado.TasaOCuota > 0.0m || traslado.TipoFactor != h.a(1650492127);
								if (flag18)
								{
									num = traslado.TasaOCuota;
									this.AgregaMensaje(num.ToString(h.a(1650518474)).Replace(h.a(1650513307), string.Empty));
								}
							// Importe is written when it is positive, or when TipoFactor equals
							// h.a(1650492108) even if Importe is zero. The inner check still
							// suppresses it whenever TipoFactor equals h.a(1650492127).
							bool flag19 = traslado.Importe > 0.0m || traslado.TipoFactor == h.a(1650492108);
								if (flag19)
								{
									bool flag20 = traslado.TipoFactor != h.a(1650492127);
									if (flag20)
									{
										num = traslado.Importe;
										this.AgregaMensaje(num.ToString(format).Replace(h.a(1650513307), string.Empty));
									}
								}
							}
						}
						bool flag21 = concepto.Impuestos.Retenciones != null;
						if (flag21)
						{
							foreach (CFDLib.Entities.Cfd33.Retencion retencion in concepto.Impuestos.Retenciones.Retencion)
							{
								// Retentions always write all five fields, including zero values.
								// Unlike transfers, none is conditional.
								num = retencion.Base;
								this.AgregaMensaje(num.ToString(format).Replace(h.a(1650513307), string.Empty));
								this.AgregaMensaje(retencion.Impuesto);
								this.AgregaMensaje(retencion.TipoFactor);
								num = retencion.TasaOCuota;
								this.AgregaMensaje(num.ToString(h.a(1650518474)).Replace(h.a(1650513307), string.Empty));
								num = retencion.Importe;
								this.AgregaMensaje(num.ToString(format).Replace(h.a(1650513307), string.Empty));
							}
						}
					}
					bool flag22 = concepto.InformacionAduanera != null && concepto.InformacionAduanera.Count > 0;
					if (flag22)
					{
						foreach (CFDLib.Entities.Cfd33.InformacionAduanera informacionAduanera in concepto.InformacionAduanera)
						{
							// Customs numbers replace every occurrence of h.a(1650515817) with
							// h.a(1650513344). NumeroPedimento must be non-null.
							this.AgregaMensaje(informacionAduanera.NumeroPedimento.Replace(h.a(1650515817), h.a(1650513344)));
						}
					}
					bool flag23 = concepto.CuentaPredial != null;
					if (flag23)
					{
						this.AgregaMensaje(concepto.CuentaPredial.Numero);
					}
					bool flag24 = concepto.ComplementoConcepto != null && concepto.ComplementoConcepto.PorCuentadeTerceros != null;
					if (flag24)
					{
						CFDLib.Entities.Complementos.PagoTerceros.CLS_PorCuentadeTerceros porCuentadeTerceros = concepto.ComplementoConcepto.PorCuentadeTerceros;
						bool flag25 = !string.IsNullOrEmpty(porCuentadeTerceros.Version);
						if (flag25)
						{
							this.AgregaMensaje(porCuentadeTerceros.Version);
						}
						bool flag26 = !string.IsNullOrEmpty(porCuentadeTerceros.RFC);
						if (flag26)
						{
							this.AgregaMensaje(porCuentadeTerceros.RFC);
						}
						bool flag27 = !string.IsNullOrEmpty(porCuentadeTerceros.Nombre);
						if (flag27)
						{
							this.AgregaMensaje(porCuentadeTerceros.Nombre);
						}
						bool flag28 = porCuentadeTerceros.InformacionFiscalTercero != null;
						if (flag28)
						{
							bool flag29 = !string.IsNullOrEmpty(porCuentadeTerceros.InformacionFiscalTercero.Calle);
							if (flag29)
							{
								this.AgregaMensaje(porCuentadeTerceros.InformacionFiscalTercero.Calle);
							}
							bool flag30 = !string.IsNullOrEmpty(porCuentadeTerceros.InformacionFiscalTercero.NoExterior);
							if (flag30)
							{
								this.AgregaMensaje(porCuentadeTerceros.InformacionFiscalTercero.NoExterior);
							}
							bool flag31 = !string.IsNullOrEmpty(porCuentadeTerceros.InformacionFiscalTercero.NoInterior);
							if (flag31)
							{
								this.AgregaMensaje(porCuentadeTerceros.InformacionFiscalTercero.NoInterior);
							}
							bool flag32 = !string.IsNullOrEmpty(porCuentadeTerceros.InformacionFiscalTercero.Colonia);
							if (flag32)
							{
								this.AgregaMensaje(porCuentadeTerceros.InformacionFiscalTercero.Colonia);
							}
							bool flag33 = !string.IsNullOrEmpty(porCuentadeTerceros.InformacionFiscalTercero.Localidad);
							if (flag33)
							{
								this.AgregaMensaje(porCuentadeTerceros.InformacionFiscalTercero.Localidad);
							}
							bool flag34 = !string.IsNullOrEmpty(porCuentadeTerceros.InformacionFiscalTercero.Referencia);
							if (flag34)
							{
								this.AgregaMensaje(porCuentadeTerceros.InformacionFiscalTercero.Referencia);
							}
							bool flag35 = !string.IsNullOrEmpty(porCuentadeTerceros.InformacionFiscalTercero.Municipio);
							if (flag35)
							{
								this.AgregaMensaje(porCuentadeTerceros.InformacionFiscalTercero.Municipio);
							}
							bool flag36 = !string.IsNullOrEmpty(porCuentadeTerceros.InformacionFiscalTercero.Estado);
							if (flag36)
							{
								this.AgregaMensaje(porCuentadeTerceros.InformacionFiscalTercero.Estado);
							}
							bool flag37 = !string.IsNullOrEmpty(porCuentadeTerceros.InformacionFiscalTercero.Pais);
							if (flag37)
							{
								this.AgregaMensaje(porCuentadeTerceros.InformacionFiscalTercero.Pais);
							}
							bool flag38 = !string.IsNullOrEmpty(porCuentadeTerceros.InformacionFiscalTercero.CodigoPostal);
							if (flag38)
							{
								this.AgregaMensaje(porCuentadeTerceros.InformacionFiscalTercero.CodigoPostal);
							}
						}
						bool flag39 = porCuentadeTerceros.InformacionAduanera != null;
						if (flag39)
						{
							bool flag40 = !string.IsNullOrEmpty(porCuentadeTerceros.InformacionAduanera.Numero);
							if (flag40)
							{
								this.AgregaMensaje(porCuentadeTerceros.InformacionAduanera.Numero);
							}
							// A default DateTime counts as absent, so an unset date adds no field
							// rather than writing the minimum date.
							bool flag41 = porCuentadeTerceros.InformacionAduanera.Fecha != default(DateTime);
							if (flag41)
							{
								this.AgregaMensaje(porCuentadeTerceros.InformacionAduanera.Fecha.ToString(h.a(1650513384)));
							}
							bool flag42 = !string.IsNullOrEmpty(porCuentadeTerceros.InformacionAduanera.Aduana);
							if (flag42)
							{
								this.AgregaMensaje(porCuentadeTerceros.InformacionAduanera.Aduana);
							}
						}
						bool flag43 = porCuentadeTerceros.Parte != null && porCuentadeTerceros.Parte.Count > 0;
						if (flag43)
						{
							foreach (CFDLib.Entities.Complementos.PagoTerceros.CLS_Parte parte in porCuentadeTerceros.Parte)
							{
								bool flag44 = parte.InformacionAduanera != null;
								if (flag44)
								{
									foreach (CFDLib.Entities.Complementos.PagoTerceros.CLS_InformacionAduanera informacionAduanera2 in parte.InformacionAduanera)
									{
										bool flag45 = !string.IsNullOrEmpty(informacionAduanera2.Numero);
										if (flag45)
										{
											this.AgregaMensaje(informacionAduanera2.Numero);
										}
										// The same default-date rule applies to customs entries of
										// each third-party part.
										bool flag46 = informacionAduanera2.Fecha != default(DateTime);
										if (flag46)
										{
											this.AgregaMensaje(informacionAduanera2.Fecha.ToString(h.a(1650513384)));
										}
										bool flag47 = !string.IsNullOrEmpty(informacionAduanera2.Aduana);
										if (flag47)
										{
											this.AgregaMensaje(informacionAduanera2.Aduana);
										}
									}
								}
							}
						}
						bool flag48 = porCuentadeTerceros.CuentaPredial != null && !string.IsNullOrEmpty(porCuentadeTerceros.CuentaPredial.Numero);
						if (flag48)
						{
							this.AgregaMensaje(porCuentadeTerceros.CuentaPredial.Numero);
						}
						bool flag49 = porCuentadeTerceros.Impuestos != null;
						if (flag49)
						{
							bool flag50 = porCuentadeTerceros.Impuestos.Retenciones != null;
							if (flag50)
							{
								foreach (CFDLib.Entities.Complementos.PagoTerceros.CLS_Retencion retencion2 in porCuentadeTerceros.Impuestos.Retenciones)
								{
									// The retention tax is written as the enum member name.
									// Enum.GetName returns null for a value that is not a defined
									// member.
									this.AgregaMensaje(Enum.GetName(typeof(CFDLib.Enumerations.enumImpuestoRetencion), retencion2.Impuesto));
									num = retencion2.Importe;
									this.AgregaMensaje(num.ToString(format).Replace(h.a(1650513307), string.Empty));
								}
							}
							bool flag51 = porCuentadeTerceros.Impuestos.Traslados != null;
							if (flag51)
							{
								foreach (CFDLib.Entities.Complementos.PagoTerceros.CLS_Traslado traslado2 in porCuentadeTerceros.Impuestos.Traslados)
								{
									bool flag52 = !string.IsNullOrEmpty(traslado2.Impuesto);
									if (flag52)
									{
										this.AgregaMensaje(traslado2.Impuesto);
									}
									// Third-party transfers write the rate with the money format,
									// not the rate pattern used for invoice transfers. Zero rate
									// and zero amount are omitted.
									bool flag53 = traslado2.Tasa > 0.0m;
									if (flag53)
									{
										num = traslado2.Tasa;
										this.AgregaMensaje(num.ToString(format).Replace(h.a(1650513307), string.Empty));
									}
									bool flag54 = traslado2.Importe > 0.0m;
									if (flag54)
									{
										num = traslado2.Importe;
										this.AgregaMensaje(num.ToString(format).Replace(h.a(1650513307), string.Empty));
									}
								}
							}
						}
					}
					bool flag55 = concepto.Parte != null && concepto.Parte.Count > 0;
					if (flag55)
					{
						foreach (CFDLib.Entities.Cfd33.Parte parte2 in concepto.Parte)
						{
							this.AgregaMensaje(parte2.ClaveProdServ);
							bool flag56 = parte2.NoIdentificacion != null;
							if (flag56)
							{
								this.AgregaMensaje(parte2.NoIdentificacion);
							}
							// Part quantity is a double and is formatted with h.a(1650518474),
							// with no separator removal, unlike decimal quantities elsewhere.
							double cantidadParte = parte2.Cantidad;
							this.AgregaMensaje(cantidadParte.ToString(h.a(1650518474)));
							bool flag57 = parte2.Unidad != null;
							if (flag57)
							{
								this.AgregaMensaje(parte2.Unidad);
							}
							this.AgregaMensaje(parte2.Descripcion);
							// Part ValorUnitario and Importe are written only when positive, so a
							// zero-priced part omits both.
							bool flag58 = parte2.ValorUnitario > 0.0m;
							if (flag58)
							{
								num = parte2.ValorUnitario;
								this.AgregaMensaje(num.ToString(format).Replace(h.a(1650513307), string.Empty));
							}
							bool flag59 = parte2.Importe > 0.0m;
							if (flag59)
							{
								num = parte2.Importe;
								this.AgregaMensaje(num.ToString(format).Replace(h.a(1650513307), string.Empty));
							}
							bool flag60 = parte2.InformacionAduanera != null && parte2.InformacionAduanera.Count > 0;
							if (flag60)
							{
								foreach (CFDLib.Entities.Cfd33.InformacionAduanera informacionAduanera3 in parte2.InformacionAduanera)
								{
									// Part-level customs numbers get the same replacement as
									// item-level ones.
									this.AgregaMensaje(informacionAduanera3.NumeroPedimento.Replace(h.a(1650515817), h.a(1650513344)));
								}
							}
						}
					}
				}
				// The invoice-level tax block has the same exclusion for h.a(1650491491). It runs
				// only if at least one retention or transfer list is non-empty.
				bool flag61 = string.Compare(comprobante.TipoDeComprobante, h.a(1650491491), true) != 0 && comprobante.Impuestos != null && ((comprobante.Impuestos.Retenciones != null && comprobante.Impuestos.Retenciones.Retencion != null && comprobante.Impuestos.Retenciones.Retencion.Count > 0) || (comprobante.Impuestos.Traslados != null && comprobante.Impuestos.Traslados.Traslado != null && comprobante.Impuestos.Traslados.Traslado.Count > 0));
				if (flag61)
				{
					bool flag62 = comprobante.Impuestos.Retenciones != null && comprobante.Impuestos.Retenciones.Retencion != null;
					if (flag62)
					{
						foreach (CFDLib.Entities.Cfd33.Retencion retencion3 in comprobante.Impuestos.Retenciones.Retencion)
						{
							this.AgregaMensaje(retencion3.Impuesto);
							num = retencion3.Importe;
							this.AgregaMensaje(num.ToString(format).Replace(h.a(1650513307), string.Empty));
						}
					}
					// The retention total is written only when it is positive, while individual
					// retentions above are always written.
					bool hasTotalRetenidos = comprobante.Impuestos.TotalImpuestosRetenidos > 0.0m;
					if (hasTotalRetenidos)
					{
						num = comprobante.Impuestos.TotalImpuestosRetenidos;
						this.AgregaMensaje(num.ToString(format).Replace(h.a(1650513307), string.Empty));
					}
					bool flag63 = comprobante.Impuestos.Traslados != null && comprobante.Impuestos.Traslados.Traslado != null;
					if (flag63)
					{
						foreach (CFDLib.Entities.Cfd33.Traslado traslado3 in comprobante.Impuestos.Traslados.Traslado)
						{
							this.AgregaMensaje(traslado3.Impuesto);
							this.AgregaMensaje(traslado3.TipoFactor);
							// This is the same rule as for item-level transfers: the rate is
							// skipped only when it is zero and TipoFactor equals h.a(1650492127).
							// Importe below is always written.
							bool flag64 = traslado3.TasaOCuota > 0.0m || traslado3.TipoFactor != h.a(1650492127);
							if (flag64)
							{
								num = traslado3.TasaOCuota;
								this.AgregaMensaje(num.ToString(h.a(1650518474)).Replace(h.a(1650513307), string.Empty));
							}
							num = traslado3.Importe;
							this.AgregaMensaje(num.ToString(format).Replace(h.a(1650513307), string.Empty));
						}
					}
					// The transfer total is written whenever the transfer list is non-empty, even
					// if the total is zero. This differs from the retention total, which needs a
					// positive value.
					bool flag65 = comprobante.Impuestos.Traslados != null && comprobante.Impuestos.Traslados.Traslado != null && comprobante.Impuestos.Traslados.Traslado.Count > 0;
					if (flag65)
					{
						num = comprobante.Impuestos.TotalImpuestosTraslados;
						this.AgregaMensaje(num.ToString(format).Replace(h.a(1650513307), string.Empty));
					}
				}
				bool flag66 = comprobante.Complemento != null && comprobante.Complemento.ImpuestosLocales != null;
				if (flag66)
				{
					// The local tax totals are always recomputed here, overwriting whatever the
					// caller stored in TotaldeRetenciones and TotaldeTraslados. This mutates the
					// caller's ImpuestosLocales object as a side effect of building the string.
					// Only entries with a non-empty ImpLocRetenido and an Importe above zero are
					// summed. For example, retentions of 100.5, 20 and 0 give a total of 120.5.
					comprobante.Complemento.ImpuestosLocales.TotaldeRetenciones = new double?(0.0);
					bool flag67 = comprobante.Complemento.ImpuestosLocales.RetencionesLocales != null && comprobante.Complemento.ImpuestosLocales.RetencionesLocales.Count > 0;
					if (flag67)
					{
						foreach (CFDLib.Entities.RetencionLocalEntity retencionLocalEntity in comprobante.Complemento.ImpuestosLocales.RetencionesLocales)
						{
							bool flag68 = !string.IsNullOrEmpty(retencionLocalEntity.ImpLocRetenido) && retencionLocalEntity.Importe > 0.0;
							if (flag68)
							{
								CFDLib.Entities.ImpuestosLocalesEntity impuestosLocales = comprobante.Complemento.ImpuestosLocales;
								double? totaldeRetenciones = impuestosLocales.TotaldeRetenciones;
								double value = retencionLocalEntity.Importe;
								// The null branch keeps a null total null. It cannot be reached
								// here, because the total was reset to 0.0 before the loop.
								impuestosLocales.TotaldeRetenciones = ((totaldeRetenciones != null) ? new double?(totaldeRetenciones.GetValueOrDefault() + value) : default(double?));
							}
						}
					}
					comprobante.Complemento.ImpuestosLocales.TotaldeTraslados = new double?(0.0);
					bool flag69 = comprobante.Complemento.ImpuestosLocales.TrasladosLocales != null && comprobante.Complemento.ImpuestosLocales.TrasladosLocales.Count > 0;
					if (flag69)
					{
						foreach (CFDLib.Entities.TrasladoLocalEntity trasladoLocalEntity in comprobante.Complemento.ImpuestosLocales.TrasladosLocales)
						{
							bool flag70 = !string.IsNullOrEmpty(trasladoLocalEntity.ImpLocTrasladado) && trasladoLocalEntity.Importe > 0.0;
							if (flag70)
							{
								CFDLib.Entities.ImpuestosLocalesEntity impuestosLocales2 = comprobante.Complemento.ImpuestosLocales;
								double? totaldeTraslados = impuestosLocales2.TotaldeTraslados;
								double value = trasladoLocalEntity.Importe;
								impuestosLocales2.TotaldeTraslados = ((totaldeTraslados != null) ? new double?(totaldeTraslados.GetValueOrDefault() + value) : default(double?));
							}
						}
					}
					// Both totals were set to 0.0 above and are only ever increased from there, so
					// neither can be null at this point. This block therefore always runs whenever
					// ImpuestosLocales is present, and the version and both totals are always
					// written, even when both are zero.
					bool flag71 = comprobante.Complemento.ImpuestosLocales.TotaldeRetenciones != null || comprobante.Complemento.ImpuestosLocales.TotaldeTraslados != null;
					if (flag71)
					{
						this.AgregaMensaje(comprobante.Complemento.ImpuestosLocales.Version);
						bool flag72 = comprobante.Complemento.ImpuestosLocales.TotaldeRetenciones != null;
						if (flag72)
						{
							double totalRetenciones = comprobante.Complemento.ImpuestosLocales.TotaldeRetenciones.Value;
							this.AgregaMensaje(totalRetenciones.ToString(h.a(1650513407)).Replace(h.a(1650513307), string.Empty));
						}
						bool flag73 = comprobante.Complemento.ImpuestosLocales.TotaldeTraslados != null;
						if (flag73)
						{
							double totalTraslados = comprobante.Complemento.ImpuestosLocales.TotaldeTraslados.Value;
							this.AgregaMensaje(totalTraslados.ToString(h.a(1650513407)).Replace(h.a(1650513307), string.Empty));
						}
						bool flag74 = comprobante.Complemento.ImpuestosLocales.RetencionesLocales != null && comprobante.Complemento.ImpuestosLocales.RetencionesLocales.Count > 0;
						if (flag74)
						{
							foreach (CFDLib.Entities.RetencionLocalEntity retencionLocalEntity2 in comprobante.Complemento.ImpuestosLocales.RetencionesLocales)
							{
								// This uses the same filter as the summing loop above, so the
								// detail lines written here are exactly the ones counted in
								// TotaldeRetenciones. If the two filters diverge, the total no
								// longer matches its lines.
								bool flag75 = !string.IsNullOrEmpty(retencionLocalEntity2.ImpLocRetenido) && retencionLocalEntity2.Importe > 0.0;
								if (flag75)
								{
									this.AgregaMensaje(retencionLocalEntity2.ImpLocRetenido);
									double valorRetencion = retencionLocalEntity2.TasadeRetencion;
									this.AgregaMensaje(valorRetencion.ToString(h.a(1650513407)).Replace(h.a(1650513307), string.Empty));
									valorRetencion = retencionLocalEntity2.Importe;
									this.AgregaMensaje(valorRetencion.ToString(h.a(1650513407)).Replace(h.a(1650513307), string.Empty));
								}
							}
						}
						bool flag76 = comprobante.Complemento.ImpuestosLocales.TrasladosLocales != null && comprobante.Complemento.ImpuestosLocales.TrasladosLocales.Count > 0;
						if (flag76)
						{
							foreach (CFDLib.Entities.TrasladoLocalEntity trasladoLocalEntity2 in comprobante.Complemento.ImpuestosLocales.TrasladosLocales)
							{
								// This filter mirrors the one used to sum TotaldeTraslados. Keep
								// the two identical so the written total equals the sum of the
								// written lines.
								bool flag77 = !string.IsNullOrEmpty(trasladoLocalEntity2.ImpLocTrasladado) && trasladoLocalEntity2.Importe > 0.0;
								if (flag77)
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
				// The detallista block runs only when amountTotalAmount is non-zero. referenceDate
				// is then always written, even if unset.
				bool flag78 = comprobante.ComplementoDetallista != null && comprobante.ComplementoDetallista.amountTotalAmount != 0.0 && comprobante.ComplementoDetallista.amountTotalAmount != 0.0;
				if (flag78)
				{
					CFDLib.Entities.Cfd33.ComplementoDetallista complementoDetallista = comprobante.ComplementoDetallista;
					bool flag79 = !string.IsNullOrEmpty(complementoDetallista.documentStructureVersion);
					if (flag79)
					{
						this.AgregaMensaje(complementoDetallista.documentStructureVersion);
					}
					bool flag80 = !string.IsNullOrEmpty(complementoDetallista.referenceIdentification);
					if (flag80)
					{
						this.AgregaMensaje(complementoDetallista.referenceIdentification);
					}
					this.AgregaMensaje(complementoDetallista.referenceDate.ToString(h.a(1650513384)));
					bool flag81 = !string.IsNullOrEmpty(complementoDetallista.glnBuyer);
					if (flag81)
					{
						this.AgregaMensaje(complementoDetallista.glnBuyer);
					}
					bool flag82 = !string.IsNullOrEmpty(complementoDetallista.glnOfSeller);
					if (flag82)
					{
						this.AgregaMensaje(complementoDetallista.glnOfSeller);
					}
					bool flag83 = !string.IsNullOrEmpty(complementoDetallista.alternatePartyIdentification);
					if (flag83)
					{
						this.AgregaMensaje(complementoDetallista.alternatePartyIdentification);
					}
					double montoDetallista = complementoDetallista.amountTotalAmount;
					this.AgregaMensaje(montoDetallista.ToString(format).Replace(h.a(1650513307), string.Empty));
					bool flag84 = !string.IsNullOrEmpty(complementoDetallista.specialServicesTypeOfTotalAllowanceCharge);
					if (flag84)
					{
						this.AgregaMensaje(complementoDetallista.specialServicesTypeOfTotalAllowanceCharge);
					}
					// amountOfTotalAllowanceCharge is always written, including zero.
					montoDetallista = complementoDetallista.amountOfTotalAllowanceCharge;
					this.AgregaMensaje(montoDetallista.ToString(format).Replace(h.a(1650513307), string.Empty));
				}
				// The payment supplement is emitted only when Pagos has at least one entry. With
				// an empty list, even its Version is left out.
				bool flag85 = comprobante.Complemento != null && comprobante.Complemento.RecepcionPagos != null && comprobante.Complemento.RecepcionPagos.Pagos != null && comprobante.Complemento.RecepcionPagos.Pagos.Count > 0;
				if (flag85)
				{
					bool flag86 = !string.IsNullOrEmpty(comprobante.Complemento.RecepcionPagos.Version);
					if (flag86)
					{
						this.AgregaMensaje(comprobante.Complemento.RecepcionPagos.Version);
					}
					foreach (CFDLib.Entities.Complementos.RecepcionPagos.CLS_Pago pago in comprobante.Complemento.RecepcionPagos.Pagos)
					{
						bool flag87 = !string.IsNullOrEmpty(pago.FechaPago);
						if (flag87)
						{
							this.AgregaMensaje(pago.FechaPago);
						}
						bool flag88 = !string.IsNullOrEmpty(pago.FormaDePagoP);
						if (flag88)
						{
							this.AgregaMensaje(pago.FormaDePagoP);
						}
						bool flag89 = !string.IsNullOrEmpty(pago.MonedaP);
						if (flag89)
						{
							this.AgregaMensaje(pago.MonedaP);
						}
						bool flag90 = !string.IsNullOrEmpty(pago.TipoCambioP);
						if (flag90)
						{
							// Payment numbers are stored as strings and re-parsed with
							// Convert.ToDecimal, which uses the current culture. A non-numeric
							// value throws, and the exception reaches the caller through the catch
							// below. Parsing "20.5" and formatting it gives the same value in the
							// configured pattern.
							num = Convert.ToDecimal(pago.TipoCambioP);
							this.AgregaMensaje(num.ToString(h.a(1650518474)).Replace(h.a(1650513307), string.Empty).Trim());
						}
						bool flag91 = !string.IsNullOrEmpty(pago.Monto);
						if (flag91)
						{
							num = Convert.ToDecimal(pago.Monto);
							this.AgregaMensaje(num.ToString(format).Replace(h.a(1650513307), string.Empty).Trim());
						}
						bool flag92 = !string.IsNullOrEmpty(pago.NumOperacion);
						if (flag92)
						{
							this.AgregaMensaje(pago.NumOperacion);
						}
						bool flag93 = !string.IsNullOrEmpty(pago.RfcEmisorCtaOrd);
						if (flag93)
						{
							this.AgregaMensaje(pago.RfcEmisorCtaOrd);
						}
						bool flag94 = !string.IsNullOrEmpty(pago.NomBancoOrdExt);
						if (flag94)
						{
							this.AgregaMensaje(pago.NomBancoOrdExt);
						}
						bool flag95 = !string.IsNullOrEmpty(pago.CtaOrdenante);
						if (flag95)
						{
							this.AgregaMensaje(pago.CtaOrdenante);
						}
						bool flag96 = !string.IsNullOrEmpty(pago.RfcEmisorCtaBen);
						if (flag96)
						{
							this.AgregaMensaje(pago.RfcEmisorCtaBen);
						}
						bool flag97 = !string.IsNullOrEmpty(pago.CtaBeneficiario);
						if (flag97)
						{
							this.AgregaMensaje(pago.CtaBeneficiario);
						}
						bool flag98 = !string.IsNullOrEmpty(pago.TipoCadPago);
						if (flag98)
						{
							this.AgregaMensaje(pago.TipoCadPago);
						}
						bool flag99 = !string.IsNullOrEmpty(pago.CertPago);
						if (flag99)
						{
							this.AgregaMensaje(pago.CertPago);
						}
						bool flag100 = !string.IsNullOrEmpty(pago.CadPago);
						if (flag100)
						{
							this.AgregaMensaje(pago.CadPago);
						}
						bool flag101 = !string.IsNullOrEmpty(pago.SelloPago);
						if (flag101)
						{
							this.AgregaMensaje(pago.SelloPago);
						}
						bool flag102 = pago.Documentos != null;
						if (flag102)
						{
							foreach (CFDLib.Entities.Complementos.RecepcionPagos.CLS_DoctoRelacionado doctoRelacionado in pago.Documentos)
							{
								bool flag103 = !string.IsNullOrEmpty(doctoRelacionado.IdDocumento);
								if (flag103)
								{
									this.AgregaMensaje(doctoRelacionado.IdDocumento);
								}
								bool flag104 = !string.IsNullOrEmpty(doctoRelacionado.Serie);
								if (flag104)
								{
									this.AgregaMensaje(doctoRelacionado.Serie);
								}
								bool flag105 = !string.IsNullOrEmpty(doctoRelacionado.Folio);
								if (flag105)
								{
									this.AgregaMensaje(doctoRelacionado.Folio);
								}
								bool flag106 = !string.IsNullOrEmpty(doctoRelacionado.MonedaDR);
								if (flag106)
								{
									this.AgregaMensaje(doctoRelacionado.MonedaDR);
								}
								bool flag107 = !string.IsNullOrEmpty(doctoRelacionado.TipoCambioDR);
								if (flag107)
								{
									num = Convert.ToDecimal(doctoRelacionado.TipoCambioDR);
									this.AgregaMensaje(num.ToString(h.a(1650518474)).Replace(h.a(1650513307), string.Empty).Trim());
								}
								bool flag108 = !string.IsNullOrEmpty(doctoRelacionado.MetodoDePagoDR);
								if (flag108)
								{
									this.AgregaMensaje(doctoRelacionado.MetodoDePagoDR);
								}
								bool flag109 = !string.IsNullOrEmpty(doctoRelacionado.NumParcialidad);
								if (flag109)
								{
									this.AgregaMensaje(doctoRelacionado.NumParcialidad);
								}
								bool flag110 = !string.IsNullOrEmpty(doctoRelacionado.ImpSaldoAnt);
								if (flag110)
								{
									// ImpSaldoAnt, ImpPagado and ImpSaldoInsoluto are re-parsed
									// and formatted with CantidadDecimales, then trimmed.
									num = Convert.ToDecimal(doctoRelacionado.ImpSaldoAnt);
									this.AgregaMensaje(num.ToString(format).Replace(h.a(1650513307), string.Empty).Trim());
								}
								bool flag111 = !string.IsNullOrEmpty(doctoRelacionado.ImpPagado);
								if (flag111)
								{
									num = Convert.ToDecimal(doctoRelacionado.ImpPagado);
									this.AgregaMensaje(num.ToString(format).Replace(h.a(1650513307), string.Empty).Trim());
								}
								bool flag112 = !string.IsNullOrEmpty(doctoRelacionado.ImpSaldoInsoluto);
								if (flag112)
								{
									num = Convert.ToDecimal(doctoRelacionado.ImpSaldoInsoluto);
									this.AgregaMensaje(num.ToString(format).Replace(h.a(1650513307), string.Empty).Trim());
								}
							}
						}
						bool flag113 = pago.Impuestos != null;
						if (flag113)
						{
							foreach (CFDLib.Entities.Complementos.RecepcionPagos.CLS_Impuestos cls_Impuestos in pago.Impuestos)
							{
								// Payment tax totals and their lines are written exactly as
								// stored, with no numeric reformatting. Their text must already be
								// in the final form.
								bool flag114 = !string.IsNullOrEmpty(cls_Impuestos.TotalImpuestosRetenidos);
								if (flag114)
								{
									this.AgregaMensaje(cls_Impuestos.TotalImpuestosRetenidos);
								}
								bool flag115 = !string.IsNullOrEmpty(cls_Impuestos.TotalImpuestosTrasladados);
								if (flag115)
								{
									this.AgregaMensaje(cls_Impuestos.TotalImpuestosTrasladados);
								}
								bool flag116 = cls_Impuestos.Retenciones != null;
								if (flag116)
								{
									foreach (CFDLib.Entities.Complementos.RecepcionPagos.CLS_Retencion retencion4 in cls_Impuestos.Retenciones)
									{
										bool flag117 = !string.IsNullOrEmpty(retencion4.Impuesto);
										if (flag117)
										{
											this.AgregaMensaje(retencion4.Impuesto);
										}
										bool flag118 = !string.IsNullOrEmpty(retencion4.Importe);
										if (flag118)
										{
											this.AgregaMensaje(retencion4.Importe);
										}
									}
								}
								bool flag119 = cls_Impuestos.Traslados != null;
								if (flag119)
								{
									foreach (CFDLib.Entities.Complementos.RecepcionPagos.CLS_Traslado traslado4 in cls_Impuestos.Traslados)
									{
										bool flag120 = !string.IsNullOrEmpty(traslado4.Impuesto);
										if (flag120)
										{
											this.AgregaMensaje(traslado4.Impuesto);
										}
										bool flag121 = !string.IsNullOrEmpty(traslado4.TipoFactor);
										if (flag121)
										{
											this.AgregaMensaje(traslado4.TipoFactor);
										}
										bool flag122 = !string.IsNullOrEmpty(traslado4.TasaOCuota);
										if (flag122)
										{
											this.AgregaMensaje(traslado4.TasaOCuota);
										}
										bool flag123 = !string.IsNullOrEmpty(traslado4.Importe);
										if (flag123)
										{
											this.AgregaMensaje(traslado4.Importe);
										}
									}
								}
							}
						}
					}
				}
				bool flag124 = comprobante.Complemento != null && comprobante.Complemento.ComercioExterior != null;
				if (flag124)
				{
					RegexOptions options = RegexOptions.None;
					// The regex is built once per call and reused for every address field below.
					// It replaces each match with h.a(1650513344) after trimming. Postal codes and
					// the receiver and destination IDs are not passed through it.
					Regex regex = new Regex(h.a(1650513362), options);
					foreach (CFDLib.Entities.ComercioExteriorConstruccion.CLS_ComercioExteriorEntity cls_ComercioExteriorEntity in comprobante.Complemento.ComercioExterior)
					{
						bool flag125 = !string.IsNullOrEmpty(cls_ComercioExteriorEntity.Version);
						if (flag125)
						{
							this.AgregaMensaje(cls_ComercioExteriorEntity.Version);
						}
						bool flag126 = !string.IsNullOrEmpty(cls_ComercioExteriorEntity.MotivoTraslado);
						if (flag126)
						{
							this.AgregaMensaje(cls_ComercioExteriorEntity.MotivoTraslado);
						}
						bool flag127 = !string.IsNullOrEmpty(cls_ComercioExteriorEntity.TipoOperacion);
						if (flag127)
						{
							this.AgregaMensaje(cls_ComercioExteriorEntity.TipoOperacion);
						}
						bool flag128 = !string.IsNullOrEmpty(cls_ComercioExteriorEntity.ClaveDePedimento);
						if (flag128)
						{
							this.AgregaMensaje(cls_ComercioExteriorEntity.ClaveDePedimento);
						}
						bool flag129 = cls_ComercioExteriorEntity.CertificadoOrigen != null;
						if (flag129)
						{
							this.AgregaMensaje(cls_ComercioExteriorEntity.CertificadoOrigen.ToString());
						}
						bool flag130 = !string.IsNullOrEmpty(cls_ComercioExteriorEntity.NumCertificadoOrigen);
						if (flag130)
						{
							this.AgregaMensaje(cls_ComercioExteriorEntity.NumCertificadoOrigen);
						}
						bool flag131 = !string.IsNullOrEmpty(cls_ComercioExteriorEntity.NumeroExportadorConfiable);
						if (flag131)
						{
							this.AgregaMensaje(cls_ComercioExteriorEntity.NumeroExportadorConfiable);
						}
						bool flag132 = !string.IsNullOrEmpty(cls_ComercioExteriorEntity.Incoterm);
						if (flag132)
						{
							this.AgregaMensaje(cls_ComercioExteriorEntity.Incoterm);
						}
						bool flag133 = cls_ComercioExteriorEntity.Subdivision != null;
						if (flag133)
						{
							this.AgregaMensaje(cls_ComercioExteriorEntity.Subdivision.ToString());
						}
						bool flag134 = !string.IsNullOrEmpty(cls_ComercioExteriorEntity.Observaciones);
						if (flag134)
						{
							this.AgregaMensaje(cls_ComercioExteriorEntity.Observaciones);
						}
						// TipoCambioUSD is written with the decimal's own ToString when it is
						// non-zero, so its stored scale decides the digits.
						bool flag135 = cls_ComercioExteriorEntity.TipoCambioUSD != 0.0m;
						if (flag135)
						{
							num = cls_ComercioExteriorEntity.TipoCambioUSD;
							this.AgregaMensaje(num.ToString());
						}
						// TotalUSD is always written with h.a(1650513407), even when zero.
						num = cls_ComercioExteriorEntity.TotalUSD;
						this.AgregaMensaje(num.ToString(h.a(1650513407)).Replace(h.a(1650513307), string.Empty).Trim());
						// Emisor and its Domicilio are dereferenced unconditionally, so both must
						// be non-null. The same applies to Receptor, Destinatario, their
						// Domicilio, Mercancias and each DescripcionesEspecificas.
						bool flag136 = !string.IsNullOrEmpty(cls_ComercioExteriorEntity.Emisor.Curp);
						if (flag136)
						{
							this.AgregaMensaje(cls_ComercioExteriorEntity.Emisor.Curp);
						}
						bool flag137 = !string.IsNullOrEmpty(cls_ComercioExteriorEntity.Emisor.Domicilio.Calle);
						if (flag137)
						{
							this.AgregaMensaje(regex.Replace(cls_ComercioExteriorEntity.Emisor.Domicilio.Calle.Trim(), h.a(1650513344)));
						}
						bool flag138 = !string.IsNullOrEmpty(cls_ComercioExteriorEntity.Emisor.Domicilio.NumeroExterior);
						if (flag138)
						{
							this.AgregaMensaje(regex.Replace(cls_ComercioExteriorEntity.Emisor.Domicilio.NumeroExterior.Trim(), h.a(1650513344)));
						}
						bool flag139 = !string.IsNullOrEmpty(cls_ComercioExteriorEntity.Emisor.Domicilio.NumeroInterior);
						if (flag139)
						{
							this.AgregaMensaje(regex.Replace(cls_ComercioExteriorEntity.Emisor.Domicilio.NumeroInterior.Trim(), h.a(1650513344)));
						}
						bool flag140 = !string.IsNullOrEmpty(cls_ComercioExteriorEntity.Emisor.Domicilio.Colonia);
						if (flag140)
						{
							this.AgregaMensaje(regex.Replace(cls_ComercioExteriorEntity.Emisor.Domicilio.Colonia.Trim(), h.a(1650513344)));
						}
						bool flag141 = !string.IsNullOrEmpty(cls_ComercioExteriorEntity.Emisor.Domicilio.Localidad);
						if (flag141)
						{
							this.AgregaMensaje(regex.Replace(cls_ComercioExteriorEntity.Emisor.Domicilio.Localidad.Trim(), h.a(1650513344)));
						}
						bool flag142 = !string.IsNullOrEmpty(cls_ComercioExteriorEntity.Emisor.Domicilio.Referencia);
						if (flag142)
						{
							this.AgregaMensaje(regex.Replace(cls_ComercioExteriorEntity.Emisor.Domicilio.Referencia.Trim(), h.a(1650513344)));
						}
						bool flag143 = !string.IsNullOrEmpty(cls_ComercioExteriorEntity.Emisor.Domicilio.Municipio);
						if (flag143)
						{
							this.AgregaMensaje(regex.Replace(cls_ComercioExteriorEntity.Emisor.Domicilio.Municipio.Trim(), h.a(1650513344)));
						}
						bool flag144 = !string.IsNullOrEmpty(cls_ComercioExteriorEntity.Emisor.Domicilio.Estado);
						if (flag144)
						{
							this.AgregaMensaje(regex.Replace(cls_ComercioExteriorEntity.Emisor.Domicilio.Estado.Trim(), h.a(1650513344)));
						}
						bool flag145 = !string.IsNullOrEmpty(cls_ComercioExteriorEntity.Emisor.Domicilio.Pais);
						if (flag145)
						{
							this.AgregaMensaje(regex.Replace(cls_ComercioExteriorEntity.Emisor.Domicilio.Pais.Trim(), h.a(1650513344)));
						}
						bool flag146 = !string.IsNullOrEmpty(cls_ComercioExteriorEntity.Emisor.Domicilio.CodigoPostal);
						if (flag146)
						{
							this.AgregaMensaje(cls_ComercioExteriorEntity.Emisor.Domicilio.CodigoPostal);
						}
						// The block is entered unless the ID is exactly the empty string, so a
						// null ID still enters. The inner null-or-empty check then skips it.
						bool flag147 = cls_ComercioExteriorEntity.Propietario != null && cls_ComercioExteriorEntity.Propietario.PropietarioNumRegIdTrib != string.Empty;
						if (flag147)
						{
							bool flag148 = !string.IsNullOrEmpty(cls_ComercioExteriorEntity.Propietario.PropietarioNumRegIdTrib);
							if (flag148)
							{
								this.AgregaMensaje(cls_ComercioExteriorEntity.Propietario.PropietarioNumRegIdTrib);
							}
							bool flag149 = !string.IsNullOrEmpty(cls_ComercioExteriorEntity.Propietario.ResidenciaFiscal);
							if (flag149)
							{
								this.AgregaMensaje(cls_ComercioExteriorEntity.Propietario.ResidenciaFiscal);
							}
						}
						bool flag150 = !string.IsNullOrEmpty(cls_ComercioExteriorEntity.Receptor.NumRegIdTrib);
						if (flag150)
						{
							this.AgregaMensaje(cls_ComercioExteriorEntity.Receptor.NumRegIdTrib);
						}
						bool flag151 = !string.IsNullOrEmpty(cls_ComercioExteriorEntity.Receptor.Domicilio.Calle);
						if (flag151)
						{
							this.AgregaMensaje(regex.Replace(cls_ComercioExteriorEntity.Receptor.Domicilio.Calle.Trim(), h.a(1650513344)));
						}
						bool flag152 = !string.IsNullOrEmpty(cls_ComercioExteriorEntity.Receptor.Domicilio.NumeroExterior);
						if (flag152)
						{
							this.AgregaMensaje(regex.Replace(cls_ComercioExteriorEntity.Receptor.Domicilio.NumeroExterior.Trim(), h.a(1650513344)));
						}
						bool flag153 = !string.IsNullOrEmpty(cls_ComercioExteriorEntity.Receptor.Domicilio.NumeroInterior);
						if (flag153)
						{
							this.AgregaMensaje(regex.Replace(cls_ComercioExteriorEntity.Receptor.Domicilio.NumeroInterior.Trim(), h.a(1650513344)));
						}
						bool flag154 = !string.IsNullOrEmpty(cls_ComercioExteriorEntity.Receptor.Domicilio.Colonia);
						if (flag154)
						{
							this.AgregaMensaje(regex.Replace(cls_ComercioExteriorEntity.Receptor.Domicilio.Colonia.Trim(), h.a(1650513344)));
						}
						bool flag155 = !string.IsNullOrEmpty(cls_ComercioExteriorEntity.Receptor.Domicilio.Localidad);
						if (flag155)
						{
							this.AgregaMensaje(regex.Replace(cls_ComercioExteriorEntity.Receptor.Domicilio.Localidad.Trim(), h.a(1650513344)));
						}
						bool flag156 = !string.IsNullOrEmpty(cls_ComercioExteriorEntity.Receptor.Domicilio.Referencia);
						if (flag156)
						{
							this.AgregaMensaje(regex.Replace(cls_ComercioExteriorEntity.Receptor.Domicilio.Referencia.Trim(), h.a(1650513344)));
						}
						bool flag157 = !string.IsNullOrEmpty(cls_ComercioExteriorEntity.Receptor.Domicilio.Municipio);
						if (flag157)
						{
							this.AgregaMensaje(regex.Replace(cls_ComercioExteriorEntity.Receptor.Domicilio.Municipio.Trim(), h.a(1650513344)));
						}
						bool flag158 = !string.IsNullOrEmpty(cls_ComercioExteriorEntity.Receptor.Domicilio.Estado);
						if (flag158)
						{
							this.AgregaMensaje(regex.Replace(cls_ComercioExteriorEntity.Receptor.Domicilio.Estado.Trim(), h.a(1650513344)));
						}
						bool flag159 = !string.IsNullOrEmpty(cls_ComercioExteriorEntity.Receptor.Domicilio.Pais);
						if (flag159)
						{
							this.AgregaMensaje(regex.Replace(cls_ComercioExteriorEntity.Receptor.Domicilio.Pais.Trim(), h.a(1650513344)));
						}
						bool flag160 = !string.IsNullOrEmpty(cls_ComercioExteriorEntity.Receptor.Domicilio.CodigoPostal);
						if (flag160)
						{
							this.AgregaMensaje(cls_ComercioExteriorEntity.Receptor.Domicilio.CodigoPostal);
						}
						bool flag161 = !string.IsNullOrEmpty(cls_ComercioExteriorEntity.Destinatario.NumRegIdTrib);
						if (flag161)
						{
							this.AgregaMensaje(cls_ComercioExteriorEntity.Destinatario.NumRegIdTrib);
						}
						bool flag162 = !string.IsNullOrEmpty(cls_ComercioExteriorEntity.Destinatario.Nombre);
						if (flag162)
						{
							this.AgregaMensaje(regex.Replace(cls_ComercioExteriorEntity.Destinatario.Nombre.Trim(), h.a(1650513344)));
						}
						bool flag163 = !string.IsNullOrEmpty(cls_ComercioExteriorEntity.Destinatario.Domicilio.Calle);
						if (flag163)
						{
							this.AgregaMensaje(regex.Replace(cls_ComercioExteriorEntity.Destinatario.Domicilio.Calle.Trim(), h.a(1650513344)));
						}
						bool flag164 = !string.IsNullOrEmpty(cls_ComercioExteriorEntity.Destinatario.Domicilio.NumeroExterior);
						if (flag164)
						{
							this.AgregaMensaje(regex.Replace(cls_ComercioExteriorEntity.Destinatario.Domicilio.NumeroExterior.Trim(), h.a(1650513344)));
						}
						bool flag165 = !string.IsNullOrEmpty(cls_ComercioExteriorEntity.Destinatario.Domicilio.NumeroInterior);
						if (flag165)
						{
							this.AgregaMensaje(regex.Replace(cls_ComercioExteriorEntity.Destinatario.Domicilio.NumeroInterior.Trim(), h.a(1650513344)));
						}
						bool flag166 = !string.IsNullOrEmpty(cls_ComercioExteriorEntity.Destinatario.Domicilio.Colonia);
						if (flag166)
						{
							this.AgregaMensaje(regex.Replace(cls_ComercioExteriorEntity.Destinatario.Domicilio.Colonia.Trim(), h.a(1650513344)));
						}
						bool flag167 = !string.IsNullOrEmpty(cls_ComercioExteriorEntity.Destinatario.Domicilio.Localidad);
						if (flag167)
						{
							this.AgregaMensaje(regex.Replace(cls_ComercioExteriorEntity.Destinatario.Domicilio.Localidad.Trim(), h.a(1650513344)));
						}
						bool flag168 = !string.IsNullOrEmpty(cls_ComercioExteriorEntity.Destinatario.Domicilio.Referencia);
						if (flag168)
						{
							this.AgregaMensaje(regex.Replace(cls_ComercioExteriorEntity.Destinatario.Domicilio.Referencia.Trim(), h.a(1650513344)));
						}
						bool flag169 = !string.IsNullOrEmpty(cls_ComercioExteriorEntity.Destinatario.Domicilio.Municipio);
						if (flag169)
						{
							this.AgregaMensaje(regex.Replace(cls_ComercioExteriorEntity.Destinatario.Domicilio.Municipio.Trim(), h.a(1650513344)));
						}
						bool flag170 = !string.IsNullOrEmpty(cls_ComercioExteriorEntity.Destinatario.Domicilio.Estado);
						if (flag170)
						{
							this.AgregaMensaje(regex.Replace(cls_ComercioExteriorEntity.Destinatario.Domicilio.Estado.Trim(), h.a(1650513344)));
						}
						bool flag171 = !string.IsNullOrEmpty(cls_ComercioExteriorEntity.Destinatario.Domicilio.Pais);
						if (flag171)
						{
							this.AgregaMensaje(regex.Replace(cls_ComercioExteriorEntity.Destinatario.Domicilio.Pais.Trim(), h.a(1650513344)));
						}
						bool flag172 = !string.IsNullOrEmpty(cls_ComercioExteriorEntity.Destinatario.Domicilio.CodigoPostal);
						if (flag172)
						{
							this.AgregaMensaje(cls_ComercioExteriorEntity.Destinatario.Domicilio.CodigoPostal);
						}
						foreach (CFDLib.Entities.ComercioExteriorConstruccion.CLS_Mercancia cls_Mercancia in cls_ComercioExteriorEntity.Mercancias)
						{
							bool flag173 = !string.IsNullOrEmpty(cls_Mercancia.NoIdentificacion);
							if (flag173)
							{
								this.AgregaMensaje(cls_Mercancia.NoIdentificacion);
							}
							bool flag174 = !string.IsNullOrEmpty(cls_Mercancia.FraccionArancelaria);
							if (flag174)
							{
								this.AgregaMensaje(cls_Mercancia.FraccionArancelaria);
							}
							// CantidadAduana and ValorUnitarioAduana are written with their own
							// ToString and only when non-zero. ValorDolares is always written with
							// h.a(1650513407).
							bool flag175 = cls_Mercancia.CantidadAduana != 0.0m;
							if (flag175)
							{
								num = cls_Mercancia.CantidadAduana;
								this.AgregaMensaje(num.ToString().Replace(h.a(1650513307), string.Empty).Trim());
							}
							bool flag176 = !string.IsNullOrEmpty(cls_Mercancia.UnidadAduana);
							if (flag176)
							{
								this.AgregaMensaje(cls_Mercancia.UnidadAduana);
							}
							bool flag177 = cls_Mercancia.ValorUnitarioAduana != 0.0m;
							if (flag177)
							{
								num = cls_Mercancia.ValorUnitarioAduana;
								this.AgregaMensaje(num.ToString());
							}
							num = cls_Mercancia.ValorDolares;
							this.AgregaMensaje(num.ToString(h.a(1650513407)).Replace(h.a(1650513307), string.Empty).Trim());
							foreach (CFDLib.Entities.ComercioExteriorConstruccion.CLS_DescripcionEspecifica descripcionEspecifica in cls_Mercancia.DescripcionesEspecificas)
							{
								bool flag178 = !string.IsNullOrEmpty(descripcionEspecifica.Marca);
								if (flag178)
								{
									this.AgregaMensaje(descripcionEspecifica.Marca);
								}
								bool flag179 = !string.IsNullOrEmpty(descripcionEspecifica.Modelo);
								if (flag179)
								{
									this.AgregaMensaje(descripcionEspecifica.Modelo);
								}
								bool flag180 = !string.IsNullOrEmpty(descripcionEspecifica.SubModelo);
								if (flag180)
								{
									this.AgregaMensaje(descripcionEspecifica.SubModelo);
								}
								bool flag181 = !string.IsNullOrEmpty(descripcionEspecifica.NumeroSerie);
								if (flag181)
								{
									this.AgregaMensaje(descripcionEspecifica.NumeroSerie);
								}
							}
						}
					}
				}
				bool flag182 = comprobante.Complemento != null && comprobante.Complemento.INEConstruccion != null;
				if (flag182)
				{
					foreach (CFDLib.Entities.INEConstruccion.CLS_INEEntity cls_INEEntity in comprobante.Complemento.INEConstruccion)
					{
						bool flag183 = !string.IsNullOrEmpty(cls_INEEntity.Version);
						if (flag183)
						{
							this.AgregaMensaje(cls_INEEntity.Version);
						}
						bool flag184 = !string.IsNullOrEmpty(cls_INEEntity.TipoProceso);
						if (flag184)
						{
							this.AgregaMensaje(cls_INEEntity.TipoProceso);
						}
						bool flag185 = !string.IsNullOrEmpty(cls_INEEntity.TipoComite);
						if (flag185)
						{
							this.AgregaMensaje(cls_INEEntity.TipoComite);
						}
						// An IdContabilidad of zero counts as absent, both here and for each
						// entity's accounting entries.
						bool flag186 = cls_INEEntity.IdContabilidad != 0;
						if (flag186)
						{
							int idContabilidad = cls_INEEntity.IdContabilidad;
							this.AgregaMensaje(idContabilidad.ToString());
						}
						// Entidad and each Contabilidad list must be non-null, because they are
						// iterated without a check.
						foreach (CFDLib.Entities.INEConstruccion.CLS_Entidad entidad in cls_INEEntity.Entidad)
						{
							bool flag187 = !string.IsNullOrEmpty(entidad.ClaveEntidad);
							if (flag187)
							{
								this.AgregaMensaje(entidad.ClaveEntidad);
							}
							bool flag188 = !string.IsNullOrEmpty(entidad.Ambito);
							if (flag188)
							{
								this.AgregaMensaje(entidad.Ambito);
							}
							foreach (CFDLib.Entities.INEConstruccion.CLS_Contabilidad contabilidad in entidad.Contabilidad)
							{
								bool flag189 = contabilidad.IdContabilidad != 0;
								if (flag189)
								{
									int idContabilidad = contabilidad.IdContabilidad;
									this.AgregaMensaje(idContabilidad.ToString());
								}
							}
						}
					}
				}
				bool flag190 = comprobante.Complemento != null && comprobante.Complemento.NominaEntity12 != null;
				if (flag190)
				{
					foreach (CFDLib.Entities.Complementos.Nomina12.NominaEntity nominaEntity in comprobante.Complemento.NominaEntity12)
					{
						// Version, TipoNomina and the three dates are always written. The dates
						// use h.a(1650513384), so an unset date still produces a field.
						this.AgregaMensaje(nominaEntity.Version);
						this.AgregaMensaje(nominaEntity.TipoNomina);
						this.AgregaMensaje(nominaEntity.FechaPago.ToString(h.a(1650513384)));
						this.AgregaMensaje(nominaEntity.FechaInicialPago.ToString(h.a(1650513384)));
						this.AgregaMensaje(nominaEntity.FechaFinalPago.ToString(h.a(1650513384)));
						num = nominaEntity.NumDiasPagados;
						// Paid days use their own pattern h.a(1650513369), not the money format.
						this.AgregaMensaje(num.ToString(h.a(1650513369)).Replace(h.a(1650513307), string.Empty));
						bool flag191 = nominaEntity.TotalPercepciones != 0.0m;
						if (flag191)
						{
							num = nominaEntity.TotalPercepciones;
							this.AgregaMensaje(num.ToString(format).Replace(h.a(1650513307), string.Empty));
						}
						bool flag192 = nominaEntity.TotalDeducciones != 0.0m;
						if (flag192)
						{
							num = nominaEntity.TotalDeducciones;
							this.AgregaMensaje(num.ToString(format).Replace(h.a(1650513307), string.Empty));
						}
						// When TotalOtrosPagos is non-zero it is written. When it is zero, it is
						// written only if there is exactly one OtroPago and its TipoOtroPago
						// equals h.a(1650491907). For example, a single such entry with a zero
						// total writes the zero, while two entries with a zero total write
						// nothing.
						bool flag193 = nominaEntity.OtrosPagos != null && nominaEntity.OtrosPagos.Count > 0;
						if (flag193)
						{
							bool flag194 = nominaEntity.TotalOtrosPagos != 0.0m;
							if (flag194)
							{
								num = nominaEntity.TotalOtrosPagos;
								this.AgregaMensaje(num.ToString(format).Replace(h.a(1650513307), string.Empty));
							}
							else
							{
								bool flag195 = nominaEntity.OtrosPagos.Count == 1 && nominaEntity.OtrosPagos[0].TipoOtroPago == h.a(1650491907) && nominaEntity.TotalOtrosPagos == 0.0m;
								if (flag195)
								{
									num = nominaEntity.TotalOtrosPagos;
									this.AgregaMensaje(num.ToString(format).Replace(h.a(1650513307), string.Empty));
								}
							}
						}
						// Nomina Emisor is dereferenced without a null check, while Receptor is
						// checked below.
						bool flag196 = !string.IsNullOrEmpty(nominaEntity.Emisor.Curp);
						if (flag196)
						{
							this.AgregaMensaje(nominaEntity.Emisor.Curp);
						}
						bool flag197 = !string.IsNullOrEmpty(nominaEntity.Emisor.RegistroPatronal);
						if (flag197)
						{
							this.AgregaMensaje(nominaEntity.Emisor.RegistroPatronal);
						}
						bool flag198 = !string.IsNullOrEmpty(nominaEntity.Emisor.RfcPatronOrigen);
						if (flag198)
						{
							this.AgregaMensaje(nominaEntity.Emisor.RfcPatronOrigen);
						}
						bool flag199 = nominaEntity.Emisor.EntidadSNCF != null;
						if (flag199)
						{
							bool flag200 = !string.IsNullOrEmpty(nominaEntity.Emisor.EntidadSNCF.OrigenRecurso);
							if (flag200)
							{
								this.AgregaMensaje(nominaEntity.Emisor.EntidadSNCF.OrigenRecurso);
							}
							// MontoRecursoPropio is always written once EntidadSNCF exists, even
							// when zero.
							num = nominaEntity.Emisor.EntidadSNCF.MontoRecursoPropio;
							this.AgregaMensaje(num.ToString(format).Replace(h.a(1650513307), string.Empty));
						}
						bool flag201 = nominaEntity.Receptor != null;
						if (flag201)
						{
							bool flag202 = !string.IsNullOrEmpty(nominaEntity.Receptor.Curp);
							if (flag202)
							{
								this.AgregaMensaje(nominaEntity.Receptor.Curp);
							}
							bool flag203 = !string.IsNullOrEmpty(nominaEntity.Receptor.NumSeguridadSocial);
							if (flag203)
							{
								this.AgregaMensaje(nominaEntity.Receptor.NumSeguridadSocial);
							}
							bool flag204 = nominaEntity.Receptor.FechaInicioRelLaboral != default(DateTime);
							if (flag204)
							{
								this.AgregaMensaje(nominaEntity.Receptor.FechaInicioRelLaboral.ToString(h.a(1650513384)));
							}
							bool flag205 = !string.IsNullOrEmpty(nominaEntity.Receptor.Antigüedad);
							if (flag205)
							{
								this.AgregaMensaje(nominaEntity.Receptor.Antigüedad.ToString());
							}
							bool flag206 = !string.IsNullOrEmpty(nominaEntity.Receptor.TipoContrato);
							if (flag206)
							{
								this.AgregaMensaje(nominaEntity.Receptor.TipoContrato);
							}
							bool flag207 = !string.IsNullOrEmpty(nominaEntity.Receptor.Sindicalizado);
							if (flag207)
							{
								this.AgregaMensaje(nominaEntity.Receptor.Sindicalizado.ToString());
							}
							bool flag208 = !string.IsNullOrEmpty(nominaEntity.Receptor.TipoJornada);
							if (flag208)
							{
								this.AgregaMensaje(nominaEntity.Receptor.TipoJornada);
							}
							// TipoRegimen and ClaveEntFed are written unconditionally, with no
							// empty check.
							this.AgregaMensaje(nominaEntity.Receptor.TipoRegimen.ToString());
							bool flag209 = !string.IsNullOrEmpty(nominaEntity.Receptor.NumEmpleado);
							if (flag209)
							{
								this.AgregaMensaje(nominaEntity.Receptor.NumEmpleado);
							}
							bool flag210 = !string.IsNullOrEmpty(nominaEntity.Receptor.Departamento);
							if (flag210)
							{
								this.AgregaMensaje(nominaEntity.Receptor.Departamento);
							}
							bool flag211 = !string.IsNullOrEmpty(nominaEntity.Receptor.Puesto);
							if (flag211)
							{
								this.AgregaMensaje(nominaEntity.Receptor.Puesto);
							}
							bool flag212 = !string.IsNullOrEmpty(nominaEntity.Receptor.RiesgoPuesto);
							if (flag212)
							{
								this.AgregaMensaje(nominaEntity.Receptor.RiesgoPuesto.ToString());
							}
							bool flag213 = !string.IsNullOrEmpty(nominaEntity.Receptor.PeriodicidadPago);
							if (flag213)
							{
								this.AgregaMensaje(nominaEntity.Receptor.PeriodicidadPago);
							}
							bool flag214 = !string.IsNullOrEmpty(nominaEntity.Receptor.Banco);
							if (flag214)
							{
								this.AgregaMensaje(nominaEntity.Receptor.Banco.ToString());
							}
							bool flag215 = !string.IsNullOrEmpty(nominaEntity.Receptor.CuentaBancaria);
							if (flag215)
							{
								this.AgregaMensaje(nominaEntity.Receptor.CuentaBancaria.ToString());
							}
							bool flag216 = nominaEntity.Receptor.SalarioBaseCotApor != 0.0m;
							if (flag216)
							{
								num = nominaEntity.Receptor.SalarioBaseCotApor;
								this.AgregaMensaje(num.ToString(format).Replace(h.a(1650513307), string.Empty));
							}
							bool flag217 = nominaEntity.Receptor.SalarioDiarioIntegrado != 0.0m;
							if (flag217)
							{
								num = nominaEntity.Receptor.SalarioDiarioIntegrado;
								this.AgregaMensaje(num.ToString(format).Replace(h.a(1650513307), string.Empty));
							}
							this.AgregaMensaje(nominaEntity.Receptor.ClaveEntFed.ToString());
							bool flag218 = nominaEntity.Receptor.SubContrataciones != null && nominaEntity.Receptor.SubContrataciones.Count > 0;
							if (flag218)
							{
								foreach (CFDLib.Entities.Complementos.Nomina12.SubContratacionEntity subContratacionEntity in nominaEntity.Receptor.SubContrataciones)
								{
									this.AgregaMensaje(subContratacionEntity.RfcLabora.ToString());
									num = subContratacionEntity.PorcentajeTiempo;
									this.AgregaMensaje(num.ToString(format).Replace(h.a(1650513307), string.Empty));
								}
							}
						}
						bool flag219 = nominaEntity.Percepciones != null;
						if (flag219)
						{
							bool flag220 = nominaEntity.Percepciones.TotalSueldos != 0.0m;
							if (flag220)
							{
								num = nominaEntity.Percepciones.TotalSueldos;
								this.AgregaMensaje(num.ToString(format).Replace(h.a(1650513307), string.Empty));
							}
							bool flag221 = nominaEntity.Percepciones.TotalSeparacionIndemnizacion != 0.0m;
							if (flag221)
							{
								num = nominaEntity.Percepciones.TotalSeparacionIndemnizacion;
								this.AgregaMensaje(num.ToString(format).Replace(h.a(1650513307), string.Empty));
							}
							bool flag222 = nominaEntity.Percepciones.TotalJubilacionPensionRetiro != 0.0m;
							if (flag222)
							{
								num = nominaEntity.Percepciones.TotalJubilacionPensionRetiro;
								this.AgregaMensaje(num.ToString(format).Replace(h.a(1650513307), string.Empty));
							}
							// TotalGravado and TotalExento are always written, while the three
							// preceding totals need a non-zero value.
							num = nominaEntity.Percepciones.TotalGravado;
							this.AgregaMensaje(num.ToString(format).Replace(h.a(1650513307), string.Empty));
							num = nominaEntity.Percepciones.TotalExento;
							this.AgregaMensaje(num.ToString(format).Replace(h.a(1650513307), string.Empty));
							bool flag223 = nominaEntity.Percepciones.Percepciones != null && nominaEntity.Percepciones.Percepciones.Count > 0;
							if (flag223)
							{
								foreach (CFDLib.Entities.Complementos.Nomina12.PercepcionEntity percepcionEntity in nominaEntity.Percepciones.Percepciones)
								{
									bool flag224 = !string.IsNullOrEmpty(percepcionEntity.TipoPercepcion);
									if (flag224)
									{
										this.AgregaMensaje(percepcionEntity.TipoPercepcion);
									}
									bool flag225 = !string.IsNullOrEmpty(percepcionEntity.Clave);
									if (flag225)
									{
										this.AgregaMensaje(percepcionEntity.Clave);
									}
									bool flag226 = !string.IsNullOrEmpty(percepcionEntity.Concepto);
									if (flag226)
									{
										this.AgregaMensaje(percepcionEntity.Concepto);
									}
									// Each perception always writes both ImporteGravado and
									// ImporteExento, zero included.
									num = percepcionEntity.ImporteGravado;
									this.AgregaMensaje(num.ToString(format).Replace(h.a(1650513307), string.Empty));
									num = percepcionEntity.ImporteExento;
									this.AgregaMensaje(num.ToString(format).Replace(h.a(1650513307), string.Empty));
									bool flag227 = percepcionEntity.AccionesOTitulos != null;
									if (flag227)
									{
										num = percepcionEntity.AccionesOTitulos.ValorMercado;
										this.AgregaMensaje(num.ToString(format).Replace(h.a(1650513307), string.Empty));
										num = percepcionEntity.AccionesOTitulos.PrecioAlOtorgarse;
										this.AgregaMensaje(num.ToString(format).Replace(h.a(1650513307), string.Empty));
									}
									bool flag228 = percepcionEntity.HorasExtra != null && percepcionEntity.HorasExtra.Count > 0;
									if (flag228)
									{
										foreach (CFDLib.Entities.Complementos.Nomina12.HorasExtraEntity horasExtraEntity in percepcionEntity.HorasExtra)
										{
											// Days and hours use their plain ToString, with only
											// the h.a(1650513307) text removed.
											this.AgregaMensaje(horasExtraEntity.Dias.ToString().Replace(h.a(1650513307), string.Empty));
											this.AgregaMensaje(horasExtraEntity.TipoHoras.ToString());
											this.AgregaMensaje(horasExtraEntity.HorasExtra.ToString().Replace(h.a(1650513307), string.Empty));
											num = horasExtraEntity.ImportePagado;
											this.AgregaMensaje(num.ToString(format).Replace(h.a(1650513307), string.Empty));
										}
									}
								}
							}
							bool flag229 = nominaEntity.Percepciones.JubilacionPensionRetiro != null;
							if (flag229)
							{
								num = nominaEntity.Percepciones.JubilacionPensionRetiro.TotalUnaExhibicion;
								this.AgregaMensaje(num.ToString(format).Replace(h.a(1650513307), string.Empty));
								num = nominaEntity.Percepciones.JubilacionPensionRetiro.TotalParcialidad;
								this.AgregaMensaje(num.ToString(format).Replace(h.a(1650513307), string.Empty));
								num = nominaEntity.Percepciones.JubilacionPensionRetiro.MontoDiario;
								this.AgregaMensaje(num.ToString(format).Replace(h.a(1650513307), string.Empty));
								num = nominaEntity.Percepciones.JubilacionPensionRetiro.IngresoAcumulable;
								this.AgregaMensaje(num.ToString(format).Replace(h.a(1650513307), string.Empty));
								num = nominaEntity.Percepciones.JubilacionPensionRetiro.IngresoNoAcumulable;
								this.AgregaMensaje(num.ToString(format).Replace(h.a(1650513307), string.Empty));
							}
							bool flag230 = nominaEntity.Percepciones.SeparacionIndemnizacion != null;
							if (flag230)
							{
								num = nominaEntity.Percepciones.SeparacionIndemnizacion.TotalPagado;
								this.AgregaMensaje(num.ToString(format).Replace(h.a(1650513307), string.Empty));
								this.AgregaMensaje(nominaEntity.Percepciones.SeparacionIndemnizacion.NumAñosServicio.ToString().Replace(h.a(1650513307), string.Empty));
								num = nominaEntity.Percepciones.SeparacionIndemnizacion.UltimoSueldoMensOrd;
								this.AgregaMensaje(num.ToString(format).Replace(h.a(1650513307), string.Empty));
								num = nominaEntity.Percepciones.SeparacionIndemnizacion.IngresoAcumulable;
								this.AgregaMensaje(num.ToString(format).Replace(h.a(1650513307), string.Empty));
								num = nominaEntity.Percepciones.SeparacionIndemnizacion.IngresoNoAcumulable;
								this.AgregaMensaje(num.ToString(format).Replace(h.a(1650513307), string.Empty));
							}
						}
						bool flag231 = nominaEntity.Deducciones != null;
						if (flag231)
						{
							bool flag232 = nominaEntity.Deducciones.TotalOtrasDeducciones != 0.0m;
							if (flag232)
							{
								num = nominaEntity.Deducciones.TotalOtrasDeducciones;
								this.AgregaMensaje(num.ToString(format).Replace(h.a(1650513307), string.Empty));
							}
							bool flag233 = nominaEntity.Deducciones.TotalImpuestosRetenidos != 0.0m;
							if (flag233)
							{
								num = nominaEntity.Deducciones.TotalImpuestosRetenidos;
								this.AgregaMensaje(num.ToString(format).Replace(h.a(1650513307), string.Empty));
							}
							bool flag234 = nominaEntity.Deducciones.Deducciones != null;
							if (flag234)
							{
								foreach (CFDLib.Entities.Complementos.Nomina12.DeduccionEntity deduccionEntity in nominaEntity.Deducciones.Deducciones)
								{
									// TipoDeduccion and Importe are always written. Clave and
									// Concepto are written only when non-empty.
									this.AgregaMensaje(deduccionEntity.TipoDeduccion.ToString());
									bool flag235 = !string.IsNullOrEmpty(deduccionEntity.Clave);
									if (flag235)
									{
										this.AgregaMensaje(deduccionEntity.Clave);
									}
									bool flag236 = !string.IsNullOrEmpty(deduccionEntity.Concepto);
									if (flag236)
									{
										this.AgregaMensaje(deduccionEntity.Concepto);
									}
									num = deduccionEntity.Importe;
									this.AgregaMensaje(num.ToString(format).Replace(h.a(1650513307), string.Empty));
								}
							}
						}
						bool flag237 = nominaEntity.OtrosPagos != null && nominaEntity.OtrosPagos.Count > 0;
						if (flag237)
						{
							foreach (CFDLib.Entities.Complementos.Nomina12.OtroPagoEntity otroPagoEntity in nominaEntity.OtrosPagos)
							{
								// Each other-payment writes TipoOtroPago, Clave and Concepto
								// unconditionally.
								this.AgregaMensaje(otroPagoEntity.TipoOtroPago);
								this.AgregaMensaje(otroPagoEntity.Clave);
								this.AgregaMensaje(otroPagoEntity.Concepto);
								num = otroPagoEntity.Importe;
								this.AgregaMensaje(num.ToString(format).Replace(h.a(1650513307), string.Empty));
								bool flag238 = otroPagoEntity.SubsidioAlEmpleo != null;
								if (flag238)
								{
									num = otroPagoEntity.SubsidioAlEmpleo.SubsidioCausado;
									this.AgregaMensaje(num.ToString(format).Replace(h.a(1650513307), string.Empty));
								}
								bool flag239 = otroPagoEntity.CompensacionSaldosAFavor != null;
								if (flag239)
								{
									num = otroPagoEntity.CompensacionSaldosAFavor.SaldoAFavor;
									this.AgregaMensaje(num.ToString(format).Replace(h.a(1650513307), string.Empty));
									// Año is written as a plain number through the decimal's
									// ToString, not the money format.
									num = otroPagoEntity.CompensacionSaldosAFavor.Año;
									this.AgregaMensaje(num.ToString().Replace(h.a(1650513307), string.Empty));
									num = otroPagoEntity.CompensacionSaldosAFavor.RemanenteSalFav;
									this.AgregaMensaje(num.ToString(format).Replace(h.a(1650513307), string.Empty));
								}
							}
						}
						bool flag240 = nominaEntity.Incapacidades != null && nominaEntity.Incapacidades.Count > 0;
						if (flag240)
						{
							foreach (CFDLib.Entities.Complementos.Nomina12.IncapacidadEntity incapacidadEntity in nominaEntity.Incapacidades)
							{
								this.AgregaMensaje(incapacidadEntity.DiasIncapacidad.ToString().Replace(h.a(1650513307), string.Empty));
								this.AgregaMensaje(incapacidadEntity.TipoIncapacidad.ToString());
								num = incapacidadEntity.ImporteMonetario;
								this.AgregaMensaje(num.ToString(format).Replace(h.a(1650513307), string.Empty));
							}
						}
					}
				}
				bool flag241 = comprobante.Complemento != null && comprobante.Complemento.NotariosPublicos != null;
				if (flag241)
				{
					CFDLib.Entities.NotariosPublicosEntity.NotariosPublicosEntity notariosPublicos = comprobante.Complemento.NotariosPublicos;
					bool flag242 = !string.IsNullOrEmpty(notariosPublicos.Version);
					if (flag242)
					{
						this.AgregaMensaje(notariosPublicos.Version);
					}
					bool flag243 = notariosPublicos.DescInmuebles != null;
					if (flag243)
					{
						foreach (CFDLib.Entities.NotariosPublicosEntity.DescInmueble descInmueble in notariosPublicos.DescInmuebles)
						{
							// Unlike the other supplements, the notary property fields are passed
							// on without any null or empty check.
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
					bool flag244 = notariosPublicos.DatosOeracion != null;
					if (flag244)
					{
						this.AgregaMensaje(Convert.ToString(notariosPublicos.DatosOeracion.NumInstrumentoNotarial));
						this.AgregaMensaje(notariosPublicos.DatosOeracion.FechaInstNotarial.ToString(h.a(1650513384)));
						num = notariosPublicos.DatosOeracion.MontoOperacion;
						this.AgregaMensaje(num.ToString(format).Replace(h.a(1650513307), string.Empty));
						num = notariosPublicos.DatosOeracion.Subtotal;
						this.AgregaMensaje(num.ToString(format).Replace(h.a(1650513307), string.Empty));
						num = notariosPublicos.DatosOeracion.IVA;
						this.AgregaMensaje(num.ToString(format).Replace(h.a(1650513307), string.Empty));
					}
					bool flag245 = notariosPublicos.DatosNotario != null;
					if (flag245)
					{
						this.AgregaMensaje(notariosPublicos.DatosNotario.CURP);
						this.AgregaMensaje(Convert.ToString(notariosPublicos.DatosNotario.NumNotaria));
						this.AgregaMensaje(notariosPublicos.DatosNotario.EntidadFederativa);
						this.AgregaMensaje(notariosPublicos.DatosNotario.Adscripcion);
					}
					bool flag246 = notariosPublicos.DatosEnajenante != null;
					if (flag246)
					{
						// Seller and buyer fields are passed through unchecked, like the property
						// fields. Each Porcentaje uses the money format.
						this.AgregaMensaje(notariosPublicos.DatosEnajenante.CoproSocConyugalE);
						bool flag247 = notariosPublicos.DatosEnajenante.DatosUnEnajenante != null;
						if (flag247)
						{
							this.AgregaMensaje(notariosPublicos.DatosEnajenante.DatosUnEnajenante.Nombre);
							this.AgregaMensaje(notariosPublicos.DatosEnajenante.DatosUnEnajenante.ApellidoPaterno);
							this.AgregaMensaje(notariosPublicos.DatosEnajenante.DatosUnEnajenante.ApellidoMaterno);
							this.AgregaMensaje(notariosPublicos.DatosEnajenante.DatosUnEnajenante.RFC);
							this.AgregaMensaje(notariosPublicos.DatosEnajenante.DatosUnEnajenante.CURP);
						}
						bool flag248 = notariosPublicos.DatosEnajenante.DatosEnajenanteCopSC != null;
						if (flag248)
						{
							foreach (CFDLib.Entities.NotariosPublicosEntity.DatosEnajenanteCopSC datosEnajenanteCopSC in notariosPublicos.DatosEnajenante.DatosEnajenanteCopSC)
							{
								this.AgregaMensaje(datosEnajenanteCopSC.Nombre);
								this.AgregaMensaje(datosEnajenanteCopSC.ApellidoPaterno);
								this.AgregaMensaje(datosEnajenanteCopSC.ApellidoMaterno);
								this.AgregaMensaje(datosEnajenanteCopSC.RFC);
								this.AgregaMensaje(datosEnajenanteCopSC.CURP);
								num = datosEnajenanteCopSC.Porcentaje;
								this.AgregaMensaje(num.ToString(format).Replace(h.a(1650513307), string.Empty));
							}
						}
					}
					bool flag249 = notariosPublicos.DatosAdquiriente != null;
					if (flag249)
					{
						this.AgregaMensaje(notariosPublicos.DatosAdquiriente.CoproSocConyugalE);
						bool flag250 = notariosPublicos.DatosAdquiriente.DatosUnAdquiriente != null;
						if (flag250)
						{
							this.AgregaMensaje(notariosPublicos.DatosAdquiriente.DatosUnAdquiriente.Nombre);
							this.AgregaMensaje(notariosPublicos.DatosAdquiriente.DatosUnAdquiriente.ApellidoPaterno);
							this.AgregaMensaje(notariosPublicos.DatosAdquiriente.DatosUnAdquiriente.ApellidoMaterno);
							this.AgregaMensaje(notariosPublicos.DatosAdquiriente.DatosUnAdquiriente.RFC);
							this.AgregaMensaje(notariosPublicos.DatosAdquiriente.DatosUnAdquiriente.CURP);
						}
						bool flag251 = notariosPublicos.DatosAdquiriente.DatosAdquirientesCopSC != null;
						if (flag251)
						{
							foreach (CFDLib.Entities.NotariosPublicosEntity.DatosAdquirientesCopSC datosAdquirientesCopSC in notariosPublicos.DatosAdquiriente.DatosAdquirientesCopSC)
							{
								this.AgregaMensaje(datosAdquirientesCopSC.Nombre);
								this.AgregaMensaje(datosAdquirientesCopSC.ApellidoPaterno);
								this.AgregaMensaje(datosAdquirientesCopSC.ApellidoMaterno);
								this.AgregaMensaje(datosAdquirientesCopSC.RFC);
								this.AgregaMensaje(datosAdquirientesCopSC.CURP);
								num = datosAdquirientesCopSC.Porcentaje;
								this.AgregaMensaje(num.ToString(format).Replace(h.a(1650513307), string.Empty));
							}
						}
					}
				}
				bool flag252 = comprobante.Complemento != null && comprobante.Complemento.ServiciosParciales != null;
				if (flag252)
				{
					foreach (CFDLib.Entities.Servicios_parciales_construccion.CLS_ServiciosParcialesEntity cls_ServiciosParcialesEntity in comprobante.Complemento.ServiciosParciales)
					{
						bool flag253 = !string.IsNullOrEmpty(cls_ServiciosParcialesEntity.Version);
						if (flag253)
						{
							this.AgregaMensaje(cls_ServiciosParcialesEntity.Version);
						}
						bool flag254 = !string.IsNullOrEmpty(cls_ServiciosParcialesEntity.NumPerLicoAut);
						if (flag254)
						{
							this.AgregaMensaje(cls_ServiciosParcialesEntity.NumPerLicoAut);
						}
						// Inmueble is dereferenced without a null check, so it must be set
						// whenever a partial-services entry exists.
						bool flag255 = !string.IsNullOrEmpty(cls_ServiciosParcialesEntity.Inmueble.Calle);
						if (flag255)
						{
							this.AgregaMensaje(cls_ServiciosParcialesEntity.Inmueble.Calle);
						}
						bool flag256 = !string.IsNullOrEmpty(cls_ServiciosParcialesEntity.Inmueble.NoExterior);
						if (flag256)
						{
							this.AgregaMensaje(cls_ServiciosParcialesEntity.Inmueble.NoExterior);
						}
						bool flag257 = !string.IsNullOrEmpty(cls_ServiciosParcialesEntity.Inmueble.NoInterior);
						if (flag257)
						{
							this.AgregaMensaje(cls_ServiciosParcialesEntity.Inmueble.NoInterior);
						}
						bool flag258 = !string.IsNullOrEmpty(cls_ServiciosParcialesEntity.Inmueble.Colonia);
						if (flag258)
						{
							this.AgregaMensaje(cls_ServiciosParcialesEntity.Inmueble.Colonia);
						}
						bool flag259 = !string.IsNullOrEmpty(cls_ServiciosParcialesEntity.Inmueble.Localidad);
						if (flag259)
						{
							this.AgregaMensaje(cls_ServiciosParcialesEntity.Inmueble.Localidad);
						}
						bool flag260 = !string.IsNullOrEmpty(cls_ServiciosParcialesEntity.Inmueble.Referencia);
						if (flag260)
						{
							this.AgregaMensaje(cls_ServiciosParcialesEntity.Inmueble.Referencia);
						}
						bool flag261 = !string.IsNullOrEmpty(cls_ServiciosParcialesEntity.Inmueble.Municipio);
						if (flag261)
						{
							this.AgregaMensaje(cls_ServiciosParcialesEntity.Inmueble.Municipio);
						}
						bool flag262 = !string.IsNullOrEmpty(cls_ServiciosParcialesEntity.Inmueble.Estado);
						if (flag262)
						{
							this.AgregaMensaje(cls_ServiciosParcialesEntity.Inmueble.Estado);
						}
						bool flag263 = !string.IsNullOrEmpty(cls_ServiciosParcialesEntity.Inmueble.CodigoPostal);
						if (flag263)
						{
							this.AgregaMensaje(cls_ServiciosParcialesEntity.Inmueble.CodigoPostal);
						}
					}
				}
				bool flag264 = comprobante.Complemento != null && comprobante.Complemento.VehiculoUsado != null;
				if (flag264)
				{
					CFDLib.Entities.Complementos.VehiculoUsadoEntity vehiculoUsado = comprobante.Complemento.VehiculoUsado;
					bool flag265 = !string.IsNullOrEmpty(vehiculoUsado.Version);
					if (flag265)
					{
						this.AgregaMensaje(vehiculoUsado.Version);
					}
					// Both acquisition and sale amounts, and later Valor, are always written, zero
					// included.
					num = vehiculoUsado.MontoAdquisicion;
					this.AgregaMensaje(num.ToString(format).Replace(h.a(1650513307), string.Empty));
					num = vehiculoUsado.MontoEnajenacion;
					this.AgregaMensaje(num.ToString(format).Replace(h.a(1650513307), string.Empty));
					bool flag266 = !string.IsNullOrEmpty(vehiculoUsado.ClaveVehicular);
					if (flag266)
					{
						this.AgregaMensaje(vehiculoUsado.ClaveVehicular);
					}
					bool flag267 = !string.IsNullOrEmpty(vehiculoUsado.Marca);
					if (flag267)
					{
						this.AgregaMensaje(vehiculoUsado.Marca);
					}
					bool flag268 = !string.IsNullOrEmpty(vehiculoUsado.Tipo);
					if (flag268)
					{
						this.AgregaMensaje(vehiculoUsado.Tipo);
					}
					bool flag269 = !string.IsNullOrEmpty(vehiculoUsado.Modelo);
					if (flag269)
					{
						this.AgregaMensaje(vehiculoUsado.Modelo);
					}
					bool flag270 = !string.IsNullOrEmpty(vehiculoUsado.NumeroMotor);
					if (flag270)
					{
						this.AgregaMensaje(vehiculoUsado.NumeroMotor);
					}
					bool flag271 = !string.IsNullOrEmpty(vehiculoUsado.NumeroSerie);
					if (flag271)
					{
						this.AgregaMensaje(vehiculoUsado.NumeroSerie);
					}
					bool flag272 = !string.IsNullOrEmpty(vehiculoUsado.NIV);
					if (flag272)
					{
						this.AgregaMensaje(vehiculoUsado.NIV);
					}
					num = vehiculoUsado.Valor;
					this.AgregaMensaje(num.ToString(format).Replace(h.a(1650513307), string.Empty));
					bool flag273 = !string.IsNullOrEmpty(vehiculoUsado.AduanaNumero);
					// AduanaFecha is written only inside this block, so the customs date appears
					// only when AduanaNumero is non-empty. It is always written there, even if
					// unset.
					if (flag273)
					{
						bool flag274 = !string.IsNullOrEmpty(vehiculoUsado.AduanaNumero);
						if (flag274)
						{
							this.AgregaMensaje(vehiculoUsado.AduanaNumero);
						}
						this.AgregaMensaje(vehiculoUsado.AduanaFecha.ToString(h.a(1650513384)));
						bool flag275 = !string.IsNullOrEmpty(vehiculoUsado.Aduana);
						if (flag275)
						{
							this.AgregaMensaje(vehiculoUsado.Aduana);
						}
					}
				}
				bool flag276 = comprobante.Complemento != null && comprobante.Complemento.LeyendasFiscales != null && comprobante.Complemento.LeyendasFiscales.Leyendas != null && comprobante.Complemento.LeyendasFiscales.Leyendas.Count > 0;
				if (flag276)
				{
					// Version is trimmed before the empty check, so it must be non-null. A blank
					// version is skipped.
					bool flag277 = !string.IsNullOrEmpty(comprobante.Complemento.LeyendasFiscales.Version.Trim());
					if (flag277)
					{
						this.AgregaMensaje(comprobante.Complemento.LeyendasFiscales.Version.Trim());
					}
					foreach (CFDLib.Entities.Complementos.CLS_Leyenda cls_Leyenda in comprobante.Complemento.LeyendasFiscales.Leyendas)
					{
						// Each legend field is trimmed before the check and when written. A
						// whitespace-only value is treated as absent.
						bool flag278 = cls_Leyenda.disposicionFiscal != null && !string.IsNullOrEmpty(cls_Leyenda.disposicionFiscal.Trim());
						if (flag278)
						{
							this.AgregaMensaje(cls_Leyenda.disposicionFiscal.Trim());
						}
						bool flag279 = cls_Leyenda.norma != null && !string.IsNullOrEmpty(cls_Leyenda.norma.Trim());
						if (flag279)
						{
							this.AgregaMensaje(cls_Leyenda.norma.Trim());
						}
						bool flag280 = cls_Leyenda.textoLeyenda != null && !string.IsNullOrEmpty(cls_Leyenda.textoLeyenda.Trim());
						if (flag280)
						{
							this.AgregaMensaje(cls_Leyenda.textoLeyenda.Trim());
						}
					}
				}
				// Fields are joined with h.a(1650513201) and wrapped on both sides with
				// h.a(1650513208). With no fields at all the result is just the two wrappers
				// around an empty join.
				result = h.a(1650513208) + string.Join(h.a(1650513201), this.lista.ToArray()) + h.a(1650513208);
			}
			catch (Exception ex)
			{
				// Any failure ends the build without returning a partial string. The caller
				// receives the exception.
				throw ex;
			}
			return result;
		}
	}
}
