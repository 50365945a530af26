/*
 * Shows, for a chosen month and year, a per-day comparison of CFDI counts from metadata against
 * those held in AuditaNet, with a recommended action for each day, and launches those actions as
 * AuditaNET.exe runs through cmd.exe. Load fills the year and month pickers and builds the
 * business objects and the background callback. Consultar fetches a summary table and a detail
 * table, reworks the recommendations in ReajustarRecomendaciones, and hands the summary to the
 * grid through callback events that CallBack_GralCallBack turns into splash, cursor and binding
 * changes. A recommendation runs either from its grid button, after a confirmation and without
 * waiting, or for every row through Execute_Recomendaciones and ExecProcessByRow, waiting for each
 * process. When shown, the form queries, runs every recommendation and then closes itself.
 */
using System;
using System.Collections.Generic;
using System.Data;
using System.Linq;
using System.Threading;
using System.Windows.Forms;
using LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.DefaultBooks;
using LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects;
using LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.DefaultBooks;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer.SATWSProcess;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.SATWSProcess;
using LORVAVEX.MINETRA.WinForms;
using LORVAVEX.EVRERA.BackgroundTask;
using LORVAVEX.EVRERA.Controls;
using System.IO;
using DevExpress.XtraGrid;
using DevExpress.XtraGrid.Views.Grid;
using System.Diagnostics;
using DevExpress.XtraSplashScreen;
using DevExpress.XtraGrid.Columns;
using DevExpress.Data;
using LORVAVEX.MINETRA.WinForms;

namespace AuditaNET.Forms.SATWSProcess
{
    public partial class xANC510020 : eBookGeneralRibbonForm
    {
        SplashScreenManager splash;

        #region "ATTRIBUTES"

        /// <summary>
        /// Second table of the dataset from GetRelacionCFDI, kept after each Consultar so the
        /// export can left-join it with the summary rows by Fecha.
        /// </summary>
        private DataTable detalles;
        /// <summary>
        /// Number of months before the current month that Load preselects in the pickers; 0 selects
        /// the current month and year.
        /// </summary>
        public int MesAtras { get; set; }

        #endregion

        #region "VARIABLES"
        /// <summary>
        /// Company data loaded in Load; its Rfc and RazonSocial fill the label, and Load stops
        /// early when it is null.
        /// </summary>
        CLS_CompaniaInfo CompanyInfo;
        /// <summary>
        /// Business object built in Load and used by Consultar to fetch the per-day summary and
        /// detail dataset.
        /// </summary>
        CLS_SatCfdiDiario_BAL CfdiDiario;
        /// <summary>
        /// Today's download-lock record; Load creates and saves it when none exists, and
        /// ReajustarRecomendaciones reloads it to read TotalDescargados.
        /// </summary>
        CLS_BloqueoDescargas_Info BloqueoDescargas_Info;
        CLS_BloqueoDescargas_BAL BloqueoDescargas_BAL;
        /// <summary>
        /// Id of today's download-lock record, taken from the saved new record or from the existing
        /// one.
        /// </summary>
        int IDBloqueoDescargaActual;
        /// <summary>
        /// Carries progress steps from Consultar to CallBack_GralCallBack; it is created at the end
        /// of Load, so it is null if Load stops before that point.
        /// </summary>
        CLS_BackgroundCallBack CallBack;
        CTRL_LoadingSplash LoadingSplash;
        /// <summary>
        /// Summary table bound to the grid by the last Consultar; Execute_Recomendaciones walks its
        /// rows, so it stays null until a query has succeeded.
        /// </summary>
        DataTable dtRecomendaciones;
        #endregion

        #region "CONSTRUCTOR"

        public xANC510020()
        {
            InitializeComponent();
        }

        #endregion

        #region "LOCAL FUNCTIONS"

        /// <summary>
        /// Runs the given arguments through cmd.exe in a hidden window, from the current directory.
        /// </summary>
        private void ExecProcess(string args, bool blockForm)
        {
            try
            {
                Process p = new Process();
                p.StartInfo.FileName = "cmd.exe";
                // Arguments start with /C, so cmd runs the quoted AuditaNET.exe command line that
                // follows and then exits.
                p.StartInfo.Arguments = args;
                p.StartInfo.WindowStyle = ProcessWindowStyle.Hidden;
                p.StartInfo.WorkingDirectory = Environment.CurrentDirectory;
                p.Start();
                // With blockForm true the caller waits for the process to exit, which makes the
                // runs sequential; with false it returns at once and the processes can overlap.
                if (blockForm)
                    p.WaitForExit();
            }
            catch (Exception)
            {
            }
        }

        /// <summary>
        /// Opens the xANC610010 form in automatic mode for one day and one type (0 or 1) with
        /// messages on; Show does not wait for that form to close.
        /// </summary>
        private void ExecMetadataWS(DateTime dia, int tipo)
        {
            try
            {
                var call_xANC610010 = new AuditaNET.Forms.SATProcess.xANC610010()
                {
                    IsAuto = true,
                    Fecha = dia,
                    Tipo = tipo,
                    showMessages = true
                };
                call_xANC610010.Show();
            }
            catch (Exception)
            {
            }
        }

        /// <summary>
        /// Runs one row's recommendation, taken from the text in column 5, as a blocking
        /// AuditaNET.exe process with the row's date in column 0 as both start and end day and the
        /// project code appended.
        /// </summary>
        private void ExecProcessByRow(DataRow fila)
        {
            try
            {
                String args = String.Empty;
                DateTime fecha = (DateTime)fila[0];
                // Branch order matters: "+500" is tested first, so a text holding both "+500" and
                // "WS" runs only the +500 download. A text holding both "WS" and "Metadatos"
                // matches no branch here, so nothing runs for it.
                if (fila[5].ToString().Contains("+500"))
                {
                    // "[E]" gives 0 and "[R]" gives 1; anything else gives 2, including "[E-R]",
                    // which contains neither "[E]" nor "[R]" as a substring.
                    int Tipo = fila[5].ToString().Contains("[E]") ? 0 : fila[5].ToString().Contains("[R]") ? 1 : 2;
                    args = "/C \"{0}\\{1}\" {2} {3} {4} {5} {6} {7} {8} {9} {10} [ProjectId='{11}']";
                    // The two flags after the dates come from Tipo: 0 sets only the first, 1 only
                    // the second, 2 sets both. For "Descarga +500 [E-R]", Tipo is 2 and both flags
                    // are 1.
                    object[] param = new object[12]
                    {
                        Application.StartupPath,
                        "AuditaNET.exe",
                        xANC510110.EscapeCmdArg(LORVAVEX.EVRERA.GLOBAL.gUsuario.Login),
                        xANC510110.EscapeCmdArg(LORVAVEX.EVRERA.GLOBAL.gUsuario.Password),
                        "ANBL",
                        fecha.ToString("yyyy-MM-dd"),
                        fecha.ToString("yyyy-MM-dd"),
                        Tipo == 0 || Tipo == 2 ? 1 : 0,
                        Tipo == 1 || Tipo == 2 ? 1 : 0,
                        1,
                        0,
                        LORVAVEX.EVRERA.GLOBAL.CONFIG.ProjectCode
                    };
                    args = String.Format(args, param);
                    ExecProcess(args, true);
                }
                else if (fila[5].ToString().Contains("WS")
                    && !fila[5].ToString().Contains("Metadatos"))
                {
                    /*Costruir consulta para ver si existe la solicitud*/
                    int Tipo;
                    // Holds any request already recorded for the day and type; when one exists, a
                    // notice is shown instead of launching a second request.
                    CLS_SolicitudInfo solicitud;
                    if (fila[5].ToString().Contains("[E]"))
                    {
                        Tipo = 0;
                        solicitud = ExisteSolicitudPrevia(fecha, Tipo);
                        if (solicitud == null)
                        {
                            // Same command for each web-service case, differing only in the type
                            // argument after the two dates.
                            args = String.Format("/C \"{0}\\{1}\" {2} {3} {4} {5} {6} {7} {8} {9} {10} [ProjectId='{11}']",
                            Application.StartupPath,
                            "AuditaNET.exe",
                            xANC510110.EscapeCmdArg(LORVAVEX.EVRERA.GLOBAL.gUsuario.Login),
                            xANC510110.EscapeCmdArg(LORVAVEX.EVRERA.GLOBAL.gUsuario.Password),
                            "ANCM",
                            fecha.ToString("yyyy-MM-dd"),
                            fecha.ToString("yyyy-MM-dd"),
                            Tipo,
                            0,
                            0,
                            0,
                            LORVAVEX.EVRERA.GLOBAL.CONFIG.ProjectCode
                        );
                            ExecProcess(args, true);
                        }
                        else
                        {
                            MessageBox.Show(string.Format("Este día ya se encuentra procesando en la solicitud [{0}] con estatus [{1}], por lo cual no se procedera con el envió de solicitud.",
                                solicitud.IdSolicitud, Enum.GetName(typeof(SolicitudSAT.Status), solicitud.EstatusAuditaNET)
                                ), "Informacion", MessageBoxButtons.OK, MessageBoxIcon.Asterisk);
                        }
                    }
                    else if (fila[5].ToString().Contains("[R]"))
                    {
                        Tipo = 1;
                        solicitud = ExisteSolicitudPrevia(fecha, Tipo);
                        if (solicitud == null)
                        {
                            args = String.Format("/C \"{0}\\{1}\" {2} {3} {4} {5} {6} {7} {8} {9} {10} [ProjectId='{11}']",
                            Application.StartupPath,
                            "AuditaNET.exe",
                            xANC510110.EscapeCmdArg(LORVAVEX.EVRERA.GLOBAL.gUsuario.Login),
                            xANC510110.EscapeCmdArg(LORVAVEX.EVRERA.GLOBAL.gUsuario.Password),
                            "ANCM",
                            fecha.ToString("yyyy-MM-dd"),
                            fecha.ToString("yyyy-MM-dd"),
                            Tipo,
                            0,
                            0,
                            0,
                            LORVAVEX.EVRERA.GLOBAL.CONFIG.ProjectCode
                        );
                            ExecProcess(args, true);
                        }
                        else
                        {
                            MessageBox.Show(string.Format("Este día ya se encuentra procesando en la solicitud [{0}] con estatus [{1}], por lo cual no se procedera con el envió de solicitud.",
                                solicitud.IdSolicitud, Enum.GetName(typeof(SolicitudSAT.Status), solicitud.EstatusAuditaNET)
                                ), "Informacion", MessageBoxButtons.OK, MessageBoxIcon.Asterisk);
                        }
                    }
                    else if (fila[5].ToString().Contains("[E-R]"))
                    {
                        // "[E-R]" sends two separate requests, issued types first and received
                        // second, each guarded by its own previous-request check, so one can be
                        // sent while the other is reported as already pending.
                        Tipo = 0;
                        solicitud = ExisteSolicitudPrevia(fecha, Tipo);
                        if (solicitud == null)
                        {
                            args = String.Format("/C \"{0}\\{1}\" {2} {3} {4} {5} {6} {7} {8} {9} {10} [ProjectId='{11}']",
                            Application.StartupPath,
                            "AuditaNET.exe",
                            xANC510110.EscapeCmdArg(LORVAVEX.EVRERA.GLOBAL.gUsuario.Login),
                            xANC510110.EscapeCmdArg(LORVAVEX.EVRERA.GLOBAL.gUsuario.Password),
                            "ANCM",
                            fecha.ToString("yyyy-MM-dd"),
                            fecha.ToString("yyyy-MM-dd"),
                            Tipo,
                            0,
                            0,
                            0,
                            LORVAVEX.EVRERA.GLOBAL.CONFIG.ProjectCode
                        );
                            ExecProcess(args, true);
                        }
                        else
                        {
                            MessageBox.Show(string.Format("Este día ya se encuentra procesando en la solicitud [{0}] con estatus [{1}], por lo cual no se procedera con el envió de solicitud.",
                                solicitud.IdSolicitud, Enum.GetName(typeof(SolicitudSAT.Status), solicitud.EstatusAuditaNET)
                                ), "Informacion", MessageBoxButtons.OK, MessageBoxIcon.Asterisk);
                        }

                        Tipo = 1;
                        solicitud = ExisteSolicitudPrevia(fecha, Tipo);
                        if (solicitud == null)
                        {
                            args = String.Format("/C \"{0}\\{1}\" {2} {3} {4} {5} {6} {7} {8} {9} {10} [ProjectId='{11}']",
                            Application.StartupPath,
                            "AuditaNET.exe",
                            xANC510110.EscapeCmdArg(LORVAVEX.EVRERA.GLOBAL.gUsuario.Login),
                            xANC510110.EscapeCmdArg(LORVAVEX.EVRERA.GLOBAL.gUsuario.Password),
                            "ANCM",
                            fecha.ToString("yyyy-MM-dd"),
                            fecha.ToString("yyyy-MM-dd"),
                            Tipo,
                            0,
                            0,
                            0,
                            LORVAVEX.EVRERA.GLOBAL.CONFIG.ProjectCode
                        );
                            ExecProcess(args, true);
                        }
                        else
                        {
                            MessageBox.Show(string.Format("Este día ya se encuentra procesando en la solicitud [{0}] con estatus [{1}], por lo cual no se procedera con el envió de solicitud.",
                                solicitud.IdSolicitud, Enum.GetName(typeof(SolicitudSAT.Status), solicitud.EstatusAuditaNET)
                                ), "Informacion", MessageBoxButtons.OK, MessageBoxIcon.Asterisk);
                        }
                    }
                }
                else if (fila[5].ToString().Contains("Metadatos")
                    && !fila[5].ToString().Contains("WS"))
                {
                    // Same Tipo mapping as the +500 branch, but the command has one fewer trailing
                    // argument, hence the eleven-slot array and {10} for the project code.
                    int Tipo = fila[5].ToString().Contains("[E]") ? 0 : fila[5].ToString().Contains("[R]") ? 1 : 2;
                    args = "/C \"{0}\\{1}\" {2} {3} {4} {5} {6} {7} {8} {9} [ProjectId='{10}']";
                    object[] param = new object[11]
                    {
                        Application.StartupPath,
                        "AuditaNET.exe",
                        xANC510110.EscapeCmdArg(LORVAVEX.EVRERA.GLOBAL.gUsuario.Login),
                        xANC510110.EscapeCmdArg(LORVAVEX.EVRERA.GLOBAL.gUsuario.Password),
                        "ANCT",
                        fecha.ToString("yyyy-MM-dd"),
                        fecha.ToString("yyyy-MM-dd"),
                        Tipo == 0 || Tipo == 2 ? 1 : 0,
                        Tipo == 1 || Tipo == 2 ? 1 : 0,
                        0,
                        LORVAVEX.EVRERA.GLOBAL.CONFIG.ProjectCode
                    };
                    args = String.Format(args, param);
                    ExecProcess(args, true);
                }
                else if (fila[5].ToString().Contains("UUID"))
                {
                    /*Descarga IdUUID*/
                    args = String.Format("/C \"{0}\\{1}\" {2} {3} {4} {5} {6} {7} {8} {9} [ProjectId='{10}']",
                            Application.StartupPath,
                            "AuditaNET.exe",
                            xANC510110.EscapeCmdArg(LORVAVEX.EVRERA.GLOBAL.gUsuario.Login),
                            xANC510110.EscapeCmdArg(LORVAVEX.EVRERA.GLOBAL.gUsuario.Password),
                            "ANEC",
                            fecha.ToString("yyyy-MM-dd"),
                            fecha.ToString("yyyy-MM-dd"),
                            1,
                            1,
                            0,
                            LORVAVEX.EVRERA.GLOBAL.CONFIG.ProjectCode
                        );
                    ExecProcess(args, true);
                }
            }
            catch (Exception ex)
            {
                // Rethrows with only the original message behind a prefix, so the inner exception
                // and its stack trace are not kept.
                throw new Exception(string.Format("getParametersByRow: {0}", ex.Message));
            }
        }

        /// <summary>
        /// Asks the business layer for a request already recorded for the date and type (0 or 1); a
        /// null result means none exists and a new one may be sent.
        /// </summary>
        private CLS_SolicitudInfo ExisteSolicitudPrevia(DateTime fecha, int Tipo)
        {
            try
            {
                return new CLS_SatCfdiDiario_BAL().ExisteSolicitudPrevia(fecha, Tipo);
            }
            catch (Exception ex)
            {
                throw new Exception(String.Format("ExisteSolicitudPrevia: {0}", ex.Message));
            }
        }

        /// <summary>
        /// Loads the summary for the selected month and year and reports progress through CallBack;
        /// it is run on a separate thread by the search button and by Shown, and directly on the UI
        /// thread after running recommendations.
        /// </summary>
        private void Consultar()
        {
            try
            {
                // BEGIN and FINISHED bracket the work; the finally block raises FINISHED even
                // after ERROR, so the splash is hidden and the cursor restored on every path.
                CallBack.FireEvent(new CLS_BackgroundResponseInfo { StepCustom = "BEGIN" });
                CallBack.FireEvent(new CLS_BackgroundResponseInfo { StepCustom = "SHOWSPLASH", MssgGral = "Cargando", MssgDet = "Por favor espere..." });
                int Anio = Convert.ToInt32(AniocomboBoxEdit.SelectedItem);
                // Month index equals the month number because Load puts an empty entry at index 0,
                // so January is 1 and December is 12; an empty selection passes 0.
                int Mes = MescomboBoxEdit.SelectedIndex;

                DataSet ds = CfdiDiario.GetRelacionCFDI(Mes, Anio, CallBack);
                detalles = ds.Tables[1];
                DataTable dataTablePrincipal = ds.Tables[0];
                // Must run before the copy below, because its row selections filter on the
                // original Msj text.
                ReajustarRecomendaciones(dataTablePrincipal);
                for (int i = 0; i < dataTablePrincipal.Rows.Count; i++)
                {
                    // Overwrites Msj, the field behind the recommendation button column, with
                    // column 6 of each row.
                    dataTablePrincipal.Rows[i]["Msj"] = dataTablePrincipal.Rows[i][6];
                }
                dtRecomendaciones = dataTablePrincipal;
                // The grid is bound only through the SHOWFORM event, so CallBack_GralCallBack sets
                // the data source.
                CallBack.FireEvent(new CLS_BackgroundResponseInfo { StepCustom = "SHOWFORM", Obj = dataTablePrincipal });
            }
            catch (Exception ex)
            {
                CallBack.FireEvent(new CLS_BackgroundResponseInfo { StepCustom = "ERROR", MssgGral = string.Format("Consultar: {0}", ex.Message) });
            }
            finally
            {
                CallBack.FireEvent(new CLS_BackgroundResponseInfo { StepCustom = "FINISHED" });
            }
        }

        /// <summary>
        /// Adds three columns to the summary and fills them by groups of rows chosen by their Msj
        /// text: a new recommendation text and, for issued and received, the id of any request
        /// already sent (0 when none).
        /// </summary>
        private void ReajustarRecomendaciones(DataTable dataTablePrincipal)
        {
            try
            {
                BloqueoDescargas_Info = BloqueoDescargas_BAL.GetEntityObjectByDay(DateTime.Today);
                // Starting point of the running download total that the UUID pass below adds to.
                Int32 descargados = BloqueoDescargas_Info.TotalDescargados;

                DataColumn Recomendacion = new DataColumn()
                {
                    ColumnName = "NuevaRecomendacion",
                    DataType = typeof(String)
                };
                DataColumn ExisteEnvioWSE = new DataColumn()
                {
                    ColumnName = "ExisteEnvioWS [E]",
                    DataType = typeof(Int32)
                };
                DataColumn ExisteEnvioWSR = new DataColumn()
                {
                    ColumnName = "ExisteEnvioWS [R]",
                    DataType = typeof(Int32)
                };
                dataTablePrincipal.Columns.Add(Recomendacion);
                dataTablePrincipal.Columns.Add(ExisteEnvioWSE);
                dataTablePrincipal.Columns.Add(ExisteEnvioWSR);

                CLS_SolicitudInfo solicitud;
                // Rows whose analysis would fall on today or a later date are marked instead of
                // being analysed.
                DataRow[] fechaInvalidaRows = dataTablePrincipal.Select("Msj Like '%Analizar por Metadatos%'");
                if (fechaInvalidaRows != null && fechaInvalidaRows.Length > 0)
                {
                    for (int i = 0; i < fechaInvalidaRows.Length; i++)
                    {
                        // Date goes through its string form and back with the current culture; any
                        // date from today on counts as future.
                        if (Convert.ToDateTime(fechaInvalidaRows[i][0].ToString()) >= DateTime.Today)
                        {
                            fechaInvalidaRows[i]["NuevaRecomendacion"] = "Fecha Superior A La Actual";
                            fechaInvalidaRows[i]["ExisteEnvioWS [E]"] = 0;
                            fechaInvalidaRows[i]["ExisteEnvioWS [R]"] = 0;
                        }
                        else
                        {
                            fechaInvalidaRows[i]["NuevaRecomendacion"] = fechaInvalidaRows[i][5];
                            fechaInvalidaRows[i]["ExisteEnvioWS [E]"] = 0;
                            fechaInvalidaRows[i]["ExisteEnvioWS [R]"] = 0;
                        }
                    }
                }

                // Only rows marked OK get the real request ids, one look-up per type per row.
                DataRow[] nomatchRows = dataTablePrincipal.Select("Msj = 'OK'");
                if (nomatchRows != null && nomatchRows.Length > 0)
                {
                    for (int i = 0; i < nomatchRows.Length; i++)
                    {
                        nomatchRows[i]["NuevaRecomendacion"] = nomatchRows[i][5].ToString();
                        solicitud = ExisteSolicitudPrevia(Convert.ToDateTime(nomatchRows[i][0].ToString()), 0);
                        nomatchRows[i]["ExisteEnvioWS [E]"] = solicitud == null ? 0 : Convert.ToInt32(solicitud.Id);
                        solicitud = ExisteSolicitudPrevia(Convert.ToDateTime(nomatchRows[i][0].ToString()), 1);
                        nomatchRows[i]["ExisteEnvioWS [R]"] = solicitud == null ? 0 : Convert.ToInt32(solicitud.Id);
                    }
                }

                DataRow[] metadataIncompletosRows = dataTablePrincipal.Select("Msj = 'Descarga UUID'");
                if (metadataIncompletosRows != null && metadataIncompletosRows.Length > 0)
                {
                    for (int i = 0; i < metadataIncompletosRows.Length; i++)
                    {
                        Int32 xml = Convert.ToInt32(metadataIncompletosRows[i][1]);
                        Int32 pdf = Convert.ToInt32(metadataIncompletosRows[i][2]);
                        // Difference between columns 1 and 2 is added to the day's running total;
                        // once the total reaches 2000, rows get the limit message instead of their
                        // recommendation. Example: a total of 1900 and a row with 150 and 20 gives
                        // 2030, so that row gets the limit message.
                        Int32 descargar = xml - pdf;
                        // The total keeps growing on rows that already got the limit message, so
                        // every later row in the loop also gets it.
                        descargados = descargados + descargar;
                        metadataIncompletosRows[i]["NuevaRecomendacion"] = descargados < 2000 ? metadataIncompletosRows[i][5] : "Se Excedio El Numero de Descargas Permitidas";
                        metadataIncompletosRows[i]["ExisteEnvioWS [E]"] = 0;
                        metadataIncompletosRows[i]["ExisteEnvioWS [R]"] = 0;
                    }
                }

                DataRow[] metadataIncompletosMasQuinientosRows = dataTablePrincipal.Select("Msj Like '%Descarga +500%'");
                if (metadataIncompletosMasQuinientosRows != null && metadataIncompletosMasQuinientosRows.Length > 0)
                {
                    for (int i = 0; i < metadataIncompletosMasQuinientosRows.Length; i++)
                    {
                        // Both flags are set to 0 here, just before the checks below read them.
                        metadataIncompletosMasQuinientosRows[i]["ExisteEnvioWS [E]"] = 0;
                        metadataIncompletosMasQuinientosRows[i]["ExisteEnvioWS [R]"] = 0;

                        if (Convert.ToInt32(metadataIncompletosMasQuinientosRows[i]["ExisteEnvioWS [E]"]) != 0
                            && Convert.ToInt32(metadataIncompletosMasQuinientosRows[i]["ExisteEnvioWS [R]"]) == 0)
                        {
                            metadataIncompletosMasQuinientosRows[i]["NuevaRecomendacion"] = "Solicitud de Descarga por Web Service [E] Enviada";
                        }
                        else if (Convert.ToInt32(metadataIncompletosMasQuinientosRows[i]["ExisteEnvioWS [E]"]) == 0
                            && Convert.ToInt32(metadataIncompletosMasQuinientosRows[i]["ExisteEnvioWS [R]"]) != 0)
                        {
                            metadataIncompletosMasQuinientosRows[i]["NuevaRecomendacion"] = "Solicitud de Descarga por Web Service [R] Enviada";
                        }
                        else if (Convert.ToInt32(metadataIncompletosMasQuinientosRows[i]["ExisteEnvioWS [E]"]) != 0
                            && Convert.ToInt32(metadataIncompletosMasQuinientosRows[i]["ExisteEnvioWS [R]"]) != 0)
                        {
                            metadataIncompletosMasQuinientosRows[i]["NuevaRecomendacion"] = "Solicitud de Descarga por Web Service [E-R] Enviada";
                        }
                        else if (Convert.ToInt32(metadataIncompletosMasQuinientosRows[i]["ExisteEnvioWS [E]"]) == 0
                            && Convert.ToInt32(metadataIncompletosMasQuinientosRows[i]["ExisteEnvioWS [R]"]) == 0)
                        {
                            metadataIncompletosMasQuinientosRows[i]["NuevaRecomendacion"] = metadataIncompletosMasQuinientosRows[i][5];
                        }
                    }
                }

                DataRow[] metadataIncompletosDescargaPorWSRows = dataTablePrincipal.Select("Msj Like '%Descarga por WS%'");
                if (metadataIncompletosDescargaPorWSRows != null && metadataIncompletosDescargaPorWSRows.Length > 0)
                {
                    for (int i = 0; i < metadataIncompletosDescargaPorWSRows.Length; i++)
                    {
                        // A text holding both "[E]" and "[R]" goes through both checks, so the
                        // "[R]" value is the one kept.
                        if (metadataIncompletosDescargaPorWSRows[i][5].ToString().Contains("WS")
                            && !metadataIncompletosDescargaPorWSRows[i][5].ToString().Contains("Metadatos"))
                        {
                            if (metadataIncompletosDescargaPorWSRows[i][5].ToString().Contains("[E]"))
                            {
                                metadataIncompletosDescargaPorWSRows[i]["NuevaRecomendacion"] = "Descarga +500 [E]";
                                metadataIncompletosDescargaPorWSRows[i]["ExisteEnvioWS [E]"] = 0;
                                metadataIncompletosDescargaPorWSRows[i]["ExisteEnvioWS [R]"] = 0;
                            }
                            if (metadataIncompletosDescargaPorWSRows[i][5].ToString().Contains("[R]"))
                            {
                                metadataIncompletosDescargaPorWSRows[i]["NuevaRecomendacion"] = "Descarga +500 [R]";
                                metadataIncompletosDescargaPorWSRows[i]["ExisteEnvioWS [E]"] = 0;
                                metadataIncompletosDescargaPorWSRows[i]["ExisteEnvioWS [R]"] = 0;
                            }
                        }
                    }
                }
            }
            catch (Exception)
            {
                throw;
            }
        }

        /// <summary>
        /// Exports the bound summary, joined with its detail rows, to an Excel file chosen by the
        /// user and grouped by month; bEnableEvents blocks a second export while one runs.
        /// </summary>
        private void ExpotExcelLineal()
        {
            try
            {
                if (bEnableEvents)
                {
                    bEnableEvents = false;
                    this.Cursor = Cursors.WaitCursor;

                    DataTable dTable = (DataTable)this.ResumengridControl.DataSource;
                    if (dTable != null && dTable.Rows.Count > 0)
                    {
                        using (SaveFileDialog saveFile = new SaveFileDialog())
                        {
                            saveFile.Filter = "Excel (2010) (.xlsx)|*.xlsx";

                            // Any result other than Cancel counts as a choice; the method returns
                            // after the dialog either way, so the "nothing to export" message
                            // shows only when the grid has no table or no rows.
                            if (saveFile.ShowDialog() != DialogResult.Cancel)
                            {
                                // Left join: every summary row yields one output row per matching
                                // detail row with the same Fecha, or one row with no detail when
                                // none matches.
                                var query = from resumen in dTable.AsEnumerable()
                                            join detail in detalles.AsEnumerable()
                                            on resumen.Field<DateTime>("Fecha") equals detail.Field<DateTime>("Fecha")
                                            into relation
                                            from detail in relation.DefaultIfEmpty()
                                            select new
                                            {
                                                anio = Convert.ToDateTime(resumen.Field<DateTime>("Fecha")).Year,

                                                Fecha = Convert.ToDateTime(resumen.Field<DateTime>("Fecha")),

                                                Mes = resumen.Field<DateTime>("Fecha"),

                                                EmitidosSAT = detail.Field<Int32>("EmitidoSAT"),

                                                RecibidosSAT = detail.Field<Int32>("RecibidoSAT"),

                                                EmitidosBD = detail.Field<Int32>("EmitidosBD"),

                                                RecibidosBD = detail.Field<Int32>("RecibidosBD"),

                                                SAT = resumen.Field<Int32>("SAT"),

                                                BD = resumen.Field<Int32>("BD"),

                                                Status = resumen.Field<string>("Msj")
                                            };

                                // Turns the anonymous rows into a DataTable so a grid can bind to
                                // them and export them.
                                var detailTable = ConvertToDataTable(query);

                                GridControl gc = new GridControl();
                                // Hidden grid parented to the form, so it can be laid out and
                                // exported without changing the visible grid.
                                gc.Parent = this;

                                gc.DataSource = detailTable;
                                gc.RefreshDataSource();
                                gc.Visible = false;

                                GridView gv = gc.DefaultView as GridView;
                                gv.OptionsView.ShowGroupedColumns = true;
                                gv.BestFitColumns();

                                // Groups the export by month of the Mes field, ascending, with the
                                // group text shown as the full month name.
                                GridColumn columnGroup = gv.Columns["Mes"];
                                columnGroup.GroupInterval = ColumnGroupInterval.DateMonth;
                                columnGroup.SortOrder = DevExpress.Data.ColumnSortOrder.Ascending;
                                columnGroup.FieldNameSortGroup = "Mes";
                                columnGroup.DisplayFormat.FormatType = DevExpress.Utils.FormatType.Custom;
                                columnGroup.DisplayFormat.FormatString = "MMMM";
                                columnGroup.GroupIndex = 2;
                                columnGroup.Group();

                                // Exports with AutoSize false, so column widths come from best-fit
                                // rather than from the page width.
                                ExportToExceltoPdf(saveFile.FileName, gv, gc, false);
                            }
                            return;
                        }
                    }

                    MessageBox.Show("No se encontró información a exportar.", "Información", MessageBoxButtons.OK, MessageBoxIcon.Information);
                }
            }
            catch (Exception ex)
            {
                MessageBox.Show(string.Format("ExpotExcelLineal: {0}", ex.Message), "Informacion", MessageBoxButtons.OK, MessageBoxIcon.Information);
            }
            finally
            {
                bEnableEvents = true;
                this.Cursor = Cursors.Default;
            }
        }

        /// <summary>
        /// Builds one column per public property of TSource, using its name and type, and one row
        /// per item with the property values in that same order; an empty source yields a table
        /// with columns and no rows.
        /// </summary>
        private DataTable ConvertToDataTable<TSource>(IEnumerable<TSource> source)
        {
            var props = typeof(TSource).GetProperties();

            var dt = new DataTable();
            dt.Columns.AddRange(
              props.Select(p => new DataColumn(p.Name, p.PropertyType))
                   .ToArray()
            );

            source.ToList().ForEach(
              i => dt.Rows.Add(props.Select(p => p.GetValue(i, null)).ToArray())
            );

            return dt;
        }

        /// <summary>
        /// Sets print options on the view, exports the grid to the format implied by the file
        /// extension, opens the result with its associated program and reports success or failure.
        /// </summary>
        private void ExportToExceltoPdf(string FileName, DevExpress.XtraGrid.Views.Grid.GridView DataView, GridControl GridC, bool AutoSize)
        {
            // Lowercased so ".XLSX" and ".xlsx" pick the same case; an extension other than .xls,
            // .xlsx or .pdf writes nothing.
            string exportFileExtension = new System.IO.FileInfo(FileName).Extension.ToLowerInvariant();
            DataView.OptionsPrint.PrintFooter = false;
            DataView.OptionsPrint.UsePrintStyles = false;
            DataView.OptionsPrint.PrintDetails = false;
            DataView.OptionsPrint.PrintPreview = false;
            DataView.OptionsPrint.AutoWidth = AutoSize;
            DataView.OptionsPrint.ExpandAllDetails = true;
            DataView.OptionsPrint.ExpandAllGroups = true;
            DataView.OptionsBehavior.AutoPopulateColumns = true;
            DataView.OptionsView.ColumnAutoWidth = false;
            DataView.BestFitColumns();

            DevExpress.XtraPrinting.XlsxExportOptions options = new DevExpress.XtraPrinting.XlsxExportOptions(DevExpress.XtraPrinting.TextExportMode.Text);
            options.ShowGridLines = false;
            options.ExportMode = DevExpress.XtraPrinting.XlsxExportMode.SingleFile;
            // Replaces the Text mode given to the constructor, so cells are exported as values.
            options.TextExportMode = DevExpress.XtraPrinting.TextExportMode.Value;

            switch (exportFileExtension)
            {
                case ".xls":
                    GridC.ExportToXls(FileName);
                    break;
                case ".xlsx":
                    GridC.ExportToXlsx(FileName, options);
                    break;
                case ".pdf":
                    GridC.ExportToPdf(FileName);
                    break;
            }
            // File presence is the only success test; when the file exists but cannot be opened,
            // only the open error is shown, followed by the completion message.
            if (System.IO.File.Exists(FileName))
            {
                try
                {
                    System.Diagnostics.Process.Start(FileName);
                }
                catch
                {
                    string msg = "El archivo no se pudo abrir." + System.Environment.NewLine + System.Environment.NewLine + "Path: " + FileName;
                    MessageBox.Show(msg, "Error!", MessageBoxButtons.OK, MessageBoxIcon.Error);
                }
            }
            else
            {
                string msg = "El archivo no se pudo guardar." + System.Environment.NewLine + System.Environment.NewLine + "Path: " + FileName;
                MessageBox.Show(msg, "Error!", MessageBoxButtons.OK, MessageBoxIcon.Error);
                return;
            }
            MessageBox.Show("Exportación Terminada", "Exportación", MessageBoxButtons.OK, MessageBoxIcon.Information);
        }

        /// <summary>
        /// Walks every summary row and runs each recommendation other than OK in sequence, moving
        /// the grid's focus in step; Invoke keeps the grid calls on the UI thread when this runs
        /// from a worker task.
        /// </summary>
        private void Execute_Recomendaciones()
        {
            this.ResumengridControl.Invoke((MethodInvoker)delegate
            {
                // Groups are expanded first so that moving the focus row by row reaches data rows.
                gridView1.ExpandAllGroups();
                gridView1.MoveFirst();
            });
            foreach (DataRow fila in dtRecomendaciones.Rows)
            {
                // The day-1 row opens a new month group in the month-grouped view, so one extra
                // move steps over that group row.
                if (Convert.ToDateTime(fila[0]).Day == 1)
                {
                    this.ResumengridControl.Invoke((MethodInvoker)delegate
                    {
                        gridView1.MoveNext();
                    });
                }
                // Column 5 text decides; ExecProcessByRow waits for each process, so rows run one
                // after another.
                if (!fila[5].ToString().Equals("OK"))
                {
                    ExecProcessByRow(fila);
                }
                this.ResumengridControl.Invoke((MethodInvoker)delegate
                {
                    gridView1.MoveNext();
                });
            }
        }

        #endregion

        #region "EVENTS"

        /// <summary>
        /// Loads the company, ensures today's download-lock record exists, fills the pickers and
        /// builds the callback and splash; any exception is swallowed, leaving the remaining setup
        /// undone.
        /// </summary>
        private void xANC510020_Load(object sender, EventArgs e)
        {
            try
            {
                FormNameBarStaticItem.Caption = this.Name;
                CLS_CompaniaBAL CompaniaBAL = new CLS_CompaniaBAL();
                CompanyInfo = CompaniaBAL.GetCompaniaInfo();

                // The throw goes to the empty catch below, so CfdiDiario, CallBack and
                // LoadingSplash are never created and the pickers stay empty.
                if (CompanyInfo == null)
                    throw new Exception("Falta configurar los datos de la empresa");
                BloqueoDescargas_BAL = new CLS_BloqueoDescargas_BAL("");
                BloqueoDescargas_Info = BloqueoDescargas_BAL.GetEntityObjectByDay(DateTime.Today);

                if (BloqueoDescargas_Info == null)
                {
                    BloqueoDescargas_Info = new CLS_BloqueoDescargas_Info();
                    BloqueoDescargas_Info.Dia = DateTime.Today;
                    BloqueoDescargas_Info.Bloqueado = false;
                    BloqueoDescargas_Info.Mensaje = string.Empty;
                    BloqueoDescargas_Info.TotalDescargados = 0;

                    // Save returns the new record's id, kept so this form refers to the same
                    // record for the day.
                    IDBloqueoDescargaActual = BloqueoDescargas_BAL.Save(BloqueoDescargas_Info);
                }
                else
                {
                    IDBloqueoDescargaActual = BloqueoDescargas_Info.ID;
                }

                ProgramMessageBarStaticItem.Caption = LORVAVEX.EVRERA.GLOBAL.CONFIG.ProjectName;

                // Lists every year from 2014 through the current year, so a year's index is its
                // distance from 2014 (2014 is index 0).
                int anio = DateTime.Now.Year - 2014;
                for (int i = 0; i <= anio; i++)
                {
                    AniocomboBoxEdit.Properties.Items.Add(2014 + i);
                }

                // Leading empty entry makes each month's index equal its month number.
                string[] months = new string[13] { "", "Enero", "Febrero", "Marzo", "Abril", "Mayo", "Junio", "Julio", "Agosto", "Septiembre", "Octubre", "Noviembre", "Diciembre" };
                MescomboBoxEdit.Properties.Items.AddRange(months);

                // Selects the month MesAtras months back, year included; with MesAtras 1 in
                // January, the previous December and the previous year are selected.
                int mes = DateTime.Now.AddMonths(-MesAtras).Month;
                AniocomboBoxEdit.SelectedIndex = DateTime.Now.AddMonths(-MesAtras).Year - 2014;
                MescomboBoxEdit.SelectedIndex = mes;
                // Always true here, since a null company makes the method throw above.
                if (this.CompanyInfo != null)
                {
                    this.RFClabelControl.Text = string.Format("Datos de la empresa:  {0} - {1}", this.CompanyInfo.Rfc, this.CompanyInfo.RazonSocial);
                }

                CfdiDiario = new CLS_SatCfdiDiario_BAL();
                CallBack = new CLS_BackgroundCallBack();
                CallBack.GralCallBack += CallBack_GralCallBack;
                LoadingSplash = new CTRL_LoadingSplash(this, CTRL_LoadingSplash.eLoadingType.withOutCancel, DevExpress.Utils.HorzAlignment.Default);
            }
            catch (Exception)
            {
            }
        }

        /// <summary>
        /// Starts Consultar on a new thread through CallBack, guarded by bEnableEvents.
        /// </summary>
        private void SearchsimpleButton_Click(object sender, EventArgs e)
        {
            try
            {
                if (this.bEnableEvents)
                {
                    bEnableEvents = false;
                    this.Cursor = Cursors.WaitCursor;

                    CallBack.RunMethod(new Thread(() => Consultar()));
                }
            }
            catch (Exception ex)
            {
                MessageBox.Show(String.Format("SearchsimpleButton_Click: {0}", ex.Message));
            }
            finally
            {
                // Runs as soon as the thread has been handed over, not when the query ends; the
                // BEGIN and FINISHED events from Consultar handle the flag and cursor for the
                // query's duration.
                bEnableEvents = true;
                this.Cursor = Cursors.Default;
            }
        }

        /// <summary>
        /// Runs the recommendation of the focused row after a Yes/No confirmation, choosing the
        /// action from the button text with the same tests as ExecProcessByRow, plus a branch for
        /// texts holding both "Metadatos" and "WS".
        /// </summary>
        private void repositoryItemButtonEdit1_ButtonClick(object sender, DevExpress.XtraEditors.Controls.ButtonPressedEventArgs e)
        {
            try
            {
                // Button text is the cell value, which gridView1_CustomDrawCell also copies into
                // the shared button caption.
                DevExpress.XtraEditors.ButtonEdit buttonEdit = (DevExpress.XtraEditors.ButtonEdit)sender;
                // Focused row stands for the clicked row, and its column 0 must hold a DateTime
                // for the cast below.
                var fila = gridView1.GetFocusedDataRow();
                string msj = String.Empty;
                string args = String.Empty;

                DateTime fecha = (DateTime)fila[0];
                if (buttonEdit.Text.Contains("+500"))
                {
                    /*Descarga +500*/
                    msj = String.Format("Está a punto de lanzar la descarga +500 para el {0}\n¿Desea continuar?",
                        fecha.ToString("dd/MM/yyyy"));
                }
                else if (buttonEdit.Text.Contains("WS")
                    && !buttonEdit.Text.Contains("Metadatos"))
                {
                    /*Descarga por WebServices*/
                    msj = String.Format("Está a punto de lanzar la descarga WS de {1} para el {0}\n¿Desea continuar?",
                        fecha.ToString("dd/MM/yyyy"),
                        buttonEdit.Text.Contains("[E]") ? "Emitidos" : "Recibidos");
                }
                else if (buttonEdit.Text.Contains("Metadatos")
                    && !buttonEdit.Text.Contains("WS"))
                {
                    /*Analisis de metadatos*/
                    msj = String.Format("Está a punto de lanzar el análisis de metadatos para el {0}\n¿Desea continuar?",
                        fecha.ToString("dd/MM/yyyy"));
                }
                else if (buttonEdit.Text.Contains("UUID"))
                {
                    /*Descarga IdUUID*/
                    msj = String.Format("Está a punto de lanzar la descarga por UUID para el {0}\n¿Desea continuar?",
                        fecha.ToString("dd/MM/yyyy"));
                }
                else if (buttonEdit.Text.Contains("Metadatos") && buttonEdit.Text.Contains("WS"))
                {
                    /*Descarga Metadatos WS*/
                    msj = String.Format("Está a punto de lanzar el analisis de metadatos por WS para el {0}\n¿Desea continuar?",
                        fecha.ToString("dd/MM/yyyy"));
                }
                else
                    return;

                // Commands here omit the ProjectId argument and do not wait for the process, so
                // several can run at once.
                if (MessageBox.Show(msj, "Informacion", MessageBoxButtons.YesNo, MessageBoxIcon.Asterisk) == DialogResult.Yes)
                {
                    if (buttonEdit.Text.Contains("+500"))
                    {
                        int Tipo = buttonEdit.Text.Contains("[E]") ? 0 : buttonEdit.Text.Contains("[R]") ? 1 : 2;
                        args = "/C \"{0}\\{1}\" {2} {3} {4} {5} {6} {7} {8} {9} {10}";
                        object[] param = new object[11]
                        {
                            Application.StartupPath,
                            "AuditaNET.exe",
                            xANC510110.EscapeCmdArg(LORVAVEX.EVRERA.GLOBAL.gUsuario.Login),
                            xANC510110.EscapeCmdArg(LORVAVEX.EVRERA.GLOBAL.gUsuario.Password),
                            "ANBL",
                            fecha.ToString("yyyy-MM-dd"),
                            fecha.ToString("yyyy-MM-dd"),
                            Tipo == 0 || Tipo == 2 ? 1 : 0,
                            Tipo == 1 || Tipo == 2 ? 1 : 0,
                            1,
                            0
                        };
                        args = String.Format(args, param);
                        ExecProcess(args, false);
                    }
                    else if (buttonEdit.Text.Contains("WS")
                        && !buttonEdit.Text.Contains("Metadatos"))
                    {
                        /*Consultar si existe una solicitud*/
                        CLS_SolicitudInfo solicitud = ExisteSolicitudPrevia(fecha, buttonEdit.Text.Contains("[E]") ? 0 : 1);
                        if (solicitud == null)
                        {
                            args = String.Format("/C \"{0}\\{1}\" {2} {3} {4} {5} {6} {7} {8} {9} {10}",
                            Application.StartupPath,
                            "AuditaNET.exe",
                            xANC510110.EscapeCmdArg(LORVAVEX.EVRERA.GLOBAL.gUsuario.Login),
                            xANC510110.EscapeCmdArg(LORVAVEX.EVRERA.GLOBAL.gUsuario.Password),
                            "ANCM",
                            fecha.ToString("yyyy-MM-dd"),
                            fecha.ToString("yyyy-MM-dd"),
                            buttonEdit.Text.Contains("[E]") ? 0 : 1,
                            0,
                            0,
                            0
                            );
                            ExecProcess(args, false);
                        }
                        else
                        {
                            MessageBox.Show(string.Format("Este día ya se encuentra procesando en la solicitud [{0}] con estatus [{1}], por lo cual no se procedera con el envió de solicitud.",
                                solicitud.IdSolicitud, Enum.GetName(typeof(SolicitudSAT.Status), solicitud.EstatusAuditaNET)
                                ), "Informacion", MessageBoxButtons.OK, MessageBoxIcon.Asterisk);
                        }
                    }
                    else if (buttonEdit.Text.Contains("Metadatos")
                    && !buttonEdit.Text.Contains("WS"))
                    {
                        int Tipo = buttonEdit.Text.Contains("[E]") ? 0 : buttonEdit.Text.Contains("[R]") ? 1 : 2;
                        args = "/C \"{0}\\{1}\" {2} {3} {4} {5} {6} {7} {8} {9}";
                        object[] param = new object[10]
                        {
                            Application.StartupPath,
                            "AuditaNET.exe",
                            xANC510110.EscapeCmdArg(LORVAVEX.EVRERA.GLOBAL.gUsuario.Login),
                            xANC510110.EscapeCmdArg(LORVAVEX.EVRERA.GLOBAL.gUsuario.Password),
                            "ANCT",
                            fecha.ToString("yyyy-MM-dd"),
                            fecha.ToString("yyyy-MM-dd"),
                            Tipo == 0 || Tipo == 2 ? 1 : 0,
                            Tipo == 1 || Tipo == 2 ? 1 : 0,
                            0
                        };
                        args = String.Format(args, param);
                        ExecProcess(args, false);
                    }
                    else if (buttonEdit.Text.Contains("UUID"))
                    {
                        /*Descarga IdUUID*/
                        args = String.Format("/C \"{0}\\{1}\" {2} {3} {4} {5} {6} {7} {8} {9}",
                            Application.StartupPath,
                            "AuditaNET.exe",
                            xANC510110.EscapeCmdArg(LORVAVEX.EVRERA.GLOBAL.gUsuario.Login),
                            xANC510110.EscapeCmdArg(LORVAVEX.EVRERA.GLOBAL.gUsuario.Password),
                            "ANEC",
                            fecha.ToString("yyyy-MM-dd"),
                            fecha.ToString("yyyy-MM-dd"),
                            1,
                            1,
                            0
                        );
                        ExecProcess(args, false);
                    }
                    else if (buttonEdit.Text.Contains("Metadatos") && buttonEdit.Text.Contains("WS"))
                    {
                        // Metadata over web service is done in-process by the xANC610010 form
                        // rather than by an external command.
                        int Tipo = buttonEdit.Text.Contains("[E]") ? 0 : 1;
                        ExecMetadataWS(fecha, Tipo);
                    }
                }
            }
            catch (Exception ex)
            {
                MessageBox.Show(string.Format("repositoryItemButtonEdit1_ButtonClick: {0}", ex.Message));
            }
        }

        /// <summary>
        /// Launches AuditaNET.exe with only the login, password and mode code, without waiting; no
        /// date or flag arguments are passed.
        /// </summary>
        private void MetadatosbarButtonItem_ItemClick(object sender, DevExpress.XtraBars.ItemClickEventArgs e)
        {
            try
            {
                if (bEnableEvents)
                {
                    bEnableEvents = false;
                    this.Cursor = Cursors.WaitCursor;

                    String args = String.Empty;

                    args = String.Format("/C \"{0}\\{1}\" {2} {3} {4}",
                           Application.StartupPath,
                           "AuditaNET.exe",
                           xANC510110.EscapeCmdArg(LORVAVEX.EVRERA.GLOBAL.gUsuario.Login),
                           xANC510110.EscapeCmdArg(LORVAVEX.EVRERA.GLOBAL.gUsuario.Password),
                           "ANCT");
                    ExecProcess(args, false);
                }
            }
            catch (Exception ex)
            {
                MessageBox.Show(string.Format("MetadatosbarButtonItem_ItemClick: {0}", ex.Message));
            }
            finally
            {
                bEnableEvents = true;
                this.Cursor = Cursors.Default;
            }
        }

        /// <summary>
        /// Same launch as the metadata button but with the ANBL mode code.
        /// </summary>
        private void MasQuinientosbarButtonItem_ItemClick(object sender, DevExpress.XtraBars.ItemClickEventArgs e)
        {
            try
            {
                if (bEnableEvents)
                {
                    bEnableEvents = false;
                    this.Cursor = Cursors.WaitCursor;

                    String args = String.Empty;

                    args = String.Format("/C \"{0}\\{1}\" {2} {3} {4}",
                           Application.StartupPath,
                           "AuditaNET.exe",
                           xANC510110.EscapeCmdArg(LORVAVEX.EVRERA.GLOBAL.gUsuario.Login),
                           xANC510110.EscapeCmdArg(LORVAVEX.EVRERA.GLOBAL.gUsuario.Password),
                           "ANBL");
                    ExecProcess(args, false);
                }
            }
            catch (Exception ex)
            {
                MessageBox.Show(string.Format("MasQuinientosbarButtonItem_ItemClick: {0}", ex.Message));
            }
            finally
            {
                bEnableEvents = true;
                this.Cursor = Cursors.Default;
            }
        }

        /// <summary>
        /// Same launch as the metadata button but with the ANCM mode code.
        /// </summary>
        private void WebServicebarButtonItem_ItemClick(object sender, DevExpress.XtraBars.ItemClickEventArgs e)
        {
            try
            {
                if (bEnableEvents)
                {
                    bEnableEvents = false;
                    this.Cursor = Cursors.WaitCursor;

                    String args = String.Empty;

                    args = String.Format("/C \"{0}\\{1}\" {2} {3} {4}",
                           Application.StartupPath,
                           "AuditaNET.exe",
                           xANC510110.EscapeCmdArg(LORVAVEX.EVRERA.GLOBAL.gUsuario.Login),
                           xANC510110.EscapeCmdArg(LORVAVEX.EVRERA.GLOBAL.gUsuario.Password),
                           "ANCM");
                    ExecProcess(args, false);
                }
            }
            catch (Exception ex)
            {
                MessageBox.Show(string.Format("WebServicebarButtonItem_ItemClick: {0}", ex.Message));
            }
            finally
            {
                bEnableEvents = true;
                this.Cursor = Cursors.Default;
            }
        }

        /// <summary>
        /// Button editor is one repository item shared by every cell of the column, so its caption
        /// is reset to each cell's value just before that cell is drawn; otherwise every row would
        /// show the same caption.
        /// </summary>
        private void gridView1_CustomDrawCell(object sender, DevExpress.XtraGrid.Views.Base.RowCellCustomDrawEventArgs e)
        {
            try
            {
                if (e.Column == this.RecomendaciongridColumn)
                {
                    // Null cell value throws here and is ignored by the empty catch, leaving the
                    // previous caption in place.
                    this.repositoryItemButtonEdit1.Buttons[0].Caption = e.CellValue.ToString();
                }
            }
            catch (Exception)
            {
            }
        }

        /// <summary>
        /// Runs every recommendation on the UI thread, then re-queries so the grid shows the
        /// updated counts.
        /// </summary>
        private void CorrerRecomendacionesbarButtonItem_ItemClick(object sender, DevExpress.XtraBars.ItemClickEventArgs e)
        {
            try
            {
                if (bEnableEvents)
                {
                    bEnableEvents = false;
                    this.Cursor = Cursors.WaitCursor;
                    Execute_Recomendaciones();
                }
            }
            catch (Exception)
            {
                // Finally block still runs after this return, so the re-query happens even when a
                // recommendation fails.
                return;
            }
            finally
            {
                bEnableEvents = true;
                this.Cursor = Cursors.Default;
                this.CorrerRecomendacionesbarButtonItem.Enabled = true;
                // Called directly, so the re-query runs on the UI thread and the form waits for
                // it.
                Consultar();
            }
        }

        /// <summary>
        /// Shows the warning image from GeneralSmallImageCollection in the detail view's metadata
        /// cells, driven by the row's "+500" field.
        /// </summary>
        private void gridView2_CustomDrawCell(object sender, DevExpress.XtraGrid.Views.Base.RowCellCustomDrawEventArgs e)
        {
            try
            {
                GridView view = sender as GridView;

                if (e.Column.FieldName == "EmitidoSAT")
                {
                    // The "+500" value behaves as two bits: 1 marks issued, 2 marks received and 3
                    // marks both. Example: 3 puts the image on both the issued and the received
                    // cell.
                    var value = Convert.ToInt16(view.GetRowCellValue(e.RowHandle, "+500"));

                    if (value == 1 || value == 3)
                    {
                        var cellInfo = (e.Cell as DevExpress.XtraGrid.Views.Grid.ViewInfo.GridCellInfo).ViewInfo as DevExpress.XtraEditors.ViewInfo.TextEditViewInfo;
                        if (cellInfo != null)
                        {
                            // Index 5 is the entry added under the "warning1" key; CalcViewInfo
                            // recomputes the cell layout so the image is placed before drawing.
                            cellInfo.ContextImage = GeneralSmallImageCollection.Images[5];
                            cellInfo.CalcViewInfo();
                        }
                    }
                }
                if (e.Column.FieldName == "RecibidoSAT")
                {
                    var value = Convert.ToInt16(view.GetRowCellValue(e.RowHandle, "+500"));

                    if (value == 2 || value == 3)
                    {
                        var cellInfo = (e.Cell as DevExpress.XtraGrid.Views.Grid.ViewInfo.GridCellInfo).ViewInfo as DevExpress.XtraEditors.ViewInfo.TextEditViewInfo;
                        if (cellInfo != null)
                        {
                            cellInfo.ContextImage = GeneralSmallImageCollection.Images[5];
                            cellInfo.CalcViewInfo();
                        }
                    }
                }
            }
            catch (Exception)
            {

            }
        }

        private void ExcelLieanlbarButtonItem_ItemClick(object sender, DevExpress.XtraBars.ItemClickEventArgs e)
        {
            ExpotExcelLineal();
        }

        /// <summary>
        /// Turns the steps raised by Consultar into UI changes: BEGIN locks events and shows the
        /// splash, SHOWSPLASH sets its texts, SHOWFORM binds the table, ERROR shows the message and
        /// FINISHED unlocks events and restores the cursor.
        /// </summary>
        private void CallBack_GralCallBack(object sender, CLS_BackgroundResponse e)
        {
            try
            {
                switch (e.Response.StepCustom)
                {
                    case "BEGIN":
                        bEnableEvents = false;
                        this.Cursor = Cursors.WaitCursor;
                        LoadingSplash.Show();
                        break;
                    case "SHOWSPLASH":
                        LoadingSplash.SetCaption(e.Response.MssgGral);
                        LoadingSplash.SetDescription(e.Response.MssgDet);
                        break;
                    case "SHOWFORM":
                        ResumengridControl.DataSource = (DataTable)e.Response.Obj;
                        ResumengridControl.Refresh();
                        break;
                    case "ERROR":
                        // Cursor is not reset here; the FINISHED step that always follows does
                        // that.
                        bEnableEvents = true;
                        LoadingSplash.Hide();
                        MessageBox.Show(e.Response.MssgGral, "Error", MessageBoxButtons.OK, MessageBoxIcon.Information);
                        break;
                    case "FINISHED":
                        bEnableEvents = true;
                        this.Cursor = Cursors.Default;
                        LoadingSplash.Hide();
                        break;
                }
            }
            catch (Exception ex)
            {
                MessageBox.Show(string.Format("CallBack_GralCallBack: {0}", ex.Message), "Error", MessageBoxButtons.OK, MessageBoxIcon.Error);
            }
        }

        /// <summary>
        /// Runs unattended: queries on a pool thread, expands the groups and focuses the first row
        /// on the UI thread, runs every recommendation on a pool thread and then closes the form.
        /// </summary>
        private async void xANC510020_Shown(System.Object sender, System.EventArgs e)
        {
            await System.Threading.Tasks.Task.Run(() =>
                        {
                            Consultar();
                        });
            // Runs after the await, back on the UI thread, so the grid is already bound through
            // SHOWFORM and focus starts from its first row.
            gridView1.ExpandAllGroups();
            gridView1.MoveFirst();
            await System.Threading.Tasks.Task.Run(() =>
                        {
                            Execute_Recomendaciones();
                        });
            // Closes only after all recommendations have finished, since each process is awaited
            // in turn.
            this.Close();
        }
        #endregion
    }
}
