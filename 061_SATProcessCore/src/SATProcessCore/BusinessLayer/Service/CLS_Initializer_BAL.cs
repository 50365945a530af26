/*
 * Loads the service's settings from its configuration file and then logs the configured user in,
 * exposing both outcomes as flags that Verify combines. LoadSettings fills the shared
 * CLS_ServiceSettings statics and raises OnSATProcessPortChange with the configured port. Login
 * reads those statics, so Verify only calls it once settings have loaded. A file watcher started
 * by the constructor raises the m_LoadSettings flag when the configuration file is written, and
 * Verify also reruns on its own every ten minutes. Each step records failure in its flag instead
 * of throwing.
 */
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.Classes;
using System;
using System.Diagnostics;
using System.IO;
using SATProcessCore.BusinessLayer.Configuration.Service;
using SATProcessCore.Global;
using SATProcessCore.Properties;
using SATProcessCore.BusinessLayer.Permissions;
using static LORVAVEX.EVRERA.GLOBAL;

namespace SATProcessCore.BusinessLayer.Service
{
    public class CLS_Initializer_BAL
    {
        /// <summary>
        /// Used as the alias in LoadSettings when ServiceAlias is null, empty or whitespace.
        /// </summary>
        public string SERVICE_DEFAULT_NAME { get; set; }

        public string ConfigMonitorSatFileName { get; set; }
        public string ServiceAlias { get; set; }

        /// <summary>
        /// Three states: null before the first attempt, true after a success and false after a
        /// failure. The catch block logs an error only when the previous state was not false, so
        /// repeated failures are logged once until a success sets it back to true.
        /// </summary>
        private bool? m_SettingsLoaded;
        /// <summary>
        /// Follows the same three-state rule in Login, so a run of failed logins writes a single
        /// event log entry.
        /// </summary>
        private bool? m_LoggedIn;

        /// <summary>
        /// Both properties turn the null state into false, so callers see false before any attempt
        /// has been made.
        /// </summary>
        public bool LoggedIn => m_LoggedIn == true? true : false;
        public bool SettingsLoaded => m_SettingsLoaded == true ? true : false;

        /// <summary>
        /// Raised near the end of a successful LoadSettings with the Port read from the
        /// configuration file.
        /// </summary>
        public event EventHandler<int> OnSATProcessPortChange;


        /// <summary>
        /// Starts true so the first Verify call loads at once. It is public and is also set by the
        /// watcher handler, so any caller can force the next Verify to run its steps.
        /// </summary>
        public bool m_LoadSettings = true;

        /// <summary>
        /// The field must be assigned before SetupWatcher runs, because the watcher uses it as its
        /// filter.
        /// </summary>
        public CLS_Initializer_BAL(string ConfigMonitorSatFileName)
        {
            this.ConfigMonitorSatFileName = ConfigMonitorSatFileName;
            SetupWatcher();
        }

        /// <summary>
        /// Defaults to DateTime.MinValue, so the ten-minute test in Verify already passes on the
        /// first call.
        /// </summary>
        private DateTime LastSettingsLoad;

        /// <summary>
        /// Runs the steps at most once per ten minutes unless the flag is raised. Settings load
        /// only while they are not yet loaded, so a file change after a success does not reload
        /// them, but Login repeats on every run once settings are loaded. For example, a call five
        /// minutes after the last run just returns the stored flags, while a call ten minutes after
        /// it logs in again.
        /// </summary>
        public bool Verify()
        {
            TimeSpan LastLoadDiff = (DateTime.Now - LastSettingsLoad);
            if (m_LoadSettings || LastLoadDiff.TotalMinutes >= 10)
            {
                if (!SettingsLoaded)
                    LoadSettings();
                if (SettingsLoaded)
                    Login();

                // The flag and timestamp are reset even when a step failed, so a failed load is
                // retried only after ten more minutes or another file change.
                m_LoadSettings = false;
                LastSettingsLoad = DateTime.Now;
            }

            return SettingsLoaded && LoggedIn;
        }

        public void LoadSettings()
        {
            try
            {
                var currentExecutePath = AppDomain.CurrentDomain.BaseDirectory;
                // The file is resolved against the application base directory, which for a service
                // need not be the working directory.
                var pathFileConfig = Path.Combine(currentExecutePath, ConfigMonitorSatFileName);


                Funciones.Log("PathFileConfig... " + pathFileConfig + " ", "inicio de servicio");

                // Only existence is checked here. The content is read by
                // CLS_Configuration_BAL.LoadFromFile, which takes no path argument.
                if (!File.Exists(pathFileConfig))
                {
                    throw new Exception("No se encontró el archivo de configuración del servicio [" + ConfigMonitorSatFileName + "]");
                }

                var configurationBal = new CLS_Configuration_BAL();
                CLS_ServiceSettings.ConfigurationInfo = configurationBal.LoadFromFile();

                // An empty user name stops the load before any value below is copied, leaving
                // m_SettingsLoaded false.
                if (string.IsNullOrWhiteSpace(CLS_ServiceSettings.ConfigurationInfo.MinetraUserName))
                {
                    throw new Exception("No se encontró el usuario en la configuración del servicio.");
                }

                CLS_ServiceSettings.ServicePort = CLS_ServiceSettings.ConfigurationInfo.Port;

                CLS_ServiceSettings.PathInstallation = CLS_ServiceSettings.ConfigurationInfo.InstallationPath;

                CLS_ServiceSettings.ServiceAlias = string.IsNullOrWhiteSpace(ServiceAlias) ? SERVICE_DEFAULT_NAME : ServiceAlias;

                CLS_ServiceSettings.ServiceHostName = Settings.Default.ServerZeroHostName;
                CLS_ServiceSettings.ServicePort = Settings.Default.ServerZeroPort;
                CLS_ServiceSettings.SourcePermissions = (CLS_ProjectPermissionFactory_BAL.eSourceData)CLS_ServiceSettings.ConfigurationInfo.SourceData;
                CLS_ServiceSettings.PathExecute = currentExecutePath;
                CLS_ServiceSettings.ServiceStartDate = Funciones.GetDateTimeNow();

                CLS_GeneralFunctions_BAL.EventLogWriteEntry("Inicia servicio de SATProcess", EventLogEntryType.Information);

                // Subscribers receive the port from the configuration file, not the ServerZeroPort
                // value that ServicePort now holds.
                OnSATProcessPortChange.Invoke(this, CLS_ServiceSettings.ConfigurationInfo.Port);

                // Set last, so an exception anywhere above leaves settings marked as not loaded.
                m_SettingsLoaded = true;
            }
            catch (Exception ex)
            {
                if (m_SettingsLoaded != false)
                    CLS_GeneralFunctions_BAL.EventLogWriteEntry("LoadSettings: " + ex.Message, EventLogEntryType.Error);

                m_SettingsLoaded = false;
            }
        }

        public void Login()
        {
            try
            {

                // Looks up the configured initials with an empty second argument. A result whose
                // UserInitials is blank is treated as "user not found".
                var userPermission = CLS_ProjectPermissionFactory_BAL.GetPermissionsInstance().GetByUserInitials(CLS_ServiceSettings.ConfigurationInfo.MinetraUserInitials, "");
                if(string.IsNullOrWhiteSpace(userPermission.UserInitials))
                    throw new Exception("No se encontró el usuario configurado");

                // Login and password are stored in the shared settings before the project login is
                // attempted, so they stay set even when the later steps fail.
                CLS_ServiceSettings.ServiceUser = userPermission.UserLogin;
                CLS_ServiceSettings.ServiceUserPassword = userPermission.UserPassword;
                CLS_ServiceSettings.ServiceUserInitials = userPermission.UserInitials;
                LORVAVEX.MINETRA.Satelites.AuditaNET.Core.Classes.CLS_Execute executeBAL = new LORVAVEX.MINETRA.Satelites.AuditaNET.Core.Classes.CLS_Execute();
                string[] csTerminalParams = new string[]
                {
                    userPermission.UserLogin,
                    userPermission.UserPassword,
                    "."
                };

                // Projects.sys must sit beside the executable. If it is missing, the login fails
                // before CLS_Execute.Login is called.
                if (!File.Exists(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "Projects.sys")))
                {
                    throw new Exception("No se encontró el archivo [Projects.sys]. Corrija y reinicie el servicio.");
                }

                var result = executeBAL.Login(csTerminalParams, AppDomain.CurrentDomain.BaseDirectory);
                // The connection string is copied from the global config right after the login
                // call and before its result is checked, so it is stored even when that login
                // returned an error.
                CLS_ServiceSettings.CentralConnectionString = LORVAVEX.EVRERA.GLOBAL.CONFIG.SystemConnectionString;
                // A non-empty result string from CLS_Execute.Login is an error message. Null or
                // empty means success.
                if (!string.IsNullOrWhiteSpace(result))
                {
                    throw new Exception("Error al tratar de cargar la configuración del proyecto. Corrija y renicie el servicio: " + result);
                }

                m_LoggedIn = true;
            }
            catch (Exception ex)
            {
                if (m_LoggedIn != false)
                    CLS_GeneralFunctions_BAL.EventLogWriteEntry("Login: " + ex.Message, EventLogEntryType.Error);

                m_LoggedIn = false;
            }

        }

        /// <summary>
        /// Watches only the configuration file in the base directory for changes to its write or
        /// creation time. Any exception during setup is swallowed, which leaves only the ten-minute
        /// rerun in Verify.
        /// </summary>
        private void SetupWatcher()
        {
            try
            {
                var currentExecutePath = AppDomain.CurrentDomain.BaseDirectory;
                var pathFileConfig = Path.Combine(currentExecutePath, ConfigMonitorSatFileName);

                var watcher = new FileSystemWatcher
                {
                    Path = currentExecutePath,
                    Filter = ConfigMonitorSatFileName,
                    NotifyFilter = NotifyFilters.LastWrite | NotifyFilters.CreationTime
                };

                // Only Changed is handled; the Created, Renamed and Deleted events are not
                // subscribed.
                watcher.Changed += LicenseWatcher_Changed;

                watcher.EnableRaisingEvents = true;
            }
            catch (Exception)
            {
            }
        }

        /// <summary>
        /// Runs on a watcher thread and only raises the flag; the reload itself waits for the next
        /// Verify call.
        /// </summary>
        void LicenseWatcher_Changed(object sender, FileSystemEventArgs e)
        {
            m_LoadSettings = true;
        }
    }
}
