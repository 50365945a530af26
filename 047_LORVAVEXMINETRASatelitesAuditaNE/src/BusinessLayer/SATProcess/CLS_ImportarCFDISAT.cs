/*
 * Imports every CFDI XML file found in PathXMLs into the audit store and records an outcome for
 * each file. Target table names are resolved once, then the file list is split into batches of up
 * to 2000. Each file is validated, parsed as CFDI 3.3 or 3.2, and its taxes, payments, payroll and
 * foreign-trade data are saved through Save2. Every file ends with a result entry and a log
 * record, and is either deleted, kept, or moved to an error folder. Emitters and receivers
 * gathered along the way become catalog records only after all batches finish.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Data;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.DataLayer.SATProcess;
using LORVAVEX.MINETRA.Satelites.Guardata.Core.BusinessLayer;
using LORVAVEX.MINETRA.Satelites.Guardata.Core.EntityObjects;
using LORVAVEX.EVRERA.GLOBAL;
using System.IO;
using LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.DefaultBooks;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.DataLayer;
using LORVAVEX.MINETRA.CoreFoundation.eBook.DataLayer.Debugger;
using LORVAVEX.MINETRA.CoreFoundation.eBOOK.EntityObjects;
using LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer;
using LORVAVEX.MINETRA.CoreFoundation.eBook.DataLayer.SQLServerDebugger;
using LORVAVEX.MINETRA.CoreFoundation.eBook.DataLayer;
using LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects;
using LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.DefaultBooks;
using LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer;
using LORVAVEX.EVRERA.BackgroundTask;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects;

namespace LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer.SATProcess
{
    partial class CLS_ImportarCFDISAT
    {
		/// <summary>
		/// Returns an empty string when the whole run completes and the exception message
		/// otherwise. A failure in one file is caught inside the loop and reported for that file,
		/// so only errors outside that inner try end the run early, including errors raised in its
		/// finally block.
		/// </summary>
		private string WS_ImportOverwriteMultiEmpresa()
		{
			try
			{
				// MssgGeneral holds the current stage text and is overwritten at each stage of the
				// run.
				MssgGeneral = "Iniciando importación...";
				CLS_Bitacora_BAL BitacoraBAL = new CLS_Bitacora_BAL { ConnectionString = this.ConnectionString };
				CLS_BitacoraInfo BitacoraInfo = new CLS_BitacoraInfo();
				CLS_gMaestraInfo TempInfo = new CLS_gMaestraInfo();
				CLS_gMaestraSAT_BAL g_M_Sat_BAL = new CLS_gMaestraSAT_BAL() { ConnectionString = this.ConnectionString };
				CLS_gMaestraSAT_DAL gDAL = new CLS_gMaestraSAT_DAL(this.ConnectionString);
				CLS_CompaniaInfo CompaniaInfo = new CLS_CompaniaBAL { ConnectionString = this.ConnectionString }.GetCompaniaInfo();
				// The configuration is reloaded here and handed to every per-file CLS_IoXML_BAL,
				// so all files in one run are parsed with the same settings.
				this.ConfGeneralInfo = this.ConfGeneralBAL.GetGeneralConfigInfo(this.ConnectionString);
				List<CLS_AgrupacionesInfo> AgrupacionesList = new CLS_AgrupacionesSAT_BAL().GetAgreupacionesDefault();
				List<CLS_CompConInfo> CompanyList = new CLS_ComConBAL().GetEntityObjects();
				// The six import flags from the request are copied both to these fields and to
				// UtilImport below; the UtilImport copies are the ones checked before catalog data
				// is read from each file.
				this.AutoImmportClient = this.WSSolicitudInfo.ImportClients;
				this.AutoImmportSupplier = this.WSSolicitudInfo.ImportSuppliers;
				this.AutoImmportTrabajador = this.WSSolicitudInfo.ImportEmployes;
				this.AutoImmportProduct = this.WSSolicitudInfo.ImportProducts;
				this.AutoImportSupplierProduct = this.WSSolicitudInfo.ImportSuplierProduct;
				this.AutoImportTrabajadorProduct = this.WSSolicitudInfo.ImportEmployesProduct;
				bool KeepFiles = this.WSSolicitudInfo.KeepFiles;

				this.UtilImport = new CLS_UtilImport
				{
					CallBack = new CLS_BackgroundCallBack(),
					CompanyInfo = CompaniaInfo,
					ImportClient = WSSolicitudInfo.ImportClients,
					ImportProduct = WSSolicitudInfo.ImportProducts,
					ImportSupplier = WSSolicitudInfo.ImportSuppliers,
					ImportSupplierProduct = WSSolicitudInfo.ImportSuplierProduct,
					ImportEmployee = WSSolicitudInfo.ImportEmployes,
					ImportEmployeeConcept = WSSolicitudInfo.ImportEmployesProduct
				};

				// Table names are looked up once before the loop and passed unchanged to every
				// Save2 call.
				gMaestraDAl = new CLS_MAESTRA { ConnectionString = this.ConnectionString };
				//TRASLADOS Y RETENCIONES
				string headerImpTrasladosTableName = gMaestraDAl.GetHeaderTableName("Aud_ImpuestosTraslados");
				string headerImpRetencionesTableName = gMaestraDAl.GetHeaderTableName("Aud_ImpuestosRetenciones");

				//COMPROBANTE
				string HeaderGComprobanteENCtableName = gMaestraDAl.GetHeaderTableName("gComprobanteSATENC");
				string DetailgComprobanteENCtableName = gMaestraDAl.GetDetailTableName("gComprobanteSATENC");
				//INFORMACIÓN IMPUESTOS POR PRODUCTO
				string TableImpuestoProducto = gMaestraDAl.GetHeaderTableName("Aud_ImpuestoProducto");

				//COMPLEMENTOS
				//PAGOS
				string headerPagosTableName = gMaestraDAl.GetHeaderTableName("ComplementosPagosPagoSAT");
				string headerDoctoRelacionadoTableName = gMaestraDAl.GetHeaderTableName("ComplementosPagosDoctoRelacionadoSAT");
				string headerImpuestosTableName = gMaestraDAl.GetHeaderTableName("ComplementosPagosImpuestosSAT");
				string headerRetencionTableName = gMaestraDAl.GetHeaderTableName("ComplementosPagosRetencionSAT");
				string headerTrasladosPagosTableName = gMaestraDAl.GetHeaderTableName("ComplementosPagosTrasladoSAT");

				//RECIBOS DE NÓMINA
				string headerRecibosSATName = gMaestraDAl.GetHeaderTableName("gRecibosSAT");

				//COMERCIO EXTERIOR
				string headerComercioExteriorSATtableName = gMaestraDAl.GetHeaderTableName("ComercioExteriorSAT");
				string headerMercanciaSATtableName = gMaestraDAl.GetHeaderTableName("ComercioExteriorMercanciaSAT");
				string headerMercaDescEspecificaSATtableName = gMaestraDAl.GetHeaderTableName("MercanciaDescripcionEspecificaSAT");



				MssgGeneral = "Cargando información de directorio...";

				// PathXMLs must name an existing directory; if it does not, GetFiles throws and
				// the outer catch returns its message before any file is touched.
				DirectoryInfo di = new DirectoryInfo(PathXMLs);


				FileInfo[] fis = di.GetFiles("*.xml");
				// MaxCont is the total from this first listing and drives the last-batch flush,
				// the progress step and the "n de m" text.
				int MaxCont = fis.Count();

				// Batching example: with 4500 files, Cont reaches 2000 twice, which gives two full
				// batches, and ContAllFiles reaching 4500 flushes the remaining 500 as a third
				// batch. With no files the list stays empty and nothing is imported.
				List<List<string>> LoteList = new List<List<string>>();
				List<string> LoteFilesInfo = new List<string>();
				int Cont = 0;
				int ContAllFiles = 0;
				foreach (var fi in di.GetFiles("*.xml"))
				{
					LoteFilesInfo.Add(fi.FullName);
					ContAllFiles++;
					Cont++;
					if (Cont == 2000 || ContAllFiles == MaxCont)
					{
						LoteList.Add(LoteFilesInfo);
						LoteFilesInfo = new List<string>();
						Cont = 0;
					}
				}



				// Each file advances progress by this share of 100; with 400 files each step is
				// 0.25. The fallback to 1 keeps the division from producing infinity when the
				// folder is empty.
				ProgressAmount = 100.0 / (MaxCont > 0 ? MaxCont : 1);
				this.ProgressCounterBack = (double)ProgressImport;

				foreach (List<string> ImportFiles in LoteList)
				{
					// Called once at the start of every batch, before any of its files is read.
					InicializarBooksAdicionales(g_M_Sat_BAL);
					MssgGeneral = "Leyendo los XMLs descargados...";
					foreach (string fileName in ImportFiles)
					{
						// Not reset between batches, so the n in "n de m" keeps rising across the
						// whole run.
						ContFilesProcessed++;
						string MessageError = string.Empty;
						// Decides which cleanup the finally block runs; it is cleared only when
						// the file is missing, so that case is reported without moving or deleting
						// anything.
						bool Send2ErrorFolder = true;

						// Filled by reference from Save2 and written to the log; it stays 0 when
						// nothing was saved.
						int IdgMaestra = 0;
						TempInfo = new CLS_gMaestraInfo();
						try
						{
							// Takes the text between the last backslash and the last dot, so
							// C:\Xml\ABC123.xml gives ABC123. This name is used for the
							// error-folder copy and the log. UUIDActivo starts with it and is
							// later replaced by the UUID parsed from the document.
							UUIDFile = fileName.Substring(fileName.LastIndexOf("\\") + 1, fileName.LastIndexOf(".") - fileName.LastIndexOf("\\") - 1);
							UUIDActivo = UUIDFile;
							if (!File.Exists(fileName))
							{
								Send2ErrorFolder = false;
								throw new Exception("Por error del SAT, el archivo no se descargó.");
							}
							// With 12 files processed out of 40, the text reads "12 de 40
							// [ABC123]".
							MssgByXML = string.Format("{1} de {2} [{0}]", UUIDFile.ToUpper(), ContFilesProcessed, MaxCont);
							IncrementProgress();

							BitacoraInfo = new CLS_BitacoraInfo();
							// A new parser is built for each file, and the tax, payment and
							// foreign-trade lists below are read back from this same instance
							// after parsing.
							CLS_IoXML_BAL IoXMLBAL = new CLS_IoXML_BAL
							{
								FacturakInfo = CompaniaInfo,
								GralConfig = ConfGeneralInfo,
								AgrupacionesList = AgrupacionesList,
								CompanyList = CompanyList,
								ConnectionString = ConnectionString
							};
							// A file that fails IsValid is skipped without an exception, so
							// MessageError stays empty. The finally block then treats it like a
							// success: it deletes the file unless KeepFiles is set, and the log
							// records "OK".
							if (IoXMLBAL.IsValid(fileName))
							{
								TempInfo = new CLS_gMaestraInfo();
								TempInfo.XML = IoXMLBAL.ReadTextFile(fileName);
								// Builds the base comprobante record from the raw XML; the version
								// branch below then fills it from the typed document.
								CLS_gComprobanteInfo gComprobanteInfo = CLS_IoXMLBAL.CreategComprobanteObject(null, TempInfo, 0);
								LORVAVEX.MINETRA.Satelites.Guardata.Core.EntityObjects.cfdv3_3.Comprobante CompInfo = new LORVAVEX.MINETRA.Satelites.Guardata.Core.EntityObjects.cfdv3_3.Comprobante();
								LORVAVEX.MINETRA.Satelites.Guardata.Core.EntityObjects.cfdv3_2.Comprobante CompInfo32 = new LORVAVEX.MINETRA.Satelites.Guardata.Core.EntityObjects.cfdv3_2.Comprobante();

								// Only the exact string "3.3" takes the 3.3 path; any other value
								// is parsed with the 3.2 classes.
								var cfdiVersion = g_M_Sat_BAL.GetVersionComprobante(TempInfo.XML);
								if (cfdiVersion == "3.3")
								{
									// The file is deserialized again into typed 3.3 classes. Local
									// withholdings, the ISH tax and local transfers are set from
									// it before the comprobante object is completed, and
									// UUIDActivo switches to the UUID read from the document.
									CompInfo = LORVAVEX.MINETRA.Satelites.Guardata.Core.EntityObjects.cfdv3_3.Comprobante.LoadFromFile(fileName);
									TempInfo = IoXMLBAL.GetXMLInfo3_3(TempInfo, CompInfo, BitacoraInfo);
									IoXMLBAL.SetRetencionesLocales33(CompInfo);
									IoXMLBAL.SetImpuestoISH(ref TempInfo, CompInfo);
									IoXMLBAL.SetTrasladosLocales33(CompInfo);
									gComprobanteInfo = IoXMLBAL.CreategComprobanteObject3_3(gComprobanteInfo, CompInfo, fileName);
									UUIDActivo = TempInfo.uuid;
								}
								else
								{
									CompInfo32 = LORVAVEX.MINETRA.Satelites.Guardata.Core.EntityObjects.cfdv3_2.Comprobante.LoadFromFile(fileName);
									TempInfo = IoXMLBAL.GetXMLInfo(TempInfo, CompInfo32, BitacoraInfo);
									IoXMLBAL.SetImpuestoISH(ref TempInfo, CompInfo32);
									IoXMLBAL.SetTrasladosLocales32(CompInfo32);
									gComprobanteInfo = CLS_IoXMLBAL.CreategComprobanteObject(gComprobanteInfo, CompInfo32, fileName);
									UUIDActivo = TempInfo.uuid;
								}

								// The row is added before any save; its outcome is set afterwards
								// through SetResultToImported with UUIDActivo.
								AddRowToImported(TempInfo);
								List<CLS_ImpuestosTrasladosInfo> TrasladosList = IoXMLBAL.GetImpuestosTrasladados();
								List<CLS_ImpuestosRetencionesInfo> RetencionesList = IoXMLBAL.GetImpuestosRetenidos();
								List<LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.Complementos.Pagos.CLS_PagoSATInfo> pagosInfoList = IoXMLBAL.GetPagos();
								List<LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.Complementos.ComercioExterior.CLS_ComercioExteriorSATInfo> cCxteriorInfoList = IoXMLBAL.GetComercioExteriorList();

								CLS_ReciboSAT_BAL ReciboBAL = new CLS_ReciboSAT_BAL { ConnectionString = this.ConnectionString };

								LORVAVEX.MINETRA.Satelites.Guardata.Core.EntityObjects.cfdv3_2.Comprobante CompInfo3_2 = new LORVAVEX.MINETRA.Satelites.Guardata.Core.EntityObjects.cfdv3_2.Comprobante();
								List<CFDLib.Entities.Complementos.Nomina12.NominaEntity> nominaEntity12List = new List<CFDLib.Entities.Complementos.Nomina12.NominaEntity>();

								CFDLib.Entities.NominaEntity nominaEntity = new CFDLib.Entities.NominaEntity();
								List<CFDLib.Entities.NominaEntity> nominaEntityList = new List<CFDLib.Entities.NominaEntity>();
								// Payroll receipts go through ReciboBAL methods that take a 3.2
								// comprobante, so a 3.3 document is first copied into a 3.2
								// object.
								if (TempInfo.Origen == "Recibos de Nómina")
								{
									if (cfdiVersion == "3.3")
									{
										// Only the complement, emitter, receiver, series, folio,
										// currency, payment and amount fields are copied, and the
										// receiver address is filled with empty strings rather
										// than left null.
										CompInfo3_2.Complemento = new LORVAVEX.MINETRA.Satelites.Guardata.Core.EntityObjects.cfdv3_2.ComprobanteComplemento();
										CompInfo3_2.Complemento.Any = CompInfo.Complemento.Any;
										CompInfo3_2.Emisor = new LORVAVEX.MINETRA.Satelites.Guardata.Core.EntityObjects.cfdv3_2.ComprobanteEmisor();
										CompInfo3_2.Emisor.rfc = CompInfo.Emisor.Rfc;
										CompInfo3_2.Emisor.nombre = CompInfo.Emisor.Nombre;
										CompInfo3_2.Receptor = new LORVAVEX.MINETRA.Satelites.Guardata.Core.EntityObjects.cfdv3_2.ComprobanteReceptor();
										CompInfo3_2.Receptor.rfc = CompInfo.Receptor.Rfc;
										CompInfo3_2.Receptor.nombre = CompInfo.Receptor.Nombre;
										CompInfo3_2.Receptor.Domicilio = new LORVAVEX.MINETRA.Satelites.Guardata.Core.EntityObjects.cfdv3_2.t_Ubicacion();
										CompInfo3_2.Receptor.Domicilio.calle = "";
										CompInfo3_2.Receptor.Domicilio.noExterior = "";
										CompInfo3_2.Receptor.Domicilio.noInterior = "";
										CompInfo3_2.Receptor.Domicilio.referencia = "";
										CompInfo3_2.Receptor.Domicilio.colonia = "";
										CompInfo3_2.Receptor.Domicilio.localidad = "";
										CompInfo3_2.Receptor.Domicilio.municipio = "";
										CompInfo3_2.Receptor.Domicilio.estado = "";
										CompInfo3_2.Receptor.Domicilio.pais = "";
										CompInfo3_2.Receptor.Domicilio.codigoPostal = "";
										CompInfo3_2.serie = CompInfo.Serie;
										CompInfo3_2.folio = CompInfo.Folio;
										CompInfo3_2.Moneda = CompInfo.Moneda;
										CompInfo3_2.TipoCambio = CompInfo.TipoCambio.ToString();
										CompInfo3_2.metodoDePago = CompInfo.MetodoPago;
										CompInfo3_2.condicionesDePago = CompInfo.CondicionesDePago;
										CompInfo3_2.formaDePago = CompInfo.FormaPago;
										CompInfo3_2.subTotal = CompInfo.SubTotal;
										CompInfo3_2.total = CompInfo.Total;
										CompInfo3_2.Conceptos = new List<LORVAVEX.MINETRA.Satelites.Guardata.Core.EntityObjects.cfdv3_2.ComprobanteConcepto>();

										// Each 3.3 concept is mapped field by field, with
										// ClaveUnidad going into unidad.
										foreach (var concepto33 in CompInfo.Conceptos)
										{
											LORVAVEX.MINETRA.Satelites.Guardata.Core.EntityObjects.cfdv3_2.ComprobanteConcepto concepto32 = new LORVAVEX.MINETRA.Satelites.Guardata.Core.EntityObjects.cfdv3_2.ComprobanteConcepto();
											concepto32.cantidad = concepto33.Cantidad;
											concepto32.descripcion = concepto33.Descripcion;
											concepto32.importe = concepto33.Importe;
											concepto32.noIdentificacion = concepto33.NoIdentificacion;
											concepto32.unidad = concepto33.ClaveUnidad;
											concepto32.valorUnitario = concepto33.ValorUnitario;
											CompInfo3_2.Conceptos.Add(concepto32);
										}
										CompInfo3_2.Conceptos[0].descripcion = CompInfo.Conceptos[0].Descripcion;
									}
									else
									{
										CompInfo3_2 = CompInfo32;
									}

									// The file is also read into a DataSet so that the payroll
									// complement's Version attribute can be checked without the
									// typed classes.
									DataSet nomDS = new DataSet();
									nomDS.ReadXml(fileName);

									// Only a Nomina table with at least one row and a Version
									// column selects a payroll list. Otherwise both lists stay
									// empty and the file is saved once like any other comprobante.
									if (nomDS != null && nomDS.Tables.Contains("Nomina") && nomDS.Tables["Nomina"].Rows.Count > 0 && nomDS.Tables["Nomina"].Columns.Contains("Version"))
									{
										// The version in the first Nomina row decides for the
										// whole file: "1.2" builds Nomina 1.2 entities from the
										// DataSet, and any other version rebuilds the entities
										// from the file path.
										if (nomDS.Tables["Nomina"].Rows[0]["Version"].ToString() == "1.2")
										{
											nominaEntity12List = ReciboBAL.CreateNomina12Object3_3_List(nomDS, CompInfo3_2);
										}
										else
										{
											nominaEntityList = ReciboBAL.CreateNominaObject_List(fileName, CompInfo3_2);
										}

									}
								}

								// A comprobante with no payments and no payroll entries is saved
								// in one Save2 call with every list as read. A non-empty Save2
								// result is treated as an error and thrown, so the per-file catch
								// records it.
								if (pagosInfoList.Count == 0 && nominaEntity12List.Count == 0 && nominaEntityList.Count == 0)
								{
									string Error = gDAL.Save2(TempInfo, gComprobanteInfo, TrasladosList, RetencionesList,
										headerImpTrasladosTableName,
										headerImpRetencionesTableName,
										HeaderGComprobanteENCtableName,
										DetailgComprobanteENCtableName,
										TableImpuestoProducto,
										headerPagosTableName, headerDoctoRelacionadoTableName, headerImpuestosTableName,
										headerRetencionTableName, headerTrasladosPagosTableName,
										ref IdgMaestra, pagosInfoList, nominaEntity12List, headerRecibosSATName, CompInfo3_2, nominaEntity, cCxteriorInfoList, headerComercioExteriorSATtableName,
										headerMercanciaSATtableName, headerMercaDescEspecificaSATtableName);

									if (!string.IsNullOrEmpty(Error))
									{
										throw new Exception(Error);
									}
								}
								else
								{
									// The original UUID and XML are kept so that each extra row
									// can derive its UUID from the original and the XML can be
									// restored after each group.
									string setuuid = TempInfo.uuid;
									string xmlHolder = TempInfo.XML;
									if (pagosInfoList.Count > 0) //Si se trata de un XML de complemento de pago
									{
										// Makes one Save2 call per payment, each with a one-item
										// list. Rows after the first get a suffixed UUID and no
										// XML, so a document ABC with three payments saves ABC,
										// ABC-1 and ABC-2, and only the first row carries the XML.
										for (int contpago = 0; contpago < pagosInfoList.Count; contpago++)
										{
											List<LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.Complementos.Pagos.CLS_PagoSATInfo> pagosInfoListTemp = new List<LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.Complementos.Pagos.CLS_PagoSATInfo>();
											pagosInfoListTemp.Add(pagosInfoList[contpago]);

											if (contpago > 0)
											{
												TempInfo.XML = null;
												TempInfo.uuid = string.Format("{0}-{1}", setuuid, contpago.ToString());
												gComprobanteInfo.UUID = string.Format("{0}-{1}", setuuid, contpago.ToString());
											}
											string Error = gDAL.Save2(TempInfo, gComprobanteInfo, TrasladosList, RetencionesList, headerImpTrasladosTableName,
										headerImpRetencionesTableName,
										HeaderGComprobanteENCtableName,
										DetailgComprobanteENCtableName,
										TableImpuestoProducto,
										headerPagosTableName, headerDoctoRelacionadoTableName, headerImpuestosTableName,
										headerRetencionTableName, headerTrasladosPagosTableName,
										ref IdgMaestra, pagosInfoListTemp, nominaEntity12List,
										headerRecibosSATName, CompInfo3_2, nominaEntity, cCxteriorInfoList,
										headerComercioExteriorSATtableName,
										headerMercanciaSATtableName, headerMercaDescEspecificaSATtableName);

											if (!string.IsNullOrEmpty(Error))
											{
												throw new Exception(Error);
											}
										}
									}

									// The XML is put back after each group so that the next group
									// and the catalog step below see it again; the UUID keeps
									// whatever suffix the previous group left.
									if (string.IsNullOrEmpty(TempInfo.XML))
									{
										TempInfo.XML = xmlHolder;
									}

									// Nomina 1.2 entries are split the same way, each saved with a
									// one-item list while the full payment list is passed as it
									// is.
									if (nominaEntity12List.Count > 0) //Si se trata de un XML de nómina 12
									{
										for (int contpago = 0; contpago < nominaEntity12List.Count; contpago++)
										{
											List<CFDLib.Entities.Complementos.Nomina12.NominaEntity> nominaEntity12ListTemp = new List<CFDLib.Entities.Complementos.Nomina12.NominaEntity>();
											nominaEntity12ListTemp.Add(nominaEntity12List[contpago]);

											if (contpago > 0)
											{
												TempInfo.XML = null;
												TempInfo.uuid = string.Format("{0}-{1}", setuuid, contpago.ToString());
												gComprobanteInfo.UUID = string.Format("{0}-{1}", setuuid, contpago.ToString());
											}

											string Error = gDAL.Save2(TempInfo, gComprobanteInfo, TrasladosList, RetencionesList, headerImpTrasladosTableName,
										headerImpRetencionesTableName,
										HeaderGComprobanteENCtableName,
										DetailgComprobanteENCtableName,
										TableImpuestoProducto,
										headerPagosTableName, headerDoctoRelacionadoTableName, headerImpuestosTableName,
										headerRetencionTableName, headerTrasladosPagosTableName,
										ref IdgMaestra, pagosInfoList, nominaEntity12ListTemp,
										headerRecibosSATName, CompInfo3_2, nominaEntity, cCxteriorInfoList,
										headerComercioExteriorSATtableName,
										headerMercanciaSATtableName, headerMercaDescEspecificaSATtableName);

											if (!string.IsNullOrEmpty(Error))
											{
												throw new Exception(Error);
											}
										}
									}

									if (string.IsNullOrEmpty(TempInfo.XML))
									{
										TempInfo.XML = xmlHolder;
									}

									// Older payroll entries are passed one at a time in the
									// single-entity argument, with the other lists passed as they
									// are.
									if (nominaEntityList.Count > 0) //Si se trata de un XML de nómina de otra versión
									{
										for (int contpago = 0; contpago < nominaEntityList.Count; contpago++)
										{
											if (contpago > 0)
											{
												TempInfo.XML = null;
												TempInfo.uuid = string.Format("{0}-{1}", setuuid, contpago.ToString());
												gComprobanteInfo.UUID = string.Format("{0}-{1}", setuuid, contpago.ToString());
											}

											string Error = gDAL.Save2(TempInfo, gComprobanteInfo, TrasladosList, RetencionesList, headerImpTrasladosTableName,
										headerImpRetencionesTableName,
										HeaderGComprobanteENCtableName,
										DetailgComprobanteENCtableName,
										TableImpuestoProducto,
										headerPagosTableName, headerDoctoRelacionadoTableName, headerImpuestosTableName,
										headerRetencionTableName, headerTrasladosPagosTableName,
										ref IdgMaestra, pagosInfoList, nominaEntity12List,
										headerRecibosSATName, CompInfo3_2, nominaEntityList[contpago], cCxteriorInfoList,
										headerComercioExteriorSATtableName,
										headerMercanciaSATtableName, headerMercaDescEspecificaSATtableName);

											if (!string.IsNullOrEmpty(Error))
											{
												throw new Exception(Error);
											}
										}
									}

									if (string.IsNullOrEmpty(TempInfo.XML))
									{
										TempInfo.XML = xmlHolder;
									}
								}


								// Catalog data is read only when XML is present and at least one
								// import flag is set. ReadXML is fed each file here, and
								// UtilImport.ImportData runs once at the end.
								if (!string.IsNullOrEmpty(TempInfo.XML))
								{
									//OBTIENE LOS EMISORES Y RECEPTORES PARA DAR DE ALTA
									if (UtilImport.ImportClient || UtilImport.ImportProduct || UtilImport.ImportSupplier || UtilImport.ImportSupplierProduct || UtilImport.ImportEmployee || UtilImport.ImportEmployeeConcept)
									{
										UtilImport.ReadXML(TempInfo.XML);
									}
								}
								// Reached only after every save for the file has succeeded.
								SetResultToImported(UUIDActivo, "OK", true);
							}
						}
						catch (Exception ex)
						{
							// The message is kept for the finally block, which uses it to choose
							// between deleting and moving the file and to fill the log; the loop
							// then goes on with the next file.
							MessageError = ex.Message;
						}
						finally
						{
							// Runs for every file except a missing one.
							if (Send2ErrorFolder)//SI SALIO CON ERROR MUEVE EL XML
							{
								// The error folder is PathXMLs\ERRORES_IMPORTAR\ and is created
								// the first time it is needed.
								string FolderError = string.Format(@"{0}\ERRORES_IMPORTAR\", PathXMLs);
								if (!Directory.Exists(FolderError))
								{
									Directory.CreateDirectory(FolderError);
								}

								string FileNameError = System.IO.Path.Combine(FolderError, string.Format("{0}.xml", UUIDFile));

								// A file with the same name already in the error folder is removed
								// first, because File.Move fails when the target exists.
								if (File.Exists(FileNameError)) { File.Delete(FileNameError); }
								// "El comprobante ya existe" counts as success for cleanup. As
								// with a clean import, the source is deleted unless KeepFiles is
								// set; any other error moves it to the error folder.
								if (string.IsNullOrEmpty(MessageError) || MessageError == "El comprobante ya existe")
								{
									if (!KeepFiles && File.Exists(fileName))
									{
										File.Delete(fileName);
									}
								}
								else
								{
									if (File.Exists(fileName))
									{
										File.Move(fileName, FileNameError);
									}
								}
								// Only real errors get the error-folder path appended, for example
								// "X [C:\Xml\ERRORES_IMPORTAR\ABC123.xml]".
								if (!string.IsNullOrEmpty(MessageError) && MessageError != "El comprobante ya existe")
								{
									MessageError = string.Format("{0} [{1}]", MessageError, FileNameError);

								}
								// The success flag is true only for the duplicate message. A clean
								// import already reported OK inside the try, so nothing is
								// reported again here.
								if (!string.IsNullOrEmpty(MessageError))
								{
									SetResultToImported(UUIDActivo, MessageError, MessageError == "El comprobante ya existe");
								}
							}
							else
							{
								// A missing file is reported as failed with the thrown message.
								SetResultToImported(UUIDActivo, MessageError, false);
							}
							// One log entry is written per file, whatever the outcome.
							BitacoraInfo = new CLS_BitacoraInfo();
							BitacoraInfo.Message = string.IsNullOrEmpty(MessageError) ? "OK" : MessageError;
							BitacoraInfo.Evento = "Importación";
							BitacoraInfo.FileName = string.Format("{0}.xml", UUIDFile);
							BitacoraInfo.FullFileName = fileName;
							BitacoraInfo.FechaImportacion = DateTime.Now;
							// The XML is left out of the log when the UUID is longer than 36
							// characters, the length of a standard UUID. A suffixed UUID such as
							// one ending in -2 exceeds that, so split files are logged without
							// XML.
							BitacoraInfo.XML = TempInfo == null || string.IsNullOrEmpty(TempInfo.XML) ? "" : (TempInfo.uuid ?? "").Length > 36 ? "" : TempInfo.XML;
							BitacoraInfo.Origen = string.IsNullOrEmpty(TempInfo.Origen) ? "Desconocido" : TempInfo.Origen;
							BitacoraInfo.FechaDeEvento = DateTime.Now;
							BitacoraInfo.Usuario = gUsuario.Login;
							BitacoraInfo.SolicitudId = this.WSSolicitudInfo.Id;
							// Holds whatever the last Save2 call for this file left in IdgMaestra,
							// or 0.
							BitacoraInfo.IdgMaestra = IdgMaestra;
							// An exception thrown here or by the file operations above is not
							// caught per file and ends the whole run through the outer catch.
							BitacoraBAL.Save(BitacoraInfo);
						}
					}
				}

				MssgGeneral = "Alta automática de catálogos...";
				// Creates the catalog records collected from all files in one pass, after every
				// batch is done.
				UtilImport.ImportData();
				return string.Empty;
			}
			catch (Exception ex)
			{
				// A returned message means the run stopped early; files already handled keep their
				// results, log entries and moves.
				return ex.Message;
			}
		}
	}
}
