/*
 * Runs SAT CFDI download requests through a fixed pipeline: download or recover the zip packages,
 * optionally back them up locally and/or centrally, extract them, then import the XMLs. The upper
 * grid lists requests filtered by the configured import mode, and the lower grid has one progress
 * row per step. The two backup rows exist only when enabled, so later steps find their row by
 * subtracting one handle for each absent backup row. The ribbon button handler runs the steps on
 * the UI thread, pumping messages with Application.DoEvents, and the import runs on a
 * BackgroundWorker that a timer polls. When a request ends, Execute_EsperaDescarga focuses the
 * next queued request and clicks the button again, so queued requests run one after another, and
 * Processing blocks closing the form while a run is active.
 */
using DevExpress.Utils.Menu;
using DevExpress.XtraBars;
using DevExpress.XtraEditors;
using DevExpress.XtraEditors.Repository;
using DevExpress.XtraGrid.Columns;
using DevExpress.XtraGrid.Views.Base;
using DevExpress.XtraGrid.Views.Grid;
using DevExpress.XtraGrid.Views.Grid.ViewInfo;
using DevExpress.XtraLayout;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer.SATProcess;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer.SATWSProcess;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.SATWSProcess;
using LORVAVEX.MINETRA.WinForms;
using static LORVAVEX.EVRERA.GLOBAL;
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Diagnostics;
using System.IO;
using System.Linq;
using System.Windows.Forms;
using System.Xml.Linq;

namespace AuditaNET.Forms.SATWSProcess
{
	public class xANC360010 : eBookGeneralRibbonForm
	{
		/// <summary>
		/// Pipeline steps shown in the progress grid; the numeric values 1 to 5 match the Paso
		/// numbers that LoadStepDefault assigns.
		/// </summary>
		public enum Step
		{
			Descargando = 1,
			RespaldandoLocal,
			RespaldandoCentral,
			Extrayendo,
			Importando
		}

		/// <summary>
		/// Row model for the progress grid, bound by field name to the Paso, Descripcion, Progreso,
		/// Estatus and Mensaje columns.
		/// </summary>
		public class StepProcess
		{
			public int Paso
			{
				get;
				set;
			}

			public Step Descripcion
			{
				get;
				set;
			}

			public int Progreso
			{
				get;
				set;
			}

			public string Estatus
			{
				get;
				set;
			}

			public string Mensaje
			{
				get;
				set;
			}
		}

		/// <summary>
		/// General configuration read in the Load handler; supplies the import mode, backup type
		/// and download folder that every step relies on.
		/// </summary>
		private CLS_GeneralConfig_Info GeneralInfo;

		private LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.DefaultBooks.CLS_CompaniaInfo CompanyInfo;

		private LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer.SATWSProcess.CLS_Solicitud_BAL SATSolicitudBAL = new LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer.SATWSProcess.CLS_Solicitud_BAL();

		private CLS_GeneralConfig_BAL GenerealBAL = new CLS_GeneralConfig_BAL();

		/// <summary>
		/// Created fresh for each import in Execute_Importacion, then read by the worker, the
		/// polling timer and the completion handler.
		/// </summary>
		private CLS_ImportarCFDISATv2 ImportBAL;

		/// <summary>
		/// Used only to resolve the header table name of "SATWSDescarga" into a document-storage
		/// book id.
		/// </summary>
		private LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA _maestra;

		/// <summary>
		/// Id of the request to refocus after each LoadData; 0 means no refocus.
		/// </summary>
		private int LastNumDocSolicitud;

		/// <summary>
		/// True from the button click until the queue runs out or a failure ends the run; the
		/// FormClosing handler refuses to close while it is set.
		/// </summary>
		private bool Processing;

		/// <summary>
		/// Result text of the last import; empty means the import succeeded.
		/// </summary>
		private string MssgImport = string.Empty;

		/// <summary>
		/// The Load handler replaces this instance with one that ticks every 100 ms and is wired to
		/// ImportTimer_Tick.
		/// </summary>
		private System.Windows.Forms.Timer ImportTimer = new System.Windows.Forms.Timer();

		/// <summary>
		/// Row handle of the request being processed; the import completion handler reads the
		/// request back from it, and -1 means none.
		/// </summary>
		private int LastHndSolicitud = -1;

		/// <summary>
		/// Package count from the last download or recovery; extraction divides progress by it.
		/// </summary>
		private int NumeroPaquetes;

		/// <summary>
		/// Set when the backup type is Local or Ambas; decides whether progress row 1 is the local
		/// backup row.
		/// </summary>
		private bool RLocal = false;

		/// <summary>
		/// Set when the backup type is Centralizada or Ambas; decides whether a central backup row
		/// exists.
		/// </summary>
		private bool RCentral = false;

		private bool Respaldar = false;

		/// <summary>
		/// Set by recovery and cleared by download; selects Recuperada or Importada as the final
		/// status after import.
		/// </summary>
		private bool isRecovering = false;

		/// <summary>
		/// One-shot timer used to start an automatic run shortly after the form is first activated.
		/// </summary>
		private System.Windows.Forms.Timer StartTimer = new System.Windows.Forms.Timer();

		/// <summary>
		/// Read only when AutoStart is set: decides whether the cancelled-voucher check is launched
		/// after an import.
		/// </summary>
		public bool BusquedaCancelado = true;

		/// <summary>
		/// Wait form created lazily by MessageToSplash and disposed and nulled by CloseSplash.
		/// </summary>
		private DevExpress.XtraSplashScreen.SplashScreenManager splash;

		/// <summary>
		/// Activated fires every time the form regains focus; this flag makes the auto-start setup
		/// run only once.
		/// </summary>
		private bool IsActivated = false;

		/// <summary>
		/// Percentage of extraction already completed by the packages extracted so far;
		/// Zip_ExtractProgress adds per-entry progress on top of it.
		/// </summary>
		private int ProcesoExtraccion = 0;

		/// <summary>
		/// When true and AutoStart is false, download errors are shown in a message box.
		/// </summary>
		public bool LoadByUser
		{
			get;
			set;
		}

		/// <summary>
		/// Unattended mode: starts the run on activation, skips questions after import and closes
		/// the form when nothing is left in the queue.
		/// </summary>
		public bool AutoStart
		{
			get;
			set;
		}

		/// <summary>
		/// Id of the request to focus on load; automatic start also requires it to be greater than
		/// 0.
		/// </summary>
		public int NumDoc_Solicitud
		{
			get;
			set;
		}

		private System.ComponentModel.IContainer components = null;

		private LayoutControl layoutControl1;

		private LayoutControlGroup layoutControlGroup1;

		private DevExpress.XtraGrid.GridControl SolicitudGridControl;

		private GridView SolicitudesGridView;

		private GridColumn FechaSolicitudGridColumn;

		private GridColumn gridColumn2;

		private GridColumn gridColumn3;

		private GridColumn gridColumn4;

		private GridColumn gridColumn5;

		private GridColumn gridColumn6;

		private GridColumn EstatusSolicitudGridColumn;

		private GridColumn DescEstatusGridColumn;

		private GridColumn NumVerificacionesGridColumn;

		private LayoutControlItem layoutControlItem1;

		private DevExpress.XtraGrid.GridControl ProgressGridControl;

		private GridView ProgressGridView;

		private GridColumn NumPasoGridColumn;

		private GridColumn ProcesoGridColumn;

		private GridColumn ProgresoGridColumn;

		private RepositoryItemProgressBar repositoryItemProgressBar2;

		private GridColumn EsatusGridColumn;

		private RepositoryItemImageEdit repositoryItemImageEdit1;

		private GridColumn MensajeGridColumn;

		private LayoutControlItem layoutControlItem2;

		private BarButtonItem DownloadBarButtonItem;

		private DevExpress.XtraBars.Ribbon.RibbonPage OpcionesRibbonPage;

		private DevExpress.XtraBars.Ribbon.RibbonPageGroup GeneralRibbonPageGroup1;

		private System.ComponentModel.BackgroundWorker ImportBackgroundWorker;

		private GridColumn ImportClients;

		private GridColumn ImportSuppliers;

		private GridColumn ImportProducts;

		private GridColumn ImportEmployes;

		private GridColumn ImportSuplierProduct;

		private GridColumn ImportEmployesProduct;

		private GridColumn Overwrite;

		private GridColumn KeepFiles;

		private GridColumn NumeroCFDIs;

		private GridColumn PrioridadGridColumn;

		private GridColumn VerReporteGridColumn;

		private GridColumn IdGridColumn;

		private GridColumn RFCSolicitanteridColumn;

		private GridColumn CodEsatusGridColumn;

		private GridColumn Mensaje2GridColumn;

		private GridColumn TipoSolicitudGridColumn;

		private LabelControl RFClabelControl;

		public xANC360010()
		{
			InitializeComponent();
		}

		/// <summary>
		/// Reloads the request grid from the database and refocuses the remembered request; called
		/// after every status change.
		/// </summary>
		private void LoadData()
		{
			List<CLS_SolicitudInfo> solicitudes = new List<CLS_SolicitudInfo>();
			int[] estatus = new int[0];
			// The set of status codes to list depends on the import mode; automatic mode lists a
			// wider set than manual mode, and any other mode passes an empty set.
			switch (GeneralInfo.ImportacionAutomatica)
			{
			case CLS_GeneralConfig_Info.TipoImportacion.Automatica:
				estatus = new int[13]
				{
					3,
					10,
					7,
					8,
					9,
					12,
					13,
					14,
					15,
					16,
					17,
					18,
					20
				};
				break;
			case CLS_GeneralConfig_Info.TipoImportacion.Manual:
				estatus = new int[4]
				{
					3,
					10,
					7,
					12
				};
				break;
			}
			solicitudes = SATSolicitudBAL.GetEntityObjectByEstatus(estatus);
			// Only requests of type "CFDI" are kept.
			solicitudes = solicitudes.FindAll((CLS_SolicitudInfo x) => x.TipoSolicitud == "CFDI");
			SolicitudGridControl.DataSource = solicitudes;
			SolicitudGridControl.RefreshDataSource();
			// Assigning a new data source loses the focused row, so the request remembered by Id
			// is located again and refocused.
			if (LastNumDocSolicitud > 0)
			{
				// The list index is converted to a row handle because the view may order rows
				// differently from the list.
				int indice = (SolicitudesGridView.DataSource as List<CLS_SolicitudInfo>).FindIndex((CLS_SolicitudInfo x) => x.Id == LastNumDocSolicitud);
				if (indice > -1)
				{
					LastHndSolicitud = ((ColumnView)SolicitudesGridView).GetRowHandle(indice);
					SolicitudesGridView.FocusedRowHandle = LastHndSolicitud;
					Application.DoEvents();
				}
			}
		}

		/// <summary>
		/// Rebuilds the progress grid with all rows waiting. Paso numbers stay fixed while rows are
		/// positional: with only central backup, the rows are Paso 1, 3, 4, 5 at handles 0 to 3,
		/// which is why later steps subtract one handle per missing backup row.
		/// </summary>
		private void LoadStepDefault()
		{
			List<StepProcess> pasos = new List<StepProcess>();
			pasos.Add(new StepProcess
			{
				Paso = 1,
				Descripcion = Step.Descargando,
				Progreso = 0,
				Estatus = "En espera",
				Mensaje = string.Empty
			});
			if (RLocal)
			{
				pasos.Add(new StepProcess
				{
					Paso = 2,
					Descripcion = Step.RespaldandoLocal,
					Progreso = 0,
					Estatus = "En espera",
					Mensaje = string.Empty
				});
			}
			if (RCentral)
			{
				pasos.Add(new StepProcess
				{
					Paso = 3,
					Descripcion = Step.RespaldandoCentral,
					Progreso = 0,
					Estatus = "En espera",
					Mensaje = string.Empty
				});
			}
			pasos.Add(new StepProcess
			{
				Paso = 4,
				Descripcion = Step.Extrayendo,
				Progreso = 0,
				Estatus = "En espera",
				Mensaje = string.Empty
			});
			pasos.Add(new StepProcess
			{
				Paso = 5,
				Descripcion = Step.Importando,
				Progreso = 0,
				Estatus = "En espera",
				Mensaje = string.Empty
			});
			ProgressGridControl.DataSource = pasos;
			ProgressGridControl.RefreshDataSource();
		}

		/// <summary>
		/// Picks the next request to run and starts it by clicking the download button, or ends the
		/// run when none is left.
		/// </summary>
		private void Execute_EsperaDescarga()
		{
			List<CLS_SolicitudInfo> solicitudes = (SolicitudesGridView.DataSource as List<CLS_SolicitudInfo>);
			// Sorts the grid's own list in place by ascending queue priority, so FindIndex below
			// returns the highest-priority match.
			solicitudes.Sort((CLS_SolicitudInfo x, CLS_SolicitudInfo y) => x.PrioridadEnCola.CompareTo(y.PrioridadEnCola));
			// Requests queued for download or recovery go first; only when none is queued is the
			// first Aceptada request taken.
			int indice = solicitudes.FindIndex((CLS_SolicitudInfo x) => x.EstatusAuditaNET == SolicitudSAT.Status.EsperaDescarga || x.EstatusAuditaNET == SolicitudSAT.Status.EsperaRecuperacion);
			if (indice == -1)
			{
				indice = solicitudes.FindIndex((CLS_SolicitudInfo x) => x.EstatusAuditaNET == SolicitudSAT.Status.Aceptada);
			}
			if (indice > -1)
			{
				LastHndSolicitud = ((ColumnView)SolicitudesGridView).GetRowHandle(indice);
				SolicitudesGridView.FocusedRowHandle = LastHndSolicitud;
				Application.DoEvents();
				LoadStepDefault();
				// PerformClick runs the click handler synchronously, and that handler reads the
				// selected row, so the focus set just above picks the request.
				DownloadBarButtonItem.PerformClick();
			}
			else
			{
				// Nothing left to run: the run ends, and in unattended mode the form closes.
				Processing = false;
				if (AutoStart)
				{
					Close();
				}
			}
		}

		/// <summary>
		/// Downloads every package listed in the request's verification record, records each
		/// download locally and on the server, runs the enabled backups, and returns the local zip
		/// paths. When CanExecuteStep refuses the step, it returns an empty list and does nothing
		/// else.
		/// </summary>
		private List<string> Execute_Descarga(ref CLS_SolicitudInfo _SolicitudInfo)
		{
			isRecovering = false;
			List<string> rutasZip = new List<string>();
			string msg = string.Empty;
			string carpetaDescargas = GeneralInfo.DownloadZipPath;
			// Per-request folder under the download path; the download helper receives the parent
			// folder, and this path is only created and shown on completion.
			string carpetaSolicitud = Path.Combine(carpetaDescargas, _SolicitudInfo.IdSolicitud);
			if (!Directory.Exists(carpetaSolicitud))
			{
				Directory.CreateDirectory(carpetaSolicitud);
			}
			int rowHandle = ProgressGridView.GetRowHandle(0);
			if (CanExecuteStep(_SolicitudInfo.EstatusAuditaNET, SolicitudSAT.Status.Descargando))
			{
				ChangeStatusProgress(rowHandle, 0, "En Proceso", "Descargando...");
				// The status is set to Descargando before any work, so an exception below is
				// mapped by the click handler to DescargaFallida.
				ChangeEstatus(ref _SolicitudInfo, SolicitudSAT.Status.Descargando);
				List<CLS_DescargaInfo> descargas = new List<CLS_DescargaInfo>();
				// Single quotes in IdSolicitud are doubled so the filter string stays a valid
				// quoted literal.
				CLS_VerificacionInfo verificacion = new CLS_Verificacion_BAL().GetEntityObjectByFilter(string.Format("{0}='{1}'", "IdSolicitud", _SolicitudInfo.IdSolicitud?.Replace("'", "''")));
				if (verificacion == null)
				{
					throw new Exception("No se encontró la información de la verificación de la solicitud");
				}
				if (verificacion.Paquetes == null)
				{
					throw new Exception("No se encontraron los paquetes de la solicitud");
				}
				if (verificacion.Paquetes.Count == 0)
				{
					throw new Exception("No se encontraron los paquetes de la solicitud");
				}
				CLS_Descarga_BAL descargaBAL = new CLS_Descarga_BAL();
				int paquetesDescargados = 0;
				foreach (CLS_PaqueteInfo paquete in verificacion.Paquetes)
				{
					CLS_DescargaInfo descarga = Classes.CLS_SATWSProcess.DownloadFromSWSATOneByOne(ref _SolicitudInfo, carpetaDescargas, ref msg, paquete);
					// The helper reports failure through the by-ref message; a non-empty message
					// aborts the remaining packages.
					if (!string.IsNullOrEmpty(msg))
					{
						throw new Exception(msg);
					}
					descargas.Add(descarga);
					rutasZip.Add(descarga.RutaZip);
					descargaBAL.Save(descarga);
					// The result is ignored; SaveDownloadOnServer returns -1 on any failure, so a
					// failed server record does not stop the download.
					SaveDownloadOnServer(descarga, _SolicitudInfo);
					paquetesDescargados++;
					// Integer percentage of packages done: with 3 packages the row shows 33, 66,
					// then 100.
					ChangeStatusProgress(rowHandle, paquetesDescargados * 100 / verificacion.Paquetes.Count, "En Proceso", "Descargando...");
				}
				ChangeStatusProgress(rowHandle, 100, "Completo", carpetaSolicitud);
				NumeroPaquetes = descargas.Count;
				if (RLocal)
				{
					double progresoLocal = 0.0;
					foreach (CLS_DescargaInfo item2 in descargas)
					{
						// Handle 1 is the local backup row, because this block only runs when that
						// row exists.
						rowHandle = ProgressGridView.GetRowHandle(1);
						ChangeStatusProgress(rowHandle, (int)progresoLocal, "En Proceso", string.Format("Subiendo localmente paquete [{0}]... ", item2.IdPaquete));
						UploadZip(item2.RutaZip, item2.IdPaquete, _SolicitudInfo.Id, _SolicitudInfo.IdSolicitud);
						// Progress accumulates as a double and is truncated for display: with 3
						// packages the row shows 0, 33 and 66 before each upload.
						progresoLocal += 100.0 / descargas.Count;
					}
					ChangeStatusProgress(rowHandle, 100, "Completo", "Correcto!");
				}
				if (RCentral)
				{
					double progresoCentral = 0.0;
					foreach (CLS_DescargaInfo item3 in descargas)
					{
						rowHandle = ProgressGridView.GetRowHandle(2);
						// Without the local row, the central backup row moves up from handle 2 to
						// handle 1.
						if (!RLocal)
						{
							rowHandle--;
						}
						ChangeStatusProgress(rowHandle, (int)progresoCentral, "En Proceso", string.Format("Subiendo centralizadamente paquete [{0}]... ", item3.IdPaquete));
						int intento = 0;
						// Up to three upload attempts per package; UploadWSZip returns an empty
						// string on success, and after three failures the loop moves on without
						// raising an error.
						for (bool subido = false; intento < 3 && !subido; intento++)
						{
							subido = string.IsNullOrEmpty(UploadWSZip(item3));
						}
						progresoCentral += 100.0 / descargas.Count;
					}
					ChangeStatusProgress(rowHandle, 100, "Completo", "Correcto!");
				}
				ChangeEstatus(ref _SolicitudInfo, SolicitudSAT.Status.Descargada);
				// Reports the new status to the central server after the local status is saved.
				new Classes.CLS_RequestService().UpdateStatusRequestOnServer(_SolicitudInfo, "Descargada");
			}
			return rutasZip;
		}

		/// <summary>
		/// Rebuilds the zip set of an already downloaded request. Each package is taken from disk,
		/// else from local document storage, else from the central server. If any package is still
		/// missing it throws; otherwise it re-runs the enabled backups, skipping packages already
		/// stored.
		/// </summary>
		private List<string> Execute_Recuperacion(ref CLS_SolicitudInfo _SolicitudInfo)
		{
			isRecovering = true;
			List<string> rutasZip = new List<string>();
			string carpetaSolicitud = Path.Combine(GeneralInfo.DownloadZipPath, _SolicitudInfo.IdSolicitud);
			if (!Directory.Exists(carpetaSolicitud))
			{
				Directory.CreateDirectory(carpetaSolicitud);
			}
			int rowHandle = ProgressGridView.GetRowHandle(0);
			if (CanExecuteStep(_SolicitudInfo.EstatusAuditaNET, SolicitudSAT.Status.Recuperando))
			{
				ChangeStatusProgress(rowHandle, 0, "En Proceso", "Recuperando...");
				MessageToSplash("Recuperando paquetes", "Espere... esto puede tardar varios minutos...");
				ChangeEstatus(ref _SolicitudInfo, SolicitudSAT.Status.Recuperando);
				CLS_Descarga_BAL descargaBAL = new CLS_Descarga_BAL();
				string filtro = string.Format("{0}='{1}'", "IdSolicitud", _SolicitudInfo.IdSolicitud?.Replace("'", "''"));
				List<CLS_DescargaInfo> descargas = descargaBAL.GetEntityObjectByFilter(filtro);
				// Server download records are merged in by IdPaquete, so a package known both
				// locally and centrally is handled once.
				foreach (CLS_DescargaInfo iDescargaServer in GetDownloadsFromServer(_SolicitudInfo))
				{
					if (!descargas.Exists((CLS_DescargaInfo x) => x.IdPaquete == iDescargaServer.IdPaquete))
					{
						descargas.Add(iDescargaServer);
					}
				}
				List<LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.CLS_FileAttachInfo> adjuntos = null;
				string resultado = string.Format("{1}{0}", Environment.NewLine, "Resultado de recuperación:");
				string errores = string.Empty;
				NorlaTix.StorageManager storageManager = new NorlaTix.StorageManager(CONFIG.SystemConnectionString);
				// The book id is resolved once; it uses the same header table, section "E" and
				// field "NombreZip" as UploadZip.
				int bookId = new LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.CLS_Book().GetBookId(_maestra.GetHeaderTableName("SATWSDescarga"));
				foreach (CLS_DescargaInfo item in descargas)
				{
					// A zip still on disk is used as is, and its record is not re-saved.
					if (File.Exists(item.RutaZip))
					{
						rutasZip.Add(item.RutaZip);
						resultado += string.Format("Paquete {1} recuperado del disco [{2}].{0}", Environment.NewLine, item.IdPaquete, item.RutaZip);
						continue;
					}
					bool recuperadoLocal = false;
					try
					{
						NorlaTix.Entities.Filter filter = new NorlaTix.Entities.Filter
						{
							BookId = bookId,
							FieldName = "NombreZip",
							BookSection = "E",
							DocumentId = 0,
							FileName = item.NombreZip,
							ProjectId = Convert.ToInt32(CONFIG.ProjectCode)
						};
						NorlaTix.Entities.Document document = storageManager.GetDocument(filter);
						if (document == null)
						{
							// An empty-message exception only signals a fall-through to the
							// central server; it adds nothing to the error list.
							throw new Exception(string.Empty);
						}
						if (document.FileData == null)
						{
							throw new Exception(string.Empty);
						}
						string rutaZipLocal = string.Format("{0}\\{1}", carpetaSolicitud, item.NombreZip);
						MemoryStream memoryStream = new MemoryStream();
						document.FileData.CopyTo(memoryStream);
						memoryStream.Position = 0L;
						// The storage stream is copied into memory to get a byte array for writing
						// the file.
						byte[] bytes = memoryStream.ToArray();
						LORVAVEX.EVRERA.BusinessLayer.CLS_FileAccess.WriteFile(rutaZipLocal, bytes);
						rutasZip.Add(rutaZipLocal);
						// The record now points at the restored file, and saving it makes a later
						// recovery find the file on disk.
						item.RutaZip = rutaZipLocal;
						descargaBAL.Save(item);
						resultado += string.Format("Paquete {1} recuperado de la base de datos local [{2}].{0}", Environment.NewLine, item.IdPaquete, rutaZipLocal);
						recuperadoLocal = true;
					}
					catch
					{
						recuperadoLocal = false;
					}
					if (recuperadoLocal)
					{
						continue;
					}
					try
					{
						byte[] fileAsByteArray = GetFilePackageFromServer(item);
						if (fileAsByteArray == null)
						{
							// GetFilePackageFromServer returns null on any failure, so this turns
							// that null into a message for the error list.
							throw new Exception("No se econtró el paquete en el servidor central");
						}
						string rutaZipCentral = string.Format("{0}\\{1}", carpetaSolicitud, item.NombreZip);
						LORVAVEX.EVRERA.BusinessLayer.CLS_FileAccess.WriteFile(rutaZipCentral, fileAsByteArray);
						rutasZip.Add(rutaZipCentral);
						item.RutaZip = rutaZipCentral;
						descargaBAL.Save(item);
						resultado += string.Format("Paquete {1} recuperado de la base de datos central [{2}].{0}", Environment.NewLine, item.IdPaquete, rutaZipCentral);
						// Failures while recording the restore on the server are ignored; the
						// package already counts as recovered.
						try
						{
							SaveRecordOnServer(item);
						}
						catch
						{
						}
					}
					catch (Exception ex2)
					{
						// Only non-empty messages are collected, so local-storage misses never
						// appear in the error list.
						if (!string.IsNullOrEmpty(ex2.Message))
						{
							errores += string.Format("Error al recuperar paquete {0}.{2} {1}{2}", item.IdPaquete, ex2.Message, Environment.NewLine);
						}
					}
				}
				CloseSplash();
				ChangeStatusProgress(rowHandle, 100, "Completo", carpetaSolicitud);
				NumeroPaquetes = rutasZip.Count;
				// Every known package must be restored: with 4 records and 3 restored files, it
				// throws with the collected errors, and the click handler marks the request
				// RecuperacionFallida.
				if (NumeroPaquetes != descargas.Count)
				{
					throw new Exception("No se pudieron recuperar todos los paquetes. Contacte soporte técnico.\n" + errores);
				}
				if (RLocal)
				{
					// Looks up attachments whose ProgramSec is the request id, without file
					// content, so zips already attached can be skipped.
					adjuntos = new LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.CLS_FileAttach().FindBy(new LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.CLS_FileAttachInfo
					{
						ProgramSec = _SolicitudInfo.IdSolicitud
					}, IncludeFile: false);
					if (adjuntos == null)
					{
						adjuntos = new List<LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.CLS_FileAttachInfo>();
					}
					double progresoLocal = 0.0;
					foreach (CLS_DescargaInfo item2 in descargas)
					{
						rowHandle = ProgressGridView.GetRowHandle(1);
						ChangeStatusProgress(rowHandle, (int)progresoLocal, "En Proceso", string.Format("Guardando paquete [{0}]... ", item2.IdPaquete));
						// A package is re-uploaded only when no attachment has its zip file name.
						if (adjuntos.Find((LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.CLS_FileAttachInfo x) => x.FileName == item2.NombreZip) == null)
						{
							string rutaZip = string.Format("{0}\\{1}", carpetaSolicitud, item2.NombreZip);
							UploadZip(rutaZip, item2.IdPaquete, _SolicitudInfo.Id, _SolicitudInfo.IdSolicitud);
						}
						progresoLocal += 100.0 / descargas.Count;
					}
					ChangeStatusProgress(rowHandle, 100, "Completo", "Correcto!");
				}
				if (RCentral)
				{
					double progresoCentral = 0.0;
					foreach (CLS_DescargaInfo iDescarga in descargas)
					{
						rowHandle = ProgressGridView.GetRowHandle(2);
						if (!RLocal)
						{
							rowHandle--;
						}
						ChangeStatusProgress(rowHandle, (int)progresoCentral, "En Proceso", string.Format("Subiendo paquete [{0}]... ", iDescarga.IdPaquete));
						// The central copy is uploaded only when the server does not already have
						// it; an exception from the check propagates and fails the recovery.
						if (!ExistsPackageFromServer(iDescarga))
						{
							int intento = 0;
							for (bool subido = false; intento < 3 && !subido; intento++)
							{
								subido = string.IsNullOrEmpty(UploadWSZip(iDescarga));
							}
						}
						progresoCentral += 100.0 / descargas.Count;
					}
					ChangeStatusProgress(rowHandle, 100, "Completo", "Correcto!");
				}
			}
			return rutasZip;
		}

		/// <summary>
		/// Extracts every zip into the request folder and returns that folder for the import step.
		/// </summary>
		private string Execute_Extraccion(ref CLS_SolicitudInfo _WSSolicitud, List<string> FileNameZip)
		{
			string downloadZipPath = GeneralInfo.DownloadZipPath;
			string carpetaSolicitud = Path.Combine(downloadZipPath, _WSSolicitud.IdSolicitud);
			// Handle 3 less one for each absent backup row: with no backups, the extraction row is
			// at handle 1.
			int rowHandle = ProgressGridView.GetRowHandle(3);
			if (!RLocal)
			{
				rowHandle--;
			}
			if (!RCentral)
			{
				rowHandle--;
			}
			// When the status forbids extraction, the row is only marked complete and the folder
			// is still returned.
			if (CanExecuteStep(_WSSolicitud.EstatusAuditaNET, SolicitudSAT.Status.Extrayendo))
			{
				ChangeEstatus(ref _WSSolicitud, SolicitudSAT.Status.Extrayendo);
				ProcesoExtraccion = 0;
				foreach (string item in FileNameZip)
				{
					ProgressGridView.SetRowCellValue(rowHandle, EsatusGridColumn, "Procesando...");
					if (!Directory.Exists(carpetaSolicitud))
					{
						Directory.CreateDirectory(carpetaSolicitud);
					}
					using (Ionic.Zip.ZipFile zipFile = Ionic.Zip.ZipFile.Read(item))
					{
						zipFile.ExtractProgress += Zip_ExtractProgress;
						// Existing files are overwritten silently, so re-running after a failed
						// extraction replaces partial output.
						zipFile.ExtractAll(carpetaSolicitud, Ionic.Zip.ExtractExistingFileAction.OverwriteSilently);
						zipFile.Dispose();
					}
					// Adds this package's integer share: with 3 packages the base goes 33, 66, 99,
					// and the final call below shows 100.
					ProcesoExtraccion += 100 / NumeroPaquetes;
				}
			}
			else
			{
				ProgressGridView.SetRowCellValue(rowHandle, ProgresoGridColumn, 100);
			}
			ChangeStatusProgress(rowHandle, 100, "Completo", Path.Combine(downloadZipPath, _WSSolicitud.IdSolicitud));
			return carpetaSolicitud;
		}

		/// <summary>
		/// Starts the import and returns at once; the outcome is handled in
		/// ImportBackgroundWorker_RunWorkerCompleted, not by the caller's catch.
		/// </summary>
		private void Execute_Importacion(ref CLS_SolicitudInfo _WSSolicitud, string FinalPathZip)
		{
			ChangeEstatus(ref _WSSolicitud, SolicitudSAT.Status.Importando);
			int rowHandle = ProgressGridView.GetRowHandle(4);
			if (!RLocal)
			{
				rowHandle--;
			}
			if (!RCentral)
			{
				rowHandle--;
			}
			ChangeStatusProgress(rowHandle, 0, "En Proceso", "Importando...");
			// A new importer per run, pointed at the extracted XML folder, with its progress reset
			// to 0 so the timer starts from an empty bar.
			ImportBAL = new CLS_ImportarCFDISATv2("");
			ImportBAL.PathXMLs = FinalPathZip;
			ImportBAL.ProgressImport = 0;
			ImportBAL.WSSolicitudInfo = _WSSolicitud;
			ImportTimer.Enabled = true;
			ImportTimer.Start();
			ImportBackgroundWorker.RunWorkerAsync();
		}

		/// <summary>
		/// Each failed status allows only a retry of its own step; any other status allows every
		/// step. For example, ExtraccionFallida refuses Descargando and allows Extrayendo.
		/// </summary>
		private bool CanExecuteStep(SolicitudSAT.Status Current, SolicitudSAT.Status Next)
		{
			switch (Current)
			{
			case SolicitudSAT.Status.DescargaFallida:
				if (Next != SolicitudSAT.Status.Descargando)
				{
					return false;
				}
				break;
			case SolicitudSAT.Status.ExtraccionFallida:
				if (Next != SolicitudSAT.Status.Extrayendo)
				{
					return false;
				}
				break;
			case SolicitudSAT.Status.ImportacionFallida:
				if (Next != SolicitudSAT.Status.Importando)
				{
					return false;
				}
				break;
			case SolicitudSAT.Status.RecuperacionFallida:
				if (Next != SolicitudSAT.Status.Recuperando)
				{
					return false;
				}
				break;
			}
			return true;
		}

		/// <summary>
		/// Starts AuditaNET.exe as a separate process to check for cancelled vouchers. It passes
		/// the user's login and password, program code "ANBQ2", the request's date range in
		/// dd-MM-yyyy, a 1/0 flag for whether the requester is the emitter, a 1/0 flag for whether
		/// it is the receiver, -1, the request Id and the project code.
		/// </summary>
		private void VerificarCancelados(CLS_SolicitudInfo SolicitudInfo)
		{
			Process process = new Process();
			process.StartInfo.FileName = Path.Combine(Application.StartupPath, "AuditaNET.exe");
			string arguments = string.Format("{0} {1} {2} {3} {4} {5} {6} {7} {8} [ProjectId={9}]", gUsuario.Login, gUsuario.Password, "ANBQ2", SolicitudInfo.FechaInicial.ToString("dd-MM-yyyy"), SolicitudInfo.FechaFinal.ToString("dd-MM-yyyy"), (SolicitudInfo.RFCSolicitante == SolicitudInfo.RFCEmisor) ? 1 : 0, (SolicitudInfo.RFCSolicitante == SolicitudInfo.RFCReceptor) ? 1 : 0, -1, SolicitudInfo.Id, CONFIG.ProjectCode);
			process.StartInfo.Arguments = arguments;
			process.StartInfo.WorkingDirectory = Environment.CurrentDirectory;
			process.Start();
		}

		/// <summary>
		/// Starts AuditaNET.exe with program code "ANCP" and the request number to show the results
		/// report.
		/// </summary>
		private void ShowResults(int num_doc)
		{
			Process process = new Process();
			process.StartInfo.FileName = Path.Combine(Application.StartupPath, "AuditaNET.exe");
			string arguments = string.Format("{0} {1} {2} {3} [ProjectId={4}]", gUsuario.Login, gUsuario.Password, "ANCP", num_doc, CONFIG.ProjectCode);
			process.StartInfo.Arguments = arguments;
			process.StartInfo.WorkingDirectory = Environment.CurrentDirectory;
			process.Start();
		}

		/// <summary>
		/// Saves the new status and reloads the grid. When the request leaves a waiting status, its
		/// queue priority is removed; the waiting test is taken before the status is overwritten.
		/// </summary>
		private void ChangeEstatus(ref CLS_SolicitudInfo _WSSolicitud, SolicitudSAT.Status WsEstatus)
		{
			bool enEspera = _WSSolicitud.EstatusAuditaNET == SolicitudSAT.Status.EsperaDescarga || _WSSolicitud.EstatusAuditaNET == SolicitudSAT.Status.EsperaRecuperacion;
			_WSSolicitud.EstatusAuditaNET = WsEstatus;
			SATSolicitudBAL.Save(_WSSolicitud);
			if (enEspera)
			{
				SATSolicitudBAL.RemovePriority(_WSSolicitud.Id);
			}
			LoadData();
		}

		/// <summary>
		/// DoEvents repaints the grid, since the pipeline runs on the UI thread and would otherwise
		/// freeze the display.
		/// </summary>
		private void ChangeStatusProgress(int rwHndl, int proceso, string estado, string msj)
		{
			ProgressGridView.SetRowCellValue(rwHndl, ProgresoGridColumn, proceso);
			ProgressGridView.SetRowCellValue(rwHndl, EsatusGridColumn, estado);
			ProgressGridView.SetRowCellValue(rwHndl, MensajeGridColumn, msj);
			Application.DoEvents();
		}

		/// <summary>
		/// Only one request may be in an active status (Descargando, Extrayendo, Importando,
		/// Recuperando). The same request again is refused. For a different one, the user may queue
		/// it: a Recuperacion request becomes EsperaRecuperacion and any other becomes
		/// EsperaDescarga, a priority is stored, and false is returned so it waits for
		/// Execute_EsperaDescarga.
		/// </summary>
		private bool CanExecuteDownload(ref CLS_SolicitudInfo _WSSolicitud)
		{
			CLS_SolicitudInfo solicitudEnProceso = (SolicitudesGridView.DataSource as List<CLS_SolicitudInfo>).Find((CLS_SolicitudInfo x) => x.EstatusAuditaNET == SolicitudSAT.Status.Descargando || x.EstatusAuditaNET == SolicitudSAT.Status.Importando || x.EstatusAuditaNET == SolicitudSAT.Status.Extrayendo || x.EstatusAuditaNET == SolicitudSAT.Status.Recuperando);
			if (solicitudEnProceso != null)
			{
				if (solicitudEnProceso.Id == _WSSolicitud.Id)
				{
					MessageBox.Show("Ya se está ejecutando el proceso de esta solicitud.", "Información", MessageBoxButtons.OK, MessageBoxIcon.Asterisk);
					return false;
				}
				if (MessageBox.Show("Ya existe un proceso de solicitud ejecutándose." + $"{Environment.NewLine}" + $"¿Desea colocar esta solicitud seleccionada en la cola de espera?." + $"{Environment.NewLine}" + $"Presione Si para iniciar el proceso automáticamente después finalizar el proceso actual (En orden de espera).{Environment.NewLine}", "Pregunta", MessageBoxButtons.YesNo, MessageBoxIcon.Question) != DialogResult.Yes)
				{
					return false;
				}
				_WSSolicitud.EstatusAuditaNET = ((_WSSolicitud.EstatusAuditaNET != SolicitudSAT.Status.Recuperacion) ? SolicitudSAT.Status.EsperaDescarga : SolicitudSAT.Status.EsperaRecuperacion);
				SATSolicitudBAL.SetPriority(_WSSolicitud);
				LoadData();
				return false;
			}
			return true;
		}

		/// <summary>
		/// Shows the wait form if it is not visible, creating it on first use, then updates its
		/// caption and description.
		/// </summary>
		private void MessageToSplash(string _caption, string _description)
		{
			if (splash == null)
			{
				splash = new DevExpress.XtraSplashScreen.SplashScreenManager(this, typeof(WaitForm1), useFadeIn: false, useFadeOut: false);
			}
			if (!splash.IsSplashFormVisible)
			{
				splash.ShowWaitForm();
			}
			splash.SetWaitFormCaption(_caption);
			splash.SetWaitFormDescription(_description);
		}

		/// <summary>
		/// Closes and disposes the wait form and clears the field, so the next MessageToSplash
		/// builds a new one.
		/// </summary>
		private void CloseSplash()
		{
			if (splash != null)
			{
				if (splash.IsSplashFormVisible)
				{
					splash.CloseWaitForm();
				}
				splash.Dispose();
				splash = null;
			}
		}

		/// <summary>
		/// Reports per-entry extraction progress within the current package's share. With 2
		/// packages, a base of 50 and 30 of 60 entries done: 30*100/60 = 50, halved to 25, plus 50
		/// gives 75.
		/// </summary>
		private void Zip_ExtractProgress(object sender, Ionic.Zip.ExtractProgressEventArgs e)
		{
			if (e.EventType == Ionic.Zip.ZipProgressEventType.Extracting_AfterExtractEntry)
			{
				// The division is integer before the result becomes a double, so fractions of a
				// percent are dropped.
				double progressPercentage = e.EntriesExtracted * 100 / e.EntriesTotal;
				int rowHandle = ProgressGridView.GetRowHandle(3);
				if (!RLocal)
				{
					rowHandle--;
				}
				if (!RCentral)
				{
					rowHandle--;
				}
				ProgressGridView.SetRowCellValue(rowHandle, ProgresoGridColumn, (int)Math.Round(progressPercentage / (double)NumeroPaquetes) + ProcesoExtraccion);
				Application.DoEvents();
			}
		}

		/// <summary>
		/// Stores a zip in document storage under book id, section "E", field "NombreZip", document
		/// id of the request Id and file name of package id plus extension. A missing file is
		/// skipped silently; errors are rethrown with the prefix "UploadZip: ".
		/// </summary>
		private void UploadZip(string FileZipURL, string NombrePaquete, int Id, string IdSolicitud)
		{
			try
			{
				if (File.Exists(FileZipURL))
				{
					FileInfo fileInfo = new FileInfo(FileZipURL);
					LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.CLS_Book book = new LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.CLS_Book();
					NorlaTix.Entities.Document document = new NorlaTix.Entities.Document
					{
						BookId = book.GetBookId(_maestra.GetHeaderTableName("SATWSDescarga")),
						BookSection = "E",
						FieldName = "NombreZip",
						DocumentId = Id,
						FileName = NombrePaquete + fileInfo.Extension,
						FileData = File.OpenRead(FileZipURL),
						UserName = gUsuario.Iniciales,
						ProjectId = Convert.ToInt32(CONFIG.ProjectCode)
					};
					new NorlaTix.StorageManager(CONFIG.SystemConnectionString).SaveDocument(document);
				}
			}
			catch (Exception ex)
			{
				throw new Exception($"UploadZip: {ex.Message}");
			}
		}

		/// <summary>
		/// Sends a zip to the central server as a package backup. It returns an empty string on
		/// success and the error text otherwise. Success needs empty Comments and a Value above 0;
		/// a non-numeric Value throws in Convert and is returned as a message.
		/// </summary>
		private string UploadWSZip(CLS_DescargaInfo DescargaInfo)
		{
			try
			{
				Classes.CLS_RequestService requestService = new Classes.CLS_RequestService();
				Dictionary<string, string> dictionary = new Dictionary<string, string>();
				dictionary.Add("IdPackageSAT", DescargaInfo.IdPaquete);
				byte[] fileAsByteArray = LORVAVEX.EVRERA.BusinessLayer.CLS_FileAccess.GetFileAsByteArray(DescargaInfo.RutaZip);
				XDocument xml_request = requestService.CreateXML_Call("RespaldoPaquete", dictionary);
				XDocument answer = requestService.SavePackageBackSAT(xml_request, fileAsByteArray);
				string valueAttrib = requestService.GetValueAttrib(answer, "Response", "Answer", "Result", "Value");
				string valueAttrib2 = requestService.GetValueAttrib(answer, "Response", "Answer", "Result", "Message");
				string valueAttrib3 = requestService.GetValueAttrib(answer, "Response", "Answer", "Result", "Comments");
				if (!string.IsNullOrEmpty(valueAttrib3))
				{
					throw new Exception(valueAttrib3);
				}
				if (Convert.ToInt32(valueAttrib) <= 0)
				{
					throw new Exception(valueAttrib2);
				}
				return string.Empty;
			}
			catch (Exception ex)
			{
				return ex.Message;
			}
		}

		/// <summary>
		/// Records a download on the central server, keyed by the server's own request id. It
		/// returns the numeric Value from the answer, or -1 on any failure.
		/// </summary>
		private int SaveDownloadOnServer(CLS_DescargaInfo SATWSDescargaInfo, CLS_SolicitudInfo SATWSSolicitudInfo)
		{
			try
			{
				Classes.CLS_RequestService requestService = new Classes.CLS_RequestService();
				Dictionary<string, string> dictionary = new Dictionary<string, string>();
				dictionary.Add("RequestId", requestService.GetRequestIdOnServer(SATWSSolicitudInfo).ToString());
				dictionary.Add("IdPackageSAT", SATWSDescargaInfo.IdPaquete);
				dictionary.Add("NameZip", SATWSDescargaInfo.NombreZip);
				dictionary.Add("PathZip", SATWSDescargaInfo.RutaZip);
				XDocument xml_request = requestService.CreateXML_Call("Descarga", dictionary);
				XDocument answer = requestService.SaveDownloadSAT(xml_request);
				string valueAttrib = requestService.GetValueAttrib(answer, "Response", "Answer", "Result", "Value");
				_ = requestService.GetValueAttrib(answer, "Response", "Answer", "Result", "Message");
				string valueAttrib2 = requestService.GetValueAttrib(answer, "Response", "Answer", "Result", "Comments");
				if (!string.IsNullOrEmpty(valueAttrib2))
				{
					throw new Exception(valueAttrib2);
				}
				return Convert.ToInt32(valueAttrib);
			}
			catch (Exception)
			{
				return -1;
			}
		}

		/// <summary>
		/// Fetches a package's zip bytes from the central server by package id; any failure,
		/// including a reported message, returns null.
		/// </summary>
		private byte[] GetFilePackageFromServer(CLS_DescargaInfo SATWSDescargaInfo)
		{
			try
			{
				Dictionary<string, string> dictionary = new Dictionary<string, string>();
				dictionary.Add("IdPackageSAT", SATWSDescargaInfo.IdPaquete);
				string msg = string.Empty;
				Classes.CLS_RequestService requestService = new Classes.CLS_RequestService();
				XDocument xml_request = requestService.CreateXML_Call("RespaldoPaquete", dictionary);
				byte[] filePackageBackSAT = requestService.GetFilePackageBackSAT(xml_request, ref msg);
				if (!string.IsNullOrEmpty(msg))
				{
					throw new Exception(msg);
				}
				return filePackageBackSAT;
			}
			catch (Exception)
			{
				return null;
			}
		}

		/// <summary>
		/// True when the server reports a positive Value for the package; a non-empty Comments is
		/// raised as an exception, and any exception reaches the caller.
		/// </summary>
		private bool ExistsPackageFromServer(CLS_DescargaInfo SATWSDescargaInfo)
		{
			try
			{
				Dictionary<string, string> dictionary = new Dictionary<string, string>();
				dictionary.Add("IdPackageSAT", SATWSDescargaInfo.IdPaquete);
				Classes.CLS_RequestService requestService = new Classes.CLS_RequestService();
				XDocument xml_request = requestService.CreateXML_Call("RespaldoPaquete", dictionary);
				XDocument answer = requestService.GetPackageBackSAT(xml_request);
				string valueAttrib = requestService.GetValueAttrib(answer, "Response", "Answer", "Result", "Value");
				string valueAttrib2 = requestService.GetValueAttrib(answer, "Response", "Answer", "Result", "Comments");
				if (!string.IsNullOrEmpty(valueAttrib2))
				{
					throw new Exception(valueAttrib2);
				}
				return Convert.ToInt32(valueAttrib) > 0;
			}
			catch (Exception ex)
			{
				throw ex;
			}
		}

		/// <summary>
		/// Writes a backup history entry for the package on the server; errors reach the caller.
		/// </summary>
		private bool SaveRecordOnServer(CLS_DescargaInfo SATWSDescargaInfo)
		{
			try
			{
				Dictionary<string, string> dictionary = new Dictionary<string, string>();
				dictionary.Add("IdPackageSAT", SATWSDescargaInfo.IdPaquete);
				Classes.CLS_RequestService requestService = new Classes.CLS_RequestService();
				XDocument xml_request = requestService.CreateXML_Call("HistorialRespaldo", dictionary);
				XDocument answer = requestService.SaveRecordPackageSAT(xml_request);
				string valueAttrib = requestService.GetValueAttrib(answer, "Response", "Answer", "Result", "Value");
				string valueAttrib2 = requestService.GetValueAttrib(answer, "Response", "Answer", "Result", "Comments");
				if (!string.IsNullOrEmpty(valueAttrib2))
				{
					throw new Exception(valueAttrib2);
				}
				return Convert.ToInt32(valueAttrib) > 0;
			}
			catch (Exception ex)
			{
				throw ex;
			}
		}

		/// <summary>
		/// Lists the server's download records for a request. Each Response/Entities/Entity element
		/// gives one record whose package id, zip path and zip name are decrypted, with IdSolicitud
		/// copied from the request.
		/// </summary>
		private List<CLS_DescargaInfo> GetDownloadsFromServer(CLS_SolicitudInfo SATWSSolicitudInfo)
		{
			try
			{
				List<CLS_DescargaInfo> descargas = new List<CLS_DescargaInfo>();
				Classes.CLS_RequestService requestService = new Classes.CLS_RequestService();
				Dictionary<string, string> dictionary = new Dictionary<string, string>();
				dictionary.Add("RequestId", requestService.GetRequestIdOnServer(SATWSSolicitudInfo).ToString());
				XDocument xml_request = requestService.CreateXML_Call("Descarga", dictionary);
				XDocument answer = requestService.FindDownloadsSAT(xml_request);
				_ = requestService.GetValueAttrib(answer, "Response", "Answer", "Result", "Value");
				string valueAttrib = requestService.GetValueAttrib(answer, "Response", "Answer", "Result", "Comments");
				if (!string.IsNullOrEmpty(valueAttrib))
				{
					throw new Exception(valueAttrib);
				}
				using (IEnumerator<XElement> enumerator = answer.Element("Response").Element("Entities").Elements("Entity")
					.GetEnumerator())
				{
					while (enumerator.MoveNext())
					{
						XElement current = enumerator.Current;
						descargas.Add(new CLS_DescargaInfo
						{
							IdPaquete = AuditaNET.Classes.CLS_RequestService.DecryptContent(current.Attribute("IdPackageSAT").Value),
							RutaZip = AuditaNET.Classes.CLS_RequestService.DecryptContent(current.Attribute("PathZip").Value),
							NombreZip = AuditaNET.Classes.CLS_RequestService.DecryptContent(current.Attribute("NameZip").Value),
							IdSolicitud = SATWSSolicitudInfo.IdSolicitud
						});
					}
				}
				return descargas;
			}
			catch (Exception ex)
			{
				throw ex;
			}
		}

		/// <summary>
		/// Validates company data and configuration, derives the backup flags, fills both grids and
		/// prepares the import timer; any failure shows a message and closes the form.
		/// </summary>
		private void xANC360010_Load(object sender, EventArgs e)
		{
			try
			{
				string systemConnectionString = CONFIG.SystemConnectionString;
				FormNameBarStaticItem.Caption = base.Name;
				base.Cursor = Cursors.WaitCursor;
				_maestra = new LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA
				{
					ConnectionString = systemConnectionString
				};
				LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.DefaultBooks.CLS_CompaniaBAL companiaBAL = new LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.DefaultBooks.CLS_CompaniaBAL();
				CompanyInfo = companiaBAL.GetCompaniaInfo();
				if (CompanyInfo == null)
				{
					throw new Exception("Debe configurar los datos de la empresa.");
				}
				if (string.IsNullOrEmpty(CompanyInfo.Rfc))
				{
					throw new Exception("Debe configurar el RFC de la empresa.");
				}
				RFClabelControl.Text = $"Datos de la empresa:  {CompanyInfo.Rfc} - {CompanyInfo.RazonSocial}";
				GeneralInfo = GenerealBAL.GetGeneralConfigInfo();
				// Local for Local or Ambas, central for Centralizada or Ambas; these flags decide
				// which backup rows exist in the progress grid.
				RLocal = (GeneralInfo.TypeBackupZip == CLS_GeneralConfig_Info.TipoRespaldo.Local || GeneralInfo.TypeBackupZip == CLS_GeneralConfig_Info.TipoRespaldo.Ambas);
				RCentral = (GeneralInfo.TypeBackupZip == CLS_GeneralConfig_Info.TipoRespaldo.Centralizada || GeneralInfo.TypeBackupZip == CLS_GeneralConfig_Info.TipoRespaldo.Ambas);
				Respaldar = (RLocal || RCentral);
				// Central backup is allowed only when the server permits it for the company RFC.
				if (RCentral && !Classes.CLS_RequestService.CanBackupOnServer(CompanyInfo.Rfc))
				{
					throw new Exception("No puede usar el tipo de respaldo Centralizada o Ambas.\nContacte soporte técnico.");
				}
				if (string.IsNullOrEmpty(GeneralInfo.DownloadZipPath))
				{
					throw new Exception("Falta configurar la ruta de descargas .zip");
				}
				// Seeds the refocus Id so the first LoadData focuses the requested row.
				LastNumDocSolicitud = NumDoc_Solicitud;
				LoadData();
				LoadStepDefault();
				ImportTimer = new System.Windows.Forms.Timer();
				ImportTimer.Interval = 100;
				ImportTimer.Tick += ImportTimer_Tick;
			}
			catch (Exception ex)
			{
				MessageBox.Show("xANC360010_Load: " + ex.Message, "Información", MessageBoxButtons.OK, MessageBoxIcon.Asterisk);
				Close();
			}
			finally
			{
				base.Cursor = Cursors.Default;
			}
		}

		/// <summary>
		/// On first activation only, arms a 300 ms one-shot timer for unattended runs, so the click
		/// happens after this handler returns.
		/// </summary>
		private void xANC360010_Activated(object sender, EventArgs e)
		{
			if (!IsActivated)
			{
				Application.DoEvents();
				if (AutoStart && NumDoc_Solicitud > 0)
				{
					StartTimer.Interval = 300;
					StartTimer.Tick += StartTimer_Tick;
					StartTimer.Start();
				}
				Application.DoEvents();
				IsActivated = true;
			}
		}

		/// <summary>
		/// Stops first so the click happens once, then starts the run on the focused request.
		/// </summary>
		private void StartTimer_Tick(object sender, EventArgs e)
		{
			StartTimer.Stop();
			DownloadBarButtonItem.PerformClick();
		}

		/// <summary>
		/// Runs the pipeline for the first selected request: recovery for Recuperacion,
		/// EsperaRecuperacion or RecuperacionFallida, and download for any other status. Automatic
		/// mode then extracts and imports; manual mode moves straight to the next queued request.
		/// </summary>
		private void DownloadBarButtonItem_ItemClick(object sender, ItemClickEventArgs e)
		{
			bool sinDescarga = false;
			// Set before anything else so the form cannot close mid-run.
			Processing = true;
			base.Cursor = Cursors.WaitCursor;
			int[] selectedRows = SolicitudesGridView.GetSelectedRows();
			if (selectedRows.Length == 0)
			{
				throw new Exception("No ha seleccionado la solicitud");
			}
			CLS_SolicitudInfo cLS_SolicitudInfo = SolicitudesGridView.GetRow(selectedRows[0]) as CLS_SolicitudInfo;
			try
			{
				// When the request is refused or queued, sinDescarga keeps the finally block from
				// closing a wait form this call never opened.
				if (!CanExecuteDownload(ref cLS_SolicitudInfo))
				{
					sinDescarga = true;
					return;
				}
				ProgressGridView.ViewCaption = string.Format("Progreso de Solicitud [IdSolicitud={0}]", cLS_SolicitudInfo.IdSolicitud);
				LastNumDocSolicitud = cLS_SolicitudInfo.Id;
				LoadStepDefault();
				List<string> FileNameZip = new List<string>();
				if (cLS_SolicitudInfo.EstatusAuditaNET == SolicitudSAT.Status.Recuperacion || cLS_SolicitudInfo.EstatusAuditaNET == SolicitudSAT.Status.EsperaRecuperacion || cLS_SolicitudInfo.EstatusAuditaNET == SolicitudSAT.Status.RecuperacionFallida)
				{
					FileNameZip = Execute_Recuperacion(ref cLS_SolicitudInfo);
				}
				else
				{
					FileNameZip = Execute_Descarga(ref cLS_SolicitudInfo);
				}
				switch (GeneralInfo.ImportacionAutomatica)
				{
				case CLS_GeneralConfig_Info.TipoImportacion.Automatica:
				{
					string finalPathZip = Execute_Extraccion(ref cLS_SolicitudInfo, FileNameZip);
					Execute_Importacion(ref cLS_SolicitudInfo, finalPathZip);
					break;
				}
				case CLS_GeneralConfig_Info.TipoImportacion.Manual:
					// Manual mode clears the refocus memory so Execute_EsperaDescarga chooses the
					// next request by queue order.
					LastNumDocSolicitud = 0;
					LastHndSolicitud = -1;
					LoadData();
					Execute_EsperaDescarga();
					break;
				}
			}
			catch (Exception ex)
			{
				// Maps the active status to its failed status; only a download failure writes the
				// error into progress row 0.
				switch (cLS_SolicitudInfo.EstatusAuditaNET)
				{
				case SolicitudSAT.Status.Descargando:
					cLS_SolicitudInfo.EstatusAuditaNET = SolicitudSAT.Status.DescargaFallida;
					ChangeStatusProgress(0, 0, "Error", ex.Message);
					break;
				case SolicitudSAT.Status.Extrayendo:
					cLS_SolicitudInfo.EstatusAuditaNET = SolicitudSAT.Status.ExtraccionFallida;
					break;
				case SolicitudSAT.Status.Importando:
					cLS_SolicitudInfo.EstatusAuditaNET = SolicitudSAT.Status.ImportacionFallida;
					break;
				case SolicitudSAT.Status.Recuperando:
					cLS_SolicitudInfo.EstatusAuditaNET = SolicitudSAT.Status.RecuperacionFallida;
					break;
				}
				if (cLS_SolicitudInfo.EstatusAuditaNET == SolicitudSAT.Status.DescargaFallida)
				{
					// A failed download is re-verified with SAT; unless that marks it Expirada,
					// the status goes back to DescargaFallida.
					Classes.CLS_SATWSProcess.VerifyRequestWSSAT(ref cLS_SolicitudInfo);
					if (cLS_SolicitudInfo.EstatusAuditaNET != SolicitudSAT.Status.Expirada)
					{
						cLS_SolicitudInfo.EstatusAuditaNET = SolicitudSAT.Status.DescargaFallida;
					}
					// A "72hrs." error resets the request to Aceptada while the verification
					// record is under 72 hours old (259200 s). Created Monday 10:00 and now
					// Thursday 09:00: 10:00 Thursday is not before now, so it can be retried.
					if (ex.Message.Contains("72hrs."))
					{
						LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.CLS_BookDataset cLS_BookDataset = new LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.CLS_BookDataset("SATWSVerificacion", string.Format("{0}='{1}'", "IdSolicitud", cLS_SolicitudInfo.IdSolicitud?.Replace("'", "''")));
						if (cLS_BookDataset != null && cLS_BookDataset.HeaderTable != null && cLS_BookDataset.HeaderTable.Rows.Count > 0 && Convert.ToDateTime(cLS_BookDataset.HeaderTable.Rows[0]["FHA_ALTA"]).AddSeconds(259200.0) >= new DateTime(DateTime.Now.Year, DateTime.Now.Month, DateTime.Now.Day, DateTime.Now.Hour, DateTime.Now.Minute, DateTime.Now.Second))
						{
							cLS_SolicitudInfo.EstatusAuditaNET = SolicitudSAT.Status.Aceptada;
						}
					}
				}
				// Persists the failed (or reset) status and reloads the grid.
				ChangeEstatus(ref cLS_SolicitudInfo, cLS_SolicitudInfo.EstatusAuditaNET);
				if (LoadByUser && !AutoStart)
				{
					MessageBox.Show("DownloadBarButtonItem_ItemClick: " + ex.Message, "Información", MessageBoxButtons.OK, MessageBoxIcon.Asterisk);
				}
				// In automatic mode a failure does not stop the queue; the next request is
				// started.
				if (GeneralInfo.ImportacionAutomatica == CLS_GeneralConfig_Info.TipoImportacion.Automatica)
				{
					Execute_EsperaDescarga();
				}
				Processing = false;
			}
			finally
			{
				if (!sinDescarga)
				{
					CloseSplash();
				}
				base.Cursor = Cursors.Default;
			}
		}

		/// <summary>
		/// Runs on a worker thread; the importer's result or the exception text becomes e.Result,
		/// and the completion handler treats an empty string as success.
		/// </summary>
		private void ImportBackgroundWorker_DoWork(object sender, DoWorkEventArgs e)
		{
			try
			{
				e.Result = ImportBAL.StartImport();
			}
			catch (Exception ex)
			{
				e.Result = ex.Message;
			}
		}

		/// <summary>
		/// Runs on the UI thread after the import. It shows the result in the import row and
		/// reports Importada to the server. It saves Recuperada or Importada according to
		/// isRecovering, emails the imported data and offers the cancelled-voucher check or report,
		/// then starts the next queued request.
		/// </summary>
		private void ImportBackgroundWorker_RunWorkerCompleted(object sender, RunWorkerCompletedEventArgs e)
		{
			if (e.Cancelled)
			{
				MessageBox.Show("La operación fué cancelada");
				Processing = false;
				return;
			}
			if (e.Error != null)
			{
				MessageBox.Show($"Ha ocurrido un error: {e.Error.Message}");
				Processing = false;
				return;
			}
			MssgImport = e.Result.ToString();
			// Handle 4 less one for each absent backup row gives the import row.
			int rowHandle = ProgressGridView.GetRowHandle(4);
			if (!RLocal)
			{
				rowHandle--;
			}
			if (!RCentral)
			{
				rowHandle--;
			}
			ProgressGridView.SetRowCellValue(rowHandle, EsatusGridColumn, string.IsNullOrEmpty(MssgImport) ? "Completo" : "Error");
			ProgressGridView.SetRowCellValue(rowHandle, MensajeGridColumn, string.IsNullOrEmpty(MssgImport) ? "OK" : MssgImport);
			if (string.IsNullOrEmpty(MssgImport))
			{
				ProgressGridView.SetRowCellValue(rowHandle, ProgresoGridColumn, 100);
			}
			Application.DoEvents();
			SetProgramMessage(string.Empty);
			ImportTimer.Stop();
			// The request is read back from the handle remembered when it was focused, before
			// LoadData below clears that memory.
			CLS_SolicitudInfo solicitud = SolicitudesGridView.GetRow(LastHndSolicitud) as CLS_SolicitudInfo;
			new Classes.CLS_RequestService().UpdateStatusRequestOnServer(solicitud, "Importada");
			ChangeEstatus(ref solicitud, isRecovering ? SolicitudSAT.Status.Recuperada : SolicitudSAT.Status.Importada);
			LastNumDocSolicitud = 0;
			LastHndSolicitud = -1;
			LoadData();
			CLS_ResultSATProcess_BAL.sendEmail("", solicitud, ImportBAL.dtImported, bPrivateMail: false);
			string pregunta = "¿Desea verificar la existencia de comprobantes cancelados?";
			// Interactive runs ask before the cancelled check and show the report only when the
			// user declines it and VerReporte is set; unattended runs check only when
			// BusquedaCancelado is set.
			if (!AutoStart)
			{
				if (MessageBox.Show(pregunta, "Información", MessageBoxButtons.YesNo, MessageBoxIcon.Question) == DialogResult.Yes)
				{
					VerificarCancelados(solicitud);
				}
				else if (solicitud.VerReporte)
				{
					ShowResults(solicitud.Id);
				}
			}
			else if (AutoStart && BusquedaCancelado)
			{
				VerificarCancelados(solicitud);
			}
			Execute_EsperaDescarga();
		}

		/// <summary>
		/// Every 100 ms copies the importer's progress and message into the import row and its
		/// title into the program message, and stops at 100%. Exceptions are ignored, so a tick
		/// that cannot read the importer only skips one refresh.
		/// </summary>
		private void ImportTimer_Tick(object sender, EventArgs e)
		{
			try
			{
				int rowHandle = ProgressGridView.GetRowHandle(4);
				if (!RLocal)
				{
					rowHandle--;
				}
				if (!RCentral)
				{
					rowHandle--;
				}
				ProgressGridView.SetRowCellValue(rowHandle, ProgresoGridColumn, ImportBAL.Message.Progress);
				ProgressGridView.SetRowCellValue(rowHandle, MensajeGridColumn, ImportBAL.Message.Content);
				SetProgramMessage(ImportBAL.Message.Title);
				Application.DoEvents();
				if (ImportBAL.Message.Progress == 100)
				{
					ImportTimer.Stop();
				}
			}
			catch
			{
			}
		}

		/// <summary>
		/// Cancels closing while Processing is set, including the Close that Execute_EsperaDescarga
		/// makes when it runs out of requests.
		/// </summary>
		private void xANC360010_FormClosing(object sender, FormClosingEventArgs e)
		{
			if (Processing)
			{
				MessageBox.Show("El proceso de descarga está ejecutándose, no puede cerrarlo en este momento.", "Información", MessageBoxButtons.OK, MessageBoxIcon.Asterisk);
				e.Cancel = true;
			}
		}

		protected override void Dispose(bool disposing)
		{
			if (disposing && components != null)
			{
				components.Dispose();
			}
			base.Dispose(disposing);
		}

		/// <summary>
		/// Builds the layout: request grid on top, progress grid below, a ribbon with the single
		/// Descargar button, and the RFC label. It wires the button, worker, Load, Activated and
		/// FormClosing handlers.
		/// </summary>
		private void InitializeComponent()
		{
			System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(xANC360010));
			DevExpress.Utils.SuperToolTip superToolTip = new DevExpress.Utils.SuperToolTip();
			DevExpress.Utils.ToolTipTitleItem toolTipTitleItem = new DevExpress.Utils.ToolTipTitleItem();
			DevExpress.Utils.ToolTipItem toolTipItem = new DevExpress.Utils.ToolTipItem();
			DevExpress.Utils.ToolTipSeparatorItem toolTipSeparatorItem = new DevExpress.Utils.ToolTipSeparatorItem();
			DevExpress.Utils.ToolTipTitleItem toolTipTitleItem2 = new DevExpress.Utils.ToolTipTitleItem();
			this.layoutControl1 = new DevExpress.XtraLayout.LayoutControl();
			this.ProgressGridControl = new DevExpress.XtraGrid.GridControl();
			this.ProgressGridView = new DevExpress.XtraGrid.Views.Grid.GridView();
			this.NumPasoGridColumn = new DevExpress.XtraGrid.Columns.GridColumn();
			this.ProcesoGridColumn = new DevExpress.XtraGrid.Columns.GridColumn();
			this.ProgresoGridColumn = new DevExpress.XtraGrid.Columns.GridColumn();
			this.repositoryItemProgressBar2 = new DevExpress.XtraEditors.Repository.RepositoryItemProgressBar();
			this.EsatusGridColumn = new DevExpress.XtraGrid.Columns.GridColumn();
			this.MensajeGridColumn = new DevExpress.XtraGrid.Columns.GridColumn();
			this.repositoryItemImageEdit1 = new DevExpress.XtraEditors.Repository.RepositoryItemImageEdit();
			this.SolicitudGridControl = new DevExpress.XtraGrid.GridControl();
			this.SolicitudesGridView = new DevExpress.XtraGrid.Views.Grid.GridView();
			this.FechaSolicitudGridColumn = new DevExpress.XtraGrid.Columns.GridColumn();
			this.gridColumn2 = new DevExpress.XtraGrid.Columns.GridColumn();
			this.gridColumn3 = new DevExpress.XtraGrid.Columns.GridColumn();
			this.gridColumn4 = new DevExpress.XtraGrid.Columns.GridColumn();
			this.gridColumn5 = new DevExpress.XtraGrid.Columns.GridColumn();
			this.gridColumn6 = new DevExpress.XtraGrid.Columns.GridColumn();
			this.EstatusSolicitudGridColumn = new DevExpress.XtraGrid.Columns.GridColumn();
			this.DescEstatusGridColumn = new DevExpress.XtraGrid.Columns.GridColumn();
			this.NumVerificacionesGridColumn = new DevExpress.XtraGrid.Columns.GridColumn();
			this.ImportClients = new DevExpress.XtraGrid.Columns.GridColumn();
			this.ImportSuppliers = new DevExpress.XtraGrid.Columns.GridColumn();
			this.ImportProducts = new DevExpress.XtraGrid.Columns.GridColumn();
			this.ImportEmployes = new DevExpress.XtraGrid.Columns.GridColumn();
			this.ImportSuplierProduct = new DevExpress.XtraGrid.Columns.GridColumn();
			this.ImportEmployesProduct = new DevExpress.XtraGrid.Columns.GridColumn();
			this.Overwrite = new DevExpress.XtraGrid.Columns.GridColumn();
			this.KeepFiles = new DevExpress.XtraGrid.Columns.GridColumn();
			this.NumeroCFDIs = new DevExpress.XtraGrid.Columns.GridColumn();
			this.PrioridadGridColumn = new DevExpress.XtraGrid.Columns.GridColumn();
			this.VerReporteGridColumn = new DevExpress.XtraGrid.Columns.GridColumn();
			this.IdGridColumn = new DevExpress.XtraGrid.Columns.GridColumn();
			this.RFCSolicitanteridColumn = new DevExpress.XtraGrid.Columns.GridColumn();
			this.CodEsatusGridColumn = new DevExpress.XtraGrid.Columns.GridColumn();
			this.Mensaje2GridColumn = new DevExpress.XtraGrid.Columns.GridColumn();
			this.TipoSolicitudGridColumn = new DevExpress.XtraGrid.Columns.GridColumn();
			this.layoutControlGroup1 = new DevExpress.XtraLayout.LayoutControlGroup();
			this.layoutControlItem1 = new DevExpress.XtraLayout.LayoutControlItem();
			this.layoutControlItem2 = new DevExpress.XtraLayout.LayoutControlItem();
			this.OpcionesRibbonPage = new DevExpress.XtraBars.Ribbon.RibbonPage();
			this.GeneralRibbonPageGroup1 = new DevExpress.XtraBars.Ribbon.RibbonPageGroup();
			this.DownloadBarButtonItem = new DevExpress.XtraBars.BarButtonItem();
			this.ImportBackgroundWorker = new System.ComponentModel.BackgroundWorker();
			this.RFClabelControl = new DevExpress.XtraEditors.LabelControl();
			this.RibbonControl.BeginInit();
			this.ClientPanel.BeginInit();
			this.ClientPanel.SuspendLayout();
			this.GeneralSmallImageCollection.BeginInit();
			this.RepositoryItemProgressBar1.BeginInit();
			this.layoutControl1.BeginInit();
			this.layoutControl1.SuspendLayout();
			this.ProgressGridControl.BeginInit();
			this.ProgressGridView.BeginInit();
			this.repositoryItemProgressBar2.BeginInit();
			this.repositoryItemImageEdit1.BeginInit();
			this.SolicitudGridControl.BeginInit();
			this.SolicitudesGridView.BeginInit();
			this.layoutControlGroup1.BeginInit();
			this.layoutControlItem1.BeginInit();
			this.layoutControlItem2.BeginInit();
			base.SuspendLayout();
			this.RibbonControl.ApplicationButtonImageOptions.Image = (System.Drawing.Image)resources.GetObject("RibbonControl.ApplicationButtonImageOptions.Image");
			this.RibbonControl.ExpandCollapseItem.Id = 0;
			this.RibbonControl.Items.AddRange(new DevExpress.XtraBars.BarItem[1]
			{
				this.DownloadBarButtonItem
			});
			this.RibbonControl.Margin = new System.Windows.Forms.Padding(3, 5, 3, 5);
			this.RibbonControl.Pages.AddRange(new DevExpress.XtraBars.Ribbon.RibbonPage[1]
			{
				this.OpcionesRibbonPage
			});
			this.RibbonControl.SearchEditItem.Alignment = DevExpress.XtraBars.BarItemLinkAlignment.Right;
			this.RibbonControl.SearchEditItem.EditWidth = 150;
			this.RibbonControl.SearchEditItem.Id = -5000;
			this.RibbonControl.SearchEditItem.ImageOptions.AllowGlyphSkinning = DevExpress.Utils.DefaultBoolean.True;
			this.RibbonControl.Size = new System.Drawing.Size(922, 160);
			this.RibbonControl.Toolbar.ShowCustomizeItem = false;
			this.ClientPanel.Controls.Add(this.layoutControl1);
			this.ClientPanel.Location = new System.Drawing.Point(0, 160);
			this.ClientPanel.Margin = new System.Windows.Forms.Padding(3, 5, 3, 5);
			this.ClientPanel.Size = new System.Drawing.Size(922, 540);
			this.GeneralSmallImageCollection.ImageStream = (DevExpress.Utils.ImageCollectionStreamer)resources.GetObject("GeneralSmallImageCollection.ImageStream");
			this.GeneralSmallImageCollection.Images.SetKeyName(0, "exit_24_hot.png");
			this.GeneralSmallImageCollection.Images.SetKeyName(1, "user_32.png");
			this.GeneralSmallImageCollection.Images.SetKeyName(2, "win_32_hot.png");
			this.GeneralSmallImageCollection.Images.SetKeyName(3, "Help.png");
			this.GeneralSmallImageCollection.Images.SetKeyName(4, "1412975925_Revert.png");
			this.layoutControl1.Controls.Add(this.ProgressGridControl);
			this.layoutControl1.Controls.Add(this.SolicitudGridControl);
			this.layoutControl1.Dock = System.Windows.Forms.DockStyle.Fill;
			this.layoutControl1.Location = new System.Drawing.Point(0, 0);
			this.layoutControl1.Margin = new System.Windows.Forms.Padding(3, 4, 3, 4);
			this.layoutControl1.Name = "layoutControl1";
			this.layoutControl1.OptionsView.UseDefaultDragAndDropRendering = false;
			this.layoutControl1.Root = this.layoutControlGroup1;
			this.layoutControl1.Size = new System.Drawing.Size(922, 540);
			this.layoutControl1.TabIndex = 0;
			this.layoutControl1.Text = "layoutControl1";
			this.ProgressGridControl.EmbeddedNavigator.Margin = new System.Windows.Forms.Padding(3, 4, 3, 4);
			this.ProgressGridControl.Location = new System.Drawing.Point(12, 325);
			this.ProgressGridControl.MainView = this.ProgressGridView;
			this.ProgressGridControl.Margin = new System.Windows.Forms.Padding(3, 4, 3, 4);
			this.ProgressGridControl.MenuManager = this.RibbonControl;
			this.ProgressGridControl.Name = "ProgressGridControl";
			this.ProgressGridControl.RepositoryItems.AddRange(new DevExpress.XtraEditors.Repository.RepositoryItem[2]
			{
				this.repositoryItemProgressBar2,
				this.repositoryItemImageEdit1
			});
			this.ProgressGridControl.Size = new System.Drawing.Size(898, 203);
			this.ProgressGridControl.TabIndex = 12;
			this.ProgressGridControl.ViewCollection.AddRange(new DevExpress.XtraGrid.Views.Base.BaseView[1]
			{
				this.ProgressGridView
			});
			this.ProgressGridView.Columns.AddRange(new DevExpress.XtraGrid.Columns.GridColumn[5]
			{
				this.NumPasoGridColumn,
				this.ProcesoGridColumn,
				this.ProgresoGridColumn,
				this.EsatusGridColumn,
				this.MensajeGridColumn
			});
			this.ProgressGridView.DetailHeight = 431;
			this.ProgressGridView.GridControl = this.ProgressGridControl;
			this.ProgressGridView.Name = "ProgressGridView";
			this.ProgressGridView.OptionsView.ShowGroupPanel = false;
			this.ProgressGridView.OptionsView.ShowHorizontalLines = DevExpress.Utils.DefaultBoolean.False;
			this.ProgressGridView.OptionsView.ShowViewCaption = true;
			this.ProgressGridView.ViewCaption = "Progreso de Descarga [IdSolicitud={0}]";
			this.NumPasoGridColumn.Caption = "#";
			this.NumPasoGridColumn.FieldName = "Paso";
			this.NumPasoGridColumn.MinWidth = 23;
			this.NumPasoGridColumn.Name = "NumPasoGridColumn";
			this.NumPasoGridColumn.OptionsColumn.AllowEdit = false;
			this.NumPasoGridColumn.OptionsColumn.ReadOnly = true;
			this.NumPasoGridColumn.Width = 37;
			this.ProcesoGridColumn.Caption = "Proceso";
			this.ProcesoGridColumn.FieldName = "Descripcion";
			this.ProcesoGridColumn.MinWidth = 23;
			this.ProcesoGridColumn.Name = "ProcesoGridColumn";
			this.ProcesoGridColumn.OptionsColumn.AllowEdit = false;
			this.ProcesoGridColumn.OptionsColumn.ReadOnly = true;
			this.ProcesoGridColumn.Visible = true;
			this.ProcesoGridColumn.VisibleIndex = 0;
			this.ProcesoGridColumn.Width = 115;
			this.ProgresoGridColumn.Caption = "Progreso";
			this.ProgresoGridColumn.ColumnEdit = this.repositoryItemProgressBar2;
			this.ProgresoGridColumn.FieldName = "Progreso";
			this.ProgresoGridColumn.MinWidth = 23;
			this.ProgresoGridColumn.Name = "ProgresoGridColumn";
			this.ProgresoGridColumn.OptionsColumn.AllowEdit = false;
			this.ProgresoGridColumn.OptionsColumn.ReadOnly = true;
			this.ProgresoGridColumn.Visible = true;
			this.ProgresoGridColumn.VisibleIndex = 1;
			this.ProgresoGridColumn.Width = 229;
			this.repositoryItemProgressBar2.Name = "repositoryItemProgressBar2";
			this.repositoryItemProgressBar2.ShowTitle = true;
			this.EsatusGridColumn.Caption = "Estatus";
			this.EsatusGridColumn.FieldName = "Estatus";
			this.EsatusGridColumn.MinWidth = 23;
			this.EsatusGridColumn.Name = "EsatusGridColumn";
			this.EsatusGridColumn.OptionsColumn.AllowEdit = false;
			this.EsatusGridColumn.OptionsColumn.ReadOnly = true;
			this.EsatusGridColumn.Visible = true;
			this.EsatusGridColumn.VisibleIndex = 2;
			this.EsatusGridColumn.Width = 113;
			this.MensajeGridColumn.Caption = "Mensaje";
			this.MensajeGridColumn.FieldName = "Mensaje";
			this.MensajeGridColumn.MinWidth = 23;
			this.MensajeGridColumn.Name = "MensajeGridColumn";
			this.MensajeGridColumn.OptionsColumn.AllowEdit = false;
			this.MensajeGridColumn.OptionsColumn.ReadOnly = true;
			this.MensajeGridColumn.Visible = true;
			this.MensajeGridColumn.VisibleIndex = 3;
			this.MensajeGridColumn.Width = 313;
			this.repositoryItemImageEdit1.AutoHeight = false;
			this.repositoryItemImageEdit1.Buttons.AddRange(new DevExpress.XtraEditors.Controls.EditorButton[1]
			{
				new DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Glyph)
			});
			this.repositoryItemImageEdit1.Name = "repositoryItemImageEdit1";
			this.SolicitudGridControl.EmbeddedNavigator.Margin = new System.Windows.Forms.Padding(3, 4, 3, 4);
			this.SolicitudGridControl.Location = new System.Drawing.Point(12, 12);
			this.SolicitudGridControl.MainView = this.SolicitudesGridView;
			this.SolicitudGridControl.Margin = new System.Windows.Forms.Padding(3, 4, 3, 4);
			this.SolicitudGridControl.Name = "SolicitudGridControl";
			this.SolicitudGridControl.Size = new System.Drawing.Size(898, 309);
			this.SolicitudGridControl.TabIndex = 11;
			this.SolicitudGridControl.ViewCollection.AddRange(new DevExpress.XtraGrid.Views.Base.BaseView[1]
			{
				this.SolicitudesGridView
			});
			this.SolicitudesGridView.Columns.AddRange(new DevExpress.XtraGrid.Columns.GridColumn[25]
			{
				this.FechaSolicitudGridColumn,
				this.gridColumn2,
				this.gridColumn3,
				this.gridColumn4,
				this.gridColumn5,
				this.gridColumn6,
				this.EstatusSolicitudGridColumn,
				this.DescEstatusGridColumn,
				this.NumVerificacionesGridColumn,
				this.ImportClients,
				this.ImportSuppliers,
				this.ImportProducts,
				this.ImportEmployes,
				this.ImportSuplierProduct,
				this.ImportEmployesProduct,
				this.Overwrite,
				this.KeepFiles,
				this.NumeroCFDIs,
				this.PrioridadGridColumn,
				this.VerReporteGridColumn,
				this.IdGridColumn,
				this.RFCSolicitanteridColumn,
				this.CodEsatusGridColumn,
				this.Mensaje2GridColumn,
				this.TipoSolicitudGridColumn
			});
			this.SolicitudesGridView.DetailHeight = 431;
			this.SolicitudesGridView.GridControl = this.SolicitudGridControl;
			this.SolicitudesGridView.Name = "SolicitudesGridView";
			this.SolicitudesGridView.OptionsView.ShowGroupPanel = false;
			this.SolicitudesGridView.OptionsView.ShowViewCaption = true;
			this.SolicitudesGridView.ViewCaption = "Solicitudes de Descarga Aceptadas";
			this.FechaSolicitudGridColumn.Caption = "Fecha Solicitud";
			this.FechaSolicitudGridColumn.FieldName = "FechaSolicitud";
			this.FechaSolicitudGridColumn.MinWidth = 23;
			this.FechaSolicitudGridColumn.Name = "FechaSolicitudGridColumn";
			this.FechaSolicitudGridColumn.OptionsColumn.AllowEdit = false;
			this.FechaSolicitudGridColumn.OptionsColumn.ReadOnly = true;
			this.FechaSolicitudGridColumn.Visible = true;
			this.FechaSolicitudGridColumn.VisibleIndex = 0;
			this.FechaSolicitudGridColumn.Width = 87;
			this.gridColumn2.Caption = "Id Solicitud";
			this.gridColumn2.FieldName = "IdSolicitud";
			this.gridColumn2.MinWidth = 23;
			this.gridColumn2.Name = "gridColumn2";
			this.gridColumn2.OptionsColumn.AllowEdit = false;
			this.gridColumn2.OptionsColumn.ReadOnly = true;
			this.gridColumn2.Visible = true;
			this.gridColumn2.VisibleIndex = 1;
			this.gridColumn2.Width = 87;
			this.gridColumn3.Caption = "Fecha Inicial";
			this.gridColumn3.FieldName = "FechaInicial";
			this.gridColumn3.MinWidth = 23;
			this.gridColumn3.Name = "gridColumn3";
			this.gridColumn3.OptionsColumn.AllowEdit = false;
			this.gridColumn3.OptionsColumn.ReadOnly = true;
			this.gridColumn3.Visible = true;
			this.gridColumn3.VisibleIndex = 2;
			this.gridColumn3.Width = 87;
			this.gridColumn4.Caption = "Fecha Final";
			this.gridColumn4.FieldName = "FechaFinal";
			this.gridColumn4.MinWidth = 23;
			this.gridColumn4.Name = "gridColumn4";
			this.gridColumn4.OptionsColumn.AllowEdit = false;
			this.gridColumn4.OptionsColumn.ReadOnly = true;
			this.gridColumn4.Visible = true;
			this.gridColumn4.VisibleIndex = 3;
			this.gridColumn4.Width = 87;
			this.gridColumn5.Caption = "RFC Emisor";
			this.gridColumn5.FieldName = "RFCEmisor";
			this.gridColumn5.MinWidth = 23;
			this.gridColumn5.Name = "gridColumn5";
			this.gridColumn5.OptionsColumn.AllowEdit = false;
			this.gridColumn5.OptionsColumn.ReadOnly = true;
			this.gridColumn5.Visible = true;
			this.gridColumn5.VisibleIndex = 4;
			this.gridColumn5.Width = 87;
			this.gridColumn6.Caption = "RFC Receptor";
			this.gridColumn6.FieldName = "RFCReceptor";
			this.gridColumn6.MinWidth = 23;
			this.gridColumn6.Name = "gridColumn6";
			this.gridColumn6.OptionsColumn.AllowEdit = false;
			this.gridColumn6.OptionsColumn.ReadOnly = true;
			this.gridColumn6.Visible = true;
			this.gridColumn6.VisibleIndex = 5;
			this.gridColumn6.Width = 87;
			this.EstatusSolicitudGridColumn.Caption = "Valor Estatus ";
			this.EstatusSolicitudGridColumn.FieldName = "EstatusAuditaNET";
			this.EstatusSolicitudGridColumn.MinWidth = 23;
			this.EstatusSolicitudGridColumn.Name = "EstatusSolicitudGridColumn";
			this.EstatusSolicitudGridColumn.OptionsColumn.AllowEdit = false;
			this.EstatusSolicitudGridColumn.OptionsColumn.ReadOnly = true;
			this.EstatusSolicitudGridColumn.Width = 87;
			this.DescEstatusGridColumn.Caption = "Estatus";
			this.DescEstatusGridColumn.FieldName = "DescEstatusAuditaNET";
			this.DescEstatusGridColumn.MinWidth = 23;
			this.DescEstatusGridColumn.Name = "DescEstatusGridColumn";
			this.DescEstatusGridColumn.OptionsColumn.AllowEdit = false;
			this.DescEstatusGridColumn.OptionsColumn.ReadOnly = true;
			this.DescEstatusGridColumn.Visible = true;
			this.DescEstatusGridColumn.VisibleIndex = 6;
			this.DescEstatusGridColumn.Width = 87;
			this.NumVerificacionesGridColumn.Caption = "Verificaciones";
			this.NumVerificacionesGridColumn.FieldName = "NumVerificaciones";
			this.NumVerificacionesGridColumn.MinWidth = 23;
			this.NumVerificacionesGridColumn.Name = "NumVerificacionesGridColumn";
			this.NumVerificacionesGridColumn.OptionsColumn.AllowEdit = false;
			this.NumVerificacionesGridColumn.OptionsColumn.ReadOnly = true;
			this.NumVerificacionesGridColumn.Width = 87;
			this.ImportClients.Caption = "Import Clients";
			this.ImportClients.FieldName = "ImportClients";
			this.ImportClients.MinWidth = 23;
			this.ImportClients.Name = "ImportClients";
			this.ImportClients.OptionsColumn.AllowEdit = false;
			this.ImportClients.OptionsColumn.ReadOnly = true;
			this.ImportClients.Width = 87;
			this.ImportSuppliers.Caption = "Import Suppliers";
			this.ImportSuppliers.FieldName = "ImportSuppliers";
			this.ImportSuppliers.MinWidth = 23;
			this.ImportSuppliers.Name = "ImportSuppliers";
			this.ImportSuppliers.OptionsColumn.AllowEdit = false;
			this.ImportSuppliers.OptionsColumn.ReadOnly = true;
			this.ImportSuppliers.Width = 87;
			this.ImportProducts.Caption = "Import Products";
			this.ImportProducts.FieldName = "ImportProducts";
			this.ImportProducts.MinWidth = 23;
			this.ImportProducts.Name = "ImportProducts";
			this.ImportProducts.OptionsColumn.AllowEdit = false;
			this.ImportProducts.OptionsColumn.ReadOnly = true;
			this.ImportProducts.Width = 87;
			this.ImportEmployes.Caption = "Import Employes";
			this.ImportEmployes.FieldName = "ImportEmployes";
			this.ImportEmployes.MinWidth = 23;
			this.ImportEmployes.Name = "ImportEmployes";
			this.ImportEmployes.OptionsColumn.AllowEdit = false;
			this.ImportEmployes.OptionsColumn.ReadOnly = true;
			this.ImportEmployes.Width = 87;
			this.ImportSuplierProduct.Caption = "Import Suplier Product";
			this.ImportSuplierProduct.FieldName = "ImportSuplierProduct";
			this.ImportSuplierProduct.MinWidth = 23;
			this.ImportSuplierProduct.Name = "ImportSuplierProduct";
			this.ImportSuplierProduct.OptionsColumn.AllowEdit = false;
			this.ImportSuplierProduct.OptionsColumn.ReadOnly = true;
			this.ImportSuplierProduct.Width = 87;
			this.ImportEmployesProduct.Caption = "Import Employes Product";
			this.ImportEmployesProduct.FieldName = "ImportEmployesProduct";
			this.ImportEmployesProduct.MinWidth = 23;
			this.ImportEmployesProduct.Name = "ImportEmployesProduct";
			this.ImportEmployesProduct.OptionsColumn.AllowEdit = false;
			this.ImportEmployesProduct.OptionsColumn.ReadOnly = true;
			this.ImportEmployesProduct.Width = 87;
			this.Overwrite.Caption = "Overwrite";
			this.Overwrite.FieldName = "Overwrite";
			this.Overwrite.MinWidth = 23;
			this.Overwrite.Name = "Overwrite";
			this.Overwrite.OptionsColumn.AllowEdit = false;
			this.Overwrite.OptionsColumn.ReadOnly = true;
			this.Overwrite.Width = 87;
			this.KeepFiles.Caption = "Keep Files";
			this.KeepFiles.FieldName = "KeepFiles";
			this.KeepFiles.MinWidth = 23;
			this.KeepFiles.Name = "KeepFiles";
			this.KeepFiles.OptionsColumn.AllowEdit = false;
			this.KeepFiles.OptionsColumn.ReadOnly = true;
			this.KeepFiles.Width = 87;
			this.NumeroCFDIs.Caption = "Numero CFDIs";
			this.NumeroCFDIs.FieldName = "NumeroCFDIs";
			this.NumeroCFDIs.MinWidth = 23;
			this.NumeroCFDIs.Name = "NumeroCFDIs";
			this.NumeroCFDIs.OptionsColumn.AllowEdit = false;
			this.NumeroCFDIs.OptionsColumn.ReadOnly = true;
			this.NumeroCFDIs.Width = 87;
			this.PrioridadGridColumn.Caption = "Prioridad";
			this.PrioridadGridColumn.FieldName = "PrioridadEnCola";
			this.PrioridadGridColumn.MinWidth = 23;
			this.PrioridadGridColumn.Name = "PrioridadGridColumn";
			this.PrioridadGridColumn.OptionsColumn.AllowEdit = false;
			this.PrioridadGridColumn.OptionsColumn.ReadOnly = true;
			this.PrioridadGridColumn.Width = 87;
			this.VerReporteGridColumn.Caption = "Ver Reporte";
			this.VerReporteGridColumn.FieldName = "VerReporte";
			this.VerReporteGridColumn.MinWidth = 23;
			this.VerReporteGridColumn.Name = "VerReporteGridColumn";
			this.VerReporteGridColumn.OptionsColumn.AllowEdit = false;
			this.VerReporteGridColumn.OptionsColumn.ReadOnly = true;
			this.VerReporteGridColumn.Width = 87;
			this.IdGridColumn.Caption = "Id";
			this.IdGridColumn.FieldName = "Id";
			this.IdGridColumn.MinWidth = 23;
			this.IdGridColumn.Name = "IdGridColumn";
			this.IdGridColumn.OptionsColumn.AllowEdit = false;
			this.IdGridColumn.OptionsColumn.ReadOnly = true;
			this.IdGridColumn.Width = 87;
			this.RFCSolicitanteridColumn.Caption = "RFCSolicitante";
			this.RFCSolicitanteridColumn.FieldName = "RFCSolicitante";
			this.RFCSolicitanteridColumn.MinWidth = 23;
			this.RFCSolicitanteridColumn.Name = "RFCSolicitanteridColumn";
			this.RFCSolicitanteridColumn.OptionsColumn.AllowEdit = false;
			this.RFCSolicitanteridColumn.OptionsColumn.ReadOnly = true;
			this.RFCSolicitanteridColumn.Width = 87;
			this.CodEsatusGridColumn.Caption = "CodEstatus";
			this.CodEsatusGridColumn.FieldName = "CodEstatus";
			this.CodEsatusGridColumn.MinWidth = 23;
			this.CodEsatusGridColumn.Name = "CodEsatusGridColumn";
			this.CodEsatusGridColumn.Width = 87;
			this.Mensaje2GridColumn.Caption = "Mensaje";
			this.Mensaje2GridColumn.FieldName = "Mensaje";
			this.Mensaje2GridColumn.MinWidth = 23;
			this.Mensaje2GridColumn.Name = "Mensaje2GridColumn";
			this.Mensaje2GridColumn.OptionsColumn.AllowEdit = false;
			this.Mensaje2GridColumn.OptionsColumn.ReadOnly = true;
			this.Mensaje2GridColumn.Width = 87;
			this.TipoSolicitudGridColumn.Caption = "Tipo Solicitud ";
			this.TipoSolicitudGridColumn.FieldName = "TipoSolicitud ";
			this.TipoSolicitudGridColumn.MinWidth = 23;
			this.TipoSolicitudGridColumn.Name = "TipoSolicitudGridColumn";
			this.TipoSolicitudGridColumn.OptionsColumn.AllowEdit = false;
			this.TipoSolicitudGridColumn.OptionsColumn.ReadOnly = true;
			this.TipoSolicitudGridColumn.Width = 87;
			this.layoutControlGroup1.EnableIndentsWithoutBorders = DevExpress.Utils.DefaultBoolean.True;
			this.layoutControlGroup1.GroupBordersVisible = false;
			this.layoutControlGroup1.Items.AddRange(new DevExpress.XtraLayout.BaseLayoutItem[2]
			{
				this.layoutControlItem1,
				this.layoutControlItem2
			});
			this.layoutControlGroup1.Name = "layoutControlGroup1";
			this.layoutControlGroup1.Size = new System.Drawing.Size(922, 540);
			this.layoutControlGroup1.TextVisible = false;
			this.layoutControlItem1.Control = this.SolicitudGridControl;
			this.layoutControlItem1.Location = new System.Drawing.Point(0, 0);
			this.layoutControlItem1.Name = "layoutControlItem1";
			this.layoutControlItem1.Size = new System.Drawing.Size(902, 313);
			this.layoutControlItem1.TextSize = new System.Drawing.Size(0, 0);
			this.layoutControlItem1.TextVisible = false;
			this.layoutControlItem2.Control = this.ProgressGridControl;
			this.layoutControlItem2.Location = new System.Drawing.Point(0, 313);
			this.layoutControlItem2.Name = "layoutControlItem2";
			this.layoutControlItem2.Size = new System.Drawing.Size(902, 207);
			this.layoutControlItem2.TextSize = new System.Drawing.Size(0, 0);
			this.layoutControlItem2.TextVisible = false;
			this.OpcionesRibbonPage.Groups.AddRange(new DevExpress.XtraBars.Ribbon.RibbonPageGroup[1]
			{
				this.GeneralRibbonPageGroup1
			});
			this.OpcionesRibbonPage.Name = "OpcionesRibbonPage";
			this.OpcionesRibbonPage.Text = "Opciones";
			this.GeneralRibbonPageGroup1.ItemLinks.Add(this.DownloadBarButtonItem);
			this.GeneralRibbonPageGroup1.Name = "GeneralRibbonPageGroup1";
			this.GeneralRibbonPageGroup1.Text = "Generales";
			this.DownloadBarButtonItem.Caption = "Descargar";
			this.DownloadBarButtonItem.Id = 9;
			this.DownloadBarButtonItem.ImageOptions.Image = global::AuditaNET.Properties.Resources.Save_icon;
			this.DownloadBarButtonItem.Name = "DownloadBarButtonItem";
			this.DownloadBarButtonItem.RibbonStyle = DevExpress.XtraBars.Ribbon.RibbonItemStyles.Large;
			toolTipTitleItem.Text = "Descargar";
			toolTipItem.LeftIndent = 6;
			toolTipItem.Text = "Comienza el proceso de descarga de comprobantes.";
			toolTipTitleItem2.LeftIndent = 6;
			toolTipTitleItem2.Text = "RalleNia";
			superToolTip.Items.Add(toolTipTitleItem);
			superToolTip.Items.Add(toolTipItem);
			superToolTip.Items.Add(toolTipSeparatorItem);
			superToolTip.Items.Add(toolTipTitleItem2);
			this.DownloadBarButtonItem.SuperTip = superToolTip;
			this.DownloadBarButtonItem.ItemClick += new DevExpress.XtraBars.ItemClickEventHandler(DownloadBarButtonItem_ItemClick);
			this.ImportBackgroundWorker.DoWork += new System.ComponentModel.DoWorkEventHandler(ImportBackgroundWorker_DoWork);
			this.ImportBackgroundWorker.RunWorkerCompleted += new System.ComponentModel.RunWorkerCompletedEventHandler(ImportBackgroundWorker_RunWorkerCompleted);
			this.RFClabelControl.Appearance.Font = new System.Drawing.Font("Tahoma", 8.25f, System.Drawing.FontStyle.Bold);
			this.RFClabelControl.Appearance.Options.UseFont = true;
			this.RFClabelControl.Location = new System.Drawing.Point(292, 105);
			this.RFClabelControl.Margin = new System.Windows.Forms.Padding(3, 4, 3, 4);
			this.RFClabelControl.Name = "RFClabelControl";
			this.RFClabelControl.Size = new System.Drawing.Size(92, 17);
			this.RFClabelControl.TabIndex = 5;
			this.RFClabelControl.Text = "labelControl1";
			base.AutoScaleDimensions = new System.Drawing.SizeF(7f, 16f);
			base.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
			base.ClientSize = new System.Drawing.Size(922, 737);
			base.Controls.Add(this.RFClabelControl);
			base.DescripcionFormulario = "Formulario que permite ver las solicitudes de descarga aceptadas por el SAT y listas para iniciar con la descargar.";
			base.FechaCreacionFormulario = new System.DateTime(2018, 6, 5, 0, 0, 0, 0);
			base.FechaModificacionFormulario = new System.DateTime(2019, 5, 20, 0, 0, 0, 0);
			base.IconOptions.Icon = (System.Drawing.Icon)resources.GetObject("xANC360010.IconOptions.Icon");
			base.KeyPreview = true;
			base.Margin = new System.Windows.Forms.Padding(3, 5, 3, 5);
			base.Name = "xANC360010";
			base.ProgramadorAutor = "Ing. Carlos Mendez";
			base.ProgramadorUltimaModificación = "Ing. Luis Ramirez";
			this.Text = "Descargas SAT";
			base.Activated += new System.EventHandler(xANC360010_Activated);
			base.FormClosing += new System.Windows.Forms.FormClosingEventHandler(xANC360010_FormClosing);
			base.Load += new System.EventHandler(xANC360010_Load);
			base.Controls.SetChildIndex(this.RibbonControl, 0);
			base.Controls.SetChildIndex(this.ClientPanel, 0);
			base.Controls.SetChildIndex(this.RFClabelControl, 0);
			this.RibbonControl.EndInit();
			this.ClientPanel.EndInit();
			this.ClientPanel.ResumeLayout(false);
			this.GeneralSmallImageCollection.EndInit();
			this.RepositoryItemProgressBar1.EndInit();
			this.layoutControl1.EndInit();
			this.layoutControl1.ResumeLayout(false);
			this.ProgressGridControl.EndInit();
			this.ProgressGridView.EndInit();
			this.repositoryItemProgressBar2.EndInit();
			this.repositoryItemImageEdit1.EndInit();
			this.SolicitudGridControl.EndInit();
			this.SolicitudesGridView.EndInit();
			this.layoutControlGroup1.EndInit();
			this.layoutControlItem1.EndInit();
			this.layoutControlItem2.EndInit();
			base.ResumeLayout(false);
			base.PerformLayout();
		}
	}
}
