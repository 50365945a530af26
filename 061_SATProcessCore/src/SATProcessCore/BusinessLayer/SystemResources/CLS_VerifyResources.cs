/*
 * Monitors a fixed set of system resources in the background and reports their health through four
 * events. Start launches a long-running loop that keeps starting two guarded passes. One pass
 * starts a retrying check task for each resource; the other snapshots every resource's Success
 * flag, compares the snapshot with the previous one, and posts change, error, success and periodic
 * status events through the SynchronizationContext captured at construction. The ResourceInfo
 * objects are mutable state shared between the two: check tasks write them, and the status pass
 * reads clones of them. Each check is a protected virtual method that signals failure by throwing;
 * debug mode swaps the checks for file-based ones, and a multiplier scales every internal sleep.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.IO;
using System.Linq;
using System.Net;
using System.Threading;
using System.Threading.Tasks;

namespace SATProcessCore.BusinessLayer.SystemResources
{
    public class CLS_VerifyResources
    {
        /// <summary>
        /// Status record for one resource. Success is null until the first check finishes, then
        /// true or false. Verifying marks a check task in flight, so VerifyResource never starts a
        /// second task for the same resource. Attempts defaults to 3 and RetryTimeSeconds to 60
        /// unless a constructor overrides them.
        /// </summary>
        public class ResourceInfo : ICloneable
        {
            private int m_Attempts = 3;
            private int m_RetryTimeSeconds = 60;
            private eResources m_Resource;
            public bool? Success { get; set; }
            public bool Verifying { get; set; }
            public string ErrorMessage { get; set; }
            public eResources Resource { get { return this.m_Resource; } }
            public int RetryTimeSeconds { get { return this.m_RetryTimeSeconds; } }
            public int Attempts { get { return this.m_Attempts; } }

            public ResourceInfo(eResources resource)
            {
                this.m_Resource = resource;
            }

            public ResourceInfo(eResources resource, int retry_time_seconds)
            {
                this.m_Resource = resource;
                this.m_RetryTimeSeconds = retry_time_seconds;
            }

            public ResourceInfo(eResources resource, int attempts, int retry_time_seconds)
            {
                this.m_Resource = resource;
                this.m_Attempts = attempts;
                this.m_RetryTimeSeconds = retry_time_seconds;
            }

            /// <summary>
            /// The status pass uses MemberwiseClone to take a shallow snapshot. Every field is a
            /// value type or a string, so later writes by a check task cannot alter a snapshot that
            /// has already been taken.
            /// </summary>
            public object Clone()
            {
                return this.MemberwiseClone();
            }
        }
        /// <summary>
        /// Holds the parts of a connection string that GetDataBaseConnectionObject parses; that
        /// method also sets IntegratedSecurity from whether a password was found.
        /// </summary>
        protected class DataBaseConnection
        {
            public string Server { get; set; }
            public string Username { get; set; }
            public string Password { get; set; }
            public string DataBase { get; set; }
            public bool IntegratedSecurity { get; set; }

            public DataBaseConnection() { }
        }
        /// <summary>
        /// The descriptions are Spanish display labels. SERVICE (-1) is not added to Resources in
        /// the constructor and has no case in the dispatch switch.
        /// </summary>
        public enum eResources
        {
            [System.ComponentModel.Description("Servicio")] SERVICE = -1,
            [System.ComponentModel.Description("Internet")] INTERNET = 0,
            [System.ComponentModel.Description("Base de datos")] DATABASE = 1,
            [System.ComponentModel.Description("Espacio en disco")] DISKSPACE = 4,
            [System.ComponentModel.Description("Permiso de carpetas")] FOLDER_PERMISSIONS = 5,
            [System.ComponentModel.Description("WS LORVAVEX")] WEB_SERVICES = 6,
            [System.ComponentModel.Description("Uso de memoria RAM")] RAM_USAGE = 7,
            [System.ComponentModel.Description("Uso de CPU")] CPU_USAGE = 8,
            [System.ComponentModel.Description("WS SAT")] WEB_SERVICES_SAT = 9,
            [System.ComponentModel.Description("Portal SAT")] PORTAL_SAT = 10
        }
        public enum eProcessStatus
        {
            STOPPED,
            RUNNING
        }

        /// <summary>
        /// Every event receives a list of ResourceInfo clones, never the live objects. Each is
        /// raised through Context.Post, so handlers run asynchronously to the status pass.
        /// </summary>
        public event EventHandler<List<ResourceInfo>> OnResourcesVerificationStatus;
        public event EventHandler<List<ResourceInfo>> OnResourcesVerificationStatusChange;
        public event EventHandler<List<ResourceInfo>> OnResourcesVerificationSuccess;
        public event EventHandler<List<ResourceInfo>> OnResourcesVerificationError;

        /// <summary>
        /// AsyncOperationManager returns the creating thread's context. On a UI thread, handlers
        /// therefore run on that thread; otherwise they run on the thread pool.
        /// </summary>
        private SynchronizationContext Context;
        private bool DebugModeEnabled = false;

        /// <summary>
        /// Number of seconds between periodic OnResourcesVerificationStatus raises when nothing has
        /// changed; TimersMultiplier does not scale it.
        /// </summary>
        public const int StatusTimerInterval = 3;
        /// <summary>
        /// Scales every delay that goes through Sleep. For example, 0.1 turns the 10 s
        /// resource-pass delay into 1 s and a 300 s retry wait into 30 s; zero or a negative value
        /// removes the waits.
        /// </summary>
        private decimal TimersMultiplier = 1m;
        /// <summary>
        /// Together with VerifyingStatus, this keeps the main loop, which polls every millisecond,
        /// from running more than one resource pass or more than one status pass at a time. Each
        /// flag is cleared only in its task's finally block, after the trailing sleep.
        /// </summary>
        private bool VerifyingResources = false;
        private bool VerifyingStatus = false;
        private eProcessStatus ProcessStatus = eProcessStatus.STOPPED;

        private List<ResourceInfo> Resources = new List<ResourceInfo>();

        /// <summary>
        /// default(DateTime) makes the elapsed time on the first status pass very large, so the
        /// first pass raises OnResourcesVerificationStatus immediately.
        /// </summary>
        private DateTime LastVerificationStatus = default(DateTime);
        /// <summary>
        /// Starts empty, so the first status pass finds no previous entry for any resource and
        /// reports no changes.
        /// </summary>
        private List<ResourceInfo> PreviousResourcesStatus = new List<ResourceInfo>();

        /// <summary>
        /// Registers nine resources, each with the default 3 attempts and its own wait in seconds
        /// between failed attempts; INTERNET, for example, waits 900 s before retrying.
        /// </summary>
        public CLS_VerifyResources()
        {
            Context = AsyncOperationManager.SynchronizationContext;

            this.Resources.Add(new ResourceInfo(eResources.INTERNET, 900));
            this.Resources.Add(new ResourceInfo(eResources.DATABASE, 300));
            this.Resources.Add(new ResourceInfo(eResources.DISKSPACE, 300));
            this.Resources.Add(new ResourceInfo(eResources.FOLDER_PERMISSIONS, 1800));
            this.Resources.Add(new ResourceInfo(eResources.WEB_SERVICES, 1800));
            this.Resources.Add(new ResourceInfo(eResources.RAM_USAGE, 1800));
            this.Resources.Add(new ResourceInfo(eResources.CPU_USAGE, 1800));
            this.Resources.Add(new ResourceInfo(eResources.WEB_SERVICES_SAT, 300));
            this.Resources.Add(new ResourceInfo(eResources.PORTAL_SAT, 300));
        }

        public void Start()
        {
            this.ProcessStatus = eProcessStatus.RUNNING;
            this.Verify();
        }

        /// <summary>
        /// Stop only clears the status. The loop exits at its next iteration, but passes and check
        /// tasks already started run to completion, sleeps and retries included.
        /// </summary>
        public void Stop()
        {
            this.ProcessStatus = eProcessStatus.STOPPED;
        }

        private void Verify()
        {
            // LongRunning asks the scheduler for a dedicated thread because this loop runs until
            // Stop.
            Task.Factory.StartNew(() =>
            {
                while (this.ProcessStatus == eProcessStatus.RUNNING)
                {
                    this.VerifyResources();
                    this.VerifyStatus();
                    // The 1 ms sleep keeps the loop from spinning a core while both guard flags
                    // are set.
                    Thread.Sleep(1);
                }
            }, TaskCreationOptions.LongRunning);
        }

        /// <summary>
        /// A pass only starts each resource's own check task and then returns, so the 10 s sleep in
        /// finally sets the pace rather than the checks themselves. A new round can begin about
        /// every 10 s (scaled), and resources still being checked or waiting to retry are skipped
        /// through their Verifying flag.
        /// </summary>
        private void VerifyResources()
        {
            if (!this.VerifyingResources)
            {
                this.VerifyingResources = true;

                Task.Factory.StartNew(() =>
                {
                    try
                    {
                        foreach (ResourceInfo resource in this.Resources)
                            this.VerifyResource(resource);
                    }
                    catch (Exception e)
                    {
                        // Failures of individual checks never reach this point; they are caught
                        // inside VerifyResource(ResourceInfo).
                        Console.WriteLine(e.Message);
                    }
                    finally
                    {
                        this.Sleep(10000);
                        this.VerifyingResources = false;
                    }
                });
            }
        }

        /// <summary>
        /// Runs at most about once per second (scaled). It takes a snapshot, compares it with the
        /// previous one, raises events, and then stores the snapshot for the next comparison.
        /// </summary>
        private void VerifyStatus()
        {
            if (!this.VerifyingStatus)
            {
                this.VerifyingStatus = true;

                Task.Factory.StartNew(() =>
                {
                    List<ResourceInfo> CurrentResourcesStatus = null;

                    try
                    {
                        // Cloning gives the events and the next comparison fixed values while
                        // check tasks keep writing to the live objects.
                        CurrentResourcesStatus =
                             this.Resources
                                 .Select(iresource => iresource.Clone() as ResourceInfo)
                                 .ToList();

                        List<ResourceInfo> changed_resources = new List<ResourceInfo>();

                        foreach (ResourceInfo icurrent_resource in CurrentResourcesStatus)
                        {
                            // A resource counts as changed when its Success differs from the
                            // previous snapshot, including the first result after null; for
                            // example, null to true is a change.
                            if (
                                this.PreviousResourcesStatus.Exists(ilast_resouce =>
                                    ilast_resouce.Resource == icurrent_resource.Resource
                                                            && ilast_resouce.Success != icurrent_resource.Success)
                               )
                            {
                                changed_resources.Add(icurrent_resource);
                            }
                        }

                        // The error and success events fire only on passes where at least one
                        // resource changed, not on every pass.
                        if (changed_resources.Count > 0)
                        {
                            if (this.OnResourcesVerificationStatusChange != null)
                            {
                                Context.Post((x) =>
                                {
                                    this.OnResourcesVerificationStatusChange(this, changed_resources);
                                },
                                null);
                            }

                            if (CurrentResourcesStatus.Exists(iresource => iresource.Success == false))
                            {
                                // The error event receives every failed resource, not only the
                                // ones that changed on this pass.
                                List<ResourceInfo> all_resources_errors = CurrentResourcesStatus.FindAll(iresource => iresource.Success == false);

                                if (all_resources_errors.Count > 0
                                    && this.OnResourcesVerificationError != null)
                                {
                                    Context.Post((x) =>
                                    {
                                        this.OnResourcesVerificationError(this, all_resources_errors);
                                    },
                                    null);
                                }
                            }
                            else
                            {
                                // Success requires all registered resources to be true. If any
                                // resource is still null because it has never been checked,
                                // neither the error event nor the success event is raised.
                                List<ResourceInfo> all_resources_success = CurrentResourcesStatus.FindAll(iresource => iresource.Success == true);

                                if (all_resources_success.Count == this.Resources.Count
                                    && this.OnResourcesVerificationSuccess != null)
                                {
                                    Context.Post((x) =>
                                    {
                                        this.OnResourcesVerificationSuccess(this, all_resources_success);
                                    },
                                    null);
                                }
                            }
                        }

                        DateTime now = DateTime.Now;
                        // The status event fires when StatusTimerInterval seconds have passed or
                        // immediately after any change. With the unscaled pass interval of about 1
                        // s, it fires roughly every third pass.
                        if ((now - this.LastVerificationStatus).TotalSeconds >= StatusTimerInterval || changed_resources.Count > 0)
                        {
                            this.LastVerificationStatus = now;
                            if (this.OnResourcesVerificationStatus != null)
                            {
                                Context.Post((x) =>
                                {
                                    this.OnResourcesVerificationStatus(this, CurrentResourcesStatus);
                                },
                                null);
                            }
                        }
                    }
                    catch (Exception e)
                    {
                        Console.WriteLine(e.Message);
                    }
                    finally
                    {
                        // Stored in finally so that the next pass compares against this snapshot
                        // even when event posting failed.
                        this.PreviousResourcesStatus = CurrentResourcesStatus;
                        this.Sleep(1000);
                        this.VerifyingStatus = false;
                    }
                });
            }
        }

        /// <summary>
        /// Runs one check with retries on its own task, making up to Attempts tries and waiting
        /// RetryTimeSeconds between failures. With 3 attempts and a 300 s wait, the sequence is:
        /// fail, wait 300 s, fail, wait 300 s, fail, and only then is Success set to false with the
        /// last error message. Success keeps its earlier value during the retries, so a resource
        /// that was true stays true until every attempt has failed.
        /// </summary>
        private void VerifyResource(ResourceInfo resource)
        {
            if (!resource.Verifying)
            {
                resource.Verifying = true;

                Task.Run(() =>
                {
                    try
                    {
                        int attempts = resource.Attempts;
                        while (attempts > 0)
                        {
                            try
                            {
                                this.VerifyResource(resource.Resource);

                                resource.ErrorMessage = string.Empty;
                                // A successful attempt clears any earlier error message and ends
                                // the retry loop at once.
                                resource.Success = true;

                                break;
                            }
                            catch (Exception e)
                            {
                                attempts--;
                                if (attempts > 0)
                                    this.Sleep(resource.RetryTimeSeconds * 1000);
                                else
                                {
                                    resource.ErrorMessage = e.Message;
                                    resource.Success = false;
                                }
                            }

                            Thread.Sleep(1);
                        }
                    }
                    finally
                    {
                        resource.Verifying = false;
                    }
                });
            }
        }

        /// <summary>
        /// Dispatches on the resource kind. In debug mode, DebugMode replaces the real check and is
        /// given the enum name. A value with no case, such as SERVICE, passes because nothing
        /// throws.
        /// </summary>
        private void VerifyResource(eResources resource)
        {
            if (this.DebugModeEnabled)
                this.DebugMode(resource.ToString());
            else
                switch (resource)
                {
                    case eResources.INTERNET: this.VerifyInternet(); break;
                    case eResources.DATABASE: this.VerifyDataBase(); break;
                    case eResources.DISKSPACE: this.VerifyDiskSpace(); break;
                    case eResources.FOLDER_PERMISSIONS: this.VerifyFolderPermissions(); break;
                    case eResources.WEB_SERVICES: this.VerifyWebServicesLorvavex(); break;
                    case eResources.RAM_USAGE: this.VerifyRamUsage(); break;
                    case eResources.CPU_USAGE: this.VerifyCpuUsage(); break;
                    case eResources.WEB_SERVICES_SAT: this.VerifyWebServicesSat(); break;
                    case eResources.PORTAL_SAT: this.VerifyPortalSAT(); break;
                }
        }

        /// <summary>
        /// Passes when a GET to the fixed monitoring URL returns a response. GetResponse throws on
        /// network errors and on non-success HTTP statuses, and that message is wrapped. The
        /// response is closed in finally so its connection is released.
        /// </summary>
        protected virtual void VerifyInternet()
        {
            string url = "https://monitor-service.example/monitorservice.svc";

            WebResponse response = null;

            try
            {
                response = ((HttpWebRequest)WebRequest.Create(new Uri(url)))?.GetResponse();
            }
            catch (Exception e)
            {
                throw new Exception("No se pudo evaluar la conexión: " + e.Message);
            }
            finally
            {
                if (response != null)
                    response.Close();
            }
        }
        protected virtual void VerifyDataBase()
        {
            throw new NotImplementedException("Verificar base de datos");
        }
        /// <summary>
        /// Finds the drive that holds the application base directory by matching root directory
        /// names. It fails when TotalFreeSpace is 100 MB or less; for example, 104,857,600 bytes is
        /// exactly 100 MB and fails. If no drive matches, the check passes.
        /// </summary>
        protected virtual void VerifyDiskSpace()
        {
            DirectoryInfo current_directory = new DirectoryInfo(AppDomain.CurrentDomain.BaseDirectory);
            DriveInfo current_drive = DriveInfo.GetDrives().ToList().Find(drive => drive.RootDirectory.Name == current_directory.Root.Name);

            if (current_drive != null
                && (current_drive.TotalFreeSpace / 1024.0 / 1024.0) <= 100)
                throw new Exception("Sin espacio en disco suficiente.");
        }
        /// <summary>
        /// Proves write and delete rights in the base directory: it deletes any leftover probe
        /// file, creates and closes an empty one, then deletes it. Any failure is replaced by a
        /// single generic message.
        /// </summary>
        protected virtual void VerifyFolderPermissions()
        {
            try
            {
                FileInfo random_file = new FileInfo(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "0db38839c7"));

                if (random_file.Exists)
                    random_file.Delete();

                random_file.Create().Close();
                random_file.Delete();
            }
            catch
            {
                throw new Exception("No es posible escribir archivos en la ubicación actual.");
            }
        }
        /// <summary>
        /// Asks MonitoringWebServices for the status of each listed name, and the first failing
        /// name ends the check. A status of 0 is reported as blocked and anything outside 200–299
        /// as unavailable; for example, 503 fails and 204 passes.
        /// </summary>
        protected virtual void VerifyWebServicesLorvavex()
        {
            try
            {
                string[] ws_names = new[] 
                { 
                    @"URL_WS_CONSOFT",
                    @"URL_WS_AUDITANET"
                };
                SATProcessCore.BusinessLayer.Monitoring.WebServices.MonitoringWebServices verify_ws_service = new SATProcessCore.BusinessLayer.Monitoring.WebServices.MonitoringWebServices();

                foreach (string iws_name in ws_names)
                {
                    int status = verify_ws_service.VerifyServiceStatus(iws_name);

                    if (status == 0)
                        throw new Exception($"El servicio web: {iws_name}, está bloqueado");

                    if (status < 200 || status >= 300)
                        throw new Exception($"El servicio web: {iws_name}, no está disponible");

                }
            }
            catch
            {
                throw;
            }
        }
        /// <summary>
        /// Works the same way as VerifyInternet: any response passes, and an error or non-success
        /// status throws with the wrapped message.
        /// </summary>
        protected virtual void VerifyWebServicesSat()
        {
            string url = "https://cfdidescargamasivasolicitud.clouda.sat.gob.mx/SolicitaDescargaService.svc";

            WebResponse response = null;

            try
            {
                response = ((HttpWebRequest)WebRequest.Create(new Uri(url)))?.GetResponse();
            }
            catch (Exception e)
            {
                throw new Exception("No se pudo evaluar la conexión: " + e.Message);
            }
            finally
            {
                if (response != null)
                    response.Close();
            }
        }
        /// <summary>
        /// Works the same way as VerifyInternet, against a different URL.
        /// </summary>
        protected virtual void VerifyPortalSAT()
        {
            string url = "https://www.sat.gob.mx/";

            WebResponse response = null;

            try
            {
                response = ((HttpWebRequest)WebRequest.Create(new Uri(url)))?.GetResponse();
            }
            catch (Exception e)
            {
                throw new Exception("No se pudo evaluar la conexión: " + e.Message);
            }
            finally
            {
                if (response != null)
                    response.Close();
            }
        }
        /// <summary>
        /// WMI reports FreePhysicalMemory and FreeVirtualMemory in kilobytes, so dividing by 1024
        /// gives MB. The check fails only when both values are low: physical memory at most 100 MB
        /// and virtual memory under 100 MB.
        /// </summary>
        protected virtual void VerifyRamUsage()
        {
            using (System.Management.ManagementObjectSearcher searcher = new System.Management.ManagementObjectSearcher(
                "SELECT * FROM Win32_OperatingSystem"))
            using (System.Management.ManagementObjectCollection results = searcher.Get())
            foreach (System.Management.ManagementObject result in results)
            {
                double ram_free = Convert.ToDouble(result["FreePhysicalMemory"]) / 1024.0;
                double ram_virtual_free = Convert.ToDouble(result["FreeVirtualMemory"]) / 1024.0;

                if (ram_free <= 100 && ram_virtual_free < 100)
                    throw new InsufficientMemoryException();
            }
        }
        protected virtual void VerifyCpuUsage()
        {
            throw new NotImplementedException("Verificar uso de CPU");
        }

        /// <summary>
        /// For example, 10,000 ms × 0.5 gives 5,000 ms. Math.Max turns negative products into zero,
        /// because Thread.Sleep treats -1 as an infinite wait and rejects other negative values.
        /// </summary>
        private void Sleep(int millisecondsTimeout)
        {
            Thread.Sleep(Math.Max(0, (int)((decimal)millisecondsTimeout * this.TimersMultiplier)));
        }

        /// <summary>
        /// Simulates a check with files in RESOURCES_DEBUGGER under the base directory. When no
        /// NAME*.test file exists, an empty NAME_1.test is created and the check passes. The check
        /// keeps passing while that name exists, compared case-insensitively. If matching files
        /// exist but none is named NAME_1.test, the check fails; for example, after INTERNET_1.test
        /// is renamed to INTERNET_0.test. Deleting all matching files makes the check recreate the
        /// file and pass again.
        /// </summary>
        private void DebugMode(string resource_name)
        {
            this.Sleep(500);

            string file_name = $"{resource_name}_1.test";
            string debug_resources_directory = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "RESOURCES_DEBUGGER");

            if (!Directory.Exists(debug_resources_directory))
                Directory.CreateDirectory(debug_resources_directory);

            string[] existing_files = Directory.GetFiles(debug_resources_directory, $"{resource_name}*.test");
            if (existing_files.Length == 0)
            {
                string new_file = Path.Combine(debug_resources_directory, debug_resources_directory, file_name);
                File.AppendAllText(new_file, "");

                existing_files = new[] { new_file };
            }

            bool file_found = false;
            foreach (string exiting_file in existing_files)
                if (Path.GetFileName(exiting_file).ToUpper().Trim() == file_name.ToUpper())
                    file_found = true;

            if (!file_found)
                throw new Exception("El recurso no está disponible");
        }

        /// <summary>
        /// Uses Windows authentication when the password is blank and a SQL login otherwise. A
        /// false result from the helper becomes an exception that names the database.
        /// </summary>
        protected void VerifyDataBaseConnection(string server, string username, string password, string database)
        {
            bool connected = false;
            if (string.IsNullOrWhiteSpace(password))
                connected = LORVAVEX.EVRERA.DataAccess.SqlHelper.VerifyDatabaseConnectionWithWindowsAuth(server, database);
            else
                connected = LORVAVEX.EVRERA.DataAccess.SqlHelper.VerifyDatabaseConnection(server, username, password, database);

            if (!connected)
                throw new Exception("Failed To Connect To The Database: " + database);
        }

        /// <summary>
        /// Parses the string only to choose the authentication mode and to get the database name
        /// for the error message. When a password is present, the whole original string goes to the
        /// helper.
        /// </summary>
        protected void VerifyDataBaseConnection(string connection_string)
        {
            bool connected = false;

            if (string.IsNullOrWhiteSpace(connection_string))
                throw new Exception("Failed To Verify Database: Connection String Not Received");

            DataBaseConnection connection = this.GetDataBaseConnectionObject(connection_string);

            if (string.IsNullOrWhiteSpace(connection.Password))
                connected = LORVAVEX.EVRERA.DataAccess.SqlHelper.VerifyDatabaseConnectionWithWindowsAuth(connection.Server, connection.DataBase);
            else
                connected = LORVAVEX.EVRERA.DataAccess.SqlHelper.VerifyDatabaseConnection(connection_string);

            if (!connected)
                throw new Exception("Failed To Connect To The Database: " + connection.DataBase);
        }

        /// <summary>
        /// Gets the database id and a file id from sys.master_files, then reads the stats of the
        /// volume that holds that file. When the database has several files, the variable
        /// assignment keeps one row's values. The check fails when available space is at or below
        /// the megabyte threshold. The drive name is the first character of the mount point, so
        /// 'C:\' gives 'C'. Doubling quotes in the name keeps the SQL literal intact.
        /// </summary>
        protected void VerifySizeOfDatabaseDriveUnit(string ConnectionString, double CriticSizeInMegabytes)
        {
            if (string.IsNullOrWhiteSpace(ConnectionString))
                throw new Exception("Failed To Verify Database: Connection String Not Received");

            DataBaseConnection connection = this.GetDataBaseConnectionObject(ConnectionString);

            System.Text.StringBuilder builder = new System.Text.StringBuilder();
            builder.AppendLine("DECLARE @DATABASE_ID INT");
            builder.AppendLine("DECLARE @FILE_ID INT");
            builder.AppendLine("");
            builder.AppendLine("SELECT");
            builder.AppendLine("   @DATABASE_ID = D.DATABASE_ID,");
            builder.AppendLine("   @FILE_ID = MF.FILE_ID");
            builder.AppendLine("FROM SYS.MASTER_FILES MF");
            builder.AppendLine("INNER JOIN SYS.DATABASES D");
            builder.AppendLine("ON MF.DATABASE_ID = D.DATABASE_ID ");
            builder.AppendLine("WHERE D.NAME = '" + connection.DataBase?.Replace("'", "''") + "'");
            builder.AppendLine("SELECT * FROM SYS.DM_OS_VOLUME_STATS(@DATABASE_ID, @FILE_ID)");

            System.Data.DataTable dt = LORVAVEX.EVRERA.DataAccess.SqlHelper.ExecuteDatatable(builder.ToString(), ConnectionString);

            Int64 available_bytes = Convert.ToInt64(dt.Rows[0]["available_bytes"]);
            string drive_name = Convert.ToString(dt.Rows[0]["volume_mount_point"]).Substring(0, 1);

            if (Convert.ToDouble(available_bytes) / 1024.0 / 1024.0 <= CriticSizeInMegabytes)
                throw new Exception("No Space Available On Drive: " + drive_name + " => " + this.GetBytesSizeAsString(available_bytes) + " For Database " + connection.DataBase);
        }

        /// <summary>
        /// Checks only Express editions and returns without checking when the edition is blank.
        /// sys.database_files reports size in 8 KB pages, so size × 8 / 1024 / 1024 gives GB, and ×
        /// 100 / 10 expresses that as a percent of 10 GB. For example, 655,360 pages is 5 GB, which
        /// is 50%. The file checked is the one whose logical name equals the database name.
        /// </summary>
        protected void VerifySizeOfPrimaryDatabaseFile(string ConnectionString, double CriticPercent)
        {
            if (string.IsNullOrWhiteSpace(ConnectionString))
                throw new Exception("Failed To Verify Database: Connection String Not Received");

            DataBaseConnection connection = this.GetDataBaseConnectionObject(ConnectionString);

            object server_edition = LORVAVEX.EVRERA.DataAccess.SqlHelper.ExecuteScalar("SELECT SERVERPROPERTY ('edition')", ConnectionString);

            if (string.IsNullOrWhiteSpace(server_edition?.ToString()))
                return;

            if (server_edition.ToString().ToUpper().Contains("EXPRESS"))
            {
                System.Data.DataTable dt =
                    LORVAVEX.EVRERA.DataAccess.SqlHelper.ExecuteDatatable(
                        "SELECT * FROM SYS.DATABASE_FILES WHERE NAME = '" + connection.DataBase?.Replace("'", "''") + "'", ConnectionString);

                Int64 file_size = Convert.ToInt64(dt.Rows[0]["size"]);

                if ((Convert.ToDouble(file_size) * 8.0 / 1024.0 / 1024.0) * 100.0 / 10.0 >= CriticPercent)
                    throw new Exception("SQL Primary File (SQL Server Express Edition), File Size: " + this.GetBytesSizeAsString(file_size * 8L * 1024L) + " For Database " + connection.DataBase);
            }
        }

        /// <summary>
        /// Reads sys.dm_db_log_space_usage for the database that the connection string opens, and
        /// fails when the used percent reaches percent_alert. Convert.ToInt64 rounds the percent to
        /// the nearest whole number, so 79.6 becomes 80 and meets an alert of 80. The message
        /// reports free log space as total bytes minus used bytes.
        /// </summary>
        protected void VerifyDataBaseTransactionLog(string connection_string, float percent_alert)
        {
            if (string.IsNullOrWhiteSpace(connection_string))
                throw new Exception("Failed To Verify Database: Connection String Not Received");

            System.Data.DataTable dt = LORVAVEX.EVRERA.DataAccess.SqlHelper.ExecuteDatatable(
                "select * FROM sys. Dm_db_log_space_usage", connection_string);

            Int64 total_log_size_in_bytes = Convert.ToInt64(dt.Rows[0]["total_log_size_in_bytes"]);
            Int64 used_log_space_in_bytes = Convert.ToInt64(dt.Rows[0]["used_log_space_in_bytes"]);
            Int64 used_log_space_in_percent = Convert.ToInt64(dt.Rows[0]["used_log_space_in_percent"]);
            Int64 available_log_space_in_bytes = total_log_size_in_bytes - used_log_space_in_bytes;

            if (used_log_space_in_percent >= percent_alert)
                throw new Exception("SQL Transaction Log, Available Space: " + this.GetBytesSizeAsString(available_log_space_in_bytes) + " For Database " + this.GetDataBaseConnectionObject(connection_string).DataBase);
        }

        /// <summary>
        /// Read on every check, so it takes effect for the next check even while the monitor is
        /// running.
        /// </summary>
        public void SetAsDebugMode(bool enable_debug_mode)
        {
            this.DebugModeEnabled = enable_debug_mode;
        }

        /// <summary>
        /// Read on every Sleep, so a change also applies to waits that start after the call.
        /// </summary>
        public void SetTimersMultiplier(decimal multiplier)
        {
            this.TimersMultiplier = multiplier;
        }

        /// <summary>
        /// Steps down through units by 1024 and returns the first unit whose value is at least 1.
        /// bytes / 1024 is integer division, so 1,536 bytes yields '1 kilobytes'. Later steps use
        /// floating point: 1,572,864 bytes becomes 1536 KB and then '1.5 megabytes'. Terabytes are
        /// not rounded.
        /// </summary>
        private string GetBytesSizeAsString(Int64 bytes)
        {
            double kilobytes = bytes / 1024;

            if (kilobytes < 1)
                return bytes.ToString() + " bytes";

            double megabytes = kilobytes / 1024;

            if (megabytes < 1)
                return Math.Round(kilobytes, 2).ToString() + " kilobytes";

            double gigabytes = megabytes / 1024;

            if (gigabytes < 1)
                return Math.Round(megabytes, 2).ToString() + " megabytes";

            double terabytes = gigabytes / 1024;

            if (terabytes < 1)
                return Math.Round(gigabytes, 2).ToString() + " gigabytes";

            return terabytes.ToString() + " tb";
        }

        /// <summary>
        /// Splits on ';' and then splits each pair on '='. Keys are trimmed and compared
        /// case-insensitively; values are trimmed. Only the text between the first and second '='
        /// is kept, so 'Password=a=b' gives 'a'. Keys not listed, such as 'User ID' or 'Integrated
        /// Security', are ignored. Blank input returns null.
        /// </summary>
        protected DataBaseConnection GetDataBaseConnectionObject(string connection_string)
        {
            if (!string.IsNullOrWhiteSpace(connection_string))
            {
                string[] items = connection_string.Split(new[] { ";" }, StringSplitOptions.RemoveEmptyEntries);

                DataBaseConnection conn = new DataBaseConnection();

                foreach (var conn_string_item in items)
                {
                    string[] item = conn_string_item.Split('=');
                    if (item.Length > 1)
                    {
                        string key = item[0].ToLower().Trim();
                        string value = item[1].Trim();

                        switch (key)
                        {
                            case "server":
                            case "data source":
                                conn.Server = value;
                                break;

                            case "uid":
                            case "username":
                                conn.Username = value;
                                break;

                            case "pwd":
                            case "password":
                                conn.Password = value;
                                break;

                            case "database":
                            case "initial catalog":
                                conn.DataBase = value;
                                break;
                        }
                    }
                }

                // True whenever no password was read, whether or not the string requested
                // integrated security.
                conn.IntegratedSecurity = string.IsNullOrWhiteSpace(conn.Password);

                return conn;
            }

            return null;
        }
    }
}
