/*
 * Starts the WinForms application: it turns on visual styles, runs a startup routine that fills
 * the shared LORVAVEX.EVRERA.GLOBAL settings, and then shows MainForm. The startup routine sets
 * the product name and version and loads the configuration when needed. It then checks the
 * database connection and can log a user in from the command line. When a menu option is also
 * given, it runs that option and ends the process, so no window opens. A failed connection, a bad
 * login or any exception shows a message box and ends the process with exit code 0.
 */
using System;
using System.Diagnostics;
using System.Reflection;
using System.Windows.Forms;

internal static class Program
{
    [STAThread()]
    internal static void Main()
    {
        Application.EnableVisualStyles();
        // This must run before any window is created, so it comes before Initialize, which can
        // show message boxes.
        Application.SetCompatibleTextRenderingDefault(false);
        // Initialize can end the process through Environment.Exit, in which case MainForm is never
        // built.
        Initialize();
        Application.Run(new MainForm());
    }

    private static void Initialize()
    {
        try
        {
            LORVAVEX.EVRERA.GLOBAL.SateliteProductName = "AdministradordeAnalíticasFacultativo";
            // The version is the file version of the running executable, read from its path on
            // disk.
            LORVAVEX.EVRERA.GLOBAL.SateliteProductVersion = FileVersionInfo.GetVersionInfo(Assembly.GetExecutingAssembly().Location).FileVersion;
            // LORVAVEX.INI is read only when no configuration exists or its system connection string
            // is empty. An already loaded configuration is kept as is.
            if (LORVAVEX.EVRERA.GLOBAL.CONFIG == null || string.IsNullOrEmpty(LORVAVEX.EVRERA.GLOBAL.CONFIG.SystemConnectionString))
            {
                LORVAVEX.EVRERA.GLOBAL.CONFIG = new LORVAVEX.EVRERA.BusinessLayer.CLS_Config99("LORVAVEX.INI");
                LORVAVEX.EVRERA.GLOBAL.CONFIG.Read();
                LORVAVEX.EVRERA.GLOBAL.CONFIG.CONN_STRING_SIST = LORVAVEX.EVRERA.GLOBAL.CONFIG.EstuderConnectionString;
                LORVAVEX.EVRERA.GLOBAL.CONFIG.CONN_STRING_PASS = LORVAVEX.EVRERA.GLOBAL.CONFIG.PassConnectionString;
                LORVAVEX.EVRERA.GLOBAL.CONFIG.CONN_STRING_BOOK = LORVAVEX.EVRERA.GLOBAL.CONFIG.SystemConnectionString;
                LORVAVEX.EVRERA.GLOBAL.CONFIG.CLAVE_SISTEMA = ImageResources.GetText();
            }

            // Only SystemConnectionString is tested; when it fails, the message names the INI file
            // after ProjectName.
            if (LORVAVEX.EVRERA.DataAccess.SqlHelper.VerifyDatabaseConnection(LORVAVEX.EVRERA.GLOBAL.CONFIG.SystemConnectionString))
            {
                var args = Environment.GetCommandLineArgs();
                // args[0] is the executable path, so a login needs at least three entries: args[1]
                // is the login and args[2] the password.
                if (args.Length > 2)
                {
                    if (LORVAVEX.EVRERA.Classes.CLS_USUARIO.ExistUsuario_(args[1], args[2]))
                        LORVAVEX.EVRERA.GLOBAL.gUsuario = LORVAVEX.EVRERA.Classes.CLS_USUARIO.GetUsuaurioByLogin_(args[1]);
                    else
                    {
                        MessageBox.Show("El nombre de usuario o la contraseña suministrada es incorrecta");
                        Environment.Exit(0);
                    }

                    if (args.Length > 3)
                    {
                        // For example, "app.exe ana pw REPORT a b" gives six args: the runner gets
                        // option "REPORT" and the parameters "a" and "b".
                        MenuOptionRunner runner = new MenuOptionRunner(args[3]);
                        if (args.Length > 4)
                            for (int i = 4; i < args.Length; i++) runner.ParameterList.Add(args[i]);
                        runner.PerformOption();

                        // After a command-line option has run, the process ends here and MainForm
                        // is never shown.
                        Environment.Exit(0);
                    }
                }
            }
            else
            {
                MessageBox.Show(string.Format("Error conectando al SQL SERVER.\r\nVerifique los parámetros de conexión en el fichero de inicio '{0}.INI'.",
                LORVAVEX.EVRERA.GLOBAL.CONFIG.ProjectName));
                Environment.Exit(0);
            }
        }
        catch (Exception exp)
        {
            // The exception is shown and the process ends, so the main form does not start.
            MessageBox.Show(string.Format(
                           "Ha ocurrido una excepción no controlada!\r\nExcepción en: {0}\r\nTipo: {1}", exp.TargetSite.Name, exp.Message));
            Environment.Exit(0);
        }
    }
}
