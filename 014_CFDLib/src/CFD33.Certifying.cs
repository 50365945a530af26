/*
 * Cleans text fields of an invoice model and sends an invoice XML to one of several external
 * stamping services, storing the stamped XML and its parsed stamp back on the CfdEntity. Each
 * CertifyInvoiceWith method follows the same sequence. In production it first asks PuedeTimbrar
 * and returns null when refused. It then rewrites the schemaLocation attribute, calls the
 * service's test or production client and parses the stamp with FacturaHandler. Last, in
 * production and when the configuration flag is set, it calls RegistraCFDI with a provider label.
 * The cfd argument is changed in place and also returned.
 */
using CFDLib;
using CFDLib.Bussines;
using CFDLib.CFDIEdicom;
using CFDLib.CFDIKonesh;
using CFDLib.Entities;
using CFDLib.Entities.Cfd33;
using cte_tim5;
using LORVAVEX.EVRERA.BusinessLayer;
using System;
using System.Diagnostics;
using System.IO;
using System.Net;
using System.Net.Security;
using System.Text;

namespace CFDLib
{
	public partial class CFD33
	{
		/// <summary>
		/// Walks the comprobante tree and replaces each listed string with its LimpiaTexto result,
		/// then returns the same instance it was given. A null comprobante is returned as null.
		/// Emisor, CfdiRelacionados, Conceptos and each concepto's Parte list are null-checked
		/// before use, but Receptor is not, so the caller must supply a comprobante that has a
		/// Receptor.
		/// </summary>
		public Comprobante VerificaCaracteresEspeciales(Comprobante Comprobante, ConfiguracionEntity configuracion)
		{
			if (Comprobante != null)
			{
				// Version, NoCertificado and Certificado are passed without a null check;
				// LimpiaTexto hands back a null or empty value unchanged.
				Comprobante.Version = this.LimpiaTexto(Comprobante.Version);
				if (Comprobante.Serie != null)
				{
					Comprobante.Serie = this.LimpiaTexto(Comprobante.Serie);
				}
				if (Comprobante.Folio != null)
				{
					Comprobante.Folio = this.LimpiaTexto(Comprobante.Folio);
				}
				Comprobante.NoCertificado = this.LimpiaTexto(Comprobante.NoCertificado);
				Comprobante.Certificado = this.LimpiaTexto(Comprobante.Certificado);
				if (Comprobante.CondicionesDePago != null)
				{
					Comprobante.CondicionesDePago = this.LimpiaTexto(Comprobante.CondicionesDePago);
				}
				if (Comprobante.Confirmacion != null)
				{
					Comprobante.Confirmacion = this.LimpiaTexto(Comprobante.Confirmacion);
				}
				// The Count > 0 guards only skip the loop; an empty list is left as it is.
				if (Comprobante.CfdiRelacionados != null)
				{
					if (Comprobante.CfdiRelacionados.CfdiRelacionado != null)
					{
						if (Comprobante.CfdiRelacionados.CfdiRelacionado.Count > 0)
						{
							foreach (CfdiRelacionado relacionado in Comprobante.CfdiRelacionados.CfdiRelacionado)
							{
								relacionado.UUID = this.LimpiaTexto(relacionado.UUID);
							}
						}
					}
				}
				if (Comprobante.Emisor != null)
				{
					Comprobante.Emisor.Rfc = this.LimpiaTexto(Comprobante.Emisor.Rfc);
					if (Comprobante.Emisor.Nombre != null)
					{
						Comprobante.Emisor.Nombre = this.LimpiaTexto(Comprobante.Emisor.Nombre);
					}
					Comprobante.Emisor.RegimenFiscal = this.LimpiaTexto(Comprobante.Emisor.RegimenFiscal);
				}
				// Receptor is dereferenced here directly, so a missing Receptor raises
				// NullReferenceException inside this method.
				Comprobante.Receptor.Rfc = this.LimpiaTexto(Comprobante.Receptor.Rfc);
				if (Comprobante.Receptor.Nombre != null)
				{
					Comprobante.Receptor.Nombre = this.LimpiaTexto(Comprobante.Receptor.Nombre);
				}
				if (Comprobante.Receptor.NumRegIdTrib != null)
				{
					Comprobante.Receptor.NumRegIdTrib = this.LimpiaTexto(Comprobante.Receptor.NumRegIdTrib);
				}
				if (Comprobante.Conceptos != null)
				{
					if (Comprobante.Conceptos.Concepto != null)
					{
						if (Comprobante.Conceptos.Concepto.Count > 0)
						{
							foreach (Concepto concepto in Comprobante.Conceptos.Concepto)
							{
								if (concepto.NoIdentificacion != null)
								{
									concepto.NoIdentificacion = this.LimpiaTexto(concepto.NoIdentificacion);
								}
								if (concepto.Unidad != null)
								{
									concepto.Unidad = this.LimpiaTexto(concepto.Unidad);
								}
								concepto.Descripcion = this.LimpiaTexto(concepto.Descripcion);
								if (concepto.InformacionAduanera != null)
								{
									if (concepto.InformacionAduanera.Count > 0)
									{
										foreach (InformacionAduanera informacion in concepto.InformacionAduanera)
										{
											informacion.NumeroPedimento = informacion.NumeroPedimento;
										}
									}
								}
								if (concepto.CuentaPredial != null)
								{
									concepto.CuentaPredial.Numero = this.LimpiaTexto(concepto.CuentaPredial.Numero);
								}
								if (concepto.Parte != null)
								{
									if (concepto.Parte.Count > 0)
									{
										foreach (Parte parte in concepto.Parte)
										{
											if (parte.NoIdentificacion != null)
											{
												parte.NoIdentificacion = this.LimpiaTexto(parte.NoIdentificacion);
											}
											if (parte.Unidad != null)
											{
												parte.Unidad = this.LimpiaTexto(parte.Unidad);
											}
											if (parte.Descripcion != null)
											{
												parte.Descripcion = this.LimpiaTexto(parte.Descripcion);
											}
											if (parte.InformacionAduanera != null)
											{
												if (parte.InformacionAduanera.Count > 0)
												{
													foreach (InformacionAduanera informacionParte in parte.InformacionAduanera)
													{
														informacionParte.NumeroPedimento = informacionParte.NumeroPedimento;
													}
												}
											}
										}
									}
								}
							}
						}
					}
				}
			}
			return Comprobante;
		}

		/// <summary>
		/// Appends a message to the shared lista. Null or empty messages are skipped, but a
		/// whitespace-only message passes the check and is stored as an empty string after Trim.
		/// </summary>
		private void AgregaMensaje(string mensaje)
		{
			if (!string.IsNullOrEmpty(mensaje))
			{
				this.lista.Add(mensaje.Trim());
			}
		}

		/// <summary>
		/// Normalizes a string for the XML: one specific character is removed, control characters
		/// become spaces, the ends are trimmed and inner runs of spaces shrink to one. Example: "
		/// A\t\tB\r\n" becomes "  A  B  " after the replacements, "A  B" after Trim and "A B" after
		/// the loop. Null or empty input is returned as given.
		/// </summary>
		private string LimpiaTexto(string texto)
		{
			if (!string.IsNullOrEmpty(texto))
			{
				texto = texto.Replace("Û", string.Empty);
				texto = texto.Replace('\t', ' ');
				texto = texto.Replace('\v', ' ');
				texto = texto.Replace('\n', ' ');
				texto = texto.Replace('\r', ' ');
				texto = texto.Replace('\f', ' ');
				texto = texto.Replace('\0', ' ');
				// Trim runs before the collapse loop, so leading and trailing runs are removed
				// outright rather than reduced to one space.
				texto = texto.Trim();
				// Each pass replaces pairs of spaces, so a run of four becomes two and then one;
				// the loop ends once no pair remains.
				while (texto.Contains("  "))
				{
					texto = texto.Replace("  ", " ");
				}
			}
			return texto;
		}


		/// <summary>
		/// Stamps through a SOAP client that takes and returns bytes, with files on disk as the
		/// exchange format. The XML is compressed to a file, read back as bytes and sent. The
		/// response bytes are written to a file and decompressed, and the result is read back as
		/// the new CFDXML. UserName and Password go to the service call.
		/// </summary>
		public CfdEntity CertifyInvoiceWithEdicom(Comprobante Comprobante, CfdEntity cfd, ConfiguracionEntity Configuration, string UserName, string Password, bool EnProduccion, int IdLicencia, int IdProyecto)
		{
			try
			{
				FacturaHandler facturaHandler = new FacturaHandler();
				// Cancelled comprobantes skip the PuedeTimbrar gate even in production; outside
				// production the gate is never consulted.
				if (EnProduccion)
				{
					if (!Comprobante.IsCancelled)
					{
						if (!this.PuedeTimbrar(Comprobante, Configuration.SendToMinetra))
						{
							return null;
						}
					}
				}
				string directorio = string.Empty;
				// File names come from the emitter RFC plus serie and folio; for RFC "XYZ", serie
				// "A" and folio "15" this gives "XYZ_A15.xml" and "XYZ_A15_timbre.xml".
				string nombreXml = string.Format("{0}_{1}{2}.xml", Comprobante.Emisor.Rfc, cfd.Serie, cfd.Folio);
				string nombreTimbre = string.Format("{0}_{1}{2}_timbre.xml", Comprobante.Emisor.Rfc, cfd.Serie, cfd.Folio);
				// With directorio empty the paths become "\XYZ_A15.xml" style paths rooted at the
				// current drive, while the .tmp names carry no folder and resolve against the
				// working directory.
				string rutaXml = string.Format("{0}\\{1}", directorio, nombreXml);
				string rutaTemporalXml = string.Format("{0}.tmp", nombreXml);
				string rutaTimbre = string.Format("{0}\\{1}", directorio, nombreTimbre);
				string rutaTemporalTimbre = string.Format("{0}.tmp", nombreTimbre);
				// String.Replace changes every occurrence, prepending a fixed provider namespace,
				// its schema location and the CFD 3 namespace to the attribute value. XML without
				// this attribute passes through unchanged.
				cfd.CFDXML = cfd.CFDXML.Replace("xsi:schemaLocation=\"", "xsi:schemaLocation=\"http://schemas.edicomgroup.com/cfdi http://cfd.edicomgroup.com/cfdi_v32.xsd http://www.sat.gob.mx/cfd/3 ").Trim();
				// CompressCFDI throws when compression fails, so no request is made.
				try
				{
				// When CompressCFDI returns false no request is sent, and the stamp below is
				// parsed from the unstamped XML.
				if (this.CompressCFDI(rutaTemporalXml, cfd.CFDXML.Trim(), rutaXml))
				{
					byte[] contenido = this.GetFileAsByteArray(rutaXml);
					CFDiService servicio = new CFDiService();
					try
					{
						byte[] respuesta;
						if (EnProduccion)
						{
							if (Configuration.IsProxy)
							{
								NetworkCredential networkCredential = new NetworkCredential(Configuration.ProxyUser, Configuration.ProxyPassword);
								// ProxyPort is converted to a 32-bit integer, so any valid port can be
								// configured.
								WebProxy webProxy = new WebProxy(Configuration.ProxyServer, (int)Convert.ToInt32(Configuration.ProxyPort));
								webProxy.Credentials = networkCredential;
								servicio.Proxy = webProxy;
							}
							// getCfdi and getCfdiTest take the same arguments; only the
							// EnProduccion flag selects between them, and the proxy setup is
							// identical in both branches.
							respuesta = servicio.getCfdi(UserName, Password, contenido);
						}
						else
						{
							if (Configuration.IsProxy)
							{
								NetworkCredential credencialPrueba = new NetworkCredential(Configuration.ProxyUser, Configuration.ProxyPassword);
								WebProxy proxyPrueba = new WebProxy(Configuration.ProxyServer, (int)Convert.ToInt32(Configuration.ProxyPort));
								proxyPrueba.Credentials = credencialPrueba;
								servicio.Proxy = proxyPrueba;
							}
							respuesta = servicio.getCfdiTest(UserName, Password, contenido);
						}
						// The response is treated as compressed content: it is saved to rutaTimbre
						// and then expanded by DecompressCFDI.
						this.WriteFile(rutaTimbre, respuesta);
						// The returned path replaces the precomputed temporary name, so the
						// cleanup below deletes the file that DecompressCFDI reports.
						rutaTemporalTimbre = this.DecompressCFDI(rutaTimbre);
						cfd.CFDXML = this.ReadTextFile(rutaTemporalTimbre);
					}
					finally
					{
						((IDisposable)servicio).Dispose();
					}
				}
				// This runs inside the outer try, so the temporary files are removed whether
				// parsing succeeds or throws.
				cfd.TimbreFiscalDigital = facturaHandler.GetTimbreFiscalDigital(cfd.CFDXML);
				}
				finally
				{
				// Cleanup failures are only written to the console and never stop the stamped
				// result from being returned; the files are deleted also when a step above failed.
				try
				{
					// Each file is checked before deletion; an exception from any delete stops the
					// remaining deletes and is only written to the console.
					if (File.Exists(rutaXml))
					{
						File.Delete(rutaXml);
					}
					if (File.Exists(rutaTemporalXml))
					{
						File.Delete(rutaTemporalXml);
					}
					if (File.Exists(rutaTimbre))
					{
						File.Delete(rutaTimbre);
					}
					if (File.Exists(rutaTemporalTimbre))
					{
						File.Delete(rutaTemporalTimbre);
					}
				}
				catch (Exception ex)
				{
					Console.WriteLine(ex.Message);
				}
				}
				// Registration happens only after a successful production stamp, and only when
				// SendToMinetra is set. The provider name is passed as a label.
				if (EnProduccion)
				{
					if (Configuration.SendToMinetra)
					{
						this.RegistraCFDI(Comprobante, cfd, IdLicencia, IdProyecto, "EDICOM");
					}
				}
			}
			catch (Exception exception)
			{
				throw exception;
			}
			return cfd;
		}


		/// <summary>
		/// Sends the XML string to a string-based stamping client, using the test or production
		/// client type according to EnProduccion. The token, user, password and account come from
		/// the configuration; the UserName and Password arguments are not passed to either client.
		/// </summary>
		public CfdEntity CertifyInvoiceWithKonesh(Comprobante Comprobante, CfdEntity cfd, ConfiguracionEntity Configuration, string UserName, string Password, bool EnProduccion, int IdLicencia, int IdProyecto)
		{
			try
			{
				FacturaHandler facturaHandler = new FacturaHandler();
				if (EnProduccion)
				{
					// Unlike the byte-based path, this gate applies to cancelled comprobantes too.
					if (!this.PuedeTimbrar(Comprobante, Configuration.SendToMinetra))
					{
						return null;
					}
				}
				cfd.CFDXML = cfd.CFDXML.Replace("xsi:schemaLocation=\"", "xsi:schemaLocation=\"http://schemas.edicomgroup.com/cfdi http://cfd.edicomgroup.com/cfdi_v32.xsd http://www.sat.gob.mx/cfd/3 ").Trim();
				if (!EnProduccion)
				{
					TimbradorIntegradores timbradorPrueba = new TimbradorIntegradores();
					try
					{
						if (!EnProduccion)
						{
							// The client returns the stamped XML, or other text on failure, which
							// replaces CFDXML either way; the UUID check below separates the two
							// cases.
							cfd.CFDXML = timbradorPrueba.get(cfd.CFDXML, Configuration.Konesh_token, Configuration.Konesh_usuario, Configuration.Konesh_password, Configuration.Konesh_cuenta);
						}
					}
					finally
					{
						((IDisposable)timbradorPrueba).Dispose();
					}
				}
				if (EnProduccion)
				{
					CFDLib.CFDIKoneshProductivo.TimbradorIntegradores timbradorProductivo = new CFDLib.CFDIKoneshProductivo.TimbradorIntegradores();
					try
					{
						if (EnProduccion)
						{
							cfd.CFDXML = timbradorProductivo.get(cfd.CFDXML, Configuration.Konesh_token, Configuration.Konesh_usuario, Configuration.Konesh_password, Configuration.Konesh_cuenta);
						}
					}
					finally
					{
						((IDisposable)timbradorProductivo).Dispose();
					}
				}
				// When no UUID is found the whole returned XML becomes the exception message, so
				// the service's reply reaches the caller as the error text.
				cfd.TimbreFiscalDigital = facturaHandler.GetTimbreFiscalDigital(cfd.CFDXML);
				if (string.IsNullOrEmpty(cfd.TimbreFiscalDigital.UUID))
				{
					throw new Exception(cfd.CFDXML);
				}
				if (EnProduccion)
				{
					if (Configuration.SendToMinetra)
					{
						this.RegistraCFDI(Comprobante, cfd, IdLicencia, IdProyecto, "KONESH");
					}
				}
			}
			catch (Exception ex)
			{
				throw ex;
			}
			return cfd;
		}


		/// <summary>
		/// Stamps through helper methods of this class: a token is built for the emitter RFC and a
		/// random transaction number, then CreateTimbre returns the stamped XML. The same
		/// transaction number and integrator id go to both calls.
		/// </summary>
		public CfdEntity CertifyInvoiceWithEcodex(Comprobante Comprobante, CfdEntity cfd, ConfiguracionEntity Configuration, string UserName, string Password, bool EnProduccion, int IdLicencia, int IdProyecto)
		{
			try
			{
				// Random.Next yields a non-negative int, which is widened to long.
				long transactionID = new Random().Next();
				// The token is created before the production gate, so it is built even when
				// PuedeTimbrar then refuses.
				string token = CreateToken(Comprobante.Emisor.Rfc, transactionID, Configuration.IdIntegrator, string.Empty, EnProduccion);
				FacturaHandler facturaHandler = new FacturaHandler();
				if (EnProduccion)
				{
					if (!this.PuedeTimbrar(Comprobante, Configuration.SendToMinetra))
					{
						return null;
					}
				}
				cfd.CFDXML = cfd.CFDXML.Replace("xsi:schemaLocation=\"", "xsi:schemaLocation=\"http://schemas.edicomgroup.com/cfdi http://cfd.edicomgroup.com/cfdi_v32.xsd http://www.sat.gob.mx/cfd/3 ").Trim();
				// No UUID check follows here; whatever CreateTimbre returns is parsed as it
				// stands.
				cfd.CFDXML = CreateTimbre(Comprobante.Emisor.Rfc, cfd.CFDXML, transactionID, Configuration.IdIntegrator, token, EnProduccion);
				cfd.TimbreFiscalDigital = facturaHandler.GetTimbreFiscalDigital(cfd.CFDXML);
				if (EnProduccion)
				{
					if (Configuration.SendToMinetra)
					{
						this.RegistraCFDI(Comprobante, cfd, IdLicencia, IdProyecto, "eCODEX");
					}
				}
			}
			catch (Exception ex)
			{
				throw ex;
			}
			return cfd;
		}


		/// <summary>
		/// Stamps through a WCF client built from the named endpoint configuration, with separate
		/// client types for test and production. The XML goes in a ComprobanteXML wrapper passed by
		/// ref, and the wrapper's DatosXML afterwards becomes the new CFDXML.
		/// </summary>
		public CfdEntity CertifyInvoiceWithEcodexEx(Comprobante Comprobante, CfdEntity cfd, ConfiguracionEntity Configuration, string UserName, string Password, bool EnProduccion, int IdLicencia, int IdProyecto)
		{
			try
			{
				long transaccion = new Random().Next();
				FacturaHandler facturaHandler = new FacturaHandler();
				if (EnProduccion)
				{
					if (!this.PuedeTimbrar(Comprobante, Configuration.SendToMinetra))
					{
						return null;
					}
				}
				cfd.CFDXML = cfd.CFDXML.Replace("xsi:schemaLocation=\"", "xsi:schemaLocation=\"http://schemas.edicomgroup.com/cfdi http://cfd.edicomgroup.com/cfdi_v32.xsd http://www.sat.gob.mx/cfd/3 ").Trim();
				// Event-log entries are written before and after the call, so a stamping attempt
				// can be traced by folio. A missing folio is logged as empty.
				object[] args = new object[]
				{
					Comprobante.Folio,
					DateTime.Now.ToString("dd/MM/yyyy"),
					DateTime.Now.ToString("hh:mm"),
					"CERTIFICADOR eCODEX"
				};
				// The "hh:mm" format is a 12-hour clock with no AM/PM marker, so 15:05 is logged
				// as "03:05".
				CLS_EventLog.WriteToEventLog(string.Format("Comprobante noFolio:{0}, Fecha:{1}, Hora:{2} Metodo:{3}", args), "INFORMATION", EventLogEntryType.Information, "CertifyInvoiceWithEcodexEx");
				if (EnProduccion)
				{
					string endpointConfigurationName = "BasicHttpEndpointTimbrado";
					// Production uses a fixed Base64-encoded key, while the test branch encodes
					// the emitter RFC instead.
					string llave = EncodeTo64("M7XcOTPI/sKWv9uY608z6XNc23QiTpFrU0VKRxJ1ZBvbK/JYqU/UqozvZ9n14CrA/LSu3wlOlM81PQ9H7vX0IR4GtaiQ+dQTFyN730RvSUrMXem4XY0iocrURV0nmngn");
					CFDLib.Ecodex.Real.Timbrado.TimbradoClient timbradoClient = new CFDLib.Ecodex.Real.Timbrado.TimbradoClient(endpointConfigurationName);
					try
					{
						CFDLib.Ecodex.Real.Timbrado.ComprobanteXML comprobanteXML = new CFDLib.Ecodex.Real.Timbrado.ComprobanteXML();
						comprobanteXML.DatosXML = cfd.CFDXML;
						// transaccion is passed by ref, so the service can change the number it
						// was given.
						timbradoClient.TimbraXML(llave, ref comprobanteXML, Comprobante.Emisor.Rfc, ref transaccion);
						cfd.CFDXML = comprobanteXML.DatosXML;
					}
					finally
					{
						((IDisposable)timbradoClient).Dispose();
					}
				}
				else
				{
					string endpointPrueba = "BasicHttpEndpointTimbrado";
					string llave = EncodeTo64(Comprobante.Emisor.Rfc);
					CFDLib.Ecodex.Test.Timbrado.TimbradoClient clientePrueba = new CFDLib.Ecodex.Test.Timbrado.TimbradoClient(endpointPrueba);
					try
					{
						CFDLib.Ecodex.Test.Timbrado.ComprobanteXML comprobantePrueba = new CFDLib.Ecodex.Test.Timbrado.ComprobanteXML();
						comprobantePrueba.DatosXML = cfd.CFDXML;
						clientePrueba.TimbraXML(llave, ref comprobantePrueba, Comprobante.Emisor.Rfc, ref transaccion);
						cfd.CFDXML = comprobantePrueba.DatosXML;
					}
					finally
					{
						((IDisposable)clientePrueba).Dispose();
					}
				}
				object[] argumentosTimbrado = new object[]
				{
					Comprobante.Folio,
					DateTime.Now.ToString("dd/MM/yyyy"),
					DateTime.Now.ToString("hh:mm"),
					"CERTIFICADOR eCODEX"
				};
				// This entry is only reached when TimbraXML returned without throwing; a thrown
				// call skips it and the registration step.
				CLS_EventLog.WriteToEventLog(string.Format("TIMBRADO KO Comprobante noFolio:{0}, Fecha:{1}, Hora:{2} Metodo:{3}", argumentosTimbrado), "INFORMATION", EventLogEntryType.Information, "CertifyInvoiceWithEcodexEx");
				cfd.TimbreFiscalDigital = facturaHandler.GetTimbreFiscalDigital(cfd.CFDXML);
				if (EnProduccion)
				{
					if (Configuration.SendToMinetra)
					{
						this.RegistraCFDI(Comprobante, cfd, IdLicencia, IdProyecto, "eCODEX");
					}
				}
			}
			catch (Exception ex)
			{
				throw ex;
			}
			return cfd;
		}


		/// <summary>
		/// Stamps by sending the XML as UTF-8 bytes to a byte-based client and decoding the first
		/// result's stamped bytes as UTF-8. The test branch uses fixed credentials, and production
		/// uses UsuarioPAC and PasswordPAC from the configuration.
		/// </summary>
		public CfdEntity CertifyInvoiceWithSolucionFactible(Comprobante Comprobante, CfdEntity cfd, ConfiguracionEntity Configuration, string UserName, string Password, bool EnProduccion, int IdLicencia, int IdProyecto)
		{
			try
			{
				FacturaHandler facturaHandler = new FacturaHandler();
				if (EnProduccion)
				{
					if (!this.PuedeTimbrar(Comprobante, Configuration.SendToMinetra))
					{
						return null;
					}
				}
				cfd.CFDXML = cfd.CFDXML.Replace("xsi:schemaLocation=\"", "xsi:schemaLocation=\"http://schemas.edicomgroup.com/cfdi http://cfd.edicomgroup.com/cfdi_v32.xsd http://www.sat.gob.mx/cfd/3 ").Trim();
				if (!EnProduccion)
				{
					byte[] xml = Encoding.UTF8.GetBytes(cfd.CFDXML);
					CFDLib.CFDISolucionFactibleTest.Timbrado timbrado = new CFDLib.CFDISolucionFactibleTest.Timbrado();
					try
					{
						CFDLib.CFDISolucionFactibleTest.CFDICertificacion certificacionPrueba = timbrado.timbrar("cristalab", "cristalab17", xml, false, true);
						// The checks stop at a null, empty or null-first array, which takes the
						// error branch.
						if (certificacionPrueba.resultados != null && certificacionPrueba.resultados.Length > 0 && certificacionPrueba.resultados[0] != null)
						{
							// Only the first entry of resultados is used; any further entries are
							// ignored.
							byte[] cfdiTimbrado = certificacionPrueba.resultados[0].cfdiTimbrado;
							if (cfdiTimbrado != null)
							{
								cfd.CFDXML = Encoding.UTF8.GetString(cfdiTimbrado);
							}
							else
							{
								// A result without stamped bytes turns that result's own mensaje
								// into the error, whereas the branch below uses the top-level
								// mensaje.
								throw new Exception(string.Format("Excepción no controlada:{0}", certificacionPrueba.resultados[0].mensaje));
							}
						}
						else
						{
							throw new Exception(string.Format("Excepción no controlada:{0}", certificacionPrueba.mensaje));
						}
					}
					finally
					{
						((IDisposable)timbrado).Dispose();
					}
				}
				if (EnProduccion)
				{
					byte[] xml = Encoding.UTF8.GetBytes(cfd.CFDXML);
					CFDLib.CFDISolucionFactible.Timbrado timbradoProductivo = new CFDLib.CFDISolucionFactible.Timbrado();
					try
					{
						CFDLib.CFDISolucionFactible.CFDICertificacion certificacion = timbradoProductivo.timbrar(Configuration.UsuarioPAC, Configuration.PasswordPAC, xml, false, true);
						if (certificacion.resultados != null && certificacion.resultados.Length > 0 && certificacion.resultados[0] != null)
						{
							byte[] cfdiTimbrado = certificacion.resultados[0].cfdiTimbrado;
							if (cfdiTimbrado != null)
							{
								cfd.CFDXML = Encoding.UTF8.GetString(cfdiTimbrado);
							}
							else
							{
								throw new Exception(string.Format("Excepción no controlada:{0}", certificacion.resultados[0].mensaje));
							}
						}
						else
						{
							throw new Exception(string.Format("Excepción no controlada:{0}", certificacion.mensaje));
						}
					}
					finally
					{
						((IDisposable)timbradoProductivo).Dispose();
					}
				}
				// Both branches must either set CFDXML from stamped bytes or throw, so this parse
				// always sees a service reply.
				cfd.TimbreFiscalDigital = facturaHandler.GetTimbreFiscalDigital(cfd.CFDXML);
				if (string.IsNullOrEmpty(cfd.TimbreFiscalDigital.UUID))
				{
					throw new Exception(cfd.CFDXML);
				}
				if (EnProduccion)
				{
					if (Configuration.SendToMinetra)
					{
						this.RegistraCFDI(Comprobante, cfd, IdLicencia, IdProyecto, "SOLUCION_FACTIBLE");
					}
				}
			}
			catch (Exception ex)
			{
				throw ex;
			}
			return cfd;
		}

		
		/// <summary>
		/// Stamps with the T5 client, which is constructed from EnProduccion and supplies its own
		/// host, user and password. Two calls are made: timbrarV5 acts as a first check, and only
		/// when it reports no error is timbrarV5Xml called to produce the stamped XML.
		/// </summary>
		public CfdEntity CertifyInvoiceWithComercioDigitalHTML(Comprobante Comprobante, CfdEntity cfd, ConfiguracionEntity Configuration, string UserName, string Password, bool EnProduccion, int IdLicencia, int IdProyecto)
		{
			try
			{
				FacturaHandler facturaHandler = new FacturaHandler();
				if (EnProduccion)
				{
					if (!this.PuedeTimbrar(Comprobante, Configuration.SendToMinetra))
					{
						return null;
					}
				}
				cfd.CFDXML = cfd.CFDXML.Replace("xsi:schemaLocation=\"", "xsi:schemaLocation=\"http://schemas.edicomgroup.com/cfdi http://cfd.edicomgroup.com/cfdi_v32.xsd http://www.sat.gob.mx/cfd/3 ").Trim();
				T5 timbrador = new T5(EnProduccion);
				string error = string.Empty;
				string xmlTimbrado = string.Empty;
				int codigo = 0;
				string respuesta = string.Empty;
				int estatus = 0;
				string detalle = string.Empty;
				DateTime fechaTimbrado = DateTime.Now;
				string informacion = string.Empty;
				string adicional = string.Empty;
				string resultado = string.Empty;
				// All outputs are written by the call; the initial values are placeholders that
				// the out parameters overwrite.
				timbrador.timbrarV5(timbrador.Thost, timbrador.Tusr, timbrador.Tpass, "PARAMETRO_TIMBRADO", cfd.CFDXML, "PARAMETRO_ADICIONAL", out codigo, out error, out xmlTimbrado, out respuesta, out estatus, out detalle, out fechaTimbrado, out informacion, out adicional, out resultado);
				if (error == string.Empty)
				{
					// This call sends cfd.Xml, not the adjusted CFDXML, and its xmlTimbrado
					// replaces CFDXML. A failure here surfaces through the UUID check below rather
					// than through the error output.
					T5.timbrarV5Xml(timbrador.Thost, timbrador.Tusr, timbrador.Tpass, "PARAMETRO_TIMBRADO", cfd.Xml, "PARAMETRO_ADICIONAL", string.Empty, out codigo, out error, out xmlTimbrado, out detalle, out estatus, out resultado);
					cfd.CFDXML = xmlTimbrado;
				}
				else
				{
					throw new Exception(string.Format("Excepción no controlada:{0}", error));
				}
				cfd.TimbreFiscalDigital = facturaHandler.GetTimbreFiscalDigital(cfd.CFDXML);
				if (string.IsNullOrEmpty(cfd.TimbreFiscalDigital.UUID))
				{
					throw new Exception(cfd.CFDXML);
				}
				if (EnProduccion)
				{
					if (Configuration.SendToMinetra)
					{
						this.RegistraCFDI(Comprobante, cfd, IdLicencia, IdProyecto, "COMERCIO_DIGITAL");
					}
				}
			}
			catch (Exception ex)
			{
				throw ex;
			}
			return cfd;
		}
	}
}
