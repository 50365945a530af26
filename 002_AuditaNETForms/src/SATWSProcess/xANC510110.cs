/*
 * Compares, for each day of a chosen month, the CFDI counts from SAT metadata with those stored
 * locally, shows a recommended action per day and launches those actions. Load fills the year and
 * month combos, makes sure today's download-block record exists and wires a background callback.
 * The search button runs Consultar on a new thread. Consultar fetches a two-table dataset,
 * rewrites each day's recommendation through ReajustarRecomendaciones and hands the summary table
 * back through the CallBack steps BEGIN, SHOWSPLASH, SHOWFORM, ERROR and FINISHED. Actions build a
 * cmd.exe command line that starts AuditaNET.exe with the user's login, password, an operation
 * code and the day, either for one grid row after a confirmation or for every non-OK row in turn,
 * and ExisteSolicitudPrevia is asked first whether a web-service request for that day and type
 * already exists. Handlers test bEnableEvents and do nothing while it is false.
 */
using System;
using System.Collections.Generic;
using System.Data;
using System.Linq;
using System.Windows.Forms;
using DevExpress.XtraEditors;
using DevExpress.XtraLayout;
using DevExpress.XtraBars;
using DevExpress.XtraGrid;
using DevExpress.XtraGrid.Columns;
using DevExpress.XtraPrinting;
using DevExpress.XtraGrid.Views.Grid;
using DevExpress.XtraGrid.Views.Base;
using LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.DefaultBooks;
using LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.DefaultBooks;
using DevExpress.XtraSplashScreen;
using System.Threading;
using System.Web.Services.Protocols;
using LORVAVEX.EVRERA.BackgroundTask;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer.SATWSProcess;
using LORVAVEX.MINETRA.WinForms;
using LORVAVEX.EVRERA;
using System.Data.SqlClient;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.SATWSProcess;
using AuditaNET.Forms.SATProcess;

namespace AuditaNET.Forms.SATWSProcess
{
/// <summary>
/// Clase que muestra la relación entre los CFDI en el SAT y los que tenemos en la base de datos por día.
/// </summary>
	public partial class xANC510110 : eBookGeneralRibbonForm
    {
        #region Declaración de variables y controles privados
        SplashScreenManager splash;      
        /// <summary>
        /// Second table of the dataset returned by GetRelacionCFDI, stored by Consultar and
        /// left-joined by Fecha with the grid's summary table when exporting; it stays null until a
        /// query has run.
        /// </summary>
        System.Data.DataTable detalles;
        /// <summary>
        /// Loaded in Load, which stops with a message when it is null; its Rfc and RazonSocial fill
        /// the company label.
        /// </summary>
        private CLS_CompaniaInfo CompanyInfo;
        /// <summary>
        /// Created near the end of Load and used by Consultar for GetRelacionCFDI. If Load throws
        /// before that point, this field and CallBack stay null, and a later search ends in the
        /// search handler's catch message.
        /// </summary>
        private CLS_SatCfdiDiario_BAL CfdiDiario;
        /// <summary>
        /// Today's download-block record. Load creates and saves one with TotalDescargados 0 when
        /// none exists, and ReajustarRecomendaciones reloads it on every query to read
        /// TotalDescargados.
        /// </summary>
        private LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.CLS_BloqueoDescargas_Info BloqueoDescargas_Info;
        /// <summary>
        /// Built in Load with string.Empty as its constructor argument and used to read and save
        /// the record for DateTime.Today.
        /// </summary>
        private LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer.CLS_BloqueoDescargas_BAL BloqueoDescargas_BAL;
        /// <summary>
        /// Carries steps from Consultar to CallBack_GralCallBack, which reacts to each StepCustom
        /// value; it is created and subscribed in Load.
        /// </summary>
        private CLS_BackgroundCallBack CallBack;
        /// <summary>
        /// Marquee splash that is shown on BEGIN, captioned on SHOWSPLASH and hidden on ERROR and
        /// FINISHED.
        /// </summary>
        private LORVAVEX.EVRERA.Controls.CTRL_LoadingSplash LoadingSplash;

        /// <summary>
        /// Set in Load to the ID of today's block record: the existing record's ID, or the value
        /// returned by Save for a new record.
        /// </summary>
        int IDBloqueoDescargaActual = 0;
        #endregion

        #region Constructor
        public xANC510110()
        {
            // The designer builds the ribbon, grid and layout here; the year and month combos stay
            // empty until Load fills them.
            InitializeComponent();
        }
        #endregion

        #region Funciones y Procedimientos

        /// <summary>
        /// Starts cmd.exe hidden with the given arguments, which callers begin with /C so cmd runs
        /// one command line and then exits. With blockForm true the calling thread waits for cmd to
        /// finish, which lets ExecProcessByRow run rows one after another; with false the method
        /// returns as soon as the process starts. Any exception, such as a failed start, is
        /// swallowed, so callers get no sign that nothing ran.
        /// </summary>
        private void ExecProcess(string args, bool blockForm)
        {
            try
            {
                System.Diagnostics.Process proc = new System.Diagnostics.Process();
                proc.StartInfo.FileName = "cmd.exe";
                proc.StartInfo.Arguments = args;
                proc.StartInfo.WindowStyle = System.Diagnostics.ProcessWindowStyle.Hidden;
                // Relative paths inside the command resolve against the process's current
                // directory, which may differ from Application.StartupPath; the program path
                // itself is built from the startup path.
                proc.StartInfo.WorkingDirectory = Environment.CurrentDirectory;
                proc.Start();
                if (blockForm) proc.WaitForExit();
            }
            catch (Exception) { }
        }

        /// <summary>
        /// Escapa los caracteres especiales de cmd.exe para que el valor se pase como texto literal.
        /// </summary>
        /// <param name="value">Valor a escapar.</param>
        /// <returns>Valor escapado.</returns>
        internal static string EscapeCmdArg(object value)
        {
            // Convert.ToString gives an empty string for a null object, and the ?? covers a null
            // result, so the method returns a string in every case.
            string text = Convert.ToString(value) ?? string.Empty;
            // Puts a caret, cmd.exe's escape character, before each of ^ & | < > ( ) % ! and the
            // double quote. For example a&b becomes a^&b and 50% becomes 50^%, so cmd reads them
            // as text and not as a command separator or variable marker; letters, digits and
            // spaces pass through unchanged.
            return System.Text.RegularExpressions.Regex.Replace(text, "([\\^&|<>()%!\"])", "^$1");
        }

        /// <summary>
        /// Opens xANC610010 as a non-modal window preset with IsAuto, the day, the type chosen by
        /// the caller and showMessages. Show returns at once, so the caller goes on while that
        /// window works, and construction or display errors are swallowed.
        /// </summary>
        private void ExecMetadataWS(DateTime dia, int tipo)
        {
            try
            {
                xANC610010 AuditaNetWInConfig = new xANC610010();
                AuditaNetWInConfig.IsAuto = true;
                AuditaNetWInConfig.Fecha = dia;
                AuditaNetWInConfig.Tipo = tipo;
                AuditaNetWInConfig.showMessages = true;
                AuditaNetWInConfig.Show();
            }
            catch (Exception) { }
        }

        /// <summary>
        /// Picks an action from the recommendation text in column 5 of a copied summary row and
        /// runs it through ExecProcess with blockForm true, so the calling thread waits for each
        /// child process. The tests go in order: +500; WS without Metadatos; Metadatos without WS;
        /// then UUID. Every command line built here ends with [ProjectId='...'] taken from
        /// GLOBAL.CONFIG.ProjectCode.
        /// </summary>
        private void ExecProcessByRow(DataRow fila)
        {
            try
            {
                string args = string.Empty;
                // Column 0 must hold a DateTime; otherwise the cast throws and the catch rethrows
                // it with a prefixed message.
                DateTime Dia = (DateTime)fila[0];
                if (fila[5].ToString().Contains("+500"))
                {
                    // Maps the bracket tag to a type: [E] gives 0, [R] gives 1, anything else
                    // gives 2. The text [E-R] contains neither [E] nor [R] as a substring, so it
                    // also gives 2 and sets both flags below.
                    int TipoCFDI = fila[5].ToString().Contains("[E]") ? 0 :
                                            (fila[5].ToString().Contains("[R]") ? 1 : 2);

                    // Positional values after the program path are: login, password, ANBL, start
                    // and end day (both the row's day), an emitted flag, a received flag, then 1
                    // and 0. Worked example: TipoCFDI 1 gives flags 0 and 1, and TipoCFDI 2 gives
                    // 1 and 1.
                    args = string.Format(@"/C ""{0}\{1}"" {2} {3} {4} {5} {6} {7} {8} {9} {10} [ProjectId='{11}']",
                        Application.StartupPath, "AuditaNET.exe",
                        EscapeCmdArg(GLOBAL.gUsuario.Login), EscapeCmdArg(GLOBAL.gUsuario.Password), "ANBL",
                        Dia.ToString("yyyy-MM-dd"), Dia.ToString("yyyy-MM-dd"), (TipoCFDI == 0 || TipoCFDI == 2) ? 1 : 0,
                        (TipoCFDI == 1 || TipoCFDI == 2) ? 1 : 0, 1, 0, EscapeCmdArg(GLOBAL.CONFIG.ProjectCode));

                    ExecProcess(args, true);
                }
                else if (fila[5].ToString().Contains("WS") && !fila[5].ToString().Contains("Metadatos"))
                {
                    CLS_SolicitudInfo existe;
                    int TipoSolicitud;
                    if (fila[5].ToString().Contains("[E]"))
                    {
                        // For [E] the emitted request type 0 is checked. If a request for that day
                        // and type is already on record, the user sees its IdSolicitud and status
                        // name and no process is started.
                        TipoSolicitud = 0;
                        // Llamamos la función de existe Solicitud y si existe regresamos falso con un mensaje de que esta ya está procesando 
                        //La solicitud actual.
                        existe = ExisteSolicitudPrevia(Dia, TipoSolicitud);
                        if (existe == null)
                        {
                            args = string.Format(@"/C ""{0}\{1}"" {2} {3} {4} {5} {6} {7} {8} {9} {10} [ProjectId='{11}']",
                                Application.StartupPath, "AuditaNET.exe",
                                EscapeCmdArg(GLOBAL.gUsuario.Login), EscapeCmdArg(GLOBAL.gUsuario.Password), "ANCM", Dia.ToString("yyyy-MM-dd"), Dia.ToString("yyyy-MM-dd"),
                                TipoSolicitud, 0, 0, 0, EscapeCmdArg(GLOBAL.CONFIG.ProjectCode));

                            ExecProcess(args, true);

                        }
                        else
                        {
                            // Enum.GetName returns null when EstatusAuditaNET is not a defined
                            // member of SolicitudSAT.Status, which leaves the second pair of
                            // brackets empty.
                            string mensaje = string.Format("Este día ya se encuentra procesando en la solicitud [{0}] con estatus [{1}], por lo cual no se procedera con el envió de solicitud.",
                                                           existe.IdSolicitud, Enum.GetName(typeof(SolicitudSAT.Status), existe.EstatusAuditaNET));
                            MessageBox.Show(mensaje, "Informacion", MessageBoxButtons.OK, MessageBoxIcon.Information);
                        }
                    }
                    else if (fila[5].ToString().Contains("[R]"))
                    {
                        // Reached only when the text lacks [E]; the request type is 1 and the same
                        // existing-request check applies.
                        TipoSolicitud = 1;
                        // Llamamos la función de existe Solicitud y si existe regresamos falso con un mensaje de que esta ya está procesando 
                        //La solicitud actual.
                        existe = ExisteSolicitudPrevia(Dia, TipoSolicitud);
                        if (existe == null)
                        {
                            args = string.Format(@"/C ""{0}\{1}"" {2} {3} {4} {5} {6} {7} {8} {9} {10} [ProjectId='{11}']",
                               Application.StartupPath, "AuditaNET.exe",
                               EscapeCmdArg(GLOBAL.gUsuario.Login), EscapeCmdArg(GLOBAL.gUsuario.Password), "ANCM", Dia.ToString("yyyy-MM-dd"), Dia.ToString("yyyy-MM-dd"),
                               TipoSolicitud, 0, 0, 0, EscapeCmdArg(GLOBAL.CONFIG.ProjectCode));

                            ExecProcess(args, true);
                        }
                        else
                        {
                            string mensaje = string.Format("Este día ya se encuentra procesando en la solicitud [{0}] con estatus [{1}], por lo cual no se procedera con el envió de solicitud.",
                                                           existe.IdSolicitud, Enum.GetName(typeof(SolicitudSAT.Status), existe.EstatusAuditaNET));
                            MessageBox.Show(mensaje, "Informacion", MessageBoxButtons.OK, MessageBoxIcon.Information);
                        }
                    }
                    else if (fila[5].ToString().Contains("[E-R]"))
                    {
                        // [E-R] matches neither earlier tag, so it reaches this branch. The branch
                        // handles type 0 and then type 1 on their own: one half may launch while
                        // the other shows the existing-request message, and each launch waits for
                        // its own process.
                        TipoSolicitud = 0;
                        // Llamamos la función de existe Solicitud y si existe regresamos falso con un mensaje de que esta ya está procesando 
                        //La solicitud actual.
                        existe = ExisteSolicitudPrevia(Dia, TipoSolicitud);
                        if (existe == null)
                        {
                            args = string.Format(@"/C ""{0}\{1}"" {2} {3} {4} {5} {6} {7} {8} {9} {10} [ProjectId='{11}']",
                               Application.StartupPath, "AuditaNET.exe",
                               EscapeCmdArg(GLOBAL.gUsuario.Login), EscapeCmdArg(GLOBAL.gUsuario.Password), "ANCM", Dia.ToString("yyyy-MM-dd"), Dia.ToString("yyyy-MM-dd"),
                               TipoSolicitud, 0, 0, 0, EscapeCmdArg(GLOBAL.CONFIG.ProjectCode));

                            ExecProcess(args, true);
                        }
                        else
                        {
                            string mensaje = string.Format("Este día ya se encuentra procesando en la solicitud [{0}] con estatus [{1}], por lo cual no se procedera con el envió de solicitud.",
                                                           existe.IdSolicitud, Enum.GetName(typeof(SolicitudSAT.Status), existe.EstatusAuditaNET));
                            MessageBox.Show(mensaje, "Informacion", MessageBoxButtons.OK, MessageBoxIcon.Information);
                        }

                        // TipoSolicitud and existe are reused for the received half; the outcome
                        // of the emitted half does not affect this check.
                        TipoSolicitud = 1;
                        // Llamamos la función de existe Solicitud y si existe regresamos falso con un mensaje de que esta ya está procesando 
                        //La solicitud actual.
                        existe = ExisteSolicitudPrevia(Dia, TipoSolicitud);
                        if (existe == null)
                        {
                            args = string.Format(@"/C ""{0}\{1}"" {2} {3} {4} {5} {6} {7} {8} {9} {10} [ProjectId='{11}']",
                               Application.StartupPath, "AuditaNET.exe",
                               EscapeCmdArg(GLOBAL.gUsuario.Login), EscapeCmdArg(GLOBAL.gUsuario.Password), "ANCM", Dia.ToString("yyyy-MM-dd"), Dia.ToString("yyyy-MM-dd"),
                               TipoSolicitud, 0, 0, 0, EscapeCmdArg(GLOBAL.CONFIG.ProjectCode));

                            ExecProcess(args, true);
                        }
                        else
                        {
                            string mensaje = string.Format("Este día ya se encuentra procesando en la solicitud [{0}] con estatus [{1}], por lo cual no se procedera con el envió de solicitud.",
                                                           existe.IdSolicitud, Enum.GetName(typeof(SolicitudSAT.Status), existe.EstatusAuditaNET));
                            MessageBox.Show(mensaje, "Informacion", MessageBoxButtons.OK, MessageBoxIcon.Information);
                        }
                    }
                }
                else if (fila[5].ToString().Contains("Metadatos") && !fila[5].ToString().Contains("WS"))
                {
                    // Same tag-to-type mapping as the +500 branch, so [E-R] or an untagged text
                    // asks for both emitted and received.
                    int TipoCFDI = fila[5].ToString().Contains("[E]") ? 0 :
                                            (fila[5].ToString().Contains("[R]") ? 1 : 2);

                    // After the two flags ANCT takes a single trailing 0 instead of ANBL's 1 and
                    // 0, so the ProjectId placeholder is {10} here.
                    args = string.Format(@"/C ""{0}\{1}"" {2} {3} {4} {5} {6} {7} {8} {9} [ProjectId='{10}']",
                        Application.StartupPath, "AuditaNET.exe",
                        EscapeCmdArg(GLOBAL.gUsuario.Login), EscapeCmdArg(GLOBAL.gUsuario.Password), "ANCT",
                        Dia.ToString("yyyy-MM-dd"), Dia.ToString("yyyy-MM-dd"), (TipoCFDI == 0 || TipoCFDI == 2) ? 1 : 0,
                        (TipoCFDI == 1 || TipoCFDI == 2) ? 1 : 0, 0, EscapeCmdArg(GLOBAL.CONFIG.ProjectCode));

                    ExecProcess(args, true);
                }
                else if (fila[5].ToString().Contains("UUID"))
                {
                    // ANEC is always launched with 1 and 1, so both emitted and received are
                    // requested whatever bracket tag the text carries.
                    args = string.Format(@"/C ""{0}\{1}"" {2} {3} {4} {5} {6} {7} {8} {9} [ProjectId='{10}']",
                        Application.StartupPath, "AuditaNET.exe",
                        EscapeCmdArg(GLOBAL.gUsuario.Login), EscapeCmdArg(GLOBAL.gUsuario.Password), "ANEC",
                        Dia.ToString("yyyy-MM-dd"), Dia.ToString("yyyy-MM-dd"), 1, 1, 0, EscapeCmdArg(GLOBAL.CONFIG.ProjectCode));

                    ExecProcess(args, true);
                }
                else
                {
                    // Any other text, OK included, leaves without starting a process.
                    return;
                }
            }
            catch (Exception ex)
            {
                // Only the inner message is kept. The caller in
                // CorrerRecomendacionesbarButtonItem_ItemClick shows it in its catch, and the rows
                // after this one are not processed.
                throw new Exception(string.Format("getParametersByRow: {0}", ex.Message));
            }
        }

        /// <summary>
        /// Función que valida si ya existe una solicitud de descarga creada para este día en AuditaNet.
        /// </summary>
        /// <param name="fecha">Día a validar.</param>
        /// <param name="Tipo">Tipo de CFDY [Emitidos ó Recibidos].</param>
        /// <returns>Objeto [CLS_SolicitudInfo].</returns>
        private CLS_SolicitudInfo ExisteSolicitudPrevia(DateTime fecha, int Tipo)
        {
            try
            {
                // Makes a new business object on each call. This local hides the CfdiDiario field,
                // so the lookup does not depend on Load having created the field.
                CLS_SatCfdiDiario_BAL CfdiDiario = new CLS_SatCfdiDiario_BAL();

                // Null means no request exists for that day and type. ReajustarRecomendaciones
                // stores 0 in that case, and the launch paths only start a web-service request
                // when the result is null.
                return CfdiDiario.ExisteSolicitudPrevia(fecha, Tipo);
            }
            catch (Exception ex)
            {
                throw new Exception(string.Format("ExisteSolicitudPrevia: {0}", ex.Message));
            }
        }

        /// <summary>
        /// Carga inicial de las cantidades de los CFDI'S en el SAT y en la BD.
        /// </summary>
        private void Consultar()
        {
            try
            {
                // Every step goes through CallBack so that CallBack_GralCallBack updates the form.
                // BEGIN turns off bEnableEvents, sets the wait cursor and shows the splash.
                CallBack.FireEvent(new CLS_BackgroundResponseInfo
                {
                    StepCustom = "BEGIN"
                });

                CallBack.FireEvent(new CLS_BackgroundResponseInfo
                {
                    StepCustom = "SHOWSPLASH",
                    MssgGral = "Cargando",
                    MssgDet = "Por favor espere..."
                });

                // SelectedItem holds the int year that Load added. With no selection,
                // Convert.ToInt32(null) gives 0.
                int anio = Convert.ToInt32(AniocomboBoxEdit.SelectedItem);
                // The index equals the month number because item 0 is the empty entry: Enero is 1
                // and Diciembre is 12, while the blank entry gives 0.
                int mes = MescomboBoxEdit.SelectedIndex;

                var ds = CfdiDiario.GetRelacionCFDI(mes, anio, CallBack);

                // Table 1 holds per-day detail counts and is kept for the export; table 0 is the
                // per-day summary that becomes the grid's data source.
                detalles = ds.Tables[1];

                var main = ds.Tables[0];
                // main and dataTablePrincipal refer to the same DataTable, so the loop below reads
                // and writes the one table.
                var dataTablePrincipal = main;

                // Adds NuevaRecomendacion and the two ExisteEnvioWS columns and fills them. It
                // must run before the loop, which reads column index 6.
                ReajustarRecomendaciones(dataTablePrincipal);

                for (int i = 0; i < dataTablePrincipal.Rows.Count; i++)
                {
                    // Copies column index 6 into Msj, replacing the text the query returned. When
                    // the query returns six columns, index 6 is NuevaRecomendacion, the first
                    // column added above. Rows that none of its filters matched keep DBNull there,
                    // and that becomes their Msj.
                    main.Rows[i]["Msj"] = dataTablePrincipal.Rows[i][6];
                }

                // SHOWFORM passes the finished table as Obj, and the handler binds it as
                // ResumengridControl's DataSource.
                CallBack.FireEvent(new CLS_BackgroundResponseInfo
                {
                    StepCustom = "SHOWFORM",
                    Obj = main
                });
            }
            catch (Exception ex)
            {
                // ERROR carries the message. The FINISHED step from the finally still follows, and
                // it is the step that restores the cursor and hides the splash.
                CallBack.FireEvent(new CLS_BackgroundResponseInfo
                {
                    StepCustom = "ERROR",
                    MssgGral = string.Format("Consultar: {0}", ex.Message)
                });
            }
            finally
            {
                // Fired on success and on failure alike, so bEnableEvents is set true again after
                // every query.
                CallBack.FireEvent(new CLS_BackgroundResponseInfo
                {
                    StepCustom = "FINISHED"
                });
            }
        }

        /// <summary>
        /// Computes a new recommendation per summary row from its Msj text, today's download total
        /// and any existing web-service requests. Five filters run in a fixed order: Analizar por
        /// Metadatos, OK, Descarga UUID, Descarga +500, Descarga por WS. A row matched by more than
        /// one keeps what the later filter writes. The running total descargados is shared by the
        /// UUID and +500 passes, in that order, so UUID rows use up the daily budget first.
        /// </summary>
        private void ReajustarRecomendaciones(DataTable dataTablePrincipal)
        {
            try
            {
                // Reloaded on every query. A null result here makes the next line throw, which
                // ends the query in Consultar's ERROR step.
                BloqueoDescargas_Info = BloqueoDescargas_BAL.GetEntityObjectByDay(DateTime.Today);
                int descargados = BloqueoDescargas_Info.TotalDescargados;

                // The table comes new from GetRelacionCFDI on each query; adding these names to a
                // table that already had them would throw DuplicateNameException.
                dataTablePrincipal.Columns.Add(new DataColumn { ColumnName = "NuevaRecomendacion", DataType = typeof(string) });

                dataTablePrincipal.Columns.Add(new DataColumn { ColumnName = "ExisteEnvioWS [E]", DataType = typeof(int) });
                dataTablePrincipal.Columns.Add(new DataColumn { ColumnName = "ExisteEnvioWS [R]", DataType = typeof(int) });

                // Aqui valido si la fecha de la fila tiene la etiqueta Analizar por Metadatos para poder dar la recomendacion 

                DataRow[] FilasMetaDatos = dataTablePrincipal.Select(string.Format("Msj Like '%{0}%'", "Analizar por Metadatos"));
                // LIKE '%...%' matches the phrase anywhere in Msj. Select returns an empty array,
                // not null, when nothing matches, so the Length test is what skips the loop.
                if (FilasMetaDatos != null && FilasMetaDatos.Length != 0)
                {
                    for (int i = 0; i < FilasMetaDatos.Length ; i++)
                    {
                        // Days from today onward get 'Fecha Superior A La Actual', and earlier
                        // days keep column 5's text. The date goes through ToString and back, so
                        // it relies on the current culture parsing what it printed.
                        if (Convert.ToDateTime(FilasMetaDatos[i][0].ToString()) >= DateTime.Today)
                        {
                            FilasMetaDatos[i]["NuevaRecomendacion"] = "Fecha Superior A La Actual";
                            FilasMetaDatos[i]["ExisteEnvioWS [E]"] = 0;
                            FilasMetaDatos[i]["ExisteEnvioWS [R]"] = 0;
                        }
                        else
                        {
                            FilasMetaDatos[i]["NuevaRecomendacion"] = FilasMetaDatos[i][5];
                            FilasMetaDatos[i]["ExisteEnvioWS [E]"] = 0;
                            FilasMetaDatos[i]["ExisteEnvioWS [R]"] = 0;
                        }
                    }
                }

                // Aqui valido si la fecha de la fila tiene la etiqueta OK para poder dar la recomendacion 
                DataRow[] OKFilas = dataTablePrincipal.Select(string.Format("Msj = '{0}'", "OK"));
                if (OKFilas != null && OKFilas.Length != 0)
                {
                    for (int i = 0; i < OKFilas.Length; i++)
                    {
                        // OK rows keep their text but record the Id of any existing request of
                        // each type, with 0 meaning none.
                        OKFilas[i]["NuevaRecomendacion"] = OKFilas[i][5].ToString();
                        CLS_SolicitudInfo CSX = ExisteSolicitudPrevia(Convert.ToDateTime(OKFilas[i][0].ToString()), 0);
                        OKFilas[i]["ExisteEnvioWS [E]"] = CSX == null ? 0 : Convert.ToInt32(CSX.Id);
                        CSX = ExisteSolicitudPrevia(Convert.ToDateTime(OKFilas[i][0].ToString()), 1);
                        OKFilas[i]["ExisteEnvioWS [R]"] = CSX == null ? 0 : Convert.ToInt32(CSX.Id);
                    }
                }

                // Aqui valido si la fecha de la fila tiene la etiqueta Descarga por UUID para poder dar la recomendacion 
                DataRow[] DescargaUUIDFilas = dataTablePrincipal.Select(string.Format("Msj = '{0}'", "Descarga UUID"));
                if (DescargaUUIDFilas != null && DescargaUUIDFilas.Length != 0)
                {
                    for (int i = 0; i < DescargaUUIDFilas.Length; i++)
                    {
                        // Columns 1 and 2 are read as SAT emitted and local emitted counts, and
                        // their difference is what this day would add to today's downloads.
                        int Emitidos = Convert.ToInt32(DescargaUUIDFilas[i][1]);
                        int EmitidosBD = Convert.ToInt32(DescargaUUIDFilas[i][2]);
                        int DiferenciaEmitidos = Emitidos - EmitidosBD;

                        // The difference is added even when it pushes the total past the limit,
                        // and a negative difference lowers it. Worked example: with
                        // TotalDescargados 1500, a row of 300 versus 100 brings the total to 1700,
                        // which stays under the limit.
                        descargados = descargados + DiferenciaEmitidos;

                        // The test is strict, so a total of exactly 2000 counts as exceeded.
                        // Continuing the example, a next row of 600 versus 200 reaches 2100 and
                        // gets 'Se Excedio El Numero de Descargas Permitidas'.
                        if (descargados < 2000)
                        {
                            DescargaUUIDFilas[i]["NuevaRecomendacion"] = DescargaUUIDFilas[i][5];
                            DescargaUUIDFilas[i]["ExisteEnvioWS [E]"] = 0;
                            DescargaUUIDFilas[i]["ExisteEnvioWS [R]"] = 0;
                        }
                        else
                        {
                            DescargaUUIDFilas[i]["NuevaRecomendacion"] = "Se Excedio El Numero de Descargas Permitidas";
                            DescargaUUIDFilas[i]["ExisteEnvioWS [E]"] = 0;
                            DescargaUUIDFilas[i]["ExisteEnvioWS [R]"] = 0;
                        }

                    }
                }

                // Aqui valido si la fecha de la fila tiene la etiqueta + 500 para poder dar la recomendacion 
                DataRow[] Filas = dataTablePrincipal.Select(string.Format("Msj Like '%{0}%'", "Descarga +500"));
                if (Filas != null && Filas.Length != 0)
                {
                    for (int i = 0; i < Filas.Length; i++)
                    {
                        int Emitidos = Convert.ToInt32(Filas[i][1]);
                        int EmitidosBD = Convert.ToInt32(Filas[i][2]);
                        int DiferenciaEmitidos = Emitidos - EmitidosBD;

                        // +500 rows continue the same total left by the UUID rows, so a day can
                        // fall over the limit because of UUID days before it.
                        descargados = descargados + DiferenciaEmitidos;

                        // Under the limit both request types are looked up, and the new text
                        // depends on which of the two Ids are non-zero.
                        if (descargados < 2000)
                        {
                            CLS_SolicitudInfo CSX = ExisteSolicitudPrevia(Convert.ToDateTime(Filas[i][0].ToString()), 0);
                            Filas[i]["ExisteEnvioWS [E]"] = CSX == null ? 0 : Convert.ToInt32(CSX.Id);
                            CSX = ExisteSolicitudPrevia(Convert.ToDateTime(Filas[i][0].ToString()), 1);
                            Filas[i]["ExisteEnvioWS [R]"] = CSX == null ? 0 : Convert.ToInt32(CSX.Id);

                            // The four branches cover only E, only R, both, and neither; only the
                            // last keeps column 5's original text.
                            if (Convert.ToInt32(Filas[i]["ExisteEnvioWS [E]"]) != 0 && Convert.ToInt32(Filas[i]["ExisteEnvioWS [R]"]) == 0)
                            {
                                Filas[i]["NuevaRecomendacion"] = "Solicitud de Descarga por Web Service [E] Enviada";
                            }
                            else if (Convert.ToInt32(Filas[i]["ExisteEnvioWS [E]"]) == 0 && Convert.ToInt32(Filas[i]["ExisteEnvioWS [R]"]) != 0)
                            {
                                Filas[i]["NuevaRecomendacion"] = "Solicitud de Descarga por Web Service [R] Enviada";
                            }
                            else if (Convert.ToInt32(Filas[i]["ExisteEnvioWS [E]"]) != 0 && Convert.ToInt32(Filas[i]["ExisteEnvioWS [R]"]) != 0)
                            {
                                Filas[i]["NuevaRecomendacion"] = "Solicitud de Descarga por Web Service [E-R] Enviada";
                            }
                            else if (Convert.ToInt32(Filas[i]["ExisteEnvioWS [E]"]) == 0 && Convert.ToInt32(Filas[i]["ExisteEnvioWS [R]"]) == 0)
                            {
                                Filas[i]["NuevaRecomendacion"] = Filas[i][5];
                            }
                        }
                        else
                        {
                            // Vemos si es emitidos o recibidos y si tiene alguna solicitud creada.
                            if (Filas[i][5].ToString().Contains("[E]"))
                            {
                                CLS_SolicitudInfo CSX = ExisteSolicitudPrevia(Convert.ToDateTime(Filas[i][0]), 0);
                                if (CSX == null)
                                {
                                    Filas[i]["NuevaRecomendacion"] = "Descarga por WS [E]";
                                    Filas[i]["ExisteEnvioWS [E]"] = 0;
                                    Filas[i]["ExisteEnvioWS [R]"] = 0;
                                }
                                else
                                {
                                    Filas[i]["NuevaRecomendacion"] = "Solicitud de Descarga por Web Service [E] Enviada";
                                    Filas[i]["ExisteEnvioWS [E]"] = Convert.ToInt32(CSX.Id);
                                    Filas[i]["ExisteEnvioWS [R]"] = 0;
                                }
                            }
                            else if (Filas[i][5].ToString().Contains("[R]"))
                            {
                                CLS_SolicitudInfo CSX = ExisteSolicitudPrevia(Convert.ToDateTime(Filas[i][0]), 1);
                                if (CSX == null)
                                {
                                    Filas[i]["NuevaRecomendacion"] = "Descarga por WS [R]";
                                    Filas[i]["ExisteEnvioWS [E]"] = 0;
                                    Filas[i]["ExisteEnvioWS [R]"] = 0;
                                }
                                else
                                {
                                    Filas[i]["NuevaRecomendacion"] = "Solicitud de Descarga por Web Service [R] Enviada";
                                    Filas[i]["ExisteEnvioWS [E]"] = 0;
                                    Filas[i]["ExisteEnvioWS [R]"] = Convert.ToInt32(CSX.Id);
                                }
                            }
                            else if (!Filas[i][5].ToString().Contains("[R]") && (!Filas[i][5].ToString().Contains("[E]")))
                            {
                                CLS_SolicitudInfo CSXE = ExisteSolicitudPrevia(Convert.ToDateTime(Filas[i][0]), 0);
                                Filas[i]["ExisteEnvioWS [E]"] = CSXE == null ? 0 : Convert.ToInt32(CSXE.Id);
                                CLS_SolicitudInfo CSXR = ExisteSolicitudPrevia(Convert.ToDateTime(Filas[i][0]), 1);
                                Filas[i]["ExisteEnvioWS [R]"] = CSXR == null ? 0 : Convert.ToInt32(CSXR.Id);

                                // The row reads as sent only when both Ids are non-zero. If either
                                // is 0 it recommends 'Descarga por WS [E-R]', while the two Id
                                // columns still record whichever request exists.
                                string valor = (Convert.ToInt32(Filas[i]["ExisteEnvioWS [E]"]) == 0 || Convert.ToInt32(Filas[i]["ExisteEnvioWS [R]"]) == 0) ? "Descarga por WS [E-R]" :
                                    "Solicitud de Descarga por Web Service [E-R] Enviada";
                                Filas[i]["NuevaRecomendacion"] = valor;
                            }
                        }
                    }
                }

                // Aqui valido si la fecha de la fila tiene la etiqueta Descarga por WS para poder dar la recomendacion 

                DataRow[] FilasDescargaWS = dataTablePrincipal.Select(string.Format("Msj Like '%{0}%'", "Descarga por WS"));
                // Matches rows whose Msj contains 'Descarga por WS'. A row already handled above
                // whose text also contains this phrase gets its values overwritten here.
                if (FilasDescargaWS != null && FilasDescargaWS.Length != 0)
                {
                    for (int i = 0; i < FilasDescargaWS.Length; i++)
                    {
                        // Repeats the WS condition that ExecProcessByRow and the grid button use
                        // on column 5, so all three agree on which rows are web-service rows.
                        if (FilasDescargaWS[i][5].ToString().Contains("WS") && !FilasDescargaWS[i][5].ToString().Contains("Metadatos"))
                        {
                            // Vemos si es emitidos o recibidos y si tiene alguna solicitud creada.
                            if (FilasDescargaWS[i][5].ToString().Contains("[E]"))
                            {
                                CLS_SolicitudInfo CSX = ExisteSolicitudPrevia(Convert.ToDateTime(FilasDescargaWS[i][0]), 0);
                                if (CSX == null)
                                {
                                    FilasDescargaWS[i]["NuevaRecomendacion"] = FilasDescargaWS[i][5];
                                    FilasDescargaWS[i]["ExisteEnvioWS [E]"] = 0;
                                    FilasDescargaWS[i]["ExisteEnvioWS [R]"] = 0;
                                }
                                else
                                {
                                    FilasDescargaWS[i]["NuevaRecomendacion"] = "Solicitud de Descarga por Web Service [E] Enviada";
                                    FilasDescargaWS[i]["ExisteEnvioWS [E]"] = Convert.ToInt32(CSX.Id);
                                    FilasDescargaWS[i]["ExisteEnvioWS [R]"] = 0;
                                }
                            }

                            // A separate if, not else-if: text holding both [E] and [R] runs both,
                            // and the [R] result wins. [E-R] contains neither tag, so such a row
                            // keeps whatever the earlier passes wrote.
                            if (FilasDescargaWS[i][5].ToString().Contains("[R]"))
                            {
                                CLS_SolicitudInfo CSX = ExisteSolicitudPrevia(Convert.ToDateTime(FilasDescargaWS[i][0]), 1);
                                if (CSX == null)
                                {
                                    FilasDescargaWS[i]["NuevaRecomendacion"] = FilasDescargaWS[i][5];
                                    FilasDescargaWS[i]["ExisteEnvioWS [E]"] = 0;
                                    FilasDescargaWS[i]["ExisteEnvioWS [R]"] = 0;
                                }
                                else
                                {
                                    FilasDescargaWS[i]["NuevaRecomendacion"] = "Solicitud de Descarga por Web Service [R] Enviada";
                                    FilasDescargaWS[i]["ExisteEnvioWS [E]"] = 0;
                                    FilasDescargaWS[i]["ExisteEnvioWS [R]"] = Convert.ToInt32(CSX.Id);
                                }
                            }
                        }
                    }
                }               
            }
            catch (Exception) { throw; }
        }

        /// <summary>
        /// Builds a flat table from the grid's summary rows left-joined to detalles by Fecha, binds
        /// it to a hidden GridControl grouped by month and exports that grid. A query must have run
        /// first; the DataSource check stops export of an unbound or empty grid.
        /// </summary>
        private void ExpotExcelLineal()
        {
            try
            {
                // The finally sets the flag true on every path, including the one where the guard
                // was already false on entry.
                if (bEnableEvents)
                {
                    bEnableEvents = false;
                    Cursor = Cursors.WaitCursor;

                    DataTable dtresumen = (DataTable)ResumengridControl.DataSource;
                    // DataSource is null until the first SHOWFORM step binds a table.
                    if (dtresumen != null && dtresumen.Rows.Count > 0)
                    {
                        using (SaveFileDialog saveFileDialog = new SaveFileDialog { Filter = "Excel (2010) (.xlsx)|*.xlsx" })
                        {
                            if (saveFileDialog.ShowDialog() != DialogResult.Cancel)
                            {
                                // A group join followed by DefaultIfEmpty acts as a left join:
                                // each summary row appears once per detail row with the same
                                // Fecha, or once with detail null. Reading fields from a null
                                // detail throws, and the catch shows that message.
                                var bb = from resumen in dtresumen.AsEnumerable()

                                         join detail in detalles.AsEnumerable()
                                         on resumen.Field<DateTime>("Fecha") equals detail.Field<DateTime>("Fecha")
                                         into relation

                                         from detail in relation.DefaultIfEmpty()

                                         select new
                                         {
                                             // Fecha and Mes carry the same DateTime value; Mes is
                                             // the column grouped below and shown as a month name.
                                             Anio = Convert.ToDateTime(resumen.Field<DateTime>("Fecha")).Year,
                                             Fecha = Convert.ToDateTime(resumen.Field<DateTime>("Fecha")),
                                             Mes = resumen.Field<DateTime>("Fecha"),
                                             EmitidoSAT = detail.Field<int>("EmitidoSAT"),
                                             RecibidoSAT = detail.Field<int>("RecibidoSAT"),
                                             EmitidosBD = detail.Field<int>("EmitidosBD"),
                                             RecibidosBD = detail.Field<int>("RecibidosBD"),
                                             BD = resumen.Field<int>("BD"),
                                             SAT = resumen.Field<int>("SAT"),
                                             Msj = resumen.Field<string>("Msj")
                                         };

                                // The column names come from the anonymous type's property names,
                                // which is how Columns["Mes"] is found below.
                                System.Data.DataTable dt2 = ConvertToDataTable(bb);

                                // The grid is placed on this form as its parent and then hidden,
                                // so it never shows while it is used for export.
                                GridControl gridcontrol = new GridControl
                                {
                                    Parent = this,
                                    DataSource = dt2
                                };

                                gridcontrol.RefreshDataSource();
                                gridcontrol.Visible = false;

                                GridView Info = (gridcontrol.DefaultView as GridView);
                                Info.OptionsView.ShowGroupedColumns = true;
                                Info.BestFitColumns();
                                GridColumn columnDate = Info.Columns["Mes"];

                                // Grouping by DateMonth with the custom format MMMM shows each
                                // month name as a group row, and the ascending sort on Mes orders
                                // the groups by date.
                                columnDate.GroupInterval = ColumnGroupInterval.DateMonth;
                                columnDate.SortOrder = DevExpress.Data.ColumnSortOrder.Ascending;
                                columnDate.FieldNameSortGroup = "Mes";
                                columnDate.DisplayFormat.FormatType = DevExpress.Utils.FormatType.Custom;
                                columnDate.DisplayFormat.FormatString = "MMMM";

                                columnDate.GroupIndex = 2;
                                columnDate.Group();

                                // AutoSize false leaves print auto-width off, so column widths
                                // come from BestFitColumns.
                                ExportToExceltoPdf(saveFileDialog.FileName, Info, gridcontrol, false);
                            }
                        }
                    }
                    else
                    {
                        MessageBox.Show("No se encontró información a exportar.", "Información", MessageBoxButtons.OK, MessageBoxIcon.Information);
                    }
                }
            }
            catch (Exception ex) { MessageBox.Show(string.Format("ExpotExcelLineal: {0}", ex.Message), "Informacion", MessageBoxButtons.OK, MessageBoxIcon.Information); }
            finally
            {
                bEnableEvents = true;
                Cursor = Cursors.Default;
            }
        }

        /// <summary>
        /// Makes a DataTable with one column per public property of TSource, typed as that
        /// property, and one row per item. Values are read by reflection in the same property
        /// order, and ToList enumerates the query once, which is where the join above actually
        /// runs.
        /// </summary>
        private DataTable ConvertToDataTable<TSource>(IEnumerable<TSource> source)
        {
            var props = typeof(TSource).GetProperties();

            var dt = new DataTable();
            dt.Columns.AddRange(
              props.Select(p => new DataColumn(p.Name, p.PropertyType)).ToArray()
            );

            source.ToList().ForEach(
              i => dt.Rows.Add(props.Select(p => p.GetValue(i, null)).ToArray())
            );

            return dt;
        }

        /// <summary>
        /// Exporta a Excel o PDF los datos mostrados en la grila. Este procedimiento se genera en todas
        /// las pantallas.
        /// </summary>
        /// <param name="FileName">Archivo destino.</param>
        /// <param name="DataView">Grilla de datos.</param>
        /// <param name="GridC">Control Grid.</param>
        /// <param name="AutoSize">True = Ajusta el tamaño del documento a las columnas.</param>
        private void ExportToExceltoPdf(String FileName, GridView DataView, DevExpress.XtraGrid.GridControl GridC, bool AutoSize)
        {
            // The extension is compared in lowercase, so only .xls, .xlsx and .pdf produce a file.
            // Anything else writes nothing and ends in the "could not be saved" message.
            String strExtension = new System.IO.FileInfo(FileName).Extension.ToLowerInvariant();
            // Grid export uses the view's print options: the footer and detail views are left out,
            // all groups are expanded so their rows are written, and columns are best-fitted
            // rather than stretched to the page.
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

            // These options apply only to the .xlsx case. TextExportMode.Value writes raw cell
            // values rather than display text and replaces the Text mode given to the constructor.
            DevExpress.XtraPrinting.XlsxExportOptions options = new DevExpress.XtraPrinting.XlsxExportOptions(DevExpress.XtraPrinting.TextExportMode.Text);
            options.ShowGridLines = false;
            options.ExportMode = DevExpress.XtraPrinting.XlsxExportMode.SingleFile;
            options.TextExportMode = DevExpress.XtraPrinting.TextExportMode.Value;
            switch (strExtension)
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

            // Process.Start on a file path opens the file with the program tied to its extension.
            // A failure there is reported, but the end-of-export message still follows.
            if (System.IO.File.Exists(FileName))
            {
                try { System.Diagnostics.Process.Start(FileName); }
                catch
                {
                    String msgbody = "El archivo no se pudo abrir." + Environment.NewLine + Environment.NewLine + "Path: " + FileName;
                    MessageBox.Show(msgbody, "Error!", MessageBoxButtons.OK, MessageBoxIcon.Error);
                }
            }
            else
            {
                String msgbody = "El archivo no se pudo guardar." + Environment.NewLine + Environment.NewLine + "Path: " + FileName;
                MessageBox.Show(msgbody, "Error!", MessageBoxButtons.OK, MessageBoxIcon.Error);
                return;
            }

            // Shown only when the file was saved.
            MessageBox.Show("Exportación Terminada", "Exportación", MessageBoxButtons.OK, MessageBoxIcon.Information);
        }
        #endregion

        #region Eventos de la forma

        /// <summary>
        /// Evento Load de la forma donde se carga la compañía, se carga el combo de años y se carga
        /// el RFC y el nombre de la compuña en el label.
        /// </summary>
        /// <param name="sender">Control que invoca el evento.</param>
        /// <param name="e">Evento que lanza el control.</param>
        private void xANC510110_Load(object sender, EventArgs e)
        {
            try
            {
                // Shows the form's Name in the status-bar caption item.
                FormNameBarStaticItem.Caption = Name;

                CompanyInfo = new CLS_CompaniaBAL().GetCompaniaInfo();

                // Throwing here skips the rest of Load: the combos stay empty, and CfdiDiario,
                // CallBack and LoadingSplash stay null.
                if (CompanyInfo == null) throw new Exception("Falta configurar los datos de la empresa");

                // The block record is read for DateTime.Today, so reopening the form on the same
                // day reuses the same record.
                BloqueoDescargas_BAL = new LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer.CLS_BloqueoDescargas_BAL(string.Empty);
                BloqueoDescargas_Info = BloqueoDescargas_BAL.GetEntityObjectByDay(DateTime.Today);

                if (BloqueoDescargas_Info == null)
                {
                    BloqueoDescargas_Info = new LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.CLS_BloqueoDescargas_Info();
                    BloqueoDescargas_Info.Dia = DateTime.Today;
                    BloqueoDescargas_Info.Bloqueado = false;
                    BloqueoDescargas_Info.Mensaje = string.Empty;
                    BloqueoDescargas_Info.TotalDescargados = 0;

                    // The first visit of the day creates an unblocked record with zero downloads,
                    // and the value Save returns is kept as the ID.
                    IDBloqueoDescargaActual = BloqueoDescargas_BAL.Save(BloqueoDescargas_Info);
                }
                else
                {
                    IDBloqueoDescargaActual = BloqueoDescargas_Info.ID;
                }

                ProgramMessageBarStaticItem.Caption = GLOBAL.CONFIG.ProjectName;

                // When the current year is 2014 + n, yearbase is n and the loop adds the n + 1
                // years from 2014 through the current one.
                var yearbase = (DateTime.Now.Year - 2014);// Es la diferencia entre el año 2014 y el actual.
                // Cargar los años
                for (int i = 0; i <= yearbase; i++)
                {
                    AniocomboBoxEdit.Properties.Items.Add(2014 + i);
                }
                // Cargar los meses
                var months = new string[] { "", "Enero", "Febrero", "Marzo", "Abril", "Mayo", "Junio", "Julio", "Agosto", "Septiembre", "Octubre", "Noviembre", "Diciembre" };
                // The empty first entry shifts the names so that each month's index equals its
                // number.
                MescomboBoxEdit.Properties.Items.AddRange(months);

                //Método que realiza la carga inicial de los combos con el mes y año actual.
                int month = DateTime.Now.Month;

                //Select del mes y año actuales.
                AniocomboBoxEdit.SelectedIndex = yearbase;
                // Index yearbase is the last year added, the current one, and index month is the
                // current month's name because of the blank first entry.
                MescomboBoxEdit.SelectedIndex = month;

                // Mostrar Datos de la empresa
                if (CompanyInfo != null)
                {
                    // CompanyInfo cannot be null here, since the earlier check throws in that
                    // case.
                    RFClabelControl.Text = string.Format("Datos de la empresa:  {0} - {1}", CompanyInfo.Rfc, CompanyInfo.RazonSocial);
                }

                CfdiDiario = new CLS_SatCfdiDiario_BAL();

                CallBack = new CLS_BackgroundCallBack();
                // Every step Consultar fires reaches CallBack_GralCallBack through this
                // subscription.
                CallBack.GralCallBack += new EventHandler<CLS_BackgroundResponse>(CallBack_GralCallBack);

                LoadingSplash = new LORVAVEX.EVRERA.Controls.CTRL_LoadingSplash(this, LORVAVEX.EVRERA.Controls.CTRL_LoadingSplash.eLoadingType.Marquee,
                                                                             DevExpress.Utils.HorzAlignment.Default);
            }
            catch (Exception ex)
            {
                // Reported with a prefix so the message shows that it came from loading the form.
                MessageBox.Show(string.Format("xANC500010_Load: {0}", ex.Message));
            }
        }

        /// <summary>
        /// Evento click del botón buscar donde se manda llamar la función de consultar donde se llena
        /// la grilla de la pantalla y se llena el dataset con los detalles según se haga el SELECT a
        /// la fila seleccionada de la grilla.
        /// </summary>
        /// <param name="sender">Control que genera el evento.</param>
        /// <param name="e">Evento generado.</param>
        private void SearchsimpleButton_Click(object sender, EventArgs e)
        {
            try
            {
                if (bEnableEvents)
                {
                    bEnableEvents = false;
                    Cursor = Cursors.WaitCursor;

                    // Consultar is handed to CallBack on a new Thread. This finally restores the
                    // flag and cursor once RunMethod returns, and during the query the BEGIN and
                    // FINISHED steps set them again.
                    CallBack.RunMethod(new Thread(() => Consultar()));
                }
            }
            catch (Exception ex)
            {
                MessageBox.Show(string.Format("SearchsimpleButton_Click: {0}", ex.Message));
            }
            finally
            {
                bEnableEvents = true;
                Cursor = Cursors.Default;
            }
        }
        #endregion

        #region [Botones Grid]
        // Aquí van todos los métodos de los botones que se encuentran en las grillas.

        private void repositoryItemButtonEdit1_ButtonClick(object sender, DevExpress.XtraEditors.Controls.ButtonPressedEventArgs e)
        {
            try
            {
                ButtonEdit buttonEdit = (ButtonEdit)sender;

                // The day comes from gridView1's focused data row, and the action comes from the
                // text of the cell editor that raised the click.
                DataRow fila = gridView1.GetFocusedDataRow();

                string mensaje = string.Empty;
                string args = string.Empty;

                // Column 0 of the focused row must be a DateTime, or the cast throws and the catch
                // shows the message.
                DateTime Dia = (DateTime)fila[0];

                // The tests run in the same order as in ExecProcessByRow. Text with both Metadatos
                // and WS reaches the last branch only when it contains neither +500 nor UUID.
                if (buttonEdit.Text.Contains("+500"))
                {
                    mensaje = string.Format("Está a punto de lanzar la descarga +500 para el {0}\n¿Desea continuar?", Dia.ToString("dd/MM/yyyy"));
                }
                else if (buttonEdit.Text.Contains("WS") && !buttonEdit.Text.Contains("Metadatos"))
                {
                    // [E] shows Emitidos; any other text, [E-R] included, shows Recibidos.
                    mensaje = string.Format("Está a punto de lanzar la descarga WS de {1} para el {0}\n¿Desea continuar?", Dia.ToString("dd/MM/yyyy"), buttonEdit.Text.Contains("[E]") ? "Emitidos" : "Recibidos");
                }
                else if (buttonEdit.Text.Contains("Metadatos") && !buttonEdit.Text.Contains("WS"))
                {
                    mensaje = string.Format("Está a punto de lanzar el análisis de metadatos para el {0}\n¿Desea continuar?", Dia.ToString("dd/MM/yyyy"));
                }
                else if (buttonEdit.Text.Contains("UUID"))
                {
                    mensaje = string.Format("Está a punto de lanzar la descarga por UUID para el {0}\n¿Desea continuar?", Dia.ToString("dd/MM/yyyy"));
                }
                else if (buttonEdit.Text.Contains("Metadatos") && buttonEdit.Text.Contains("WS"))
                {
                    mensaje = string.Format("Está a punto de lanzar el analisis de metadatos por WS para el {0}\n¿Desea continuar?", Dia.ToString("dd/MM/yyyy"));
                }
                else
                {
                    // Text that matches no action, OK included, ends the click without asking the
                    // user.
                    return;
                }

                DialogResult res1 = MessageBox.Show(mensaje, "Informacion", MessageBoxButtons.YesNo, MessageBoxIcon.Information);

                if (res1 == DialogResult.Yes)
                {
                    if (buttonEdit.Text.Contains("+500"))
                    {
                        int TipoCFDI = buttonEdit.Text.Contains("[E]") ? 0 : (
                                                buttonEdit.Text.Contains("[R]") ? 1 : 2);

                        // Unlike ExecProcessByRow, no ProjectId argument is added, and ExecProcess
                        // gets false, so the form does not wait for the child process.
                        args = string.Format(@"/C ""{0}\{1}"" {2} {3} {4} {5} {6} {7} {8} {9} {10}",
                            Application.StartupPath, "AuditaNET.exe",
                            EscapeCmdArg(GLOBAL.gUsuario.Login), EscapeCmdArg(GLOBAL.gUsuario.Password), "ANBL",
                            Dia.ToString("yyyy-MM-dd"), Dia.ToString("yyyy-MM-dd"), (TipoCFDI == 0 || TipoCFDI == 2) ? 1 : 0,
                            (TipoCFDI == 1 || TipoCFDI == 2) ? 1 : 0, 1, 0);

                        ExecProcess(args, false);
                    }
                    else if (buttonEdit.Text.Contains("WS") && !buttonEdit.Text.Contains("Metadatos"))
                    {
                        // The request type is 0 for [E] and 1 for any other text, so [E-R] checks
                        // and launches only the received request.
                        var Existe = ExisteSolicitudPrevia(Dia, buttonEdit.Text.Contains("[E]") ? 0 : 1);
                        if (Existe == null)
                        {
                            args = string.Format(@"/C ""{0}\{1}"" {2} {3} {4} {5} {6} {7} {8} {9} {10}",
                            Application.StartupPath, "AuditaNET.exe",
                            EscapeCmdArg(GLOBAL.gUsuario.Login), EscapeCmdArg(GLOBAL.gUsuario.Password), "ANCM",
                            Dia.ToString("yyyy-MM-dd"), Dia.ToString("yyyy-MM-dd"), buttonEdit.Text.Contains("[E]") ? 0 : 1, 0, 0, 0);

                            ExecProcess(args, false);
                        }
                        else
                        {
                            string mensajes = string.Format("Este día ya se encuentra procesando en la solicitud [{0}] con estatus [{1}], por lo cual no se procedera con el envió de solicitud.",
                                                            Existe.IdSolicitud, Enum.GetName(typeof(SolicitudSAT.Status), Existe.EstatusAuditaNET));
                            MessageBox.Show(mensajes, "Informacion", MessageBoxButtons.OK, MessageBoxIcon.Information);
                        }
                    }
                    else if (buttonEdit.Text.Contains("Metadatos") && !buttonEdit.Text.Contains("WS"))
                    {
                        int TipoCFDI = buttonEdit.Text.Contains("[E]") ? 0 : (
                                                 buttonEdit.Text.Contains("[R]") ? 1 : 2);

                        args = string.Format(@"/C ""{0}\{1}"" {2} {3} {4} {5} {6} {7} {8} {9}",
                        Application.StartupPath, "AuditaNET.exe",
                        EscapeCmdArg(GLOBAL.gUsuario.Login), EscapeCmdArg(GLOBAL.gUsuario.Password), "ANCT",
                        Dia.ToString("yyyy-MM-dd"), Dia.ToString("yyyy-MM-dd"), (TipoCFDI == 0 || TipoCFDI == 2) ? 1 : 0,
                        (TipoCFDI == 1 || TipoCFDI == 2) ? 1 : 0, 0);

                        ExecProcess(args, false);
                    }
                    else if (buttonEdit.Text.Contains("UUID"))
                    {
                        args = string.Format(@"/C ""{0}\{1}"" {2} {3} {4} {5} {6} {7} {8} {9}",
                        Application.StartupPath, "AuditaNET.exe",
                        EscapeCmdArg(GLOBAL.gUsuario.Login), EscapeCmdArg(GLOBAL.gUsuario.Password), "ANEC",
                        Dia.ToString("yyyy-MM-dd"), Dia.ToString("yyyy-MM-dd"), 1, 1, 0);

                        ExecProcess(args, false);
                    }
                    else if (buttonEdit.Text.Contains("Metadatos") && buttonEdit.Text.Contains("WS"))
                    {
                        // Metadata by web service runs in the xANC610010 window instead of an
                        // external process; [E] gives 0 and any other text gives 1.
                        int TipoCFDI = buttonEdit.Text.Contains("[E]") ? 0 : 1;
                        ExecMetadataWS(Dia, TipoCFDI);
                    }
                }
            }
            catch (Exception ex) { MessageBox.Show(string.Format("repositoryItemButtonEdit1_ButtonClick: {0}", ex.Message)); }
        }
        #endregion

        #region [Botones de la barra superior]
        // Aquí van todos los métodos de los botones que se encuentran en la barra superior.
        private void MetadatosbarButtonItem_ItemClick(object sender, ItemClickEventArgs e)
        {
            try
            {
                if (bEnableEvents)
                {
                    bEnableEvents = false;
                    Cursor = Cursors.WaitCursor;
                    string args = string.Empty;
                    // Launches AuditaNET.exe with only login, password and ANCT, with no day or
                    // flags. ExecProcess returns at once, so the guard is released right after the
                    // start.
                    args = string.Format(@"/C ""{0}\{1}"" {2} {3} {4}", Application.StartupPath, "AuditaNET.exe",
                    EscapeCmdArg(GLOBAL.gUsuario.Login), EscapeCmdArg(GLOBAL.gUsuario.Password), "ANCT");
                    ExecProcess(args, false);
                }
            }
            catch (Exception ex) { MessageBox.Show(string.Format("MetadatosbarButtonItem_ItemClick: {0}", ex.Message)); }
            finally
            {
                bEnableEvents = true;
                Cursor = Cursors.Default;
            }
        }

        private void MasQuinientosbarButtonItem_ItemClick(object sender, ItemClickEventArgs e)
        {
            try
            {
                if (bEnableEvents)
                {
                    bEnableEvents = false;
                    Cursor = Cursors.WaitCursor;
                    string args = string.Empty;
                    // Same launch with ANBL and no day or flags, and the form does not wait for
                    // it.
                    args = string.Format(@"/C ""{0}\{1}"" {2} {3} {4}", Application.StartupPath, "AuditaNET.exe",
                    EscapeCmdArg(GLOBAL.gUsuario.Login), EscapeCmdArg(GLOBAL.gUsuario.Password), "ANBL");
                    ExecProcess(args, false);
                }
            }
            catch (Exception ex) { MessageBox.Show(string.Format("MasQuinientosbarButtonItem_ItemClick: {0}", ex.Message)); }
            finally
            {
                bEnableEvents = true;
                Cursor = Cursors.Default;
            }
        }

        private void WebServicebarButtonItem_ItemClick(object sender, ItemClickEventArgs e)
        {
            try
            {
                if (bEnableEvents)
                {
                    bEnableEvents = false;
                    Cursor = Cursors.WaitCursor;
                    string args = string.Empty;
                    // Same launch with ANCM and no day or flags, and the form does not wait for
                    // it.
                    args = string.Format(@"/C ""{0}\{1}"" {2} {3} {4}", Application.StartupPath, "AuditaNET.exe",
                    EscapeCmdArg(GLOBAL.gUsuario.Login), EscapeCmdArg(GLOBAL.gUsuario.Password), "ANCM");
                    ExecProcess(args, false);
                }
            }
            catch (Exception ex) { MessageBox.Show(string.Format("WebServicebarButtonItem_ItemClick: {0}", ex.Message)); }
            finally
            {
                bEnableEvents = true;
                Cursor = Cursors.Default;
            }
        }
        #endregion

        private void gridView1_CustomDrawCell(object sender, RowCellCustomDrawEventArgs e)
        {
            try
            {
                if (e.Column == RecomendaciongridColumn)
                {
                    // All Recomendacion cells share one button, so its caption is set to each
                    // cell's value just before that cell is drawn, and each row shows its own
                    // recommendation. A null CellValue throws inside the try and the cell draws
                    // with the previous caption.
                    repositoryItemButtonEdit1.Buttons[0].Caption = e.CellValue.ToString();
                }
            }
            catch (Exception) { }
        }

        private void CorrerRecomendacionesbarButtonItem_ItemClick(object sender, ItemClickEventArgs e)
        {
            try
            {
                if (bEnableEvents)
                {
                    bEnableEvents = false;
                    Cursor = Cursors.WaitCursor;
                    // DataSource stays null until a query has bound a table, so the empty-table
                    // message shows instead.
                    if (ResumengridControl.DataSource != null)
                    {
                        string mensaje = "Está a punto de iniciar la ejecución de las recomendaciones de los datos actuales. Este proceso puede tomar su tiempo, según la cantidad de análisis y descargas a realizar.\n¿Desea continuar?";
                        DialogResult res1 = MessageBox.Show(mensaje, "Informacion", MessageBoxButtons.YesNo, MessageBoxIcon.Information);
                        // Returning here still runs the finally, which re-enables the button and
                        // runs the query again.
                        if (res1 == DialogResult.No) return;

                        // The ribbon button stays disabled for the whole run, and the finally
                        // turns it back on.
                        CorrerRecomendacionesbarButtonItem.Enabled = false;

                        // ToTable copies the rows of the DataView behind gridView1, so the loop
                        // walks a snapshot that the re-query at the end does not change.
                        DataTable dtt = ((DataView)gridView1.DataSource).ToTable();
                        gridView1.ExpandAllGroups();

                        gridView1.MoveFirst();
                        foreach (DataRow row in dtt.Rows)
                        {
                            // gridView1 is grouped by month with every group just expanded. On the
                            // first day of a month focus moves one extra step, as if past that
                            // month's group row; ExecProcessByRow uses the copied row, not the
                            // focused one.
                            if (Convert.ToDateTime(row[0]).Day == 1) gridView1.MoveNext();

                            // Only text exactly equal to OK is skipped. Each other row goes to
                            // ExecProcessByRow, which waits for every process, so rows run one at
                            // a time on this thread, and an exception from one row stops the rest.
                            if (!row[5].ToString().Equals("OK"))
                            {
                                //Se mandan llamar funciones para cada recomendación con los datos necesarios.
                                ExecProcessByRow(row);
                            }
                            gridView1.MoveNext();
                        }
                    }
                    else
                    {
                        MessageBox.Show("Tabla Vacia\nFavor de consultar primero una fecha.", "Informacion", MessageBoxButtons.OK, MessageBoxIcon.Information);
                    }
                }
            }
            catch (Exception ex)
            {
                MessageBox.Show(string.Format("CorrerRecomendacionesbarButtonItem_ItemClick: {0}", ex.Message), "Informacion", MessageBoxButtons.OK, MessageBoxIcon.Information);
            }
            finally
            {
                bEnableEvents = true;
                Cursor = Cursors.Default;
                CorrerRecomendacionesbarButtonItem.Enabled = true;
                // PerformClick comes after bEnableEvents is set true, so the search handler's
                // guard lets the re-query run and the grid shows the updated counts.
                SearchsimpleButton.PerformClick();
            }
        }

        private void gridView2_CustomDrawCell(object sender, RowCellCustomDrawEventArgs e)
        {
            try
            {
                GridView info = sender as GridView;
                if (e.Column.FieldName == "EmitidoSAT")
                {
                    // Reads the detail row's +500 column as a code: 1 marks emitted, 2 received, 3
                    // both. EmitidoSAT gets the icon for 1 or 3 and RecibidoSAT for 2 or 3. A
                    // value that cannot convert ends in the empty catch, and the cell draws
                    // without the icon.
                    int ConsultaEmitidos = Convert.ToInt16(info.GetRowCellValue(e.RowHandle, "+500"));

                    if (ConsultaEmitidos == 1 || ConsultaEmitidos == 3)
                    {
                        DevExpress.XtraGrid.Views.Grid.ViewInfo.GridCellInfo cell =
                            e.Cell as DevExpress.XtraGrid.Views.Grid.ViewInfo.GridCellInfo;
                        DevExpress.XtraEditors.ViewInfo.TextEditViewInfo textEmitidosInfo =
                            cell.ViewInfo as DevExpress.XtraEditors.ViewInfo.TextEditViewInfo;
                        if (textEmitidosInfo != null)
                        {
                            // Index 5 is the image the designer inserts under the key warning1.
                            // CalcViewInfo recomputes the cell layout so the added image is drawn.
                            textEmitidosInfo.ContextImage = GeneralSmallImageCollection.Images[5];
                            textEmitidosInfo.CalcViewInfo();
                        }
                    }
                }
                if (e.Column.FieldName == "RecibidoSAT")
                {
                    int ConsultaRecibidos = Convert.ToInt16(info.GetRowCellValue(e.RowHandle, "+500"));

                    if (ConsultaRecibidos == 2 || ConsultaRecibidos == 3)
                    {
                        DevExpress.XtraGrid.Views.Grid.ViewInfo.GridCellInfo cell =
                            e.Cell as DevExpress.XtraGrid.Views.Grid.ViewInfo.GridCellInfo;
                        DevExpress.XtraEditors.ViewInfo.TextEditViewInfo textRecibidosInfo =
                            cell.ViewInfo as DevExpress.XtraEditors.ViewInfo.TextEditViewInfo;
                        if (textRecibidosInfo != null)
                        {
                            textRecibidosInfo.ContextImage = GeneralSmallImageCollection.Images[5];
                            textRecibidosInfo.CalcViewInfo();
                        }
                    }
                }
            }
            catch (Exception)
            {
            }
        }

        private void ExcelLieanlbarButtonItem_ItemClick(object sender, ItemClickEventArgs e)
        {
            ExpotExcelLineal();
        }

        private void CallBack_GralCallBack(object sender, CLS_BackgroundResponse e)
        {
            try
            {
                // Steps arrive in the order Consultar fires them: BEGIN, SHOWSPLASH, then SHOWFORM
                // or ERROR, and FINISHED last.
                switch (e.Response.StepCustom)
                {
                    case "BEGIN":
                        bEnableEvents = false;
                        Cursor = Cursors.WaitCursor;
                        // The splash stays up until ERROR or FINISHED hides it.
                        LoadingSplash.Show();
                        break;
                    case "SHOWSPLASH":
                        LoadingSplash.SetCaption(e.Response.MssgGral);
                        LoadingSplash.SetDescription(e.Response.MssgDet);
                        break;
                    case "SHOWFORM":
                        // Binding a new table replaces the earlier query's rows; the grid's
                        // columns pick up Fecha, SAT, BD, Status and Msj by field name.
                        ResumengridControl.DataSource = (DataTable)e.Response.Obj;
                        ResumengridControl.Refresh();
                        break;
                    case "ERROR":
                        // The flag is released before the message box; the cursor is reset only by
                        // the FINISHED step that follows.
                        bEnableEvents = true;
                        LoadingSplash.Hide();
                        MessageBox.Show(e.Response.MssgGral, "Error", MessageBoxButtons.OK, MessageBoxIcon.Information);
                        break;

                    case "FINISHED":
                        // Ends every query, after success or error, so the form becomes usable
                        // again.
                        bEnableEvents = true;
                        Cursor = Cursors.Default;
                        LoadingSplash.Hide();
                        break;
                }
            }
            catch (Exception ex) { MessageBox.Show(string.Format("CallBack_GralCallBack: {0}", ex.Message), "Error", MessageBoxButtons.OK, MessageBoxIcon.Error); }
        }
    }
}
