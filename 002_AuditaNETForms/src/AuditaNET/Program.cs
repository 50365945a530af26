/*
 * Starts the program in one of two modes chosen from the command line. When any argument equals
 * "[EXEC]", ExecuteAutomaticProcess joins the other arguments into one string and hands it, with
 * the executable's folder, to CLS_Execute, and no form is shown. Otherwise LoadMainConfiguration
 * fills the shared LORVAVEX.EVRERA.GLOBAL state (product name and version, configuration,
 * customization and user) before the main form runs. When a login and an option code are given,
 * that method runs the option and ends the process instead of letting the form open.
 */
using System;
using System.Diagnostics;
using System.Linq;
using System.Windows.Forms;

namespace AuditaNET
{
    static class Program
    {
        /// <summary>
        /// Punto de entrada principal para la aplicación.
        /// </summary>
        [STAThread]
        static void Main()
        {
            string[] Args = Environment.GetCommandLineArgs();
            // Contains matches the whole token in any position, so "[EXEC]" may appear anywhere
            // after the executable path.
            if (Args.Contains("[EXEC]"))
            {
                ExecuteAutomaticProcess(Args);
            }
            else
            {
                // Visual styles and the text rendering default are set before any window exists,
                // because SetCompatibleTextRenderingDefault cannot be called once a window has
                // been created.
                Application.EnableVisualStyles();
                Application.SetCompatibleTextRenderingDefault(false);
                LoadMainConfiguration();
                Application.Run(new Forms.xANM100010());
            }
        }

        private static void ExecuteAutomaticProcess(string[] Args)
        {
            try
            {
                System.Text.StringBuilder sbParameters = new System.Text.StringBuilder();
                string WorkPath = AppDomain.CurrentDomain.BaseDirectory;

                // With no arguments WorkPath stays the application base directory and the
                // parameter string stays empty.
                if (Args.Length >= 1)
                {
                    WorkPath = System.IO.Path.GetDirectoryName(Args[0]);
                    // Index 0 holds the executable path, so joining starts at 1. For example,
                    // ["C:\App\AuditaNET.exe", "[EXEC]", "A", "B"] gives WorkPath "C:\App" and
                    // parameters "A B " trimmed to "A B".
                    for (int i = 1; i < Args.Length; i++)
                    {
                        if (Args[i] != "[EXEC]")
                        {
                            sbParameters.Append(Args[i] + " ");
                        }
                    }
                }
                LORVAVEX.MINETRA.Satelites.AuditaNET.Core.Classes.CLS_Execute oExecute = new LORVAVEX.MINETRA.Satelites.AuditaNET.Core.Classes.CLS_Execute();
                oExecute.ExecuteOption(String.Empty, sbParameters.ToString().Trim(), WorkPath);
            }
            catch (Exception ex)
            {
                // In automatic mode failures go to the event log instead of a message box, so no
                // dialog blocks the run.
                LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer.Service.CLS_GeneralFunctions_BAL.EventLogWriteEntry(ex.Message, EventLogEntryType.Error);
            }
           
        }
        private static void LoadMainConfiguration()
        {
            
            try
            {
                string[] Args = Environment.GetCommandLineArgs();

                LORVAVEX.EVRERA.GLOBAL.SateliteProductName = Properties.Resources.ProgramName;
                LORVAVEX.EVRERA.GLOBAL.SateliteProductVersion = System.Diagnostics.FileVersionInfo.GetVersionInfo(System.Reflection.Assembly.GetExecutingAssembly().Location).FileVersion;
                // A configuration is built and read only when none exists or its
                // SystemConnectionString is empty. It is located through
                // Environment.CurrentDirectory, which can differ from the executable's folder.
                if (LORVAVEX.EVRERA.GLOBAL.CONFIG == null || String.IsNullOrEmpty(LORVAVEX.EVRERA.GLOBAL.CONFIG.SystemConnectionString))
                {
                    LORVAVEX.EVRERA.GLOBAL.CONFIG = new LORVAVEX.EVRERA.BusinessLayer.CLS_Config99("Lorvavex", Environment.CurrentDirectory);
                    LORVAVEX.EVRERA.GLOBAL.CONFIG.Read();
                    LORVAVEX.EVRERA.GLOBAL.CONFIG.CONN_STRING_SIST = LORVAVEX.EVRERA.GLOBAL.CONFIG.EstuderConnectionString;
                    LORVAVEX.EVRERA.GLOBAL.CONFIG.CONN_STRING_PASS = LORVAVEX.EVRERA.GLOBAL.CONFIG.PassConnectionString;
                    LORVAVEX.EVRERA.GLOBAL.CONFIG.CONN_STRING_BOOK = LORVAVEX.EVRERA.GLOBAL.CONFIG.SystemConnectionString;
                    LORVAVEX.EVRERA.GLOBAL.CONFIG.CLAVE_SISTEMA = Properties.Resources.ProgramName;
                }

                if (Args.Length > 0)
                {
                    // The per-installation settings are looked up by the executable path in
                    // Args[0].
                    LORVAVEX.MINETRA.CoreFoundation.Estuder.EntityObjects.CLS_EstuderConfigurationInfo EstuderConfig = new LORVAVEX.MINETRA.CoreFoundation.Estuder.DataLayer.CLS_CONFIG99().GetConfig(Args[0]);
                    if (EstuderConfig != null)
                    {
                        if (LORVAVEX.EVRERA.GLOBAL.Customization == null)
                        {
                            LORVAVEX.EVRERA.GLOBAL.Customization = new LORVAVEX.CLS_Customization();
                        }
                        // Empty culture or theme values leave the current customization value in
                        // place, and Apply runs whenever a configuration was found.
                        if (!string.IsNullOrEmpty(EstuderConfig.CultureFormat))
                        {
                            LORVAVEX.EVRERA.GLOBAL.Customization.CultureFormat = EstuderConfig.CultureFormat;
                        }
                        if (!string.IsNullOrEmpty(EstuderConfig.Theme))
                        {
                            LORVAVEX.EVRERA.GLOBAL.Customization.Theme = EstuderConfig.Theme;
                        }
                        LORVAVEX.EVRERA.GLOBAL.Customization.Apply();
                    }
                }
                // The unattended flag only decides how a failed database connection is reported
                // below.
                bool Desatendida = EsUnaOpcionDesatentida(Args);

                if (LORVAVEX.EVRERA.DataAccess.SqlHelper.VerifyDatabaseConnection(LORVAVEX.EVRERA.GLOBAL.CONFIG.SystemConnectionString))
                {
                    // More than two arguments are needed before Args[1] and Args[2] are passed to
                    // ExistUsuario_. If that check fails, the process ends with exit code 0 after
                    // the message.
                    if (Args.Length > 2)
                    {
                        if (LORVAVEX.EVRERA.Classes.CLS_USUARIO.ExistUsuario_(Args[1], Args[2]))
                        {
                            LORVAVEX.EVRERA.GLOBAL.gUsuario = LORVAVEX.EVRERA.Classes.CLS_USUARIO.GetUsuaurioByLogin_(Args[1]);
                        }
                        else
                        {
                            MessageBox.Show("El usuario especificado no existe, favor de verificar los datos.");
                            Environment.Exit(0);
                        }

                        // Args[3] is the option code and every argument from index 4 onward
                        // becomes one of its parameters. Exiting after PerformOption keeps Main
                        // from reaching Application.Run, so the main form never opens.
                        if (Args.Length > 3)
                        {

                            AuditaNET.Classes.CLS_MenuOptions Option = new Classes.CLS_MenuOptions(Args[3]);
                            if (Args.Length > 4)
                            {
                                for (int i = 4; i < Args.Length; i++)
                                {
                                    Option.ParameterList.Add(Args[i]);
                                }
                            }
                            Option.PerformOption();
                            Environment.Exit(0);
                        }
                    }
                }
                else
                {
                    if(!Desatendida)
                    {
                        MessageBox.Show(String.Format("No fue posible conectarse con los datos de conexion: {0}", LORVAVEX.EVRERA.GLOBAL.CONFIG.ProjectName));
                    }
                    else
                    {
                        // Reading Args[3] here cannot go out of range, because Desatendida is true
                        // only when there are more than three arguments.
                        LORVAVEX.EVRERA.BusinessLayer.CLS_EventLog.WriteToEventLog(String.Format("No fue posible conectarse con los datos de conexion: {0}[{1}]", LORVAVEX.EVRERA.GLOBAL.CONFIG.ProjectName, Args[3]), "AuditaNet", System.Diagnostics.EventLogEntryType.Error, "Application");
                    }
                    
                    // Any failed connection ends the process, whether it was reported in a dialog
                    // or in the event log.
                    Environment.Exit(0);
                }
            }
            catch (Exception ex)
            {
                // Exceptions are shown but not rethrown, so Main goes on to open the main form
                // afterwards.
                MessageBox.Show(String.Format("{0} ::: {1}", ex.TargetSite.Name, ex.Message));
            }
        }


        /// <summary>
        /// Returns true only when there are at least four arguments and the fourth, trimmed and
        /// upper-cased, is one of the six codes below. For example " ancm " becomes "ANCM" and
        /// gives true, while a null array or three arguments give false.
        /// </summary>
        private static bool EsUnaOpcionDesatentida(string[] Parameters)
        {
            if (Parameters != null)
            {
                if (Parameters.Length > 3)
                {
                    switch (Parameters[3].Trim().ToUpper())
                    {
                        case "ANCJ":
                            return true;
                        case "ANCM":
                            return true;
                        case "ANBL":
                            return true;
                        case "ANCT":
                            return true;
                        case "ANBQ":
                            return true;
                        case "ANDF":
                            return true;
                        default:
                            return false;
                    }
                }
                return false;
            }
            return false;
        }
    }
}
