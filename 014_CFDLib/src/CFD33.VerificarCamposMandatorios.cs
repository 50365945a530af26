/*
 * Checks a Comprobante for missing or invalid required fields: the header, related documents,
 * issuer, receiver, each concept with its taxes, customs entries, property account and parts, and
 * the document-level taxes. Each problem adds one message to a local list instead of stopping at
 * the first, so one call reports every gap at once. If the list ends up non-empty, a single
 * exception carries all messages joined together; otherwise the method returns and only reads the
 * comprobante, never changing it.
 */
using CFDLib.Entities;
using CFDLib.Entities.Cfd33;
using CFDLib.Reportes;
using Ionic.Zlib;
using System;
using System.CodeDom.Compiler;
using System.Collections.Generic;
using System.Diagnostics.CodeAnalysis;
using System.Security.Cryptography.X509Certificates;
using System.Xml.Schema;
using System.Xml.Serialization;

namespace CFDLib
{
	public partial class CFD33
	{
		public void VerificarCamposMandatorios(Comprobante comprobante, ConfiguracionEntity configuracion)
		{
			try
			{
				// Collects every message; the same text can appear more than once, for example two
				// concepts both lacking ClaveProdServ add two identical entries.
				List<string> list = new List<string>();
				bool flag;
				// A null comprobante skips every field check and yields just one message before
				// the throw below.
				if (comprobante != null)
				{
					// The string checks treat a null field the same as an empty one, so both are
					// reported as missing by these comparisons.
					flag = string.IsNullOrEmpty(comprobante.Version);
					if (flag)
					{
						list.Add(h.a(1650515244));
					}
					DateTime fecha = comprobante.Fecha;
					// A DateTime value always formats to some text, so an unset date is also
					// detected by its default day; GeneraFacturaEx has already given a midnight
					// date the current time.
					string fechaTexto = fecha.ToString(h.a(1650513384));
					flag = (fechaTexto == string.Empty || fecha.Date == default(DateTime));
					if (flag)
					{
						list.Add(h.a(1650515226));
					}
					// Sello is still null here, before the seal is made, so only an empty one is
					// reported.
					flag = (comprobante.Sello == string.Empty);
					if (flag)
					{
						list.Add(h.a(1650522018));
					}
					flag = string.IsNullOrEmpty(comprobante.NoCertificado);
					if (flag)
					{
						list.Add(h.a(1650515275));
					}
					flag = string.IsNullOrEmpty(comprobante.Certificado);
					if (flag)
					{
						list.Add(h.a(1650491459));
					}
					// Only a negative SubTotal is reported, so a subtotal of exactly zero passes.
					flag = (comprobante.SubTotal < decimal.Zero);
					if (flag)
					{
						list.Add(h.a(1650492317));
					}
					flag = string.IsNullOrEmpty(comprobante.Moneda);
					if (flag)
					{
						list.Add(h.a(1650512234));
					}
					flag = string.IsNullOrEmpty(comprobante.TipoDeComprobante);
					if (flag)
					{
						list.Add(h.a(1650492401));
					}
					flag = string.IsNullOrEmpty(comprobante.LugarExpedicion);
					if (flag)
					{
						list.Add(h.a(1650512132));
					}
					// These checks run only when both the container and its list exist, so
					// TipoRelacion is never checked when the list is absent, but an empty list is
					// still reported below.
					if (comprobante.CfdiRelacionados != null && comprobante.CfdiRelacionados.CfdiRelacionado != null)
					{
						flag = string.IsNullOrEmpty(comprobante.CfdiRelacionados.TipoRelacion);
						if (flag)
						{
							list.Add(h.a(1650494720));
						}
						flag = (comprobante.CfdiRelacionados.CfdiRelacionado == null || comprobante.CfdiRelacionados.CfdiRelacionado.Count <= 0);
						if (flag)
						{
							list.Add(h.a(1650494820));
						}

					}


					// A missing Emisor produces one message in place of its field checks; the
					// Receptor below follows the same pattern.
					flag = (comprobante.Emisor != null);
					if (flag)
					{
						flag = string.IsNullOrEmpty(comprobante.Emisor.Rfc);
						if (flag)
						{
							list.Add(h.a(1650494651));
						}
						flag = string.IsNullOrEmpty(comprobante.Emisor.RegimenFiscal);
						if (flag)
						{

							list.Add(h.a(1650515009));

						}
					}
					else
					{
						list.Add(h.a(1650512200));
					}
					flag = (comprobante.Receptor != null);
					if (flag)
					{
						flag = string.IsNullOrEmpty(comprobante.Receptor.Rfc);
						if (flag)
						{
							list.Add(h.a(1650494636));
						}
						flag = string.IsNullOrEmpty(comprobante.Receptor.UsoCFDI);
						if (flag)
						{
							list.Add(h.a(1650494623));
						}
					}
					else
					{
						list.Add(h.a(1650511949));
					}
					flag = (comprobante.Conceptos != null);
					if (flag)
					{
						// Zero concepts is reported once as a whole, and no per-concept check
						// runs.
						flag = (comprobante.Conceptos.Concepto.Count > 0);
						if (flag)
						{
							foreach (Concepto concepto in comprobante.Conceptos.Concepto)
							{
								flag = string.IsNullOrEmpty(concepto.ClaveProdServ);
								if (flag)
								{
									list.Add(h.a(1650494598));
								}
								// Only an exact zero quantity is reported here; a negative
								// Cantidad passes this check.
								flag = (concepto.Cantidad == decimal.Zero);
								if (flag)
								{
									list.Add(h.a(1650494691));
								}
								flag = string.IsNullOrEmpty(concepto.ClaveUnidad);
								if (flag)
								{
									list.Add(h.a(1650494667));
								}
								flag = string.IsNullOrEmpty(concepto.Descripcion);
								if (flag)
								{
									list.Add(h.a(1650494518));
								}
								// A zero unit value is an error only when the comprobante type
								// differs from both listed values and no RecepcionPagos complement
								// is present. With either of those types, or with payments
								// attached, zero is accepted. Importe below uses the same
								// exemptions.
								flag = (concepto.ValorUnitario == decimal.Zero && comprobante.TipoDeComprobante != h.a(1650494481) && comprobante.TipoDeComprobante != h.a(1650491491));
								if (flag)
								{
									flag = (comprobante.Complemento == null || comprobante.Complemento.RecepcionPagos == null);
									if (flag)
									{
										list.Add(h.a(1650494473));
									}
								}
								flag = (concepto.Importe == decimal.Zero && comprobante.TipoDeComprobante != h.a(1650494481) && comprobante.TipoDeComprobante != h.a(1650491491));
								if (flag)
								{
									flag = (comprobante.Complemento == null || comprobante.Complemento.RecepcionPagos == null);
									if (flag)
									{
										list.Add(h.a(1650494582));
									}
								}
								// Concept-level transfers check Base, Impuesto and TipoFactor.
								// Withholdings also require a non-zero TasaOCuota and Importe.
								flag = (concepto.Impuestos != null);
								if (flag)
								{
									flag = (concepto.Impuestos.Traslados != null && concepto.Impuestos.Traslados.Traslado.Count > 0);
									if (flag)
									{
										using (List<Traslado>.Enumerator trasladosEnumerator = concepto.Impuestos.Traslados.Traslado.GetEnumerator())
										{
											while (trasladosEnumerator.MoveNext())
											{
												Traslado traslado = trasladosEnumerator.Current;
												// Any transfer with a zero Base adds its own
												// message, so three such transfers add three
												// entries.
												flag = (traslado.Base == decimal.Zero);
												if (flag)
												{
													list.Add(h.a(1650494557));
												}
												flag = string.IsNullOrEmpty(traslado.Impuesto);
												if (flag)
												{
													list.Add(h.a(1650494529));
												}
												flag = string.IsNullOrEmpty(traslado.TipoFactor);
												if (flag)
												{
													list.Add(h.a(1650495401));
												}
											}
										}
									}
									flag = (concepto.Impuestos.Retenciones != null && concepto.Impuestos.Retenciones.Retencion.Count > 0);
									if (flag)
									{
										using (List<Retencion>.Enumerator retencionesEnumerator = concepto.Impuestos.Retenciones.Retencion.GetEnumerator())
										{
											while (retencionesEnumerator.MoveNext())
											{
												Retencion retencion = retencionesEnumerator.Current;
												flag = (retencion.Base == decimal.Zero);
												if (flag)
												{
													list.Add(h.a(1650495379));
												}
												flag = string.IsNullOrEmpty(retencion.Impuesto);
												if (flag)
												{
													list.Add(h.a(1650495480));
												}
												flag = string.IsNullOrEmpty(retencion.TipoFactor);
												if (flag)
												{
													list.Add(h.a(1650495457));
												}
												flag = (retencion.TasaOCuota == decimal.Zero);
												if (flag)
												{
													list.Add(h.a(1650495436));
												}
												flag = (retencion.Importe == decimal.Zero);
												if (flag)
												{
													list.Add(h.a(1650495287));
												}
											}
										}
									}
								}
								// The same customs message key is used for customs entries under
								// concepts and under parts, so the text does not say where the
								// empty NumeroPedimento was found.
								flag = (concepto.InformacionAduanera != null && concepto.InformacionAduanera.Count > 0);
								if (flag)
								{
									foreach (InformacionAduanera informacionAduanera in concepto.InformacionAduanera)
									{
										flag = string.IsNullOrEmpty(informacionAduanera.NumeroPedimento);
										if (flag)
										{
											list.Add(h.a(1650495263));
										}
									}
								}
								// The property account is optional; it is reported only when
								// present with an empty Numero.
								flag = (concepto.CuentaPredial != null && string.IsNullOrEmpty(concepto.CuentaPredial.Numero));
								if (flag)
								{
									list.Add(h.a(1650495337));
								}
								flag = (concepto.Parte != null && concepto.Parte.Count > 0);
								if (flag)
								{
									foreach (Parte parte in concepto.Parte)
									{
										flag = string.IsNullOrEmpty(parte.ClaveProdServ);
										if (flag)
										{
											list.Add(h.a(1650495316));
										}
										// Any part quantity under 0.000001 is reported, which
										// covers zero and negatives and also very small positive
										// amounts such as 0.0000005.
										flag = (parte.Cantidad < 0.000001);
										if (flag)
										{
											list.Add(h.a(1650495166));
										}
										flag = string.IsNullOrEmpty(parte.Descripcion);
										if (flag)
										{
											list.Add(h.a(1650495139));
										}
										flag = (parte.InformacionAduanera != null && parte.InformacionAduanera.Count > 0);
										if (flag)
										{
											foreach (InformacionAduanera informacionAduanera2 in parte.InformacionAduanera)
											{
												flag = string.IsNullOrEmpty(informacionAduanera2.NumeroPedimento);
												if (flag)
												{
													list.Add(h.a(1650495263));
												}
											}
										}
									}
								}
							}

						}
						else
						{
							// Reached when Conceptos exists but its list has no items.
							list.Add(h.a(1650495115));
						}
					}
					else
					{
						list.Add(h.a(1650512812));
					}
					// Document-level taxes are checked more loosely than concept-level ones:
					// withholdings only for Impuesto and Importe, and transfers only for Impuesto
					// and TipoFactor. Base and rate are not checked here. The message keys are
					// reused from the concept checks, so the text does not say which level failed.
					flag = (comprobante.Impuestos != null);
					if (flag)
					{
						// Each level of the chain is tested for null before Count is read, so a
						// missing Retenciones or Traslados block is simply skipped rather than
						// reported.
						flag = (comprobante.Impuestos.Retenciones != null && comprobante.Impuestos.Retenciones.Retencion != null && comprobante.Impuestos.Retenciones.Retencion.Count > 0);
						if (flag)
						{
							foreach (Retencion retencion2 in comprobante.Impuestos.Retenciones.Retencion)
							{
								flag = string.IsNullOrEmpty(retencion2.Impuesto);
								if (flag)
								{
									list.Add(h.a(1650495480));
								}
								flag = (retencion2.Importe == decimal.Zero);
								if (flag)
								{
									list.Add(h.a(1650495287));
								}
							}
						}
						flag = (comprobante.Impuestos.Traslados != null && comprobante.Impuestos.Traslados.Traslado != null && comprobante.Impuestos.Traslados.Traslado.Count > 0);
						if (flag)
						{
							foreach (Traslado traslado2 in comprobante.Impuestos.Traslados.Traslado)
							{
								flag = string.IsNullOrEmpty(traslado2.Impuesto);
								if (flag)
								{
									list.Add(h.a(1650494529));
								}
								flag = string.IsNullOrEmpty(traslado2.TipoFactor);
								if (flag)
								{
									list.Add(h.a(1650495401));
								}
							}
						}
					}
				}
				else
				{
					list.Add(h.a(1650513193));
				}
				// An empty list means every check passed, and the method returns normally.
				flag = (list.Count > 0);
				if (flag)
				{
					// The message is a fixed prefix followed by all collected messages joined with
					// a separator, in the order the checks ran: header, relations, issuer,
					// receiver, concepts, then document taxes.
					throw new Exception(h.a(1650515742) + string.Join(h.a(1650515824), list.ToArray()));
				}
			}
			catch(Exception ex)
			{
				throw ex;
			}
		}
	}
}
