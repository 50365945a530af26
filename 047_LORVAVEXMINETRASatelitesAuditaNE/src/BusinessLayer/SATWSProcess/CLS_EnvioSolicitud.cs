/*
 * Sends a request to the SAT web service for a bulk download of CFDI records over a date range,
 * and records each accepted request both locally and on a central server. EnviarSolicitud builds
 * the request from the company data, the general configuration and the date properties, while
 * EnviarSolicitudporfechadividida copies the settings of a stored request onto a new date range.
 * Both methods follow the same path: load data, validate, check for duplicates locally and then
 * centrally, send to the SAT, and save only when the SAT answers with code "5000". Progress goes
 * to a daily log file, and the last feedback message is also kept so that a connected ServerZero
 * client can ask for it.
 */
using System;
using System.IO;
using System.Collections.Generic;

using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.SATWSProcess;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.AuditaNET;
using LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.DefaultBooks;
using LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.DefaultBooks;

using AuditaNET;
using AuditaNET.Requester;

using System.Xml.Linq;
using System.Reflection;
using LORVAVEX.EVRERA.BusinessLayer;
using System.IO.Compression;

namespace LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer.SATWSProcess
{
	/// <summary>
	/// Holds the request parameters as properties plus state that the send methods fill in. An
	/// instance can be reused, but RFCEmisor, RFCReceptor and controlsolicitudesInfo are never
	/// reset, so values from an earlier call stay in place.
	/// </summary>
	public class CLS_EnvioSolicitud
	{
		/// <summary>
		/// Start of the range to request. When DiasAnterioresAyer is positive, the send methods
		/// overwrite it.
		/// </summary>
		public DateTime FechaInicial { get; set; }
		/// <summary>
		/// End day of the range. EnviarSolicitud extends it to one second before the following
		/// midnight.
		/// </summary>
		public DateTime FechaFinal { get; set; }
		/// <summary>
		/// Chooses which RFC gets the company RFC. IsFormValid accepts only the integer values 0
		/// and 1.
		/// </summary>
		public CLS_SatCfdiDiarioInfo.Tipo Tipo { get; set; }
		public bool Sobreescribir { get; set; }
		public bool MantenerXML { get; set; }
		/// <summary>
		/// When greater than zero, the send methods replace FechaInicial and FechaFinal with dates
		/// counted back from today.
		/// </summary>
		public int DiasAnterioresAyer { get; set; }
		/// <summary>
		/// Only read when DiasAnterioresAyer is positive. In that case it makes the range a single
		/// day.
		/// </summary>
		public bool SoloUltimoDia { get; set; }
		public bool dontOpenMonitor { get; set; }
		/// <summary>
		/// Base folder for the log. Log writes under ExecutionPath\AuditaNetTMP.
		/// </summary>
		public string ExecutionPath { get; set; }
		private CLS_CompaniaBAL CompanyBAL = new CLS_CompaniaBAL();
		private CLS_CompaniaInfo CompanyInfo;
		private CLS_GeneralConfig_Info GeneralConfigInfo;
		/// <summary>
		/// One control record, shared across calls. Each accepted request overwrites its
		/// Idsolicitud and Id before it is saved.
		/// </summary>
		private CLS_controlsolicitudInfo controlsolicitudesInfo= new CLS_controlsolicitudInfo();
		CLS_ServerZeroClient SZCliente = null;
		/// <summary>
		/// The last message logged with IsFeedBack set to true. It is returned to ServerZero on
		/// FeedBack requests.
		/// </summary>
		private string ServerZeroFeedBack;
		private string RFCEmisor;
		private string RFCReceptor;
		/// <summary>
		/// Backing field for ServerZeroResult. A non-empty value signals a stop or a warning to the
		/// send methods.
		/// </summary>
		private string m_ServerZeroResult;
		public string ServerZeroResult
		{
			get { return this.m_ServerZeroResult; }
			// Assigning a non-blank value also logs it trimmed as feedback, so every early exit
			// that sets this property is recorded.
			set
			{
				this.m_ServerZeroResult = value;
				if (!string.IsNullOrWhiteSpace(this.m_ServerZeroResult))
				{
					this.Log(this.m_ServerZeroResult.Trim());
				}
			}
		}
        private CLS_controlsolicitudBAL controlsolicitudesBAL = new CLS_controlsolicitudBAL();
		#region Conectar con ServerZero
		/// <summary>
		/// Answers requests from the ServerZero client. A FeedBack request gets OK plus the last
		/// feedback message; any other request type gets a Response carrying only the request Id.
		/// Errors are logged without feedback and do not propagate.
		/// </summary>
		private void SZCliente_OnResquest(CLS_ServerZeroClient sender, CLS_ServerZeroClient.Request e)
		{
			try
			{
				CLS_ServerZeroClient.Response Result = new CLS_ServerZeroClient.Response(e.Id);
			
				switch (e.ResquestType)
				{
					case CLS_ServerZeroClient.eRequestType.FeedBack:
						Result.OK = true;
						Result.Description = this.ServerZeroFeedBack;
						break;
				}
				sender.SendResponse(Result);
			}
			catch (Exception ex)
			{
				this.Log("SZCliente_OnResquest: " + ex.Message, false);
			}
		}
		/// <summary>
		/// Registers this process with ServerZero and connects using the host and port from the
		/// application settings. A blank Id falls back to the fixed identifier shown. Connection
		/// errors are only logged, so the send methods still run without a connection.
		/// </summary>
		public void ServerZeroConnect(string Id)
		{
			try
			{
				CLS_ServerZeroClient.Client_Info UnCliente = new CLS_ServerZeroClient.Client_Info()
				{
					Name = "Aálisis de metadatos",
					Description = "Proceso para descargar metadatos de facturas.",
					Module = "AuditaNet",
					Id = (!string.IsNullOrWhiteSpace(Id) ? Id: "b9f2ea22-3cac-44ec-915d-421b6c28981c"),
					Monitorable = false
				};
				this.SZCliente = new CLS_ServerZeroClient(UnCliente);
				// The handler must be attached before Connect so that requests arriving right
				// after connecting are answered.
				this.SZCliente.OnResquest += new CLS_ServerZeroClient.ServerZeroRequestHandler(this.SZCliente_OnResquest);
				this.SZCliente.Connect(Core.Properties.Settings.Default.ServerZeroHostName, Core.Properties.Settings.Default.ServerZeroPort, 1000);
			}
			catch (Exception ex)
			{
				this.Log("ServerZeroConnect: " + ex.Message, false);
			}
		}
		/// <summary>
		/// Does nothing when ServerZeroConnect was never called or failed before the client was
		/// created. All exceptions during disconnect are discarded.
		/// </summary>
		public void ServerZeroDisconnect()
		{
			try
			{
				if (this.SZCliente != null)
				{
					this.SZCliente.Disconnect();
				}
			}
			catch { }
		}
		#endregion Conectar con ServerZero
		/// <summary>
		/// Main send path. Validation and SAT call failures are logged and rethrown as a new
		/// Exception that carries only the message. Duplicates and rejected or unsaved requests set
		/// ServerZeroResult and return normally, so the caller must check ServerZeroResult to tell
		/// success from these outcomes.
		/// </summary>
		public void EnviarSolicitud()
		{
			try
			{
				this.Log("===|INICIA ENVIO DE SOLICITUD DE DESCARGA DE CFDI'S|==================================================================================================", false);

				this.Log("Cargando datos de la empresa...");
				// A company record is required because its Rfc is the requesting RFC and fills
				// either RFCEmisor or RFCReceptor.
				this.CompanyInfo = CompanyBAL.GetCompaniaInfo();
				if (this.CompanyInfo == null)
				{
					throw new Exception("Falta configurar los datos de la empresa");
				}

				this.Log("Cargando configuración general...");
				CLS_GeneralConfig_BAL GeneralConfigBAL = new CLS_GeneralConfig_BAL();
				this.GeneralConfigInfo = GeneralConfigBAL.GetGeneralConfigInfo();
				// An Id of zero or below is treated as configuration that has never been saved.
				if (this.GeneralConfigInfo == null || this.GeneralConfigInfo.Id <= 0)
				{
					throw new Exception("Falta guardar la configuración general");
				}

				//Determinar RFCs
				if (this.Tipo == CLS_SatCfdiDiarioInfo.Tipo.Emitidos)
				{
					// Emitidos makes the company the issuer. Recibidos makes it the receiver. Any
					// other Tipo leaves both fields as they were, and IsFormValid then rejects it.
					this.RFCEmisor = this.CompanyInfo.Rfc;
				}
				else if (this.Tipo == CLS_SatCfdiDiarioInfo.Tipo.Recibidos)
				{
					this.RFCReceptor = this.CompanyInfo.Rfc;
				}

				if (this.DiasAnterioresAyer > 0)
				{
					// For example, with DiasAnterioresAyer = 3 the range starts three days before
					// today. Without SoloUltimoDia it ends yesterday and covers three days; with
					// SoloUltimoDia it covers only that first day.
					this.FechaInicial = DateTime.Today.AddDays(-(this.DiasAnterioresAyer));
					if (this.SoloUltimoDia)
					{
						this.FechaFinal = this.FechaInicial;
					}
					else
					{
						this.FechaFinal = DateTime.Today.AddDays(-(1));
					}
				}

				this.Log("Validando datos ingresados...");
				// Both validators throw instead of returning false, so a failure skips to the
				// outer catch. Code below the if runs only after both pass.
				if (IsFormValid() && IsRankValid())
				{
					CLS_Solicitud_BAL SolicitudBAL = new CLS_Solicitud_BAL();
					#region Crear Solicitud
					CLS_SolicitudInfo SATWSSolicitudInfo = new CLS_SolicitudInfo()
					{
						FechaSolicitud = DateTime.Now,
						FechaInicial = this.FechaInicial,
						FechaFinal = this.FechaFinal.AddDays(1).AddSeconds(-(1)),
						RFCSolicitante = this.CompanyInfo.Rfc,
						RFCEmisor = this.RFCEmisor,
						RFCReceptor = this.RFCReceptor,
						TipoSolicitud = "CFDI",
						EstatusAuditaNET = SolicitudSAT.Status.Nueva,
						ImportClients = this.GeneralConfigInfo.AutoImmportClient,
						ImportEmployes = this.GeneralConfigInfo.AutoImmportTrabajador,
						ImportProducts = this.GeneralConfigInfo.AutoImmportProduct,
						ImportSuppliers = this.GeneralConfigInfo.AutoImmportSupplier,
						ImportEmployesProduct = this.GeneralConfigInfo.AutoImportTrabajadorProduct,
						ImportSuplierProduct = this.GeneralConfigInfo.AutoImportSupplierProduct,
						Overwrite = this.Sobreescribir,
						KeepFiles = this.MantenerXML,
						VerReporte = this.GeneralConfigInfo.VisualizarInmediatamente
					};
					this.Log(string.Format("Solicitud: {{FechaInicial: {0}, FechaFinal: {1}, RFCSolicitante: {2}, TipoComprobante: {3}}}",
						SATWSSolicitudInfo.FechaInicial.ToString("yyyy-MM-dd HH:mm:ss"), SATWSSolicitudInfo.FechaFinal.ToString("yyyy-MM-dd HH:mm:ss"),
						SATWSSolicitudInfo.RFCSolicitante, this.Tipo.ToString()));

					CLS_SatCfdiDiario_BAL SATCFDIDiarioBAL = new CLS_SatCfdiDiario_BAL();
					// An overlap with earlier requests is only logged and does not stop the send.
					if (SATCFDIDiarioBAL.GetEntityObjectByRankStatus(SATWSSolicitudInfo.FechaInicial, SATWSSolicitudInfo.FechaFinal, ((int)this.Tipo)).Count > 0)
					{
						this.Log("Algunas fechas se encuentran inmersas en solicitudes previas...");
					}
					#endregion Crear Solicitud

					#region Verificar que no se encuentra previamente solicitado
					int IdSolicitud = 0;
					string Estatus = string.Empty;
					string IdSolicitudSAT = string.Empty;

					this.Log("Verificando existencia de solicitud en base de datos local...");
					bool ExistRequest = true;
					// SolicitudExist returns the local Id of a matching request, or 0 when there
					// is none. The central server is asked only when nothing matches locally.
					IdSolicitud = SolicitudBAL.SolicitudExist(SATWSSolicitudInfo);
					this.Log("Verificando existencia de solicitud en base de datos central...");
					if (IdSolicitud == 0)
					{
						// ExistRequest is the negation of the server lookup. Here false means a
						// matching request was found, which is also the value set in the
						// local-match branch below.
						ExistRequest = !this.ExistRequestOnServer(SATWSSolicitudInfo, ref IdSolicitud, ref Estatus, ref IdSolicitudSAT);
					}
					else
					{
						ExistRequest = false;
						CLS_SolicitudInfo UnaSolicitudInfo = SolicitudBAL.GetEntityObject(IdSolicitud);
						IdSolicitudSAT = UnaSolicitudInfo.IdSolicitud;
						// Converts the local status to the same text the server returns, so that
						// the "Aceptada" comparison below works for both sources.
						Estatus = CLS_Solicitud_BAL.GetEstatusEquivalent(UnaSolicitudInfo.EstatusAuditaNET);
					}
					#endregion Verificar que no se encuentra previamente solicitado

					#region Si ya fué solicitado entonces arrojar error
					if (ExistRequest == false)
					{
						// The throw and catch only route the chosen message into ServerZeroResult,
						// which logs it. The method then returns before any SAT call, and the
						// finally block still writes the closing banner.
						try
						{
							if (Estatus == "Aceptada")
							{
								throw new Exception("Debe esperar a que la solicitud termine de procesarse, y se descarguen los paquetes.");
							}
							else
							{
								throw new Exception("Ya se ha solicitado previamente esta descarga [IdSolicitud = " + IdSolicitudSAT + "], no se pueden enviar nuevamente los mismos parámetros.");
							}
						}
						catch (Exception ex)
						{
							this.ServerZeroResult = ex.Message;
							return;
						}
					}
					#endregion Si ya fué solicitado entonces arrojar error

					this.Log("Enviando solicitud al SAT...");
					// SendRequestWSSAT fills IdSolicitud, CodEstatus and Mensaje through the ref
					// argument. A non-empty return string is an error and goes to the outer catch.
					string CallResult = CLS_SATWSProcess.SendRequestWSSAT(ref SATWSSolicitudInfo, TipoDescargaMasivaTerceros.CFDI);
					if (!string.IsNullOrEmpty(CallResult))
					{
						throw new Exception(CallResult);
					}
					try
					{
						this.Log(string.Format("Respuesta: {{Id: {0}, CodEstatus: {1}, Mensaje: {2}}}", SATWSSolicitudInfo.IdSolicitud, SATWSSolicitudInfo.CodEstatus, SATWSSolicitudInfo.Mensaje));
						// Only code "5000" counts as acceptance. Any other code is reported
						// through ServerZeroResult and nothing is saved.
						if (SATWSSolicitudInfo.CodEstatus == "5000")
						{
							SATWSSolicitudInfo.EstatusAuditaNET = SolicitudSAT.Status.Aceptada;
							this.controlsolicitudesInfo.Idsolicitud = SATWSSolicitudInfo.IdSolicitud;
							this.Log("Guardando solicitud localmente...");
							// The saves run in order: local request, control record, daily
							// records, then central server. If the central save fails, the local
							// records stay saved and only ServerZeroResult reports the failure.
							SATWSSolicitudInfo.Id = SolicitudBAL.Save(SATWSSolicitudInfo);
							this.controlsolicitudesInfo.Id=this.controlsolicitudesBAL.Save(this.controlsolicitudesInfo);
							new CLS_SatCfdiDiario_BAL().ActualizarPorSolicitud(SATWSSolicitudInfo);

							this.Log("Guardando solicitud centralizadamente...");
							// SaveRequestOnServer returns -1 on any error, so a value of zero or
							// below covers both errors and a non-positive Id from the server.
							if (this.SaveRequestOnServer(SATWSSolicitudInfo) <= 0)
							{
								throw new Exception("La información de la solicitud no se pudo guardar en el Servidor. Contacte soporte técnico para más información.");
							}
						}
						else
						{

							throw new Exception("Al no ser una solicitud aceptada, no se guardará el registro, ni continuará el proceso. Contacte soporte técnico para más información.");
						}
					}
					catch (Exception ex)
					{
						this.ServerZeroResult = ex.Message;
						return;
					}
				}
				// ServerZeroResult can be non-empty here even after success, because IsRankValid
				// stores its "more than 500" warning there.
				if (string.IsNullOrWhiteSpace(this.ServerZeroResult))
				{
					this.Log("Solicitud enviada correctamente");
				}
				else
				{
					this.Log("La solicitud fué enviada pero ocurrió el siguiente conflicto: " + this.ServerZeroResult);
				}
				return;
			}
			catch (Exception ex)
			{
				this.Log(ex.Message);
				// The new exception keeps only the message of the original one.
				throw new Exception(ex.Message);
			}
			finally
			{
				this.Log("===|FINALIZA ENVIO DE SOLICITUD DE DESCARGA DE CFDI'S|================================================================================================" + Environment.NewLine, false);
			}
		}

        /// <summary>
        /// Sends a new request for fechainicial to fechafinal, reusing the RFCs and import options
        /// of the stored request found by idsolicitud. IsFormValid and IsRankValid still check the
        /// FechaInicial and FechaFinal properties and the RFCs derived from Tipo, not the
        /// parameters or the copied RFCs.
        /// </summary>
        public void EnviarSolicitudporfechadividida(string idsolicitud, DateTime fechainicial, DateTime fechafinal)
        {
            try
            {
                this.Log("===|INICIA ENVIO DE SOLICITUD DE DESCARGA DE CFDI'S|==================================================================================================", false);

                this.Log("Cargando datos de la empresa...");
                this.CompanyInfo = CompanyBAL.GetCompaniaInfo();
                if (this.CompanyInfo == null)
                {
                    throw new Exception("Falta configurar los datos de la empresa");
                }

                this.Log("Cargando configuración general...");
                CLS_GeneralConfig_BAL GeneralConfigBAL = new CLS_GeneralConfig_BAL();
                this.GeneralConfigInfo = GeneralConfigBAL.GetGeneralConfigInfo();
                if (this.GeneralConfigInfo == null || this.GeneralConfigInfo.Id <= 0)
                {
                    throw new Exception("Falta guardar la configuración general");
                }

                //Determinar RFCs
                if (this.Tipo == CLS_SatCfdiDiarioInfo.Tipo.Emitidos)
                {
                    this.RFCEmisor = this.CompanyInfo.Rfc;
                }
                else if (this.Tipo == CLS_SatCfdiDiarioInfo.Tipo.Recibidos)
                {
                    this.RFCReceptor = this.CompanyInfo.Rfc;
                }

                if (this.DiasAnterioresAyer > 0)
                {
                    this.FechaInicial = DateTime.Today.AddDays(-(this.DiasAnterioresAyer));
                    if (this.SoloUltimoDia)
                    {
                        this.FechaFinal = this.FechaInicial;
                    }
                    else
                    {
                        this.FechaFinal = DateTime.Today.AddDays(-(1));
                    }
                }

                this.Log("Validando datos ingresados...");
                if (IsFormValid() && IsRankValid())
                {
                    CLS_Solicitud_BAL SolicitudBAL = new CLS_Solicitud_BAL();
                    #region Crear Solicitud
                    CLS_SolicitudInfo SATWSSolicitudInfo = new CLS_SolicitudInfo();
                    // The new object created on the line above is replaced by the stored request.
                    // That stored request supplies every setting copied below.
                    SATWSSolicitudInfo = SolicitudBAL.GetEntityObjectId(idsolicitud);
                    // Unlike EnviarSolicitud, this keeps fechafinal exactly as passed, without
                    // extending it to the end of the day.
                    CLS_SolicitudInfo SATWSSolicitudInfodivida = new CLS_SolicitudInfo()
                    {
                        FechaSolicitud = DateTime.Now,
                        FechaInicial = fechainicial,
                        FechaFinal = fechafinal,
                        RFCSolicitante = SATWSSolicitudInfo.RFCSolicitante,
                        RFCEmisor = SATWSSolicitudInfo.RFCEmisor,
                        RFCReceptor = SATWSSolicitudInfo.RFCReceptor,
                        TipoSolicitud = "CFDI",
                        EstatusAuditaNET = SolicitudSAT.Status.Nueva,
                        ImportClients = SATWSSolicitudInfo.ImportClients,
                        ImportEmployes = SATWSSolicitudInfo.ImportEmployes,
                        ImportProducts = SATWSSolicitudInfo.ImportProducts,
                        ImportSuppliers = SATWSSolicitudInfo.ImportSuppliers,
                        ImportEmployesProduct = SATWSSolicitudInfo.ImportEmployesProduct,
                        ImportSuplierProduct = SATWSSolicitudInfo.ImportSuplierProduct,
                        Overwrite = SATWSSolicitudInfo.Overwrite,
                        KeepFiles = SATWSSolicitudInfo.KeepFiles,
                        VerReporte = SATWSSolicitudInfo.VerReporte
                    };
                    this.Log(string.Format("Solicitud: {{FechaInicial: {0}, FechaFinal: {1}, RFCSolicitante: {2}, TipoComprobante: {3}}}",
                        SATWSSolicitudInfodivida.FechaInicial.ToString("yyyy-MM-dd HH:mm:ss"), SATWSSolicitudInfodivida.FechaFinal.ToString("yyyy-MM-dd HH:mm:ss"),
                        SATWSSolicitudInfodivida.RFCSolicitante, this.Tipo.ToString()));

                    CLS_SatCfdiDiario_BAL SATCFDIDiarioBAL = new CLS_SatCfdiDiario_BAL();
                    if (SATCFDIDiarioBAL.GetEntityObjectByRankStatus(SATWSSolicitudInfodivida.FechaInicial, SATWSSolicitudInfodivida.FechaFinal, ((int)this.Tipo)).Count > 0)
                    {
                        this.Log("Algunas fechas se encuentran inmersas en solicitudes previas...");
                    }
                    #endregion Crear Solicitud

                    #region Verificar que no se encuentra previamente solicitado
                    int IdSolicitud = 0;
                    string Estatus = string.Empty;
                    string IdSolicitudSAT = string.Empty;

                    this.Log("Verificando existencia de solicitud en base de datos local...");
                    bool ExistRequest = true;
                    // The duplicate check uses the new range, so a range that matches the stored
                    // request is reported as already requested.
                    IdSolicitud = SolicitudBAL.SolicitudExist(SATWSSolicitudInfodivida);
                    this.Log("Verificando existencia de solicitud en base de datos central...");
                    if (IdSolicitud == 0)
                    {
                        // Same rule as in EnviarSolicitud: false means a matching request exists.
                        ExistRequest = !this.ExistRequestOnServer(SATWSSolicitudInfodivida, ref IdSolicitud, ref Estatus, ref IdSolicitudSAT);
                    }
                    else
                    {
                        ExistRequest = false;
                        CLS_SolicitudInfo UnaSolicitudInfo = SolicitudBAL.GetEntityObject(IdSolicitud);
                        IdSolicitudSAT = UnaSolicitudInfo.IdSolicitud;
                        Estatus = CLS_Solicitud_BAL.GetEstatusEquivalent(UnaSolicitudInfo.EstatusAuditaNET);
                    }
                    #endregion Verificar que no se encuentra previamente solicitado

                    #region Si ya fué solicitado entonces arrojar error
                    if (ExistRequest == false)
                    {
                        try
                        {
                            if (Estatus == "Aceptada")
                            {
                                throw new Exception("Debe esperar a que la solicitud termine de procesarse, y se descarguen los paquetes.");
                            }
                            else
                            {
                                throw new Exception("Ya se ha solicitado previamente esta descarga [IdSolicitud = " + IdSolicitudSAT + "], no se pueden enviar nuevamente los mismos parámetros.");
                            }
                        }
                        catch (Exception ex)
                        {
                            this.ServerZeroResult = ex.Message;
                            return;
                        }
                    }
                    #endregion Si ya fué solicitado entonces arrojar error

                    this.Log("Enviando solicitud al SAT...");
                    // Only the new object is sent and saved. The stored request loaded from
                    // idsolicitud is not changed.
                    string CallResult = CLS_SATWSProcess.SendRequestWSSAT(ref SATWSSolicitudInfodivida, TipoDescargaMasivaTerceros.CFDI);
                    if (!string.IsNullOrEmpty(CallResult))
                    {
                        throw new Exception(CallResult);
                    }
                    try
                    {
                        this.Log(string.Format("Respuesta: {{Id: {0}, CodEstatus: {1}, Mensaje: {2}}}", SATWSSolicitudInfodivida.IdSolicitud, SATWSSolicitudInfodivida.CodEstatus, SATWSSolicitudInfodivida.Mensaje));
                        if (SATWSSolicitudInfodivida.CodEstatus == "5000")
                        {
                            SATWSSolicitudInfodivida.EstatusAuditaNET = SolicitudSAT.Status.Aceptada;
                            this.controlsolicitudesInfo.Idsolicitud = SATWSSolicitudInfodivida.IdSolicitud;
                            this.Log("Guardando solicitud localmente...");
                            // The order of saves matches EnviarSolicitud, and so does the way a
                            // failure on the central server is handled.
                            SATWSSolicitudInfodivida.Id = SolicitudBAL.Save(SATWSSolicitudInfodivida);
                            this.controlsolicitudesInfo.Id = this.controlsolicitudesBAL.Save(this.controlsolicitudesInfo);
                            new CLS_SatCfdiDiario_BAL().ActualizarPorSolicitud(SATWSSolicitudInfodivida);

                            this.Log("Guardando solicitud centralizadamente...");
                            if (this.SaveRequestOnServer(SATWSSolicitudInfodivida) <= 0)
                            {
                                throw new Exception("La información de la solicitud no se pudo guardar en el Servidor. Contacte soporte técnico para más información.");
                            }
                        }
                        else
                        {

                            throw new Exception("Al no ser una solicitud aceptada, no se guardará el registro, ni continuará el proceso. Contacte soporte técnico para más información.");
                        }
                    }
                    catch (Exception ex)
                    {
                        this.ServerZeroResult = ex.Message;
                        return;
                    }
                }
                if (string.IsNullOrWhiteSpace(this.ServerZeroResult))
                {
                    this.Log("Solicitud enviada correctamente");
                }
                else
                {
                    this.Log("La solicitud fué enviada pero ocurrió el siguiente conflicto: " + this.ServerZeroResult);
                }
                return;
            }
            catch (Exception ex)
            {
                this.Log(ex.Message);
                throw new Exception(ex.Message);
            }
            finally
            {
                this.Log("===|FINALIZA ENVIO DE SOLICITUD DE DESCARGA DE CFDI'S|================================================================================================" + Environment.NewLine, false);
            }
        }


        /// <summary>
        /// Usar servicio web que contiene los mismos métodos que en la definición del servicio original:
        /// </summary>
        private bool ExistRequestOnServer(CLS_SolicitudInfo SATWSSolicitudInfo, ref int Id, ref string Estatus, ref string IdSolicitudSAT)
		{
			try
			{
				Dictionary<string, string> ExistRequestParams = new Dictionary<string, string>();
				// Dates are sent with the hour not padded to two digits ("H"), unlike the "HH"
				// format used in the log lines.
				ExistRequestParams.Add("InitialDate", SATWSSolicitudInfo.FechaInicial.ToString("yyyy-MM-dd H:mm:ss"));
				ExistRequestParams.Add("FinalDate", SATWSSolicitudInfo.FechaFinal.ToString("yyyy-MM-dd H:mm:ss"));
				ExistRequestParams.Add("RFCRequest", SATWSSolicitudInfo.RFCSolicitante);
				ExistRequestParams.Add("RFCSender", SATWSSolicitudInfo.RFCEmisor);
				ExistRequestParams.Add("RFCReceiver", SATWSSolicitudInfo.RFCReceptor);
				ExistRequestParams.Add("RequestType", SATWSSolicitudInfo.TipoSolicitud);

				CLS_RequestService MyWS = new CLS_RequestService();
				// The request is built under the "Solicitud" element. The answer is read by
				// element paths such as Response/Answer/Result/Value.
				XDocument BeforeRequest = MyWS.CreateXML_Call("Solicitud", ExistRequestParams);
				XDocument Response = MyWS.GetRequestSAT(BeforeRequest);
				string result = MyWS.GetValueAttrib(Response, new string[] { "Response", "Answer", "Result", "Value" });
				MyWS.GetValueAttrib(Response, new string[] { "Response", "Answer", "Result", "Message" });
				string comentarios = MyWS.GetValueAttrib(Response, new string[] { "Response", "Answer", "Result", "Comments" });
				// Non-empty Comments means the server reported an error.
				if (!string.IsNullOrEmpty(comentarios))
				{
					throw new Exception(comentarios);
				}
				// A missing Value converts to 0 and returns false. A non-numeric Value throws
				// FormatException.
				if (Convert.ToInt32(result) > 0)
				{
					Id = Convert.ToInt32(result);
					// Status and SAT request Id are read from the first matching Entity.
					// EnviarSolicitud compares the status with "Aceptada".
					Estatus = MyWS.GetValueAttrib(Response, new string[] { "Response", "Entities", "Entity", "StatusSAT" });
					IdSolicitudSAT =MyWS.GetValueAttrib(Response, new string[] { "Response", "Entities", "Entity", "IdRequestSAT" });
					return true;
				}
				return false;
			}
			catch (Exception ex)
			{
				throw ex;
			}
		}

       
        /// <summary>
        /// Stores an accepted request on the central server and returns the Id the server reports.
        /// Every exception, including non-empty Comments or a non-numeric Value, is logged without
        /// feedback and turned into -1.
        /// </summary>
        private int SaveRequestOnServer(CLS_SolicitudInfo SATWSSolicitudInfo)
		{
			try
			{
				Dictionary<string, string> SaveRequestParams = new Dictionary<string, string>();
				SaveRequestParams.Add("InitialDate", SATWSSolicitudInfo.FechaInicial.ToString("yyyy-MM-dd H:mm:ss"));
				SaveRequestParams.Add("FinalDate", SATWSSolicitudInfo.FechaFinal.ToString("yyyy-MM-dd H:mm:ss"));
				SaveRequestParams.Add("RFCRequest", SATWSSolicitudInfo.RFCSolicitante);
				SaveRequestParams.Add("RFCSender", SATWSSolicitudInfo.RFCEmisor);
				SaveRequestParams.Add("RFCReceiver", SATWSSolicitudInfo.RFCReceptor);
				SaveRequestParams.Add("RequestType", SATWSSolicitudInfo.TipoSolicitud);
				SaveRequestParams.Add("IdRequestSAT", SATWSSolicitudInfo.IdSolicitud);
				// The status is always sent as "Aceptada", because the send methods call this only
				// after code "5000". An Id of "0" asks the server to create the record.
				SaveRequestParams.Add("StatusSAT", "Aceptada");
				SaveRequestParams.Add("Id", "0");

				CLS_RequestService MyWS = new CLS_RequestService();
				XDocument BeforeRequest = MyWS.CreateXML_Call("Solicitud", SaveRequestParams);
				XDocument Response = MyWS.SaveRequestSAT(BeforeRequest);
				string result = MyWS.GetValueAttrib(Response, new string[] { "Response", "Answer", "Result", "Value" });
				MyWS.GetValueAttrib(Response, new string[] { "Response", "Answer", "Result", "Message" });
				string comentarios = MyWS.GetValueAttrib(Response, new string[] { "Response", "Answer", "Result", "Comments" });
				if (!string.IsNullOrEmpty(comentarios))
				{
					throw new Exception(comentarios);
				}

				return Convert.ToInt32(result);
			}
			catch (Exception exception)
			{
				Log("SaveRequestOnServer: " + exception.Message, false);
				return -1;
			}
		}

		#region Validaciones
		/// <summary>
		/// Checks the dates, RFCs and Tipo and throws one error when any check fails. Each later
		/// failing check overwrites sResult, so only the last failure in this order is reported.
		/// For example, an invalid Tipo hides an inverted date range.
		/// </summary>
		private bool IsFormValid()
		{
			string sResult = string.Empty;
			if (string.IsNullOrEmpty(this.FechaInicial.ToString()))
			{
				sResult = "Falta capturar la fecha inicial.";
			}

			if (string.IsNullOrEmpty(this.FechaFinal.ToString()))
			{
				sResult = "Falta capturar la fecha final.";
			}

			if (DateTime.Compare(this.FechaInicial, this.FechaFinal) > 0)
			{
				sResult = "La fecha inicial debe ser menor a la final.";
			}

			// Compares both RFCs with the company RFC. After the Emitidos or Recibidos assignment
			// in the send methods, one of them matches.
			if (this.RFCEmisor != this.CompanyInfo.Rfc && this.RFCReceptor != this.CompanyInfo.Rfc)
			{
				sResult = "Al menos un RFC especificado debe corresponder a la empresa.";
			}

			if (string.IsNullOrEmpty(this.RFCEmisor) && string.IsNullOrEmpty(this.RFCReceptor))
			{
				sResult = "Falta capturar el RFC de Emisor o RFC Receptor (al menos debe especificar uno).";
			}

			if (((int)this.Tipo) < 0 || ((int)this.Tipo > 1))
			{
				sResult = "El tipo de comprobante no es válido: 0-Emisor, 1-Receptor.";
			}

			if (!string.IsNullOrEmpty(sResult))
			{
				this.Log(sResult);
				throw new Exception(sResult);
			}

			return true;
		}

		/// <summary>
		/// When ForceAnalysis is on, every day in the range must already have a daily analysis
		/// record of the matching kind. The summed Cantidad must not exceed 200,000. Missing days
		/// and oversized totals throw; days flagged MasQuinientos only produce a warning.
		/// </summary>
		private bool IsRankValid()
		{
			if (this.GeneralConfigInfo.ForceAnalysis == false)
			{
				return true;
			}

			CLS_SatCfdiDiario_BAL SatCfdiBAL = new CLS_SatCfdiDiario_BAL();
			List<CLS_SatCfdiDiarioInfo> AllDays = CLS_SatCfdiDiario_BAL.GetDaysFromRank(this.FechaInicial, this.FechaFinal);
			// Loads all records in the range once. Each day is then matched in memory instead of
			// by separate queries.
			List<CLS_SatCfdiDiarioInfo> ExistingList = SatCfdiBAL.GetEntityObjectByRank(this.FechaInicial, this.FechaFinal);
			string NotExistDays = string.Empty;
			string ExistOver500Days = string.Empty;
			int total = 0;
			// Issuer requests match records with TipoComprobante 0. All other requests match
			// TipoComprobante 1.
			bool IsInvoice = this.CompanyInfo.Rfc == this.RFCEmisor;
			foreach (var iDay in AllDays)
			{
				// Compares dates by their "yyyy-MM-dd" text, so the time of day on either side is
				// ignored.
				CLS_SatCfdiDiarioInfo ExistByDay = ExistingList.Find(x => (((int)x.TipoComprobante) == (IsInvoice ? 0 : 1)) && x.Fecha.ToString("yyyy-MM-dd") == iDay.Fecha.ToString("yyyy-MM-dd"));
				if (ExistByDay != null)
				{
					total += ExistByDay.Cantidad;
					if (ExistByDay.MasQuinientos == true)
					{
						// Builds a comma-separated list such as "d1,d2". The comma is added only
						// from the second day on.
						ExistOver500Days += string.IsNullOrEmpty(ExistOver500Days) ?
							iDay.Fecha.ToString("yyyy-MM-dd") :
							string.Format(",{0}", iDay.Fecha.ToString("yyyy-MM-dd"));
					}
				}
				else
				{
					NotExistDays += string.IsNullOrEmpty(NotExistDays) ?
						iDay.Fecha.ToString("yyyy-MM-dd") :
						string.Format(",{0}", iDay.Fecha.ToString("yyyy-MM-dd"));
				}
			}

			//Los siguientes días no han sido previamente analizados: 
			if (!string.IsNullOrWhiteSpace(NotExistDays))
			{
				// Missing days stop the request before the total is checked.
				throw new Exception("No puede continuar. Los siguientes días no han sido analizados previamente: " + NotExistDays +
					". Se requiere ejecutar el proceso de análisis.");
			}


			if (!string.IsNullOrEmpty(ExistOver500Days))
			{
				// Setting ServerZeroResult logs the warning. The send continues, and the send
				// methods later report success as "sent with conflict".
				ServerZeroResult = string.Format("ADVERTENCIA. Fechas encontradas con más de 500 en un segundo: {0}. No se pudo determinar con exactidud la cantidad de comprobantes.",
					ExistOver500Days);
			}

			// For example, two days with Cantidad 150,000 and 60,000 total 210,000, which exceeds
			// the limit. NotExistDays is known to be empty here, so it is reused to carry this
			// error to the throw below.
			if (total > 200000)
			{
				NotExistDays = "No puede continuar.\nNo se puede realizar esta solicitud con este rango, porque regresará más de 200,000 comprobantes. \nIntente buscar por rangos menores.";
			}

			if (!string.IsNullOrWhiteSpace(NotExistDays))
			{
				throw new Exception(NotExistDays);
			}

			return true;
		}
		#endregion Validaciones

		#region LOG
		/// <summary>
		/// Shorthand for Log that also records the message as ServerZero feedback.
		/// </summary>
		private void Log(string msg)
		{
			Log(msg, true);
		}
		/// <summary>
		/// Appends one timestamped line to a log file named by today's date. The folder is created
		/// the first time it is needed. Any failure is written to the console instead, so logging
		/// never throws.
		/// </summary>
		private void Log(string msg, bool IsFeedBack)
		{
			try
			{
				if (IsFeedBack)
				{
					// Stored before the file write, so feedback is updated even when the file
					// cannot be written.
					this.ServerZeroFeedBack = msg.Trim();
				}

				// Path.Combine throws when ExecutionPath is null. The catch below handles that, so
				// nothing is written to the file.
				string MyLogDir = Path.Combine(this.ExecutionPath, "AuditaNetTMP");
				
				if (!Directory.Exists(MyLogDir))
				{
					Directory.CreateDirectory(MyLogDir);
				}

				// Produces one file per calendar day, named LOG_ANCM_ followed by yyyyMMdd.
				// Messages from all calls that day go into the same file.
				string MyLogFilepath = Path.Combine(MyLogDir, string.Format("LOG_ANCM_{0}.txt", DateTime.Now.ToString("yyyyMMdd")));
				string MyLogMessage = string.Format("{0} - {1}{2}", DateTime.Now.ToString("yyyy-MM-dd HH:mm:ss fff"), msg, Environment.NewLine);
				
				File.AppendAllText(MyLogFilepath, MyLogMessage);
			}
			catch (Exception ex)
			{
				Console.WriteLine("LOG: " + ex.Message);
			}
		}
		#endregion LOG
    }
}
