/*
 * Copies three kinds of complement data from version 3.3 comprobantes into the shared data
 * DataSet, reading the XmlElement list in comprobante.Complemento.Any. The payments loader builds
 * a Pago row for each payment, with DoctoRelacionado and Impuestos rows keyed to it, and Retencion
 * and Traslado rows keyed to the Impuestos row. The foreign-trade loader builds a ComercioExterior
 * row for each matching element, plus Mercancia and DescripcionesEspecificas rows. The ISH loader
 * only updates columns of an existing gMaestra row. Every new row gets its key from its table's
 * current row count plus one, so keys match table positions only while rows are appended in order
 * and never removed; the payments and ISH loaders read gMaestra by IdMaestra minus one, so the
 * caller must already have added that row.
 */
using System;
using System.Data;
using System.Linq;
using System.Xml;
using CFDlibSerializer.Entities.Cfd33;

namespace LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer.SATProcess.Importacion
{
	public partial class CLS_LoaderDataSet
	{
		#region 3.3
		/// <summary>
		/// Walks the complement elements until the first one whose prefix is exactly pago10. It
		/// turns each pago10:Pago descendant into a ComplementosPagosPago row and that payment's
		/// children into rows of four child tables. The first payment's date and amount are copied
		/// onto the last gMaestra row; each later payment goes through InsertGenericDOC and takes
		/// the Id left by that call as its OperacionId. Elements with any other prefix are skipped,
		/// even if they are bound to the same namespace.
		/// </summary>
		private void Load_ComplementosPagos_33(CFDlibSerializer.Entities.Cfd33.Comprobante comprobante, int IdMaestra, int IdComprobante)
		{
			try
			{
				// A null Any list loads nothing and leaves every table unchanged.
				if (comprobante.Complemento.Any != null)
				{
					if (comprobante.Complemento.Any.Count() > 0)
					{
						string[] ndNamesPRE = { "tfd", "registrofiscal" };
						// prefixNS first holds the element's prefix and then that prefix plus a
						// colon; every later tag search and Name comparison is built from it, e.g.
						// "pago10:" + "Pago".
						string prefixNS = "";
						string nsPrefixPRE = "pago10";

						foreach (XmlElement node in comprobante.Complemento.Any)
						{
							prefixNS = node.Prefix;

							if (nsPrefixPRE.Equals(prefixNS))
							{
								// Here prefixNS already equals "pago10", so the first branch is
								// the one taken and the value becomes "pago10:".
								if (prefixNS != "")
									prefixNS += ":";
								else
									prefixNS = "";

								// GetElementsByTagName matches the qualified name at any depth
								// below node, so Pago elements inside wrapper elements are found
								// too, in document order.
								XmlNodeList rootNodesPRE = node.GetElementsByTagName(prefixNS + "Pago");
								if (rootNodesPRE.Count == 0)
									rootNodesPRE = node.GetElementsByTagName(prefixNS + "Pago");

								// Renglon counts payments within this complement: 0 marks the
								// first, and later values both select the InsertGenericDOC branch
								// and suffix the folio.
								short Renglon = 0;
								// Id and IdCom are local copies because InsertGenericDOC takes
								// them by ref; changes made through the call stay inside this
								// method.
								int Id = IdMaestra;
								int IdCom = IdComprobante;
								// gMaestra rows are addressed with IdMaestra as a 1-based
								// position, so IdMaestra 5 reads row index 4; an id outside the
								// table throws and is rethrown by the catch.
								string TmpInvoiceCode = data.Tables["gMaestra"].Rows[IdMaestra - 1]["UUID"].ToString();

								foreach (XmlNode nodeAPre in rootNodesPRE)
								{
									// LocalID is this payment row's key and is reused as
									// OperacionId on every DoctoRelacionado and Impuestos row
									// built below; with 7 rows already in the table this payment
									// gets 8 and its children point to 8.
									int LocalID = data.Tables["ComplementosPagosPago"].Rows.Count + 1;

									DataRow rowsAPre = data.Tables["ComplementosPagosPago"].NewRow();
									rowsAPre["CVE_ENC"] = LocalID;
									rowsAPre["CVE_BLOQ"] = DBNull.Value;
									rowsAPre["NUM_DOC"] = LocalID;
									rowsAPre["FHA_ALTA"] = DateTime.Now;
									rowsAPre["FHA_CAMBIO"] = DBNull.Value;
									rowsAPre["USUARIO"] = LORVAVEX.EVRERA.GLOBAL.gUsuario.Login;
									rowsAPre["ULTIMOUSR"] = DBNull.Value;
									rowsAPre["ACTUALIZADO"] = DBNull.Value;
									rowsAPre["NUMDOCPADRE"] = 0;
									rowsAPre["BLQPADRE"] = 0;
									rowsAPre["CONT_ENC"] = 1;
									rowsAPre["Version"] = "1.0";

									// Attribute names are lowercased before matching, so casing in
									// the XML does not matter; unknown attributes are ignored,
									// absent ones leave the column at its default, and values are
									// stored as the raw attribute strings.
									foreach (XmlAttribute attrib in nodeAPre.Attributes)
									{
										switch (attrib.Name.ToLower())
										{
											case "fechapago":
												rowsAPre["FechaPago"] = attrib.Value;
												break;
											case "formadepagop":
												rowsAPre["FormaDePagoP"] = attrib.Value;
												break;
											case "monedap":
												rowsAPre["MonedaP"] = attrib.Value;
												break;
											case "tipocambiop":
												rowsAPre["TipoCambioP"] = attrib.Value;
												break;
											case "monto":
												rowsAPre["Monto"] = attrib.Value;
												break;
											case "numoperacion":
												rowsAPre["NumOperacion"] = attrib.Value;
												break;
											case "rfcemisorctaord":
												rowsAPre["RfcEmisorCtaOrd"] = attrib.Value;
												break;
											case "nombancoordext":
												rowsAPre["NomBancoOrdExt"] = attrib.Value;
												break;
											case "ctaordenante":
												rowsAPre["CtaOrdenante"] = attrib.Value;
												break;
											case "rfcemisorctaben":
												rowsAPre["RfcEmisorCtaBen"] = attrib.Value;
												break;
											case "ctabeneficiario":
												rowsAPre["CtaBeneficiario"] = attrib.Value;
												break;
											case "tipocadpago":
												rowsAPre["TipoCadPago"] = attrib.Value;
												break;
											case "certpago":
												rowsAPre["CertPago"] = attrib.Value;
												break;
											case "cadpago":
												rowsAPre["CadPago"] = attrib.Value;
												break;
											case "sellopago":
												rowsAPre["SelloPago"] = attrib.Value;
												break;
										}
									}

									// Only the first payment fills FechaPago and MontoPago, on
									// whichever gMaestra row is last at that moment, which is
									// expected to be this comprobante's row; no InsertGenericDOC
									// call from this method has run yet at that point.
									if (Renglon == 0)
									{
										data.Tables["gMaestra"].Rows[data.Tables["gMaestra"].Rows.Count - 1]["FechaPago"] = rowsAPre["FechaPago"];
										data.Tables["gMaestra"].Rows[data.Tables["gMaestra"].Rows.Count - 1]["MontoPago"] = rowsAPre["Monto"];
									}
									else
									{
										// For the second and later payments, date and amount must
										// be present and convertible; a missing attribute leaves
										// DBNull, which Convert rejects, and the whole load fails
										// through the catch.
										DateTime FechaPago = Convert.ToDateTime(rowsAPre["FechaPago"]);
										decimal MontoPago = Convert.ToDecimal(rowsAPre["Monto"]);
										// The folio is the master row's UUID plus the payment's
										// position, so UUID "X" with Renglon 2 gives "X-2".
										string NFolio = string.Format("{0}-{1}", TmpInvoiceCode, Renglon);

										InsertGenericDOC(ref Id, ref IdCom, TmpInvoiceCode, NFolio, false, 0, 0, 0, "", "", true, FechaPago, MontoPago, "1.0", "", "");
									}

									// Id is read after the ref call, so later payments carry the
									// Id that InsertGenericDOC left, while the first payment
									// carries IdMaestra.
									rowsAPre["OperacionId"] = Id;
									// The row joins its table only after its key was computed, so
									// the next payment's Rows.Count + 1 yields the next key.
									rowsAPre.Table.Rows.Add(rowsAPre);

									// ChildNodes covers direct children only, unlike the
									// descendant search used for Pago, so a DoctoRelacionado
									// nested deeper is not loaded.
									foreach (XmlNode aPreNN in nodeAPre.ChildNodes)
									{
										if (aPreNN.Name != prefixNS + "DoctoRelacionado")
											continue;

										int LocalIDX = data.Tables["ComplementosPagosDoctoRelacionado"].Rows.Count + 1;

										DataRow rowsAPreX = data.Tables["ComplementosPagosDoctoRelacionado"].NewRow();
										rowsAPreX["CVE_ENC"] = LocalIDX;
										rowsAPreX["CVE_BLOQ"] = DBNull.Value;
										rowsAPreX["NUM_DOC"] = LocalIDX;
										rowsAPreX["FHA_ALTA"] = DateTime.Now;
										rowsAPreX["FHA_CAMBIO"] = DBNull.Value;
										rowsAPreX["USUARIO"] = LORVAVEX.EVRERA.GLOBAL.gUsuario.Login;
										rowsAPreX["ULTIMOUSR"] = DBNull.Value;
										rowsAPreX["ACTUALIZADO"] = DBNull.Value;
										rowsAPreX["NUMDOCPADRE"] = 0;
										rowsAPreX["BLQPADRE"] = 0;
										rowsAPreX["CONT_ENC"] = 1;
										rowsAPreX["OperacionId"] = LocalID;

										foreach (XmlAttribute attribX in aPreNN.Attributes)
										{
											switch (attribX.Name.ToLower())
											{
												case "iddocumento":
													// IdDocumento is the only value trimmed of
													// surrounding whitespace; every other attribute is
													// stored exactly as given.
													rowsAPreX["IdDocumento"] = Convert.ToString(attribX.Value.ToString()).Trim();
													break;
												case "serie":
													rowsAPreX["Serie"] = attribX.Value;
													break;
												case "folio":
													rowsAPreX["Folio"] = attribX.Value;
													break;
												case "monedadr":
													rowsAPreX["MonedaDR"] = attribX.Value;
													break;
												case "tipocambiodr":
													rowsAPreX["TipoCambioDR"] = attribX.Value;
													break;
												case "metododepagodr":
													rowsAPreX["MetodoDePagoDR"] = attribX.Value;
													break;
												case "numparcialidad":
													rowsAPreX["NumParcialidad"] = attribX.Value;
													break;
												case "impsaldoant":
													rowsAPreX["ImpSaldoAnt"] = attribX.Value;
													break;
												case "imppagado":
													rowsAPreX["ImpPagado"] = attribX.Value;
													break;
												case "impsaldoinsoluto":
													rowsAPreX["ImpSaldoInsoluto"] = attribX.Value;
													break;
											}
										}
										rowsAPreX.Table.Rows.Add(rowsAPreX);
									}

									// A second pass over the same children picks out Impuestos, so
									// all DoctoRelacionado rows of a payment are added before any
									// of its tax rows.
									foreach (XmlNode aPreNN in nodeAPre.ChildNodes)
									{
										if (aPreNN.Name != prefixNS + "Impuestos")
											continue;

										// LocalIDZ becomes the Impuestos row key and is the
										// OperacionId of every Retencion and Traslado row beneath
										// it.
										int LocalIDZ = data.Tables["ComplementosPagosImpuestos"].Rows.Count + 1;

										DataRow rowsAPreZ = data.Tables["ComplementosPagosImpuestos"].NewRow();
										rowsAPreZ["CVE_ENC"] = LocalIDZ;
										rowsAPreZ["CVE_BLOQ"] = DBNull.Value;
										rowsAPreZ["NUM_DOC"] = LocalIDZ;
										rowsAPreZ["FHA_ALTA"] = DateTime.Now;
										rowsAPreZ["FHA_CAMBIO"] = DBNull.Value;
										rowsAPreZ["USUARIO"] = LORVAVEX.EVRERA.GLOBAL.gUsuario.Login;
										rowsAPreZ["ULTIMOUSR"] = DBNull.Value;
										rowsAPreZ["ACTUALIZADO"] = DBNull.Value;
										rowsAPreZ["NUMDOCPADRE"] = 0;
										rowsAPreZ["BLQPADRE"] = 0;
										rowsAPreZ["CONT_ENC"] = 1;
										rowsAPreZ["OperacionId"] = LocalID;

										foreach (XmlAttribute attribZ in aPreNN.Attributes)
										{
											switch (attribZ.Name.ToLower())
											{
												case "totalimpuestosretenidos":
													rowsAPreZ["TotalImpuestosRetenidos"] = attribZ.Value;
													break;
												case "totalimpuestostrasladados":
													rowsAPreZ["TotalImpuestosTrasladados"] = attribZ.Value;
													break;
											}
										}
										rowsAPreZ.Table.Rows.Add(rowsAPreZ);

										if (aPreNN.HasChildNodes)
										{
											// The descendant search finds Retencion at any depth
											// below this Impuestos element, so intermediate
											// grouping elements need no separate handling.
											foreach (XmlNode aPreNNN in ((XmlElement)aPreNN).GetElementsByTagName(prefixNS + "Retencion"))
											{
												// Same key rule as the other tables, written as
												// count then plus one: 3 existing rows give key 4.
												int LocalIDZ1 = data.Tables["ComplementosPagosRetencion"].Rows.Count;
												DataRow rowsAPreZ1 = data.Tables["ComplementosPagosRetencion"].NewRow();
												rowsAPreZ1["CVE_ENC"] = LocalIDZ1 + 1;
												rowsAPreZ1["CVE_BLOQ"] = DBNull.Value;
												rowsAPreZ1["NUM_DOC"] = LocalIDZ1 + 1;
												rowsAPreZ1["FHA_ALTA"] = DateTime.Now;
												rowsAPreZ1["FHA_CAMBIO"] = DBNull.Value;
												rowsAPreZ1["USUARIO"] = LORVAVEX.EVRERA.GLOBAL.gUsuario.Login;
												rowsAPreZ1["ULTIMOUSR"] = DBNull.Value;
												rowsAPreZ1["ACTUALIZADO"] = DBNull.Value;
												rowsAPreZ1["NUMDOCPADRE"] = 0;
												rowsAPreZ1["BLQPADRE"] = 0;
												rowsAPreZ1["CONT_ENC"] = 1;
												rowsAPreZ1["OperacionId"] = LocalIDZ;

												foreach (XmlAttribute attribZ in aPreNNN.Attributes)
												{
													switch (attribZ.Name.ToLower())
													{
														case "impuesto":
															// Only the codes 001, 002 and 003 are translated, to
															// ISR, IVA and IEPS; any other code leaves Impuesto
															// at its default.
															switch (attribZ.Value.ToString())
															{
																case "001":
																	rowsAPreZ1["Impuesto"] = "ISR";
																	break;
																case "002":
																	rowsAPreZ1["Impuesto"] = "IVA";
																	break;
																case "003":
																	rowsAPreZ1["Impuesto"] = "IEPS";
																	break;
															}
															break;
														case "importe":
															rowsAPreZ1["Importe"] = attribZ.Value;
															break;
													}
												}
												rowsAPreZ1.Table.Rows.Add(rowsAPreZ1);
											}
										}
										if (aPreNN.HasChildNodes)
										{
											// A second descendant search over the same Impuestos
											// element collects Traslado rows, linked to the same
											// LocalIDZ as the Retencion rows.
											foreach (XmlNode aPreNNN in ((XmlElement)aPreNN).GetElementsByTagName(prefixNS + "Traslado"))
											{
												int LocalIDZ2 = data.Tables["ComplementosPagosTraslado"].Rows.Count;
												DataRow rowsAPreZ2 = data.Tables["ComplementosPagosTraslado"].NewRow();
												rowsAPreZ2["CVE_ENC"] = LocalIDZ2 + 1;
												rowsAPreZ2["CVE_BLOQ"] = DBNull.Value;
												rowsAPreZ2["NUM_DOC"] = LocalIDZ2 + 1;
												rowsAPreZ2["FHA_ALTA"] = DateTime.Now;
												rowsAPreZ2["FHA_CAMBIO"] = DBNull.Value;
												rowsAPreZ2["USUARIO"] = LORVAVEX.EVRERA.GLOBAL.gUsuario.Login;
												rowsAPreZ2["ULTIMOUSR"] = DBNull.Value;
												rowsAPreZ2["ACTUALIZADO"] = DBNull.Value;
												rowsAPreZ2["NUMDOCPADRE"] = 0;
												rowsAPreZ2["BLQPADRE"] = 0;
												rowsAPreZ2["CONT_ENC"] = 1;
												rowsAPreZ2["OperacionId"] = LocalIDZ;

												foreach (XmlAttribute attribZ in aPreNNN.Attributes)
												{
													switch (attribZ.Name.ToLower())
													{
														case "impuesto":
															switch (attribZ.Value.ToString())
															{
																case "001":
																	rowsAPreZ2["Impuesto"] = "ISR";
																	break;
																case "002":
																	rowsAPreZ2["Impuesto"] = "IVA";
																	break;
																case "003":
																	rowsAPreZ2["Impuesto"] = "IEPS";
																	break;
															}
															break;
														case "importe":
															rowsAPreZ2["Importe"] = attribZ.Value;
															break;
														case "tipofactor":
															rowsAPreZ2["TipoFactor"] = attribZ.Value;
															break;
														case "tasaocuota":
															rowsAPreZ2["TasaOCuota"] = attribZ.Value;
															break;
													}
												}
												rowsAPreZ2.Table.Rows.Add(rowsAPreZ2);
											}
										}
									}
									// Renglon advances after every payment, including the first,
									// so the second payment sees 1.
									Renglon++;
								}
								// Leaving after the first pago10 element means any further payment
								// complements in the same comprobante are not read.
								break;
							}
						}
					}
				}
			}
			catch (Exception exp)
			{
				// The rethrown Exception keeps the message but not the original exception type,
				// inner exception or stack trace.
				throw new Exception(exp.Message);
			}
		}
		
		/// <summary>
		/// Builds one ComercioExterior row for each complement element named exactly
		/// cce11:ComercioExterior and links it to IdMaestra through OperacionId. The Emisor,
		/// Propietario, Receptor and Destinatario data and their Domicilio children are flattened
		/// into columns of that same row. Each Mercancia descendant becomes a
		/// ComercioExteriorMercancia row, and each of its DescripcionesEspecificas children a
		/// MercanciaDescripcionEspecifica row keyed to it. Unlike the payments loader there is no
		/// break, so every matching element is loaded.
		/// </summary>
		private void Load_ComplementosComercioExterior_33(CFDlibSerializer.Entities.Cfd33.Comprobante comprobante, int IdMaestra)
		{
			try
			{
				if (comprobante.Complemento.Any != null)
				{
					if (comprobante.Complemento.Any.Count > 0)
					{
						foreach (System.Xml.XmlElement node in comprobante.Complemento.Any)
						{
							// Matching uses the full qualified name, so the same element under
							// another prefix is skipped.
							if (node.Name == "cce11:ComercioExterior")
							{
								// LocalID goes into NUM_DOC only, with CVE_ENC left at its
								// default, and is reused below as the OperacionId of each
								// Mercancia row.
								int LocalID = data.Tables["ComercioExterior"].Rows.Count + 1;
								DataRow row = data.Tables["ComercioExterior"].NewRow();
								row["CVE_BLOQ"] = DBNull.Value;
								row["NUM_DOC"] = LocalID;
								row["FHA_ALTA"] = DateTime.Now;
								row["FHA_CAMBIO"] = DBNull.Value;
								row["USUARIO"] = LORVAVEX.EVRERA.GLOBAL.gUsuario.Login;
								row["ULTIMOUSR"] = DBNull.Value;
								row["ACTUALIZADO"] = DBNull.Value;
								row["NUMDOCPADRE"] = 0;
								row["BLQPADRE"] = 0;
								row["CONT_ENC"] = 1;
								row["OperacionId"] = IdMaestra;
								foreach (XmlAttribute attrib in node.Attributes)
								{
									switch (attrib.Name.ToLower())
									{
										case "certificadoorigen":
											// CertificadoOrigen, Subdivision, TipoCambioUSD and
											// TotalUSD are parsed with Convert, decimals under the
											// current culture; a non-numeric value throws
											// FormatException and aborts the whole load.
											row["CertificadoOrigen"] = Convert.ToInt32(attrib.Value);
											break;
										case "clavedepedimento":
											row["ClaveDePedimento"] = attrib.Value;
											break;
										case "incoterm":
											row["Incoterm"] = attrib.Value;
											break;
										case "motivotraslado":
											row["MotivoTraslado"] = attrib.Value;
											break;
										case "numcertificadoorigen":
											row["NumCertificadoOrigen"] = attrib.Value;
											break;
										case "numeroexportadorconfiable":
											row["NumeroExportadorConfiable"] = attrib.Value;
											break;
										case "subdivision":
											row["Subdivision"] = Convert.ToInt32(attrib.Value);
											break;
										case "tipocambiousd":
											row["TipoCambioUSD"] = Convert.ToDecimal(attrib.Value);
											break;
										case "tipooperacion":
											row["TipoOperacion"] = attrib.Value;
											break;
										case "totalusd":
											row["TotalUSD"] = Convert.ToDecimal(attrib.Value);
											break;
										case "version":
											row["Version"] = attrib.Value;
											break;
										case "observaciones":
											row["Observaciones"] = attrib.Value;
											break;
									}
								}

								// GetElementsByTagName searches all descendants; if several Emisor
								// elements exist, each writes into the same row and the last value
								// for a column wins.
								var Emisor = node.GetElementsByTagName("cce11:Emisor");

								foreach (XmlNode nodeEmisor in Emisor)
								{
									foreach (XmlAttribute attrib1 in nodeEmisor.Attributes)
									{
										switch (attrib1.Name.ToLower())
										{
											case "curp":
												row["EmisorCurp"] = attrib1.Value;
												break;
										}
									}

									// Only direct Domicilio children of Emisor are read, and their
									// address fields fill the Emisor columns of the
									// ComercioExterior row.
									foreach (XmlNode nodeEmisorHijos in nodeEmisor.ChildNodes)
									{
										if (nodeEmisorHijos.Name != "cce11:Domicilio")
											continue;

										foreach (XmlAttribute attrib2 in nodeEmisorHijos.Attributes)
										{
											switch (attrib2.Name.ToLower())
											{
												case "calle":
													row["EmisorCalle"] = attrib2.Value;
													break;
												case "numeroexterior":
													row["EmisorNumeroExterior"] = attrib2.Value;
													break;
												case "numerointerior":
													row["EmisorNumeroInterior"] = attrib2.Value;
													break;
												case "colonia":
													row["EmisorColonia"] = attrib2.Value;
													break;
												case "localidad":
													row["EmisorLocalidad"] = attrib2.Value;
													break;
												case "referencia":
													row["EmisorReferencia"] = attrib2.Value;
													break;
												case "municipio":
													row["EmisorMunicipio"] = attrib2.Value;
													break;
												case "estado":
													row["EmisorEstado"] = attrib2.Value;
													break;
												case "pais":
													row["EmisorPais"] = attrib2.Value;
													break;
												case "codigopostal":
													row["EmisorCodigoPostal"] = attrib2.Value;
													break;
											}
										}
									}
								}

								// Propietario contributes just two columns; with several
								// Propietario elements, only the last one's values remain.
								var Propietario = node.GetElementsByTagName("cce11:Propietario");

								foreach (XmlNode nodePropietario in Propietario)
								{
									foreach (XmlAttribute attrib1 in nodePropietario.Attributes)
									{
										switch (attrib1.Name.ToLower())
										{
											case "numregidtrib":
												row["PropietarioNumRegIdTrib"] = attrib1.Value;
												break;
											case "residenciafiscal":
												row["PropietarioResidenciaFiscal"] = attrib1.Value;
												break;
										}
									}
								}


								var Receptor = node.GetElementsByTagName("cce11:Receptor");

								foreach (XmlNode nodeReceptor in Receptor)
								{
									foreach (XmlAttribute attrib1 in nodeReceptor.Attributes)
									{
										switch (attrib1.Name.ToLower())
										{
											case "curp":
												row["ReceptorCurp"] = attrib1.Value;
												break;
											case "numregidtrib":
												row["ReceptorNumRegIdTrib"] = attrib1.Value;
												break;
										}
									}

									// Same Domicilio handling as for Emisor, written into the
									// Receptor columns.
									foreach (XmlNode nodeReceptorHijos in nodeReceptor.ChildNodes)
									{
										if (nodeReceptorHijos.Name != "cce11:Domicilio")
											continue;

										foreach (XmlAttribute attrib2 in nodeReceptorHijos.Attributes)
										{
											switch (attrib2.Name.ToLower())
											{
												case "calle":
													row["ReceptorCalle"] = attrib2.Value;
													break;
												case "numeroexterior":
													row["ReceptorNumeroExterior"] = attrib2.Value;
													break;
												case "numerointerior":
													row["ReceptorNumeroInterior"] = attrib2.Value;
													break;
												case "colonia":
													row["ReceptorColonia"] = attrib2.Value;
													break;
												case "localidad":
													row["ReceptorLocalidad"] = attrib2.Value;
													break;
												case "referencia":
													row["ReceptorReferencia"] = attrib2.Value;
													break;
												case "municipio":
													row["ReceptorMunicipio"] = attrib2.Value;
													break;
												case "estado":
													row["ReceptorEstado"] = attrib2.Value;
													break;
												case "pais":
													row["ReceptorPais"] = attrib2.Value;
													break;
												case "codigopostal":
													row["ReceptorCodigoPostal"] = attrib2.Value;
													break;
											}
										}
									}
								}

								// Destinatario adds Rfc and Nombre beyond the Curp and
								// NumRegIdTrib also read for Receptor.
								var Destinatario = node.GetElementsByTagName("cce11:Destinatario");

								foreach (XmlNode nodeDestinatario in Destinatario)
								{
									foreach (XmlAttribute attrib1 in nodeDestinatario.Attributes)
									{
										switch (attrib1.Name.ToLower())
										{
											case "curp":
												row["DestinatarioCurp"] = attrib1.Value;
												break;
											case "numregidtrib":
												row["DestinatarioNumRegIdTrib"] = attrib1.Value;
												break;
											case "rfc":
												row["DestinatarioRfc"] = attrib1.Value;
												break;
											case "nombre":
												row["DestinatarioNombre"] = attrib1.Value;
												break;
										}
									}

									foreach (XmlNode nodeDestinatariosHijos in nodeDestinatario.ChildNodes)
									{
										if (nodeDestinatariosHijos.Name != "cce11:Domicilio")
											continue;

										foreach (XmlAttribute attrib2 in nodeDestinatariosHijos.Attributes)
										{
											switch (attrib2.Name.ToLower())
											{
												case "calle":
													row["DestinatarioCalle"] = attrib2.Value;
													break;
												case "numeroexterior":
													row["DestinatarioNumeroExterior"] = attrib2.Value;
													break;
												case "numerointerior":
													row["DestinatarioNumeroInterior"] = attrib2.Value;
													break;
												case "colonia":
													row["DestinatarioColonia"] = attrib2.Value;
													break;
												case "localidad":
													row["DestinatarioLocalidad"] = attrib2.Value;
													break;
												case "referencia":
													row["DestinatarioReferencia"] = attrib2.Value;
													break;
												case "municipio":
													row["DestinatarioMunicipio"] = attrib2.Value;
													break;
												case "estado":
													row["DestinatarioEstado"] = attrib2.Value;
													break;
												case "pais":
													row["DestinatarioPais"] = attrib2.Value;
													break;
												case "codigopostal":
													row["DestinatarioCodigoPostal"] = attrib2.Value;
													break;
											}
										}
									}

								}
								// The header row is added before any Mercancia row is built; the
								// Mercancia rows only copy the LocalID value.
								row.Table.Rows.Add(row);

								var Mercancia = node.GetElementsByTagName("cce11:Mercancia");
								foreach (XmlNode nodeMercancia in Mercancia)
								{
									// The Mercancia key is taken before its row is added, and its
									// detail rows go to a different table, so the key still equals
									// the row's final position: with 2 rows present the key is 3,
									// even though the children are added first.
									int LocalIDMercancia = data.Tables["ComercioExteriorMercancia"].Rows.Count + 1;
									DataRow rowMercancia = data.Tables["ComercioExteriorMercancia"].NewRow();
									rowMercancia["CVE_BLOQ"] = DBNull.Value;
									rowMercancia["NUM_DOC"] = LocalIDMercancia;
									rowMercancia["FHA_ALTA"] = DateTime.Now;
									rowMercancia["FHA_CAMBIO"] = DBNull.Value;
									rowMercancia["USUARIO"] = LORVAVEX.EVRERA.GLOBAL.gUsuario.Login;
									rowMercancia["ULTIMOUSR"] = DBNull.Value;
									rowMercancia["ACTUALIZADO"] = DBNull.Value;
									rowMercancia["NUMDOCPADRE"] = 0;
									rowMercancia["BLQPADRE"] = 0;
									rowMercancia["CONT_ENC"] = 1;
									rowMercancia["OperacionId"] = LocalID;

									foreach (XmlAttribute attrib1 in nodeMercancia.Attributes)
									{
										switch (attrib1.Name.ToLower())
										{
											case "noidentificacion":
												rowMercancia["NoIdentificacion"] = attrib1.Value;
												break;
											case "fraccionarancelaria":
												rowMercancia["FraccionArancelaria"] = attrib1.Value;
												break;
											case "cantidadaduana":
												// CantidadAduana, ValorUnitarioAduana and
												// ValorDolares are parsed as decimals under the
												// current culture; the other Mercancia attributes
												// stay strings.
												rowMercancia["CantidadAduana"] = Convert.ToDecimal(attrib1.Value);
												break;
											case "unidadaduana":
												rowMercancia["UnidadAduana"] = attrib1.Value;
												break;
											case "valorunitarioaduana":
												rowMercancia["ValorUnitarioAduana"] = Convert.ToDecimal(attrib1.Value);
												break;
											case "valordolares":
												rowMercancia["ValorDolares"] = Convert.ToDecimal(attrib1.Value);
												break;
										}
									}

									foreach (XmlNode nodeMercanciaHijos in nodeMercancia.ChildNodes)
									{
										// Only direct DescripcionesEspecificas children are read,
										// and each one yields a separate detail row.
										if (nodeMercanciaHijos.Name != "cce11:DescripcionesEspecificas")
											continue;

										DataRow rowMercanciaDet = data.Tables["MercanciaDescripcionEspecifica"].NewRow();
										int LocalIDMercanciaDet = data.Tables["MercanciaDescripcionEspecifica"].Rows.Count + 1;

										rowMercanciaDet["CVE_BLOQ"] = DBNull.Value;
										rowMercanciaDet["NUM_DOC"] = LocalIDMercanciaDet;
										rowMercanciaDet["FHA_ALTA"] = DateTime.Now;
										rowMercanciaDet["FHA_CAMBIO"] = DBNull.Value;
										rowMercanciaDet["USUARIO"] = LORVAVEX.EVRERA.GLOBAL.gUsuario.Login;
										rowMercanciaDet["ULTIMOUSR"] = DBNull.Value;
										rowMercanciaDet["ACTUALIZADO"] = DBNull.Value;
										rowMercanciaDet["NUMDOCPADRE"] = 0;
										rowMercanciaDet["BLQPADRE"] = 0;
										rowMercanciaDet["CONT_ENC"] = 1;
										rowMercanciaDet["OperacionId"] = LocalIDMercancia;

										foreach (XmlAttribute attrib2 in nodeMercanciaHijos.Attributes)
										{
											switch (attrib2.Name.ToLower())
											{
												case "marca":
													rowMercanciaDet["Marca"] = attrib2.Value;
													break;
												case "modelo":
													rowMercanciaDet["Modelo"] = attrib2.Value;
													break;
												case "submodelo":
													rowMercanciaDet["SubModelo"] = attrib2.Value;
													break;
												case "numeroserie":
													rowMercanciaDet["NumeroSerie"] = attrib2.Value;
													break;
											}
										}
										rowMercanciaDet.Table.Rows.Add(rowMercanciaDet);
									}
									// The Mercancia row is added after its detail rows, which
									// reference it only through the precomputed LocalIDMercancia.
									rowMercancia.Table.Rows.Add(rowMercancia);
								}
							}
						}
					}
				}
			}
			catch (Exception exp)
			{
				throw new Exception(exp.Message);
			}
		}
		
		/// <summary>
		/// Sets ISHPorcentaje and ISHImporte on the gMaestra row at position IdMaestra minus one,
		/// using implocal:TrasladosLocales elements found under implocal:ImpuestosLocales
		/// complement elements. Each TrasladosLocales element is reparsed into a temporary DataSet
		/// and its rows are searched for the ISH tax. Every element processed overwrites both
		/// columns, so the last element decides the stored values.
		/// </summary>
		private void Load_AsignarImpuestoISH_33(CFDlibSerializer.Entities.Cfd33.Comprobante Comprobante, int IdMaestra)
		{
			try
			{
				// Complemento.Any is not null-checked here, so a null list throws and surfaces
				// through the catch as a plain Exception.
				for (int i = 0; i <= Comprobante.Complemento.Any.Count; i++)
				{
					foreach (XmlElement node in Comprobante.Complemento.Any)
					{
						if (node.Name == "implocal:ImpuestosLocales")
						{
							if (node.GetElementsByTagName("implocal:TrasladosLocales").Count > 0)
							{
								for (int X = 0; X <= node.GetElementsByTagName("implocal:TrasladosLocales").Count - 1; X++)
								{
									XmlNode currentNode = node.GetElementsByTagName("implocal:TrasladosLocales").Item(X);
									// DTD processing is prohibited and no XmlResolver is set, so a
									// DOCTYPE in the fragment raises an exception instead of being
									// processed.
									XmlTextReader reader = new XmlTextReader(currentNode.OuterXml, XmlNodeType.Element, null);
									reader.DtdProcessing = DtdProcessing.Prohibit;
									reader.XmlResolver = null;
									DataSet readXMLDataSet = new DataSet();
									readXMLDataSet.ReadXml(reader);
									// ReadXml infers the schema from the fragment, and only the
									// first inferred table is inspected; it must expose
									// ImpLocTrasladado, TasadeTraslado and Importe columns, or the
									// row indexers below throw.
									System.Data.DataTable dt = readXMLDataSet.Tables[0];

									DataRow FrameRow = data.Tables["gMaestra"].Rows[IdMaestra - 1];

									double ISHPor = 0;
									double ISHImp = 0;

									foreach (DataRow IRow in dt.Rows)
									{
										// The tax name is compared in upper case, so "ish", "Ish"
										// and "Impuesto sobre hospedaje" all match; if several
										// rows match, the last one's rate and amount are kept.
										if ((IRow["ImpLocTrasladado"].ToString().ToUpper() == "ISH" || IRow["ImpLocTrasladado"].ToString().ToUpper() == "IMPUESTO SOBRE HOSPEDAJE"))
										{
											ISHPor = Convert.ToDouble(IRow["TasadeTraslado"]);
											ISHImp = Convert.ToDouble(IRow["Importe"]);
										}
									}
									// Zero, negative or unmatched values become DBNull, so an
									// element without ISH clears values set by an earlier one: ISH
									// 3 in the first TrasladosLocales and none in the second
									// leaves both columns DBNull.
									if (ISHPor > 0)
										FrameRow["ISHPorcentaje"] = ISHPor;
									else
										FrameRow["ISHPorcentaje"] = DBNull.Value;

									if (ISHImp > 0)
										FrameRow["ISHImporte"] = ISHImp;
									else
										FrameRow["ISHImporte"] = DBNull.Value;
								}
							}
						}
					}
				}
			}
			catch (Exception ex)
			{
				throw new Exception(ex.Message);
			}
		}
		#endregion
	}
}
