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
		/// <summary>
		/// Collects every missing or invalid required field of the invoice into one list and raises
		/// a single exception listing them all, so the caller sees every problem at once rather
		/// than one per call. The configuracion argument is not read here.
		/// </summary>
		public void VerificarCamposMandatorios(Comprobante comprobante, ConfiguracionEntity configuracion)
		{
			try
			{
				List<string> list = new List<string>();
				bool flag;
				if (comprobante != null)
				{
					// The string checks compare only against string.Empty, so a null field is not
					// reported as missing by these comparisons.
					flag = (comprobante.Version == string.Empty);
					if (flag)
					{
						list.Add(h.a(1650515244));
					}
					DateTime fecha = comprobante.Fecha;
					// A DateTime value always formats to some text, so this check cannot add an
					// entry for an unset date; it would need the format to produce nothing.
					string fechaTexto = fecha.ToString(h.a(1650513384));
					flag = (fechaTexto == string.Empty);
					if (flag)
					{
						list.Add(h.a(1650515226));
					}
					flag = (comprobante.Sello == string.Empty);
					if (flag)
					{
						list.Add(h.a(1650522018));
					}
					flag = (comprobante.NoCertificado == string.Empty);
					if (flag)
					{
						list.Add(h.a(1650515275));
					}
					flag = (comprobante.Certificado == string.Empty);
					if (flag)
					{
						list.Add(h.a(1650491459));
					}
					// Zero is accepted as a subtotal; only a negative value is reported.
					flag = (comprobante.SubTotal < decimal.Zero);
					if (flag)
					{
						list.Add(h.a(1650492317));
					}
					flag = (comprobante.Moneda == string.Empty);
					if (flag)
					{
						list.Add(h.a(1650512234));
					}
					flag = (comprobante.TipoDeComprobante == string.Empty);
					if (flag)
					{
						list.Add(h.a(1650492401));
					}
					flag = (comprobante.LugarExpedicion == string.Empty);
					if (flag)
					{
						list.Add(h.a(1650512132));
					}
					// This block is entered only when the related list exists, so the null half of
					// the count check inside can never be true; only an empty list reaches that
					// entry.
					bool flag2 = comprobante.CfdiRelacionados != null && comprobante.CfdiRelacionados.CfdiRelacionado != null;
					if (flag2)
					{
						flag = (comprobante.CfdiRelacionados.TipoRelacion == string.Empty);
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


					flag = (comprobante.Emisor != null);
					if (flag)
					{
						flag = (comprobante.Emisor.Rfc == string.Empty);
						if (flag)
						{
							list.Add(h.a(1650494651));
						}
						flag = (comprobante.Emisor.RegimenFiscal == string.Empty);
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
						flag = (comprobante.Receptor.Rfc == string.Empty);
						if (flag)
						{
							list.Add(h.a(1650494636));
						}
						flag = (comprobante.Receptor.UsoCFDI == string.Empty);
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
						// Conceptos is assumed to hold a non-null Concepto list; a null list here
						// throws rather than being reported.
						flag = (comprobante.Conceptos.Concepto.Count > 0);
						if (flag)
						{
							foreach (Concepto concepto in comprobante.Conceptos.Concepto)
							{
								flag = (concepto.ClaveProdServ == string.Empty);
								if (flag)
								{
									list.Add(h.a(1650494598));
								}
								flag = (concepto.Cantidad == decimal.Zero);
								if (flag)
								{
									list.Add(h.a(1650494691));
								}
								flag = (concepto.ClaveUnidad == string.Empty);
								if (flag)
								{
									list.Add(h.a(1650494667));
								}
								flag = (concepto.Descripcion == string.Empty);
								if (flag)
								{
									list.Add(h.a(1650494518));
								}
								// A zero unit value is allowed for the two document types compared
								// here, and also for any invoice whose complement carries
								// RecepcionPagos. Otherwise each zero-valued line adds its own
								// entry, so three such lines give three identical messages.
								flag = (concepto.ValorUnitario == decimal.Zero && comprobante.TipoDeComprobante != h.a(1650494481) && comprobante.TipoDeComprobante != h.a(1650491491));
								if (flag)
								{
									flag = (comprobante.Complemento == null || comprobante.Complemento.RecepcionPagos == null);
									if (flag)
									{
										list.Add(h.a(1650494473));
									}
								}
								// Same exemption as the unit value applies to a zero line amount.
								flag = (concepto.Importe == decimal.Zero && comprobante.TipoDeComprobante != h.a(1650494481) && comprobante.TipoDeComprobante != h.a(1650491491));
								if (flag)
								{
									flag = (comprobante.Complemento == null || comprobante.Complemento.RecepcionPagos == null);
									if (flag)
									{
										list.Add(h.a(1650494582));
									}
								}
								flag = (concepto.Impuestos != null);
								if (flag)
								{
									// The Traslado list is assumed non-null whenever Traslados is
									// present.
									flag = (concepto.Impuestos.Traslados != null && concepto.Impuestos.Traslados.Traslado.Count > 0);
									if (flag)
									{
										using (List<Traslado>.Enumerator enumerator2 = concepto.Impuestos.Traslados.Traslado.GetEnumerator())
										{
											while (enumerator2.MoveNext())
											{
												Traslado traslado = enumerator2.Current;
												flag = (traslado.Base == decimal.Zero);
												if (flag)
												{
													list.Add(h.a(1650494557));
												}
												flag = (traslado.Impuesto == string.Empty);
												if (flag)
												{
													list.Add(h.a(1650494529));
												}
												flag = (traslado.TipoFactor == string.Empty);
												if (flag)
												{
													list.Add(h.a(1650495401));
												}
											}
										}
									}
									// Withheld taxes on a line additionally require a non-zero
									// rate and amount, which transferred taxes on the line do not
									// check.
									flag = (concepto.Impuestos.Retenciones != null && concepto.Impuestos.Retenciones.Retencion.Count > 0);
									if (flag)
									{
										using (List<Retencion>.Enumerator enumerator3 = concepto.Impuestos.Retenciones.Retencion.GetEnumerator())
										{
											while (enumerator3.MoveNext())
											{
												Retencion retencion = enumerator3.Current;
												flag = (retencion.Base == decimal.Zero);
												if (flag)
												{
													list.Add(h.a(1650495379));
												}
												flag = (retencion.Impuesto == string.Empty);
												if (flag)
												{
													list.Add(h.a(1650495480));
												}
												flag = (retencion.TipoFactor == string.Empty);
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
								flag = (concepto.InformacionAduanera != null && concepto.InformacionAduanera.Count > 0);
								if (flag)
								{
									foreach (InformacionAduanera informacionAduanera in concepto.InformacionAduanera)
									{
										flag = (informacionAduanera.NumeroPedimento == string.Empty);
										if (flag)
										{
											list.Add(h.a(1650495263));
										}
									}
								}
								// An account object with an empty number is reported; an absent
								// account object is not required.
								flag = (concepto.CuentaPredial != null && concepto.CuentaPredial.Numero == string.Empty);
								if (flag)
								{
									list.Add(h.a(1650495337));
								}
								flag = (concepto.Parte != null && concepto.Parte.Count > 0);
								if (flag)
								{
									foreach (Parte parte in concepto.Parte)
									{
										flag = (parte.ClaveProdServ == string.Empty);
										if (flag)
										{
											list.Add(h.a(1650495316));
										}
										// Quantities below 0.000001 are treated as missing, so
										// zero and negative part quantities are both reported.
										flag = (parte.Cantidad < 0.000001);
										if (flag)
										{
											list.Add(h.a(1650495166));
										}
										flag = (parte.Descripcion == string.Empty);
										if (flag)
										{
											list.Add(h.a(1650495139));
										}
										flag = (parte.InformacionAduanera != null && parte.InformacionAduanera.Count > 0);
										if (flag)
										{
											foreach (InformacionAduanera informacionAduanera2 in parte.InformacionAduanera)
											{
												flag = (informacionAduanera2.NumeroPedimento == string.Empty);
												if (flag)
												{
													// Reuses the same message as the line-level customs
													// check, so the error text does not say whether a
													// line or one of its parts is at fault.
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
							list.Add(h.a(1650495115));
						}
					}
					else
					{
						list.Add(h.a(1650512812));
					}
					flag = (comprobante.Impuestos != null);
					if (flag)
					{
						// At invoice level only the tax code and amount of withholdings are
						// checked; base, factor type and rate are not.
						flag = (comprobante.Impuestos.Retenciones != null && comprobante.Impuestos.Retenciones.Retencion.Count > 0);
						if (flag)
						{
							foreach (Retencion retencion2 in comprobante.Impuestos.Retenciones.Retencion)
							{
								flag = (retencion2.Impuesto == string.Empty);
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
						// Transferred taxes at invoice level are checked for tax code and factor
						// type only.
						flag = (comprobante.Impuestos.Traslados != null && comprobante.Impuestos.Traslados.Traslado.Count > 0);
						if (flag)
						{
							foreach (Traslado traslado2 in comprobante.Impuestos.Traslados.Traslado)
							{
								flag = (traslado2.Impuesto == string.Empty);
								if (flag)
								{
									list.Add(h.a(1650494529));
								}
								flag = (traslado2.TipoFactor == string.Empty);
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
					// A null invoice yields one entry and skips all other checks.
					list.Add(h.a(1650513193));
				}
				flag = (list.Count > 0);
				if (flag)
				{
					// Entries are joined in the order they were found: header, issuer, receiver,
					// lines, then invoice taxes.
					throw new Exception(h.a(1650515742) + string.Join(h.a(1650515824), list.ToArray()));
				}
			}
			catch(Exception ex)
			{
				// Rethrowing with "throw ex" resets the stack trace to this method, so the point
				// inside the checks where a null reference failed is lost.
				throw ex;
			}
		}
	}
}
