/*
 * Checks taxpayer RFCs against the Article 69 and 69-B lists and records each run in a
 * verification history. The four Validate methods take RFCs from a comma-separated string or from
 * the supplier and client tables. They check them locally through SQL helpers, trying a
 * per-project database first when one is configured, or remotely through a SOAP service with up to
 * five attempts. Results are bulk-loaded into a TMP_ table shaped by a downloaded XML file, and
 * each run ends in GuardarBitacoraVerificacion, optionally after GetTotalInvoices. On failure they
 * close the caller's connection, log the error text to the same history record and rethrow, while
 * AcuseVerificacion69, AcuseRegistros, ConsultarHistorialArticulo and addButonIntegrador build
 * report data, query past results and register a launcher button.
 */
#region Referencias

using LORVAVEX.MINETRA.Satelites.BlackListsNET.Core.BusinessLayer.Funciones;
using LORVAVEX.MINETRA.Satelites.BlackListsNET.Core.BusinessLayer.GeneralConfig;
using LORVAVEX.MINETRA.Satelites.BlackListsNET.Core.DataLayer;
using LORVAVEX.MINETRA.Satelites.BlackListsNET.Core.DataLayer.Download;
using LORVAVEX.MINETRA.Satelites.BlackListsNET.Core.DataLayer.Verification;
using LORVAVEX.MINETRA.Satelites.BlackListsNET.Core.EntityObjects;
using LORVAVEX.MINETRA.Satelites.BlackListsNET.Core.EntityObjects.GeneralConfig;
using LORVAVEX.MINETRA.Satelites.BlackListsNET.Core.ValidateRFCNASA;
using LORVAVEX.MINETRA.WinForms.Common;
using LORVAVEX.EVRERA.BusinessLayer;
using System;
using System.Collections.Generic;
using System.Data;
using System.Data.SqlClient;
using System.IO;
using System.Threading;
using System.Windows.Forms;
using System.Xml;
#endregion

namespace LORVAVEX.MINETRA.Satelites.BlackListsNET.Core.BusinessLayer.Verification
{
    /// <summary>
    /// Keeps no per-run state beyond the DAL, the decrypted credentials and the last saved row
    /// count. Each Validate call builds its own tables, DAL helpers and project connection, so one
    /// instance can run several verifications one after another.
    /// </summary>
    public class CLS_VerificationBAL
    {
        #region Propiedades

        /// <summary>
        /// Holds the value Save returned in the latest GuardarBitacoraVerificacion call, the same
        /// value that method hands back to its caller.
        /// </summary>
        private int numFilasAfectadas;
        /// <summary>
        /// Created with the instance. ConnectionString reads and writes its connection string, and
        /// GetTotalInvoices delegates to it. The Validate methods create separate
        /// CLS_VerificationDAL objects for the list checks, so this one's string reaches them only
        /// through the ConnectionString argument of the local fallback calls.
        /// </summary>
        private CLS_VerificationDAL objDataHandler = new CLS_VerificationDAL();
        private string prueba = string.Empty;
        
        /// <summary>
        /// Both credentials are decrypted by field initializers, so every new instance runs the
        /// decryption before its constructor body, and an exception there surfaces from the new
        /// expression itself. They are copied into the AuthSoapHd header of every web-service call
        /// in this class.
        /// </summary>
        private readonly string UserConsultasTerceros = LORVAVEX.EVRERA.BusinessLayer.CLS_Encryption.AES256_Decrypt("ENCRYPTED_USERNAME_PLACEHOLDER");
        private readonly string PassConsultasTerceros = LORVAVEX.EVRERA.BusinessLayer.CLS_Encryption.AES256_Decrypt("ENCRYPTED_PASSWORD_PLACEHOLDER");


        /// <summary>
        /// Obtenemos o modificamos la cadena de conexion de base de datos.
        /// </summary>
        public string ConnectionString
        {
            // Nothing is cached here. A value set before a Validate call is what the local
            // fallback passes as its connection string, alongside the caller's SqlConnection.
            get { return this.objDataHandler.ConnectionString; }
            set { this.objDataHandler.ConnectionString = value; }
        }
        #endregion

        #region Constructores

        #endregion

        #region Funciones

        /// <summary>
        /// Loads history record IdB, or starts a new one, fills it, saves it and returns the save
        /// result. The date, TotalVericacion and Accion are written once and kept on later calls
        /// for the same IdB. Message, Articulo and the three counts are overwritten each time, and
        /// the totals are overwritten only when dtTotales has rows. Every Validate method calls it
        /// on success and again in its catch, so a failing run updates a record it may already have
        /// written. Any exception is rethrown with a Spanish prefix joined directly to the inner
        /// message.
        /// </summary>
        public int GuardarBitacoraVerificacion(int TotalVericacion, String mensaje, String Acccion, CLS_Enums_Info.ArticleType CurrentArticle, DataTable dtRFCsInternos, int IdB, DataTable dtTotales)
        {
            try
            {
                // A null result means no record exists for IdB. An existing record keeps its
                // stored values except where the steps below overwrite them.
                CLS_HistorialVerificacionArticulo69Info ltsHistorialVerificacionArticulo69 = new CLS_HistorialVerificacionArticulo69BAL().GetEntityObject(IdB); ;

                if (ltsHistorialVerificacionArticulo69 == null)
                {
                    ltsHistorialVerificacionArticulo69 = new CLS_HistorialVerificacionArticulo69Info();
                    // Formatting to "yyyy-MM-dd HH:mm:ss" and parsing back drops fractional
                    // seconds, so 10:15:30.742 is stored as 10:15:30. The date is set only for a
                    // new record, so repeat calls for the same IdB never move it.
                    ltsHistorialVerificacionArticulo69.FechaVerificacion = Convert.ToDateTime(DateTime.Now.ToString("yyyy-MM-dd HH:mm:ss"));
                }

                // Only a zero total is replaced. A record already holding 120 keeps 120 when a
                // later call passes 5, so the first nonzero count written for IdB stays.
                if (ltsHistorialVerificacionArticulo69.TotalVericacion == 0)
                {
                    ltsHistorialVerificacionArticulo69.TotalVericacion = TotalVericacion;
                }

                // Overwritten on every call. Successful runs pass an empty string and error paths
                // pass the exception text, so the last call decides what the record shows.
                ltsHistorialVerificacionArticulo69.Message = mensaje;
                // Like the total, the action is written once and kept while it is non-empty.
                if (string.IsNullOrEmpty(ltsHistorialVerificacionArticulo69.Accion)) 
                {
                    ltsHistorialVerificacionArticulo69.Accion = Acccion;
                }

                // Only Articulo69 gives "69"; Articulo69B and any other value give "69-B".
                if (CurrentArticle == CLS_Enums_Info.ArticleType.Articulo69)
                {
                    ltsHistorialVerificacionArticulo69.Articulo = "69";
                }
                else
                {
                    ltsHistorialVerificacionArticulo69.Articulo = "69-B";
                }

                // Typed as object because DataTable.Compute returns object and gives DBNull when a
                // SUM finds no non-null values. The boxed zero is what remains when nothing is
                // summed.
                Object CantidadComprobantesProveedores = 0; 
                Object CantidadComprobantesClientes = 0; 
                Object CantidadComprobantesEncontrados = 0;
                // Local defaults for the twelve totals. A cell that is empty in dtTotales sets its
                // total to 0 rather than keeping the record's old value.
                int TotalComprobantesProveedores_GDA=0;
                double MontoTotalProveedores_GDA=0; 
                int TotalComprobantesClientes_GDA=0; 
                double MontoTotalClientes_GDA=0; 
                int TotalComprobantes_GDA=0; 
                double MontoTotalComprobantes_GDA=0; 
                int TotalComprobantesProveedores_AUD=0; 
                double MontoTotalProveedores_AUD=0; 
                int TotalComprobantes_AUD=0; 
                double MontoTotalClientes_AUD=0; 
                int TotalComprobantesClientes_AUD=0; 
                double MontoTotalComprobantes_AUD=0;

                // Every call in this class passes null here, so the three counts saved below come
                // out as 0 on each save from these methods.
                if (dtRFCsInternos!=null)
				{
					if (dtRFCsInternos.Rows.Count > 0)
                {
                    // The empty filter sums over all rows. A table lacking any of the three
                    // columns makes Compute throw, and the catch rewraps that exception.
                    CantidadComprobantesProveedores = dtRFCsInternos.Compute("SUM(TOTAL_COMPROBANTES_PROVEEDOR)", "");
                    CantidadComprobantesClientes = dtRFCsInternos.Compute("SUM(TOTAL_COMPROBANTES_CLIENTE)", "");
                    CantidadComprobantesEncontrados = dtRFCsInternos.Compute("SUM(TOTAL_COMPROBANTES_ENCONTRADOS)", "");
                }
				}
                

                // Only the first row is read. DBNull.ToString() returns an empty string, so each
                // check skips null cells and leaves that total at zero. A missing column makes the
                // indexer throw, and text that is not a number makes Convert throw; both end in
                // the catch.
                if (dtTotales != null && dtTotales.Rows.Count > 0)
                {
                    if (!String.IsNullOrEmpty(dtTotales.Rows[0]["TotalComprobantesProveedores_GDA"].ToString()))
                    {
                        // Convert.ToInt32 on a decimal or double cell rounds to the nearest
                        // integer with ties to even, so 12.5 becomes 12 and 13.5 becomes 14.
                        TotalComprobantesProveedores_GDA  = Convert.ToInt32(dtTotales.Rows[0]["TotalComprobantesProveedores_GDA"]);
                    }

                    if (!String.IsNullOrEmpty(dtTotales.Rows[0]["MontoTotalProveedores_GDA"].ToString()))
                    {
                        MontoTotalProveedores_GDA = Convert.ToDouble(dtTotales.Rows[0]["MontoTotalProveedores_GDA"]);
                    }

                    if (!String.IsNullOrEmpty(dtTotales.Rows[0]["TotalComprobantesClientes_GDA"].ToString()))
                    {
                        TotalComprobantesClientes_GDA = Convert.ToInt32(dtTotales.Rows[0]["TotalComprobantesClientes_GDA"]);
                    }

                    if (!String.IsNullOrEmpty(dtTotales.Rows[0]["MontoTotalClientes_GDA"].ToString()))
                    {
                        MontoTotalClientes_GDA = Convert.ToDouble(dtTotales.Rows[0]["MontoTotalClientes_GDA"]);
                    }

                    if (!String.IsNullOrEmpty(dtTotales.Rows[0]["TotalComprobantes_GDA"].ToString()))
                    {
                        TotalComprobantes_GDA = Convert.ToInt32(dtTotales.Rows[0]["TotalComprobantes_GDA"]);
                    }

                    if (!String.IsNullOrEmpty(dtTotales.Rows[0]["MontoTotalComprobantes_GDA"].ToString()))
                    {
                        MontoTotalComprobantes_GDA = Convert.ToDouble(dtTotales.Rows[0]["MontoTotalComprobantes_GDA"]);
                    }

                    if (!String.IsNullOrEmpty(dtTotales.Rows[0]["TotalComprobantesProveedores_AUD"].ToString()))
                    {
                        TotalComprobantesProveedores_AUD = Convert.ToInt32(dtTotales.Rows[0]["TotalComprobantesProveedores_AUD"]);
                    }

                    if (!String.IsNullOrEmpty(dtTotales.Rows[0]["MontoTotalProveedores_AUD"].ToString()))
                    {
                        MontoTotalProveedores_AUD = Convert.ToDouble(dtTotales.Rows[0]["MontoTotalProveedores_AUD"]);
                    }

                    if (!String.IsNullOrEmpty(dtTotales.Rows[0]["TotalComprobantes_AUD"].ToString()))
                    {
                        TotalComprobantes_AUD = Convert.ToInt32(dtTotales.Rows[0]["TotalComprobantes_AUD"]);
                    }

                    if (!String.IsNullOrEmpty(dtTotales.Rows[0]["MontoTotalClientes_AUD"].ToString()))
                    {
                        MontoTotalClientes_AUD = Convert.ToDouble(dtTotales.Rows[0]["MontoTotalClientes_AUD"]);
                    }

                    if (!String.IsNullOrEmpty(dtTotales.Rows[0]["TotalComprobantesClientes_AUD"].ToString()))
                    {
                        TotalComprobantesClientes_AUD = Convert.ToInt32(dtTotales.Rows[0]["TotalComprobantesClientes_AUD"]);
                    }

                    if (!String.IsNullOrEmpty(dtTotales.Rows[0]["MontoTotalComprobantes_AUD"].ToString()))
                    {
                        MontoTotalComprobantes_AUD = Convert.ToDouble(dtTotales.Rows[0]["MontoTotalComprobantes_AUD"]);
                    }

                    // These assignments sit inside the dtTotales check, so a call with null or an
                    // empty table leaves the record's earlier totals unchanged.
                    ltsHistorialVerificacionArticulo69.TotalComprobantesProveedores_GDA = TotalComprobantesProveedores_GDA;
                    ltsHistorialVerificacionArticulo69.MontoTotalProveedores_GDA = MontoTotalProveedores_GDA;
                    ltsHistorialVerificacionArticulo69.TotalComprobantesClientes_GDA = TotalComprobantesClientes_GDA;
                    ltsHistorialVerificacionArticulo69.MontoTotalClientes_GDA = MontoTotalClientes_GDA;
                    ltsHistorialVerificacionArticulo69.TotalComprobantes_GDA = TotalComprobantes_GDA;
                    ltsHistorialVerificacionArticulo69.MontoTotalComprobantes_GDA = MontoTotalComprobantes_GDA;
                    ltsHistorialVerificacionArticulo69.TotalComprobantesProveedores_AUD = TotalComprobantesProveedores_AUD;
                    ltsHistorialVerificacionArticulo69.MontoTotalProveedores_AUD = MontoTotalProveedores_AUD;
                    ltsHistorialVerificacionArticulo69.TotalComprobantes_AUD = TotalComprobantes_AUD;
                    ltsHistorialVerificacionArticulo69.MontoTotalClientes_AUD = MontoTotalClientes_AUD;
                    ltsHistorialVerificacionArticulo69.TotalComprobantesClientes_AUD = TotalComprobantesClientes_AUD;
                    ltsHistorialVerificacionArticulo69.MontoTotalComprobantes_AUD = MontoTotalComprobantes_AUD;
                }

                // A SUM over only null cells yields DBNull, which is stored as 0 instead of
                // reaching Convert.
                if (CantidadComprobantesEncontrados != null && CantidadComprobantesEncontrados != System.DBNull.Value)
                {
                    ltsHistorialVerificacionArticulo69.CantidadRFCClientes = Convert.ToInt32(CantidadComprobantesEncontrados);
                }
                else
                {
                    ltsHistorialVerificacionArticulo69.CantidadRFCClientes = 0;
                }

                if (CantidadComprobantesClientes != null && CantidadComprobantesClientes != System.DBNull.Value)
                {
                    ltsHistorialVerificacionArticulo69.CantidadRFCProveedores = Convert.ToInt32(CantidadComprobantesClientes);
                }
                else
                {
                    ltsHistorialVerificacionArticulo69.CantidadRFCProveedores = 0;
                }

                if (CantidadComprobantesProveedores != null && CantidadComprobantesProveedores != System.DBNull.Value)
                {
                    ltsHistorialVerificacionArticulo69.CantidadEncontrados = Convert.ToInt32(CantidadComprobantesProveedores);
                }
                else
                {
                    ltsHistorialVerificacionArticulo69.CantidadEncontrados = 0;
                }

                // A fresh BAL instance performs the save; the instance used for loading is not
                // kept.
                var bHistorialVerificacionArticulo69 = new CLS_HistorialVerificacionArticulo69BAL();

				return numFilasAfectadas = bHistorialVerificacionArticulo69.Save(ltsHistorialVerificacionArticulo69);
            }
            catch (Exception TempError)
            {
                throw new Exception(string.Concat("Error al momento de guardar es historial de verificación.", TempError.Message));
            }
        }

        /// <summary>
        /// Delegates to the instance DAL. On failure the caller's connection is closed before the
        /// wrapped exception is thrown, so a Validate method that called it reaches its own catch
        /// with the connection already closed. Closing it again there has no effect.
        /// </summary>
        public DataTable GetTotalInvoices(SqlConnection Connection, CLS_Enums_Info.OriginType Origen, CLS_Enums_Info.InvoicesModule InvoiceModule)
        {
            DataTable dt = new DataTable();
            try
            {
                return dt = this.objDataHandler.GetTotalInvoices(Connection, Origen, InvoiceModule);
            }
            catch (Exception TempError)
            {
                Connection.Close();
                throw new Exception("Error al momento de recuperar el total de facturas." + TempError.Message);
            }
        }

        /// <summary>
        /// Checks a comma-separated RFC list against Article 69. The RFCs go into a one-column
        /// table. The local path stages and validates them with ValidateListArticle69_V2, first on
        /// the project database when IdProject is above zero, then on Connection if that gave no
        /// rows. The remote path sends them as XML to the web service. Either way the results are
        /// bulk-loaded into TMP_ plus the process id, with the layout of the downloaded XML, and a
        /// history record is saved. Connection is closed on any failure.
        /// </summary>
        public void ValidateIndividualArticulo69(CLS_Enums_Info.OriginType Origen, String RFcs, CLS_Enums_Info.VerificationType TipoVerificacion, ref SqlConnection Connection, int IdB, CLS_Enums_Info.SaveInvoiceTotals SaveInvoiceV, CLS_Enums_Info.InvoicesModule InvoiceModule)
        {
            var nameTable           = "";
            var Iniciales           = "";
            var Mensaje             = "";
            var dtRfcs              = new DataTable();
            var dtRFCsInternos      = new DataTable();
            var dtRFCsMinetra       = new DataTable();
            var dtRFCsCalim         = new DataTable();
            var dtRFCs              = new DataTable();
            var dtNewClients        = new DataTable();
            var dtTotales           = new DataTable();
            var connectionProject = new SqlConnection();
			var bGeneralConfig = new CLS_ConfiguracionLNBAL();
			
            string[] RFCSeparados;
			
			dtRfcs.Columns.Add(CLS_EntityObject_Globals.PKRfcs, typeof(string));
			
			// Read before the try so the catch can test IdProject. A failure here escapes
			// unwrapped and writes no history.
			var ltConfiguracionLN = bGeneralConfig.GetGeneralConfigInfo();
			
            var intRFCTotal = 0;
			
			try
			{
				// The split keeps empty entries and the loop skips them, so "A,,B" gives two rows.
				// An entry of only spaces passes the check and is stored as an empty string after
				// Trim. A null RFcs throws inside the try and ends in the catch. Split never
				// returns null or an empty array, so both guards below always pass.
				RFCSeparados = RFcs.Split(new string[] { "," }, StringSplitOptions.None);
				
				if (RFCSeparados != null)
				{
					if (RFCSeparados.Length > 0)
					{
						intRFCTotal = 0;
						foreach (string stValorRFC in RFCSeparados)
						{
							DataRow drRFC;
							if (!string.IsNullOrEmpty(stValorRFC))
							{
								drRFC = dtRfcs.NewRow();
								drRFC[CLS_EntityObject_Globals.PKRfcs] = stValorRFC.Trim();
								dtRfcs.Rows.Add(drRFC);
							}
						}
						
			
						// Counts stored rows, so "A, B," gives 2. It is set before any staging, so
						// the error log also records it.
						intRFCTotal = dtRfcs.Rows.Count;
						var bArticulo69 = new CLS_Articulo69BAL();
						var mvarCLS_VerificationDAL = new CLS_VerificationDAL();
						var Funciones = new BusinessLayer.Funciones.Funciones();

						// IdProcess is read from the type, so runs that see the same value target
						// the same TMP_ table name.
						nameTable = "TMP_" + CLS_DownloadVersionState.IdProcess;
						
						// No separator is inserted, so DirDescargaXML has to end with one for the
						// path to point inside that folder.
						string strUrl = string.Concat(ltConfiguracionLN.DirDescargaXML, CLS_DownloadVersionState.FilemanagerScheduling);
						DataSet dsArticuloA69A = new DataSet();
                        // The dataset read from this file supplies the column layout that
                        // CreateTableTMP and BulkIns use. A missing or unreadable file throws
                        // here, before any database work.
                        dsArticuloA69A.ReadXml(strUrl);
						
						if (LORVAVEX.EVRERA.GLOBAL.gUsuario != null)
						{
							Iniciales = LORVAVEX.EVRERA.GLOBAL.gUsuario.Iniciales;
						}

						if (TipoVerificacion == CLS_Enums_Info.VerificationType.Local)
						{
							var BkCLS_DownloadDAL = new CLS_DownloadDAL();
							// With a project configured, a separate connection is opened from the
							// project's connection string, the RFCs are staged and validated
							// there, and that connection is closed before the main connection is
							// used.
							if (ltConfiguracionLN.IdProject > 0)
							{
								string connectionString = Funciones.NewConnectionString(ltConfiguracionLN.IdProject);
								connectionProject = new SqlConnection(connectionString);
								connectionProject.Open();
								BkCLS_DownloadDAL.CreateTableRFCIndividual(CLS_DownloadDAL.BookNameRFC, connectionProject);
								BkCLS_DownloadDAL.BulkInsIndividual(dtRfcs, CLS_DownloadDAL.BookNameRFC, connectionProject);
								dtNewClients = mvarCLS_VerificationDAL.ValidateListArticle69_V2(strUrl, connectionProject, connectionString);
								connectionProject.Close();
							}
							
							// The RFC table is created and filled on the main connection in every
							// local run, whether or not the project lookup returned rows.
							BkCLS_DownloadDAL.CreateTableRFCIndividual(CLS_DownloadDAL.BookNameRFC, Connection);
							BkCLS_DownloadDAL.BulkInsIndividual(dtRfcs, CLS_DownloadDAL.BookNameRFC, Connection);
							
							// Fallback: with no project, or a project lookup returning nothing,
							// validation runs on Connection with this instance's ConnectionString,
							// so that property has to be set before a local run.
							if (dtNewClients == null || dtNewClients.Rows.Count == 0)
							{
								dtNewClients = mvarCLS_VerificationDAL.ValidateListArticle69_V2(strUrl, Connection, ConnectionString);
							}

                            // The TMP table takes its layout from the XML dataset, and the
                            // validation rows are then bulk-loaded into it on the main connection.
                            BkCLS_DownloadDAL.CreateTableTMP(dsArticuloA69A, nameTable, Connection);
                            BkCLS_DownloadDAL.BulkIns(dtNewClients, nameTable, dsArticuloA69A, Connection);
							
						}
						else
						{
							ValidacionWebService objWebService = new ValidacionWebService();
							AuthSoapHd objAuth = new AuthSoapHd();

							objAuth.UserName = UserConsultasTerceros;
							objAuth.Password = PassConsultasTerceros;
							var BkCLS_DownloadDAL = new CLS_DownloadDAL();
							// isFinished stays true until a call succeeds, and the loop runs while
							// it is true. Each failure costs one of five attempts, and each of the
							// first four a 5-second pause, so a service that always fails adds
							// about 20 seconds of waiting. The fifth failure is rethrown at once,
							// and the run goes through the catch at the end of the method.
							var isFinished = true;
							var maximumAttempts = 5;
							// Naming the table before GetXml makes the XML elements carry
							// BookNameRFC. The XML text is built once and re-parsed into a fresh
							// XmlDocument on each attempt.
							dtRfcs.TableName = CLS_DownloadDAL.BookNameRFC;
							var ds = new DataSet { Tables = { dtRfcs } };
							var stringXML = ds.GetXml();
							while (isFinished && maximumAttempts > 0)
							{
								try
								{
									objWebService.AuthSoapHdValue = objAuth;
									XmlDocument xmlRfcs = new XmlDocument();
									xmlRfcs.LoadXml(stringXML);
									objWebService.Timeout = -1;
									dtNewClients = objWebService.ValidateListArticle69_V2(xmlRfcs);
									isFinished = false;
								}
								catch (Exception)
								{
									--maximumAttempts;
									if (maximumAttempts == 0) throw;
									Thread.Sleep(5000);
								}
							}

							// Both the results table and the RFC table end up on the main
							// connection; no project database is used in this branch.
							BkCLS_DownloadDAL.CreateTableTMP(dsArticuloA69A, nameTable, Connection);
							BkCLS_DownloadDAL.BulkIns(dtNewClients, nameTable, dsArticuloA69A, Connection);
							BkCLS_DownloadDAL.CreateTableRFCIndividual(CLS_DownloadDAL.BookNameRFC, Connection);
							BkCLS_DownloadDAL.BulkInsIndividual(dtRfcs, CLS_DownloadDAL.BookNameRFC, Connection);
						
						}

						// With Guardar, invoice totals are read before logging. If that read
						// fails, GetTotalInvoices closes Connection and the catch below logs the
						// failure instead.
						if (SaveInvoiceV == CLS_Enums_Info.SaveInvoiceTotals.Guardar)
						{
							dtTotales = GetTotalInvoices(Connection, Origen, InvoiceModule);
							// Success passes an empty message, which clears any earlier error text
							// on the record. The null argument leaves the three counts at zero.
							this.GuardarBitacoraVerificacion(intRFCTotal, Mensaje, CLS_EntityObject_Globals.bArticulo69, CLS_Enums_Info.ArticleType.Articulo69, null, IdB, dtTotales);
						}
						else
						{
							this.GuardarBitacoraVerificacion(intRFCTotal, Mensaje, CLS_EntityObject_Globals.bArticulo69, CLS_Enums_Info.ArticleType.Articulo69, null, IdB, null);
						}
					}
				}
			}
			catch (Exception TempError)
			{
				// An unopened SqlConnection can be closed without error, so closing
				// connectionProject does no harm when the failure came before it was opened. The
				// history call records the failure under the same IdB, and if that call throws,
				// its exception replaces the original one.
				Connection.Close();
				
				if (ltConfiguracionLN.IdProject > 0)
				{
					connectionProject.Close();
				}
				
				this.GuardarBitacoraVerificacion(intRFCTotal, TempError.Message, CLS_EntityObject_Globals.bArticulo69, CLS_Enums_Info.ArticleType.Articulo69, null, IdB, null);
				throw new Exception("Error al momento de realizar el proceso de verificación artículo 69, ex: " + TempError.Message);
			}
		}

        /// <summary>
        /// Checks every supplier or client RFC read from the database against Article 69, by the
        /// same local or remote route as the individual check. After staging, both branches also
        /// run InsertBookA69 with the origin and the user's initials, and then the run is logged.
        /// With Origen None both suppliers and clients are read; any other origin reads only that
        /// group.
        /// </summary>
        public void ValidateGeneralArticulo69ByList(CLS_Enums_Info.OriginType Origen, CLS_Enums_Info.VerificationType TipoVerificacion, ref SqlConnection Connection, int IdB, CLS_Enums_Info.SaveInvoiceTotals SaveInvoiceV, CLS_Enums_Info.InvoicesModule InvoiceModule)
        {
            var bArticulo69 = new CLS_Articulo69BAL();
            var dtRfcs  = new DataTable();
            var dt      = new DataTable();
            var dtRFCsCalim = new DataTable();
            string Mensaje = string.Empty;
            var connectionProject = new SqlConnection();
			dtRfcs.Columns.Add(CLS_EntityObject_Globals.PKRfcs, typeof(string));
			
			var bGeneralConfig = new CLS_ConfiguracionLNBAL();

			var ltConfiguracionLN = bGeneralConfig.GetGeneralConfigInfo();
			int intRFC = 0;
			try
			{
                var Funciones = new BusinessLayer.Funciones.Funciones();
				var mvarCLS_VerificationDAL = new CLS_VerificationDAL();
				string strUrl = string.Concat(ltConfiguracionLN.DirDescargaXML, CLS_DownloadVersionState.FilemanagerScheduling);
				string nameTable = "TMP_" + CLS_DownloadVersionState.IdProcess;
				string Iniciales = string.Empty;
				if (LORVAVEX.EVRERA.GLOBAL.gUsuario != null)
				{
					Iniciales = LORVAVEX.EVRERA.GLOBAL.gUsuario.Iniciales;
				}
				else
				{
					// Runs without a logged user are attributed to "ADM" when the book rows are
					// inserted.
					Iniciales = "ADM";
				}
                
                var objData = new CLS_Articulo69DAL();

                if (Origen != CLS_Enums_Info.OriginType.None)
                {
                    dtRfcs = objData.GetSuppliersOrClient(Origen, Connection);
                }
                else
                {
                    dtRfcs = objData.GetSuppliersAndClient(Connection);
                }

				// Renamed so that GetXml and the bulk helpers treat it as the RFC book table. The
				// table returned by the DAL is used as is.
				dtRfcs.TableName = CLS_DownloadDAL.BookNameRFC;
				// Counted before the XML file is read, so a failure in any later step still logs
				// the number of RFCs loaded.
				intRFC = dtRfcs.Rows.Count;

				var dsArticuloA69A = new DataSet();
				dsArticuloA69A.ReadXml(strUrl);

				if (TipoVerificacion == CLS_Enums_Info.VerificationType.Local)
				{
                    var objDatdaDownload = new CLS_DownloadDAL();
                    // Project validation as in the individual check; its result is kept unless it
                    // is null or empty.
                    if (ltConfiguracionLN.IdProject > 0)
                    {
                        var stringConecction = Funciones.NewConnectionString(ltConfiguracionLN.IdProject);
                        connectionProject = new SqlConnection(stringConecction);
                        connectionProject.Open();
                        objDatdaDownload.CreateTableRFCIndividual(CLS_DownloadDAL.BookNameRFC, connectionProject);
                        objDatdaDownload.BulkInsIndividual(dtRfcs, CLS_DownloadDAL.BookNameRFC, connectionProject);

                        dt = mvarCLS_VerificationDAL.ValidateListArticle69_V2(strUrl, connectionProject, stringConecction);
                        
                        connectionProject.Close();
                    }
                    
                    objDatdaDownload.CreateTableRFCIndividual(CLS_DownloadDAL.BookNameRFC, Connection);
                    objDatdaDownload.BulkInsIndividual(dtRfcs, CLS_DownloadDAL.BookNameRFC, Connection);

                    // Falls back to the main connection when no project is set or the project gave
                    // no rows.
                    if (dt == null || dt.Rows.Count == 0)
                    {
                        dt = mvarCLS_VerificationDAL.ValidateListArticle69_V2(strUrl, Connection, ConnectionString);
                    }

                    objDatdaDownload.CreateTableTMP(dsArticuloA69A, nameTable, Connection);
                    objDatdaDownload.BulkIns(dt, nameTable, dsArticuloA69A, Connection);
				

					// Called only after the RFC and TMP tables are filled on Connection.
					bArticulo69.InsertBookA69(Origen, Iniciales, Connection);
				}
				else
				{
					// Built once from the DAL table; each retry re-parses it.
					string stringTXT = new DataSet { Tables = { dtRfcs } }.GetXml();
					ValidacionWebService objWebService = new ValidacionWebService();
					AuthSoapHd objAuth = new AuthSoapHd();
					objAuth.UserName = UserConsultasTerceros;
					objAuth.Password = PassConsultasTerceros;

                    var objDatdaDownload = new CLS_DownloadDAL();

                    var maximumAttempts = 5;
					var isFinished = true;
					// Same five-attempt retry as the individual check. The header is reassigned
					// and the XML re-parsed on each pass, and the fifth failure propagates to the
					// outer catch, which logs it and rethrows.
					while (isFinished && maximumAttempts > 0)
					{
						try
						{
							objWebService.AuthSoapHdValue = objAuth;
                            XmlDocument xmlRfcs = new XmlDocument();
                            xmlRfcs.LoadXml(stringTXT);
							objWebService.Timeout = -1;
							dt = objWebService.ValidateListArticle69_V2(xmlRfcs);
							isFinished = false;
						}
						catch (Exception)
						{
							--maximumAttempts;
							if (maximumAttempts == 0) throw;
							Thread.Sleep(5000);
						}
					}

                    // In this branch the RFC table is staged only after the service call, so a
                    // service that fails five times leaves nothing staged by this run.
                    objDatdaDownload.CreateTableRFCIndividual(CLS_DownloadDAL.BookNameRFC, Connection);
                    objDatdaDownload.BulkInsIndividual(dtRfcs, CLS_DownloadDAL.BookNameRFC, Connection);

                    objDatdaDownload.CreateTableTMP(dsArticuloA69A, nameTable, Connection);
                    objDatdaDownload.BulkIns(dt, nameTable, dsArticuloA69A, Connection);

                    bArticulo69.InsertBookA69(Origen, Iniciales, Connection);
                }

				if (SaveInvoiceV == CLS_Enums_Info.SaveInvoiceTotals.Guardar)
				{
					var dtTotales = GetTotalInvoices(Connection, Origen, InvoiceModule);
					this.GuardarBitacoraVerificacion(intRFC, Mensaje, CLS_EntityObject_Globals.bArticulo69, CLS_Enums_Info.ArticleType.Articulo69, null, IdB, dtTotales);
				}
				else
				{
					this.GuardarBitacoraVerificacion(intRFC, Mensaje, CLS_EntityObject_Globals.bArticulo69, CLS_Enums_Info.ArticleType.Articulo69, null, IdB, null);
				}
			}
			catch (Exception TempError)
			{
				Connection.Close();
				
				if (ltConfiguracionLN.IdProject > 0)
				{
					connectionProject.Close();
				}
				
				this.GuardarBitacoraVerificacion(intRFC, TempError.Message, CLS_EntityObject_Globals.bArticulo69, CLS_Enums_Info.ArticleType.Articulo69, null, IdB, null);
				throw new Exception("Error al momento de realizar la verificacion general del article 69, ex:" + TempError.Message);
			}
		}

        /// <summary>
        /// Article 69-B version of the individual check, with the same parsing, routing, retry and
        /// staging. It uses IdProcess_69_B, the 69-B XML file and the 69-B validators, and saves
        /// the history as "69-B". Unlike the Article 69 version, the RFC count is taken after the
        /// XML file is read, so a missing file logs a count of 0.
        /// </summary>
        public void ValidateIndividualArticulo69B(CLS_Enums_Info.OriginType Origen, String RFcs, CLS_Enums_Info.VerificationType TipoVerificacion, ref SqlConnection Connection, int IdB, CLS_Enums_Info.SaveInvoiceTotals SaveInvoiceV, CLS_Enums_Info.InvoicesModule InvoiceModule)
        {
            var nameTable           = "";
            var Iniciales           = "";
            var Mensaje             = "";
            var dtRfcs              = new DataTable();
            var dtRFCsInternos      = new DataTable();
            var dtRFCsCalim         = new DataTable();
            var dtRFCs              = new DataTable();
            var dtNewClients        = new DataTable();
            var connectionProject = new SqlConnection();

			dtRfcs.Columns.Add(CLS_EntityObject_Globals.PKRfcs, typeof(string));
			var intRFCTotal = 0;
			
			var bGeneralConfig = new CLS_ConfiguracionLNBAL();

			var ltConfiguracionLN = bGeneralConfig.GetGeneralConfigInfo();
				
			string[] RFCSeparados;
					
			try
			{
				RFCSeparados = RFcs.Split(new string[] { "," }, StringSplitOptions.None);
				
				if (RFCSeparados != null)
				{
					if (RFCSeparados.Length > 0)
					{
						foreach (string stValorRFC in RFCSeparados)
						{
							DataRow drRFC;
							if (!string.IsNullOrEmpty(stValorRFC))
							{
								drRFC = dtRfcs.NewRow();
								drRFC[CLS_EntityObject_Globals.PKRfcs] = stValorRFC.Trim();
								dtRfcs.Rows.Add(drRFC);
							}
						}

                        var bArticulo69B = new CLS_Articulo69B_BAL();
						var mvarCLS_VerificationDAL = new CLS_VerificationDAL();
						var Funciones = new BusinessLayer.Funciones.Funciones();
		
						// Keyed to IdProcess_69_B, so this temp table is kept apart from the
						// Article 69 one whenever the two ids differ.
						nameTable = "TMP_" + CLS_DownloadVersionState.IdProcess_69_B;
						string strUrl = string.Concat(ltConfiguracionLN.DirDescargaXML, CLS_DownloadVersionState.Articulo69BFileManager);
						DataSet dsArticuloA69B = new DataSet();
						dsArticuloA69B.ReadXml(strUrl);

						intRFCTotal = dtRfcs.Rows.Count;
						
						if (LORVAVEX.EVRERA.GLOBAL.gUsuario != null)
						{
							Iniciales = LORVAVEX.EVRERA.GLOBAL.gUsuario.Iniciales;
						}

						if (TipoVerificacion == CLS_Enums_Info.VerificationType.Local)
						{
                            var BkCLS_DownloadDAL = new CLS_DownloadDAL();
							// Project database first, as in the Article 69 check, but validated
							// with ValidateListArticle69B_V2.
							if (ltConfiguracionLN.IdProject > 0)
							{
								string connectionString = Funciones.NewConnectionString(ltConfiguracionLN.IdProject);
								connectionProject = new SqlConnection(connectionString);
								connectionProject.Open();
								BkCLS_DownloadDAL.CreateTableRFCIndividual(CLS_DownloadDAL.BookNameRFC, connectionProject);
								BkCLS_DownloadDAL.BulkInsIndividual(dtRfcs, CLS_DownloadDAL.BookNameRFC, connectionProject);
								dtNewClients = mvarCLS_VerificationDAL.ValidateListArticle69B_V2(strUrl, connectionProject, connectionString);
								connectionProject.Close();
							}
							
							BkCLS_DownloadDAL.CreateTableRFCIndividual(CLS_DownloadDAL.BookNameRFC, Connection);
							BkCLS_DownloadDAL.BulkInsIndividual(dtRfcs, CLS_DownloadDAL.BookNameRFC, Connection);
							
							// Falls back to the main connection with this instance's
							// ConnectionString when the project gave nothing.
							if (dtNewClients == null || dtNewClients.Rows.Count == 0)
							{
								dtNewClients = mvarCLS_VerificationDAL.ValidateListArticle69B_V2(strUrl, Connection, ConnectionString);
							}
							
                            BkCLS_DownloadDAL.CreateTableTMP(dsArticuloA69B, nameTable, Connection);
                            BkCLS_DownloadDAL.BulkIns(dtNewClients, nameTable, dsArticuloA69B, Connection);
							
						}
						else
						{
							ValidacionWebService objWebService = new ValidacionWebService();
							AuthSoapHd objAuth = new AuthSoapHd();

							objAuth.UserName = UserConsultasTerceros;
							objAuth.Password = PassConsultasTerceros;
							var BkCLS_DownloadDAL = new CLS_DownloadDAL();
							int maximumAttempts = 5;
							bool isFinished = true;
							dtRfcs.TableName = CLS_DownloadDAL.BookNameRFC;
							var ds = new DataSet { Tables = { dtRfcs } };
							var stringXML = ds.GetXml();
							// Same five-attempt retry with 5-second pauses; the last failure goes
							// to the outer catch.
							while (isFinished && maximumAttempts > 0)
							{
								try
								{
									objWebService.AuthSoapHdValue = objAuth;
									XmlDocument xmlRfcs = new XmlDocument();
									xmlRfcs.LoadXml(stringXML);
									objWebService.Timeout = -1;
									dtNewClients = objWebService.ValidateListArticle69B_V2(xmlRfcs);
									isFinished = false;
								}
								catch (Exception)
								{
									--maximumAttempts;
									if (maximumAttempts == 0) throw;
									Thread.Sleep(5000);
								}
							}
		
							// As in the Article 69 remote branch, the results table is staged
							// before the RFC table, both on the main connection.
							BkCLS_DownloadDAL.CreateTableTMP(dsArticuloA69B, nameTable, Connection);
							BkCLS_DownloadDAL.BulkIns(dtNewClients, nameTable, dsArticuloA69B, Connection);
							BkCLS_DownloadDAL.CreateTableRFCIndividual(CLS_DownloadDAL.BookNameRFC, Connection);
							BkCLS_DownloadDAL.BulkInsIndividual(dtRfcs, CLS_DownloadDAL.BookNameRFC, Connection);
							
						}
						
						if (SaveInvoiceV == CLS_Enums_Info.SaveInvoiceTotals.Guardar)
						{
							DataTable dtTotales = GetTotalInvoices(Connection, Origen, InvoiceModule);

							// Articulo69B makes the record's Articulo "69-B"; the action argument
							// is the same as in the Article 69 checks.
							this.GuardarBitacoraVerificacion(intRFCTotal, Mensaje, CLS_EntityObject_Globals.bArticulo69, CLS_Enums_Info.ArticleType.Articulo69B, null, IdB, dtTotales);
						}
						else
						{
							this.GuardarBitacoraVerificacion(intRFCTotal, Mensaje, CLS_EntityObject_Globals.bArticulo69, CLS_Enums_Info.ArticleType.Articulo69B, null, IdB, null);
						}
					}
				}
			}
			catch (Exception TempError)
			{
				Connection.Close();
				
				if (ltConfiguracionLN.IdProject > 0)
				{
					connectionProject.Close();
				}
				
				this.GuardarBitacoraVerificacion(intRFCTotal, TempError.Message, CLS_EntityObject_Globals.bArticulo69, CLS_Enums_Info.ArticleType.Articulo69B, null, IdB, null);
				throw new Exception("Error al momento de realizar el proceso de verificación artículo 69, ex: " + TempError.Message);
			}
		}

        /// <summary>
        /// Article 69-B version of the general check, with RFCs from GetSuppliersOrClient or
        /// GetSuppliersAndClient. Unlike the Article 69 general check, InsertBookA69B runs once
        /// after either branch. The RFC count is taken after the XML file is read, so a missing
        /// file logs a count of 0.
        /// </summary>
        public void ValidateGeneralArticulo69B_ByList(CLS_Enums_Info.OriginType Origen, CLS_Enums_Info.VerificationType TipoVerificacion, ref SqlConnection Connection, int IdB, CLS_Enums_Info.SaveInvoiceTotals SaveInvoiceV, CLS_Enums_Info.InvoicesModule InvoiceModule)
        {
            var bArticulo69B = new CLS_Articulo69B_BAL();
            var dtRFCsCalim = new DataTable();
            var dtRfcs  = new DataTable();
            var dt      = new DataTable();
            string Mensaje = string.Empty;
            var connectionProject = new SqlConnection();
			var bGeneralConfig = new CLS_ConfiguracionLNBAL();

			var ltConfiguracionLN = bGeneralConfig.GetGeneralConfigInfo();

			dtRfcs.Columns.Add(CLS_EntityObject_Globals.PKRfcs, typeof(string));
			int intRFC = 0;
			try
			{
                
                var Funciones = new BusinessLayer.Funciones.Funciones();
				var mvarCLS_VerificationDAL = new CLS_VerificationDAL();
				string strUrl = string.Concat(ltConfiguracionLN.DirDescargaXML, CLS_DownloadVersionState.Articulo69BFileManager);
				string nameTable = "TMP_" + CLS_DownloadVersionState.IdProcess_69_B;
				string Iniciales = string.Empty;
                var objData = new CLS_Articulo69DAL();

                if (Origen != CLS_Enums_Info.OriginType.None)
                {
                    dtRfcs = objData.GetSuppliersOrClient(Origen, Connection);
                }
                else
                {
                    dtRfcs = objData.GetSuppliersAndClient(Connection);
                }
				
				dtRfcs.TableName = CLS_DownloadDAL.BookNameRFC;
				var dsArticuloA69B = new DataSet();
				dsArticuloA69B.ReadXml(strUrl);
				intRFC = dtRfcs.Rows.Count;
				
				if (LORVAVEX.EVRERA.GLOBAL.gUsuario != null)
				{
					Iniciales = LORVAVEX.EVRERA.GLOBAL.gUsuario.Iniciales;
				}
				else
				{
					Iniciales = "ADM";
				}

				if (TipoVerificacion == CLS_Enums_Info.VerificationType.Local)
				{
                    var objProcedures = new CLS_DownloadDAL();

                    // Project validation first, then the main-connection staging and fallback,
                    // following the Article 69 general check.
                    if (ltConfiguracionLN.IdProject > 0)
                    {
                        var conectionString = Funciones.NewConnectionString(ltConfiguracionLN.IdProject);
                        connectionProject = new SqlConnection(conectionString);
                        connectionProject.Open();
                        objProcedures.CreateTableRFCIndividual(CLS_DownloadDAL.BookNameRFC, connectionProject);
                        objProcedures.BulkInsIndividual(dtRfcs, CLS_DownloadDAL.BookNameRFC, connectionProject);

                        dt = mvarCLS_VerificationDAL.ValidateListArticle69B_V2(strUrl, connectionProject, conectionString);
                        connectionProject.Close();
                    }

                    objProcedures.CreateTableRFCIndividual(CLS_DownloadDAL.BookNameRFC, Connection);
                    objProcedures.BulkInsIndividual(dtRfcs, CLS_DownloadDAL.BookNameRFC, Connection);

                    if (dt == null || dt.Rows.Count == 0)
                    {
                        dt = mvarCLS_VerificationDAL.ValidateListArticle69B_V2(strUrl, Connection, ConnectionString);
                    }

                    objProcedures.CreateTableTMP(dsArticuloA69B, nameTable, Connection);
                    objProcedures.BulkIns(dt, nameTable, dsArticuloA69B, Connection);
				}
				else
				{
                    string stringTXT = new DataSet { Tables = { dtRfcs } }.GetXml();
                    ValidacionWebService objWebService = new ValidacionWebService();
                    AuthSoapHd objAuth = new AuthSoapHd();
                    objAuth.UserName = UserConsultasTerceros;
                    objAuth.Password = PassConsultasTerceros;
					var BkCLS_DownloadDAL = new CLS_DownloadDAL();
					var maximumAttempts = 5;
					var isFinished = true;

					// Same five-attempt retry; the XML is re-parsed from stringTXT on every pass.
					while (isFinished && maximumAttempts > 0)
					{
						try
						{
							objWebService.AuthSoapHdValue = objAuth;
                            XmlDocument xmlRfcs = new XmlDocument();
                            xmlRfcs.LoadXml(stringTXT);
							objWebService.Timeout = -1;
							dt = objWebService.ValidateListArticle69B_V2(xmlRfcs);
							isFinished = false;
						}
						catch (Exception)
						{
							--maximumAttempts;
							if (maximumAttempts == 0) throw;
							Thread.Sleep(5000);
						}
						
					}

                    // Staged after the service call: RFC table first, then the results.
                    BkCLS_DownloadDAL.CreateTableRFCIndividual(CLS_DownloadDAL.BookNameRFC, Connection);
                    BkCLS_DownloadDAL.BulkInsIndividual(dtRfcs, CLS_DownloadDAL.BookNameRFC, Connection);

                    BkCLS_DownloadDAL.CreateTableTMP(dsArticuloA69B, nameTable, Connection);
                    BkCLS_DownloadDAL.BulkIns(dt, nameTable, dsArticuloA69B, Connection);
                }

                // Reached from both branches, only after staging. A failure here goes to the catch
                // like any other step.
                bArticulo69B.InsertBookA69B(Origen, Iniciales, Connection);

                if (SaveInvoiceV == CLS_Enums_Info.SaveInvoiceTotals.Guardar)
				{
					var dtTotales = GetTotalInvoices(Connection, Origen, InvoiceModule);

					this.GuardarBitacoraVerificacion(intRFC, Mensaje, CLS_EntityObject_Globals.bArticulo69, CLS_Enums_Info.ArticleType.Articulo69B, null, IdB, dtTotales);
				}
				else
				{
					this.GuardarBitacoraVerificacion(intRFC, Mensaje, CLS_EntityObject_Globals.bArticulo69, CLS_Enums_Info.ArticleType.Articulo69B, null, IdB, null);
				}
			}
			catch (Exception TempError)
			{
				Connection.Close();
				
				if (ltConfiguracionLN.IdProject > 0)
				{
					connectionProject.Close();
				}
				
				this.GuardarBitacoraVerificacion(intRFC, TempError.Message, CLS_EntityObject_Globals.bArticulo69, CLS_Enums_Info.ArticleType.Articulo69B, null, IdB, null);
				throw new Exception("Error al momento de realizar la verificacion general del article69 B, ex:" + TempError.Message);
			}
		}

        /// <summary>
        /// Acuse de la verificación.
        /// </summary>
        public List<Object> AcuseVerificacion69(string Acuse, DataTable dt, CLS_Enums_Info.ArticleType CurrentArticle, GridCheckBoxRowSelector TempGridCheckMark, string FechaVerificacion)
        {
            try
            {
                List<Object> Reporte = new List<object>();

                DataSet AcuseRegistro = null;
				string ReportPath = string.Empty;

                // AcuseRegistros either returns a dataset holding PrevDetallesAcuse or throws, so
                // the later null check and table lookup always find the table.
                AcuseRegistro = this.AcuseRegistros(Acuse, dt, CurrentArticle, TempGridCheckMark, FechaVerificacion);
                CLS_ReportsBAL bReport = new CLS_ReportsBAL();

                // Callers rely on position: the dataset at index 0 and the report path at index 1.
                Reporte.Add(AcuseRegistro);

                string RPTName = String.Empty;

                // Only Articulo69 picks the 69 report; any other value picks the 69-B one.
                if (CurrentArticle == CLS_Enums_Info.ArticleType.Articulo69)
                {
                    RPTName = "RepTotalVerificacion69";
                }
                else
                {
                    RPTName = "RepTotalVerificacion69B";
                }

                string DirReporte = bReport.LookForReportRPT(RPTName);
                Reporte.Add(DirReporte);

                if (AcuseRegistro != null && AcuseRegistro.Tables["PrevDetallesAcuse"].Rows.Count > 0)
                {
                    // The startup folder path is joined with a backslash, so it assumes Windows
                    // paths.
                    ReportPath = Application.StartupPath + @"\AcuseReportVerificacion";

                    // Any failure while writing the XML copy is ignored. The file goes to the
                    // startup folder under AcuseReportVerificacion, in a subfolder named after
                    // Acuse, and both folders are created here when missing.
                    try
                    {
                        Directory.CreateDirectory(ReportPath + @"\" + Acuse);
                        AcuseRegistro.WriteXml(ReportPath + @"\" + Acuse + @"\_diskColumn.xml");
                    }
                    catch (System.Exception)
                    {

                    }
                }
                else
                {
                    // The message box blocks until it is dismissed, and Reporte is still returned
                    // afterwards.
                    MessageBox.Show("No se pudo generar el acuse correctamente.", "Archivo Acuse", MessageBoxButtons.OK);
                }

                return Reporte;
            }
            catch (Exception TempError)
            {
                throw new Exception("Error al momento de generar el acuse de verificacion." + TempError.Message);
            }
        }

        /// <summary>
        /// Returns a dataset named after Acuse with two tables. PrevAcuse holds one row with the
        /// verification date and "69" or "69-B". PrevDetallesAcuse has the schema of dt and a copy
        /// of each row selected in the grid. Blank cells are then filled by ReconstructTablesDS,
        /// and errors are rethrown with a Spanish prefix.
        /// </summary>
        public DataSet AcuseRegistros(string Acuse, DataTable dt, CLS_Enums_Info.ArticleType CurrentArticle, GridCheckBoxRowSelector TempGridCheckMark, string FechaVerificacion)
        {
            try
            {
                DataSet tmpDs = new DataSet(Acuse);
                DataTable dtTemp = new DataTable("PrevAcuse");
                DataTable dtTempDetails = new DataTable("PrevDetallesAcuse");

                // Clone copies columns and constraints but no rows, so the details table starts
                // empty with dt's layout.
                DataTable dtTempSP = dt.Clone();
                dtTempSP.TableName = "PrevDetallesAcuse";

                // Both header columns default to string, so the date is stored as the text passed
                // in.
                dtTemp.Columns.Add("FechaVerificacion");
                dtTemp.Columns.Add("TipoVerificacion");

                DataRow drNewRow = dtTemp.NewRow();

                if (CurrentArticle == CLS_Enums_Info.ArticleType.Articulo69)
                {
                    drNewRow["TipoVerificacion"] = "69";
                }
                else
                {
                    drNewRow["TipoVerificacion"] = "69-B";
                }

                drNewRow["FechaVerificacion"] = FechaVerificacion;
                dtTemp.Rows.Add(drNewRow);

                tmpDs.Tables.Add(dtTemp);

                // The grid's selected items have to be DataRowView objects. Any other item gives
                // null from the cast, and the resulting NullReferenceException ends in the catch.
                // ImportRow copies values and row state into the details table and leaves the
                // grid's source row untouched.
                for (int i = 0; i < TempGridCheckMark.SelectedCount; ++i)
                {
                    DataRow drTemp = dtTempSP.NewRow();
                    drTemp = (TempGridCheckMark.GetSelectedRow(i) as DataRowView).Row;
                    dtTempSP.ImportRow(drTemp);
                }

                tmpDs.Tables.Add(dtTempSP);

                // The returned 1 or 0 is not checked, so a fill that fails partway still yields
                // the dataset with some blanks left.
                this.ReconstructTablesDS(tmpDs);

                return tmpDs;
            }
            catch (Exception TempError)
            {
                throw new Exception("Error al momento de obtener los resultado para dar una previa acuse de verificacion." + TempError.Message);
            }
        }

        /// <summary>
        /// Replaces every null or blank cell in every table with a default for its column type: "-"
        /// for strings, 0 for Int32, Double and Decimal, 1 January 2000 for dates, false for
        /// booleans and the default instance for other value types. A blank cell in a column of any
        /// other type switches that column to string and writes "-". Returns 1 when the pass
        /// finishes and 0 on any exception, leaving the cells already replaced as they are.
        /// </summary>
        private int ReconstructTablesDS(DataSet dsTablas)
        {
            try
            {
                if (dsTablas != null)
                {
                    if (dsTablas.Tables.Count > 0)
                    {
                        foreach (DataTable Tabla in dsTablas.Tables)
                        {
                            if (Tabla.Rows.Count > 0)
                            {
                                foreach (DataRow row in Tabla.Rows)
                                {
                                    foreach (DataColumn column in Tabla.Columns)
                                    {
                                        // A cell counts as blank if it is DBNull or its text trims
                                        // to empty. A string "   " becomes "-", while 0 or false
                                        // are left alone.
                                        if (row[column.ColumnName] == System.DBNull.Value || row[column.ColumnName].ToString().Trim() == string.Empty)
                                        {
                                            // Created for each blank cell but used only for
                                            // DateTime columns.
                                            DateTime dtDefault = new DateTime(2000, 01, 01);

                                            if (column.DataType == System.Type.GetType("System.String"))
                                            {
                                                row[column.ColumnName] = "-";
                                            }
                                            else if (column.DataType == System.Type.GetType("System.Int32"))
                                            {
                                                row[column.ColumnName] = 0;
                                            }
                                            else if (column.DataType == System.Type.GetType("System.DateTime"))
                                            {
                                                row[column.ColumnName] = dtDefault;
                                            }
                                            else if (column.DataType == System.Type.GetType("System.Double"))
                                            {
                                                row[column.ColumnName] = 0.0;
                                            }
                                            else if (column.DataType == System.Type.GetType("System.Decimal"))
                                            {
                                                row[column.ColumnName] = 0.0;
                                            }
                                            else if (column.DataType == System.Type.GetType("System.Boolean"))
                                            {
                                                row[column.ColumnName] = false;
                                            }
                                            else if (column.DataType.IsValueType)
                                            {
                                                // Covers value types not listed above: a blank Int64
                                                // cell becomes 0, and a blank TimeSpan cell becomes
                                                // zero length.
                                                row[column.ColumnName] = Activator.CreateInstance(column.DataType);
                                            }
                                            else
                                            {
                                                column.DataType = System.Type.GetType("System.String");
                                                row[column.ColumnName] = "-";
                                            }
                                        }
                                    }
                                }
                            }
                        }
                    }
                }
                return 1;
            }
            catch (Exception)
            {
                return 0;
            }
        }

        /// <summary>
        /// Sends a comma-separated RFC list to the service and returns its history table for
        /// Article 69, or for 69-B with any other article value. There is one attempt and no retry,
        /// and any exception is rethrown as a new exception carrying only the original message.
        /// </summary>
        public DataTable ConsultarHistorialArticulo(String RFCs, CLS_Enums_Info.ArticleType CurrentArticle)
        {
            try
            {
                DataTable Response = new DataTable();
                DataTable dtRfcs = new DataTable();

                // Columns.Add with only a name creates a string column. Splitting follows the same
                // rules as the individual checks: empty entries are skipped and the others
                // trimmed.
                dtRfcs.Columns.Add(CLS_EntityObject_Globals.PKRfcs);
                string[] RFCSeparados = RFCs.Split(new string[] { "," }, StringSplitOptions.None);
                for (int i = 0; i < RFCSeparados.Length; i++)
                {
                    DataRow drRFC;
                    if (!string.IsNullOrEmpty(RFCSeparados[i]))
                    {
                        drRFC = dtRfcs.NewRow();
                        drRFC[CLS_EntityObject_Globals.PKRfcs] = RFCSeparados[i].Trim();
                        dtRfcs.Rows.Add(drRFC);
                    }
                }

                // Named so the XML sent carries BookNameRFC, as in the verification calls.
                dtRfcs.TableName = CLS_DownloadDAL.BookNameRFC;

                ValidacionWebService objWebService = new ValidacionWebService();
                AuthSoapHd objAuth = new AuthSoapHd();
                objAuth.UserName = UserConsultasTerceros;
                objAuth.Password = PassConsultasTerceros;
                objWebService.AuthSoapHdValue = objAuth;

                string stringTXT = new DataSet { Tables = { dtRfcs } }.GetXml();
                XmlDocument xmlRfcs = new XmlDocument();
                xmlRfcs.LoadXml(stringTXT);
                objWebService.Timeout = -1;

                if (CurrentArticle == CLS_Enums_Info.ArticleType.Articulo69)
                {
                    Response =  objWebService.GetHistoryRFCs69(xmlRfcs);
                }
                else
                {
                    Response = objWebService.GetHistoryRFCs69B(xmlRfcs);
                }

                return Response;
            }
            catch (Exception TempError)
            {
                throw new Exception(TempError.Message);
            }
        }
        #endregion
        /// <summary>
        /// Registers a launcher button for the given integrator configuration when none matches
        /// yet. Nothing is saved for an id of zero or less, when FindBy finds a match, or when the
        /// icon path is empty or the file is absent. It returns true in every case and catches no
        /// exceptions. The icon upload reads gUsuario.Iniciales, so a logged user is needed when a
        /// button is actually saved.
        /// </summary>
        public bool addButonIntegrador(int IntegradorId)
        {
            LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.InternalBooks.CLS_ButtonInfo eButton;
            string rutaIcono = string.Empty;
            var bButtons = new LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.InternalBooks.CLS_Button();
            int numeroBoton = 0;
            if (IntegradorId > 0)
            {
                BusinessLayer.Funciones.Funciones TempFun = new BusinessLayer.Funciones.Funciones();

                // Search criteria: configuration id, program name, section name and prompt.
                eButton = new LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.InternalBooks.CLS_ButtonInfo()
                {
                    IdConfiguracion = IntegradorId,
                    ProgramName = "Libros Internos",
                    ProgramSectionName = "Módulo de lista negra",
                    Prompt = LORVAVEX.MINETRA.CoreFoundation.CLS_ApplicationsNames.sEBookLN,

                };

                var ltButton = bButtons.FindBy(eButton);
                // A null or empty result both mean no button exists yet.
                if (ltButton == null || ltButton.Count <= 0)
                {
                    // Repeats the search values, then fills the remaining fields for the new
                    // button.
                    eButton.IdConfiguracion = IntegradorId;
                    eButton.ProgramName = "Libros Internos";
                    eButton.ProgramSectionName = "Módulo de lista negra";
                    eButton.Prompt = LORVAVEX.MINETRA.CoreFoundation.CLS_ApplicationsNames.sEBookLN;
                    eButton.MinetraOptionType = LORVAVEX.MINETRA.CoreFoundation.Estuder.EntityObjects.CLS_OptionTypeInfo.eMinetraElement.EElement;
                    eButton.Description = "Integrador de LÃ­bros Internos";
                    eButton.ExeFullPath = "TraducV5.exe";
                    eButton.ExeParameters = "";
                    eButton.Order = 2;
                    eButton.Enabled = true;
                    eButton.ProcessType = LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.InternalBooks.CLS_ButtonInfo.eType.Messaging;
                    // The button is saved only when the icon file exists, so a missing icon means
                    // no button and no error.
                    rutaIcono = TempFun.GetResourceIcon_Path("IEBook.ico");
                    if (!string.IsNullOrEmpty(rutaIcono))
                    {
                        if (File.Exists(rutaIcono))
                        {
                            eButton.IconPath = rutaIcono;
                            // Save's return value is passed as the button number for the icon
                            // upload.
                            numeroBoton = bButtons.Save(eButton);
                            bButtons.UploadIconImageFile(numeroBoton, rutaIcono, LORVAVEX.EVRERA.GLOBAL.gUsuario.Iniciales);
                        }
                    }
                }
            }               
            return true;
        }

        public delegate void Callback(object sender, LORVAVEX.EVRERA.BackgroundTask.CLS_BackgroundResponseInfo e);
    }
}
