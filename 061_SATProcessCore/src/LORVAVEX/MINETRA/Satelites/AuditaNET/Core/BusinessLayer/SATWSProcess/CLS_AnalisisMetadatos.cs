/*
 * Downloads invoice metadata for one company and date range through the tax authority's bulk web
 * service. It turns the package's text files into DataTable rows, stores per-day invoice counts
 * and reports its latest step to a monitoring client. StartProcess drives the whole path: it loads
 * the company, sends the request, polls verification and downloads the first package. It then
 * renames the zip and, when asked, unzips it into TablaTemporal and saves the counts through
 * SaveAnalysis. The web-service steps rebuild their requester from the project found with the
 * constructor's connection string, while company data and saved counts use the public
 * ConnectionString property. VerificacionCancelados is a separate entry point that reads an
 * already downloaded zip and records its rows in a cancellation log.
 */
using System;
using System.Collections.Generic;
using System.Data;
using System.Linq;

using System.IO;
using System.Text.RegularExpressions;
using LORVAVEX.EVRERA.BusinessLayer;

using ConnectorSATCore.EntityObjects.Enumeradores;
using SATProcessCore.BusinessLayer.SATWSProcess;
using SATProcessCore.BusinessLayer;
using SATProcessCore.DataLayer;
using SATProcessCore.DataLayer.SATProcess;
using SATProcessCore.Global;

using SATProcessCore.EntityObjects.SATWSProcess;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.SATWSProcess;
using ConnectorSATCore.EntityObjects.Interfaces;
using ConnectorSATCore.BusinessLayer;
using ConnectorSATCore.Requester;
using SATProcessCore.EntityObjects.Permissions;
using SATProcessCore.EntityObjects.Enums;
using Ionic.Zip;
using System.Xml.Serialization;
using ImportCFDI;

namespace LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer.SATWSProcess 
{
    /// <summary>
    /// Runs one bulk metadata request to the tax authority's web service for the company and date
    /// range in the properties, downloads the package, counts invoices per day and reports progress
    /// through a monitoring client. Rows read by FileToTable and FileToTable2 pile up in
    /// TablaTemporal across calls on the same instance; SaveAnalysis empties it first.
    /// </summary>
    public class CLS_AnalisisMetadatos
    {
        /// <summary>
        /// Monitoring client. It stays null until ServerZeroConnect creates it, and
        /// ServerZeroDisconnect checks for that.
        /// </summary>
        private CLS_ServerZeroClient SZCliente = null;
        /// <summary>
        /// Text returned as the description of a PING reply. Log sets it only for messages logged
        /// with IsRetro true, and only when log files are enabled. With logging off, a ping answers
        /// with null.
        /// </summary>
        private string MessageToServerZero;
        /// <summary>
        /// Connection string used to look up the project and certificate for every web-service
        /// call. It is set once in the constructor and is separate from the ConnectionString
        /// property; the code never copies one into the other.
        /// </summary>
        private string _ConnectionString;

        /// <summary>
        /// Base folder for both the log folder and the download folder built in
        /// ExecDescargarSolicitud.
        /// </summary>
        public string ExecutionPath { get; set; }

        public DateTime InitialDate { get; set; }
        public DateTime FinalDate { get; set; }
        /// <summary>
        /// Chooses emitted or received invoices. It decides which RFC field of the request carries
        /// the company RFC, the E or R suffix of the renamed zip, and the filter SaveAnalysis
        /// counts with.
        /// </summary>
        public CLS_SatCfdiDiarioInfo.Tipo Tipo { get; set; }
        /// <summary>
        /// Used for company data in StartProcess and SaveAnalysis. A blank value here does not fall
        /// back to _ConnectionString.
        /// </summary>
        public string ConnectionString { get; set; }
        /// <summary>
        /// Optional extra folder level under the log folder. It is trimmed before use.
        /// </summary>
        public string LogSubdir { get; set; }

        /// <summary>
        /// Answers each request from the monitoring client with a response carrying the request's
        /// Id. Only PING fills the reply, setting OK and the last progress message. Any other
        /// request type is still answered, with the response as its constructor left it. Errors are
        /// logged with IsRetro false so they do not replace the progress message.
        /// </summary>
        private void SZCliente_OnResquest(CLS_ServerZeroClient sender, CLS_ServerZeroClient.Request e)
        {
            try
            {
                CLS_ServerZeroClient.Response response = new CLS_ServerZeroClient.Response(e.Id);

                switch (e.ResquestType)
                {
                    case CLS_ServerZeroClient.eRequestType.PING:
                        response.OK = true;
                        response.Description = MessageToServerZero;
                        break;
                }

                sender.SendResponse(response);
            }
            catch(Exception ex)
            {
                Log("SZCliente_OnResquest: " + ex.Message, false);
            }
        }
        /// <summary>
        /// A blank or whitespace argument makes the instance use the system connection string from
        /// global configuration for project lookups.
        /// </summary>
        public CLS_AnalisisMetadatos(string ConnectionString = "")
        {
            if (!string.IsNullOrWhiteSpace(ConnectionString))
            {
                _ConnectionString = ConnectionString;
            }
            else
            {
                _ConnectionString = PROCNASA.GLOBAL.CONFIG.SystemConnectionString;
            }
        }
        public void ServerZeroConnect(string Id)
        {
            try
            {
                // A blank Id falls back to one fixed default id, so separate instances started
                // without an id register under the same id.
                CLS_ServerZeroClient.Client_Info client_Info = new CLS_ServerZeroClient.Client_Info()
                {
                    Name = "Aálisis de metadatos",
                    Description = "Proceso para descargar metadatos de facturas.",
                    Module = "AuditaNet",
                    Id = string.IsNullOrWhiteSpace(Id) ? "b9f2ea22-3cac-44ec-915d-421b6c28981c" : Id,
                    Monitorable = false
                };
                SZCliente = new CLS_ServerZeroClient(client_Info);
                // The handler is attached before Connect so that requests arriving as soon as the
                // connection opens are already answered.
                SZCliente.OnResquest += new CLS_ServerZeroClient.ServerZeroRequestHandler(SZCliente_OnResquest);
                // Host and port come from the application settings. A failure here is only logged,
                // so the analysis can still run without a monitor.
                SZCliente.Connect(SATProcessCore.Properties.Settings.Default.ServerZeroHostName, SATProcessCore.Properties.Settings.Default.ServerZeroPort, 1000);
            }
            catch(Exception ex)
            {
                Log("ServerZeroConnect: " + ex.Message, false);
            }            
        }
        /// <summary>
        /// Does nothing when ServerZeroConnect never created a client. Any error from Disconnect is
        /// swallowed, so shutdown code can call this unconditionally.
        /// </summary>
        public void ServerZeroDisconnect()
        {
            try
            {
                if(SZCliente != null)
                {
                    SZCliente.Disconnect();
                }
            }
            catch
            {
                
            }
        }

        /// <summary>
        /// Shared result table. It starts with no columns: the first FileToTable or FileToTable2
        /// call adds them, and rows stay until SaveAnalysis clears them.
        /// </summary>
        public DataTable TablaTemporal = new DataTable();
        public void StartProcess()
        {
            // Moves FinalDate to the last second of its day, so a date at 00:00:00 becomes
            // 23:59:59 and the whole day is covered. The property itself changes, so a second call
            // on the same instance pushes it one more day forward.
            FinalDate = FinalDate.AddDays(1).AddSeconds(-1);

            // Requests every invoice state and imports the downloaded metadata. The returned zip
            // path is discarded.
            StartProcess(Estado_Comprobante.Todos, true);
        }
        /// <summary>
        /// Returns the path of the renamed zip, or null when the download step returns none. Every
        /// failure is logged and rethrown as a new exception that keeps only the message. Callers
        /// therefore see text prefixed by the failing step, e.g. "ExecEnviarSolicitud: ...".
        /// </summary>
        public string StartProcess(Estado_Comprobante estadoComprobante, bool ImportMetadata)
        {
            try
            {
                // IsRetro false keeps banner lines out of the monitor's progress message.
                Log("===|INICIA ANÁLISIS DE METADATOS|===========================================================================================================",false);
                Log("Cargando datos de la empresa...");

                LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.DefaultBooks.CLS_CompaniaBAL companiaBAL = new CoreFoundation.eBook.BusinessLayer.DefaultBooks.CLS_CompaniaBAL();
                companiaBAL.ConnectionString = ConnectionString;

                // Company data is read with the ConnectionString property, not with the connection
                // string given to the constructor.
                LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.DefaultBooks.CLS_CompaniaInfo CompaniaInfo = companiaBAL.GetCompaniaInfo();

                // The RFC is required because it is the requester and, depending on Tipo, also the
                // issuer or receiver of the request.
                if (CompaniaInfo == null || CompaniaInfo.Id <= 0 || string.IsNullOrWhiteSpace(CompaniaInfo.Rfc))
                {
                    throw new Exception("No se cargó correctamente los datos de la empresa.");
                }

                // Only one of RFCEmisor and RFCReceptor gets the company RFC, picked by Tipo. Any
                // other Tipo leaves both empty.
                CLS_SolicitudInfo solicitudSATInfo = new CLS_SolicitudInfo()
                {
                    FechaSolicitud = DateTime.Now,
                    FechaInicial = InitialDate,
                    FechaFinal = FinalDate,
                    RFCSolicitante = CompaniaInfo.Rfc,
                    RFCEmisor = Tipo == CLS_SatCfdiDiarioInfo.Tipo.Emitidos ? CompaniaInfo.Rfc : "",
                    RFCReceptor = Tipo == CLS_SatCfdiDiarioInfo.Tipo.Recibidos ? CompaniaInfo.Rfc : "",
                };

                Log(string.Format("Solicitud: {{FechaInicial: {0}, FechaFinal: {1}, RFCSolicitante: {2}, TipoComprobante: {3}}}", solicitudSATInfo.FechaInicial.ToString("yyyy-MM-dd HH:mm:ss"), solicitudSATInfo.FechaFinal.ToString("yyyy-MM-dd HH:mm:ss"), solicitudSATInfo.RFCSolicitante, Tipo.ToString()));

                ExecEnviarSolicitud(solicitudSATInfo, estadoComprobante);

                // After sending, the request object must carry status code 5000. Any other code
                // stops the run before verification.
                if (solicitudSATInfo.CodEstatus != "5000")
                {
                    throw new Exception("Solicitud no aceptada.");
                }

                // ExecVerificarSolicitud already retries on its own for up to 32 counted attempts.
                // The loop below adds at most three more calls, each after a one-second pause.
                CLS_VerificacionInfo verificacionSATInfo = ExecVerificarSolicitud(solicitudSATInfo);

                int intentos = 0;
                int maxverifications = 3;
                // Trace: intentos goes 0, 1, 2, 3 as the three extra calls are made. On the next
                // pass the loop sleeps once more and breaks, so at most four verification calls
                // come from here.
                while (verificacionSATInfo.EstatusAuditaNET != SolicitudSAT.Status.Terminada)
                { 
                    System.Threading.Thread.Sleep(1000);                

                    if(intentos >= maxverifications)
                    {                        
                        break;
                    }

                   verificacionSATInfo = ExecVerificarSolicitud(solicitudSATInfo);
                   intentos++;
                }

                string pathZip = null;

                // The download runs only when the request object reads Terminada; the status of
                // the last verification object is not checked here. Stop codes handled in
                // ExecVerificarSolicitud mark the request Detenido and end in the exception below.
                if (solicitudSATInfo.EstatusAuditaNET == SolicitudSAT.Status.Terminada)
                {
                    pathZip = ExecDescargarSolicitud(solicitudSATInfo, verificacionSATInfo, ImportMetadata);
                }
                else
                {
                    throw new Exception("Se terminó el proceso de validación sin un estatus válido para la descarga o fue rechazada.");
                }

                Log("Proceso finalizado correctamente");

                return pathZip;
            }
            catch (Exception ex)
            {
                Log("Ocurrió el siguiente conflicto: " + ex.Message);
                throw new Exception(ex.Message);
            }
            finally
            {                
                // Written in finally so that the closing banner appears after both success and
                // failure.
                Log("===|FINALIZA ANÁLISIS DE METADATOS|=========================================================================================================" + Environment.NewLine, false);
            }
        }
        /// <summary>
        /// Column order matters: FileToTable writes by position, putting the line number in column
        /// 0 and each field at its ColumnName value plus one. Calling this when the columns already
        /// exist would throw a duplicate-column error, so callers check Columns.Count first.
        /// </summary>
        private void CargarEstructuraTabla()
        {
            TablaTemporal.Columns.Add("NUM_DOC", typeof(int));
            TablaTemporal.Columns.Add("UUID", typeof(string));
            TablaTemporal.Columns.Add("RFCEmisor", typeof(string));
            TablaTemporal.Columns.Add("NombreEmisor", typeof(string));
            TablaTemporal.Columns.Add("RfcReceptor", typeof(string));
            TablaTemporal.Columns.Add("NombreReceptor", typeof(string));
            TablaTemporal.Columns.Add("RfcPac", typeof(string));
            TablaTemporal.Columns.Add("FechaEmision", typeof(DateTime));
            TablaTemporal.Columns.Add("FechaCertificacionSat", typeof(DateTime));
            TablaTemporal.Columns.Add("Monto", typeof(double));
            TablaTemporal.Columns.Add("EfectoComprobante", typeof(string));
            TablaTemporal.Columns.Add("Estatus", typeof(string));
            TablaTemporal.Columns.Add("FechaCancelacion", typeof(DateTime));
        }
        /// <summary>
        /// Reads one metadata file with metadatos.CfdiMetadataReader and appends one row per record
        /// to TablaTemporal, returning that same shared table. Rows from earlier calls stay in the
        /// table, and NUM_DOC is left empty here.
        /// </summary>
        public DataTable FileToTable2(string path)
        {
            try
            {
                if(TablaTemporal.Columns.Count < 1)
                {
                    CargarEstructuraTabla();
                }

                metadatos.CfdiMetadataReader reader = new  metadatos.CfdiMetadataReader();
                List<metadatos.CfdiMetadataReader.MetadataInfo> odata = reader.ReadMetadata(new FileInfo(path));

                DataRow drNew;
                foreach (metadatos.CfdiMetadataReader.MetadataInfo row in odata)
                {
                    drNew = TablaTemporal.NewRow();
                    // Each field goes through ToString, and blank values are stored as an empty
                    // string. The DataTable converts the text to the column's type for the date
                    // and number columns.
                    drNew["UUID"] = string.IsNullOrWhiteSpace(row.Uuid.ToString()) ? "" : row.Uuid.ToString();
                    drNew["RFCEmisor"] = string.IsNullOrWhiteSpace(row.RfcEmisor.ToString()) ? "" : row.RfcEmisor.ToString();
                    drNew["NombreEmisor"] = string.IsNullOrWhiteSpace(row.NombreEmisor.ToString()) ? "" : row.NombreEmisor.ToString();                    
                    drNew["RfcReceptor"] = string.IsNullOrWhiteSpace(row.RfcReceptor.ToString()) ? "" : row.RfcReceptor.ToString();
                    drNew["NombreReceptor"] = string.IsNullOrWhiteSpace(row.NombreReceptor.ToString()) ? "" : row.NombreReceptor.ToString();
                    drNew["RfcPac"] = string.IsNullOrWhiteSpace(row.RfcPac.ToString()) ? "" : row.RfcPac.ToString();
                    drNew["FechaEmision"] = string.IsNullOrWhiteSpace(row.FechaEmision.ToString()) ? "" : row.FechaEmision.ToString();
                    drNew["FechaCertificacionSat"] = string.IsNullOrWhiteSpace(row.FechaCertificacionSat.ToString()) ? "" : row.FechaCertificacionSat.ToString();
                    drNew["Monto"] = string.IsNullOrWhiteSpace(row.Monto.ToString()) ? "" : row.Monto.ToString();
                    drNew["EfectoComprobante"] = string.IsNullOrWhiteSpace(row.EfectoComprobante.ToString()) ? "" : row.EfectoComprobante.ToString();
                    drNew["Estatus"] = string.IsNullOrWhiteSpace(row.Estatus.ToString()) ? "" : row.Estatus.ToString();
                    drNew["FechaCancelacion"] = string.IsNullOrWhiteSpace(row.FechaCancelacion.ToString()) ? "" : row.FechaCancelacion.ToString();
                    TablaTemporal.Rows.Add(drNew);
                }
                
                return TablaTemporal;
            }
            catch (Exception)
            {
                throw;
            }
        }
        /// <summary>
        /// Parses a '~'-separated metadata text file into TablaTemporal, skipping its first line,
        /// and returns the shared table. Any failure is rethrown with the prefix "FileToTable: ".
        /// </summary>
        public DataTable FileToTable(string path)
        {
            try
            {
                if (TablaTemporal.Columns.Count < 1)
                {
                    CargarEstructuraTabla();
                }

                // Character 10 is the line feed.
                char removecaracter = Convert.ToChar(10);
                string currentFileContent = File.ReadAllText(path);
                // Removes line feeds that do not follow a carriage return. A file with LF endings
                // only is first given CRLF endings. Then the remaining line feeds become spaces.
                // ReadAllLines below still splits on the carriage returns that are left, so
                // records stay one per line.
                string newFileContent = currentFileContent.Contains("\r\n") ? Regex.Replace(currentFileContent, @"(?<!\r)\n", "") : currentFileContent.Replace("\n", "\r\n");
                string newtext = newFileContent.Replace(removecaracter.ToString(), " ");

                // The cleaned text replaces the original file, so the file on disk keeps the
                // changed line endings after this call.
                File.WriteAllText(path, newtext);

                DataRow dr;
                string[] files = File.ReadAllLines(path);
                string[] metadatos;
                // Field positions for the rows. The list is mutated while a row is parsed and
                // rebuilt when needRestore asks for it.
                List<MetadataInfo> fieldconfig = MetadataInfo.GetDefaultConfig();
                
                // Starts at 1 so the header line is skipped. The value of i becomes the row's
                // NUM_DOC.
                for (int i = 1; i < files.Length; i++)
                {
                    metadatos = files[i].Split(new char[] { '~' });                    
                    // jumps counts the extra tokens absorbed into a name field, so later fields
                    // are read at c + jumps instead of c. index_ walks the field list and is
                    // matched against FoundIndex.
                    int jumps = 0;
                    int index_ = 0;
                    bool needRestore = false;
                    dr = TablaTemporal.NewRow();

                    dr[0] = i;

                    for (int c = 0; c < metadatos.Length; c++)
                    {
                        // Stops after FechaCancelacion, the twelfth field, even when the line
                        // holds more tokens.
                        if(index_ >= fieldconfig.Count)
                        {
                            break;
                        }

                        // Finds the field expected at position index_. Any shift of FoundIndex is
                        // undone at the end of the same iteration, so this lookup always sees the
                        // default positions 0 to 11.
                        var current = fieldconfig.First(x => x.FoundIndex == index_);

                        switch (current.Campo)
                        {
                            case MetadataInfo.ColumnName.UUID:
                                // A blank token leaves the column as DBNull. Only non-blank text
                                // is stored.
                                if ((metadatos[c + jumps] != null))
                                {
                                    if(!string.IsNullOrWhiteSpace(metadatos[c + jumps]))
                                    {
                                        dr[current.DefaultIndex] = metadatos[c + jumps];
                                    }
                                }
                                index_++;
                                break;

                            case MetadataInfo.ColumnName.RFCEmisor:
                                if ((metadatos[c + jumps] != null))
                                {
                                    if (!string.IsNullOrWhiteSpace(metadatos[c + jumps]))
                                    {
                                        dr[current.DefaultIndex] = metadatos[c + jumps];
                                    }
                                }
                                index_++;
                                break;

                            case MetadataInfo.ColumnName.NombreEmisor:                               
                                if ((metadatos[c + jumps] != null))
                                {
                                    if (!string.IsNullOrWhiteSpace(metadatos[c + jumps]))
                                    {
                                        dr[current.DefaultIndex] = metadatos[c + jumps];
                                    }
                                }
                                index_++;
                                break;

                            // A valid RFC must follow the issuer's name. Tokens that
                            // CLS_RegEx.IsRFCValid2 rejects are therefore treated as more of that
                            // name, split off by a '~' inside it, and appended to NombreEmisor
                            // with a space. Example: with tokens [uuid, rfc1, "ACME", "SA", rfc2,
                            // ...], c is 3 and "SA" is rejected. NombreEmisor becomes "ACME SA",
                            // jumps becomes 1, and rfc2 at index 4 is stored as RfcReceptor.
                            case MetadataInfo.ColumnName.RfcReceptor:                                
                                while (!CLS_RegEx.IsRFCValid2(metadatos[c + jumps]))
                                {
                                    dr[fieldconfig.First(x => x.Campo == MetadataInfo.ColumnName.NombreEmisor).DefaultIndex] = dr[fieldconfig.First(x => x.Campo == MetadataInfo.ColumnName.NombreEmisor).DefaultIndex]?.ToString() + " " + metadatos[c + jumps];
                                    
                                    jumps++;                                   
                                }
                                // needRestore is false at the start of every iteration, so this
                                // sets it whenever the row has shifted at all.
                                needRestore = (!needRestore & jumps > 0);

                                // Shifts FoundIndex for the fields after RfcReceptor. The reset at
                                // the end of this iteration reverses the shift, so reading still
                                // relies on c + jumps.
                                fieldconfig.FindAll(x => (int)x.Campo > (int)MetadataInfo.ColumnName.RfcReceptor).ForEach(delegate (MetadataInfo x) { x.FoundIndex += jumps; });

                                if ((metadatos[c + jumps] != null))
                                {
                                    if (!string.IsNullOrWhiteSpace(metadatos[c + jumps]))
                                    {
                                        dr[current.DefaultIndex] = metadatos[c + jumps];
                                    }
                                }
                                index_++;
                                break;

                            case MetadataInfo.ColumnName.NombreReceptor:
                                if ((metadatos[c + jumps] != null))
                                {
                                    if (!string.IsNullOrWhiteSpace(metadatos[c + jumps]))
                                    {
                                        dr[current.DefaultIndex] = metadatos[c + jumps];
                                    }
                                }
                                index_++;
                                break;

                            // Same repair for the receiver's name: tokens before a valid PAC RFC
                            // are appended to NombreReceptor. jumps keeps growing, so it now
                            // counts the extra tokens of both names.
                            case MetadataInfo.ColumnName.RfcPac:                                
                                while (!CLS_RegEx.IsRFCValid2(metadatos[c + jumps]))
                                {
                                    dr[fieldconfig.First(x => x.Campo == MetadataInfo.ColumnName.NombreReceptor).DefaultIndex] = dr[fieldconfig.First(x => x.Campo == MetadataInfo.ColumnName.NombreReceptor).DefaultIndex]?.ToString() + " " + metadatos[c + jumps];
                                    
                                    jumps++;
                                }
                                // Because jumps is cumulative for the row, this is true whenever
                                // either name needed repair.
                                needRestore = (!needRestore & jumps > 0);

                                fieldconfig.FindAll(x => (int)x.Campo > (int)MetadataInfo.ColumnName.RfcPac).ForEach(delegate (MetadataInfo x) { x.FoundIndex += jumps; });

                                if ((metadatos[c + jumps] != null))
                                {
                                    if (!string.IsNullOrWhiteSpace(metadatos[c + jumps]))
                                    {
                                        dr[current.DefaultIndex] = metadatos[c + jumps];
                                    }
                                }
                                index_++;
                                break;

                            case MetadataInfo.ColumnName.FechaEmision:
                                if ((metadatos[c + jumps] != null))
                                {
                                    if (!string.IsNullOrWhiteSpace(metadatos[c + jumps]))
                                    {
                                        // Only FechaEmision is parsed here, with
                                        // Convert.ToDateTime, which follows the current culture.
                                        // The other fields are stored as text and converted by
                                        // their column.
                                        dr[current.DefaultIndex] = Convert.ToDateTime(metadatos[c + jumps].ToString());
                                    }
                                }
                                index_++;
                                break;

                            case MetadataInfo.ColumnName.FechaCertificacionSat:
                                if ((metadatos[c + jumps] != null))
                                {
                                    if (!string.IsNullOrWhiteSpace(metadatos[c + jumps]))
                                    {
                                        dr[current.DefaultIndex] = metadatos[c + jumps];
                                    }
                                }
                                index_++;
                                break;

                            case MetadataInfo.ColumnName.Monto:
                                if ((metadatos[c + jumps] != null))
                                {
                                    if (!string.IsNullOrWhiteSpace(metadatos[c + jumps]))
                                    {
                                        dr[current.DefaultIndex] = metadatos[c + jumps];
                                    }
                                }
                                index_++;
                                break;

                            case MetadataInfo.ColumnName.EfectoComprobante:
                                if ((metadatos[c + jumps] != null))
                                {
                                    if (!string.IsNullOrWhiteSpace(metadatos[c + jumps]))
                                    {
                                        dr[current.DefaultIndex] = metadatos[c + jumps];
                                    }
                                }
                                index_++;
                                break;

                            case MetadataInfo.ColumnName.Estatus:
                                if ((metadatos[c + jumps] != null))
                                {
                                    if (!string.IsNullOrWhiteSpace(metadatos[c + jumps]))
                                    {
                                        dr[current.DefaultIndex] = metadatos[c + jumps];
                                    }
                                }
                                index_++;
                                break;

                            case MetadataInfo.ColumnName.FechaCancelacion:
                                if ((metadatos[c + jumps] != null))
                                {
                                    if (!string.IsNullOrWhiteSpace(metadatos[c + jumps]))
                                    {
                                        dr[current.DefaultIndex] = metadatos[c + jumps];
                                    }
                                }
                                index_++;
                                break;

                            default:
                                break;
                        }

                        // Rebuilding from GetDefaultConfig gives fresh objects, discarding the
                        // FoundIndex shifts made above.
                        if(needRestore)
                        {
                            needRestore = false;
                            fieldconfig = MetadataInfo.GetDefaultConfig();
                        }
                    }

                    // The row is added even when some of its fields stayed DBNull.
                    TablaTemporal.Rows.Add(dr);
                    
                    jumps = 0;
                }

                return TablaTemporal;
            }
            catch (Exception ex)
            {
                throw new Exception(string.Format("FileToTable: {0}", ex.Message));
            }
        }
        /// <summary>
        /// Describes one field of a metadata line. FoundIndex is its position in the split line,
        /// and DefaultIndex is its column in TablaTemporal, one higher because column 0 holds
        /// NUM_DOC.
        /// </summary>
        private class MetadataInfo
        {
            /// <summary>
            /// The numeric values follow the order of fields in the line. FileToTable compares them
            /// as integers to pick the fields after a repaired name, so reordering the members
            /// changes that selection.
            /// </summary>
            public enum ColumnName
            {
                UUID = 0,
                RFCEmisor = 1,
                NombreEmisor = 2,
                RfcReceptor = 3,
                NombreReceptor = 4,
                RfcPac = 5,
                FechaEmision = 6,
                FechaCertificacionSat = 7,
                Monto = 8,
                EfectoComprobante = 9,
                Estatus = 10,
                FechaCancelacion = 11,
            }
            public string Expresion { get; set; } = string.Empty;
            /// <summary>
            /// Example: defualtIndex 3 (RfcReceptor) gives FoundIndex 3 and DefaultIndex 4, the
            /// RfcReceptor column.
            /// </summary>
            public MetadataInfo(int defualtIndex, ColumnName campo, string expresion, bool opcional = false)
            {
                DefaultIndex = defualtIndex + 1;
                FoundIndex = defualtIndex;
                Campo = campo;
                Expresion = expresion;
                Completo = false;
                Opcional = opcional;
            }
            public int DefaultIndex { get; set; }
            public int FoundIndex { get; set; }
            public ColumnName Campo { get; set; }
            public bool Completo { get; set; }
            public bool Opcional { get; set; }

            /// <summary>
            /// Returns a new list of new objects on each call, so changes to one list's FoundIndex
            /// values never reach another list.
            /// </summary>
            public static List<MetadataInfo> GetDefaultConfig()
            {
                return new List<MetadataInfo>
                {
                    new MetadataInfo(0, ColumnName.UUID, "", false),
                    new MetadataInfo(1, ColumnName.RFCEmisor, "", false),
                    new MetadataInfo(2, ColumnName.NombreEmisor, "", false),
                    new MetadataInfo(3, ColumnName.RfcReceptor, "", false),
                    new MetadataInfo(4, ColumnName.NombreReceptor, "", false),
                    new MetadataInfo(5, ColumnName.RfcPac, "", false),
                    new MetadataInfo(6, ColumnName.FechaEmision, "", false),
                    new MetadataInfo(7, ColumnName.FechaCertificacionSat, "", false),
                    new MetadataInfo(8, ColumnName.Monto, "", false),
                    new MetadataInfo(9, ColumnName.EfectoComprobante, "", false),
                    new MetadataInfo(10, ColumnName.Estatus, "", false),
                    new MetadataInfo(11, ColumnName.FechaCancelacion, "", true)
                };
            }
        }

        #region Proceso del WSSAT

        /// <summary>
        /// Sends the request for every invoice state.
        /// </summary>
        public void ExecEnviarSolicitud(CLS_SolicitudInfo solicitudSAT)
        {
            ExecEnviarSolicitud(solicitudSAT, Estado_Comprobante.Todos);            
        }
        /// <summary>
        /// Sends a bulk metadata request, with every complement, for the given invoice state. A
        /// non-empty error string triggers exactly one resend, and a second error is thrown. Any
        /// failure is rethrown prefixed with "ExecEnviarSolicitud: ".
        /// </summary>
        public void ExecEnviarSolicitud(CLS_SolicitudInfo solicitudSAT, Estado_Comprobante estadoComprobante)
        {
            try
            {
                Log("Enviando solicitud...");
                
                CLS_Certificate_BAL certBAL = new CLS_Certificate_BAL();
                // The project and its certificate are looked up with the constructor's connection
                // string and the request's ProjectId.
                var project = certBAL.GetByConnection(_ConnectionString, solicitudSAT.ProjectId); 

                CLS_SATWS_Peticiones Peticiones = new CLS_SATWS_Peticiones(project);
                                
                string Error = Peticiones.SendRequestWSSAT(solicitudSAT, TipoDescargaMasivaTerceros.Metadata, estadoComprobante, Complemento.Todos);
                if (!string.IsNullOrWhiteSpace(Error))
                {
                    Error = Peticiones.SendRequestWSSAT(solicitudSAT, TipoDescargaMasivaTerceros.Metadata, estadoComprobante, Complemento.Todos);
                }

                if (!string.IsNullOrWhiteSpace(Error))
                {
                    throw new Exception(Error);
                }
            }
            catch (Exception ex)
            {
                throw new Exception(string.Format("ExecEnviarSolicitud: {0}", ex.Message));
            }
        }

        /// <summary>
        /// Polls the service until a verification reaches a final answer, then returns the last
        /// verification object. Code 5003 returns at once; codes 300 to 305 mark the request
        /// Detenido and return; code 404 waits one minute and retries. Other answers, including a
        /// null reply, are counted attempts with growing waits, up to 32.
        /// </summary>
        public CLS_VerificacionInfo ExecVerificarSolicitud(CLS_SolicitudInfo solicitudSAT)
        {
            try
            {
                Log("Verificando solicitud...");

                CLS_VerificacionInfo verificacionSAT = null;

                int intentos = 0;
                do
                {
                    // A new requester is built on every pass, so the error handler below is
                    // attached once to each new instance.
                    CLS_Certificate_BAL certBAL = new CLS_Certificate_BAL();
                    var project = certBAL.GetByConnection(_ConnectionString, solicitudSAT.ProjectId);

                    CLS_SATWS_Peticiones Peticiones = new CLS_SATWS_Peticiones(project);
									
					Log("VerifyRequestWSSAT...");
					Log($"fehac inicial={solicitudSAT.FechaInicial}  fecha final={solicitudSAT.FechaFinal}  rfc emisor={solicitudSAT.RFCEmisor}");
					
					Peticiones.OnRequestError += Peticiones_OnRequestError;	
					
                    IVerificacion iverificacionSAT = Peticiones.VerifyRequestWSSATNew(solicitudSAT, TipoDescargaMasivaTerceros.CFDI, Estado_Comprobante.Todos, Complemento.Todos);
					
                    if (iverificacionSAT != null)
                    {
                        verificacionSAT = new CLS_VerificacionInfo(iverificacionSAT);
                        if (verificacionSAT.CodEstatus.Equals("5003"))
                        {
                            // Returns without copying the verification's code or message onto the
                            // request.
                            return verificacionSAT;
                        }
                        else if(new List<string> { "300", "301", "302", "303", "304", "305" }.Find(x=> x.Equals(verificacionSAT.CodEstatus,StringComparison.OrdinalIgnoreCase)) != null)
                        {
                            // For these codes the request takes the verification's code and
                            // message and is marked Detenido. StartProcess then refuses to
                            // download because the request is not Terminada.
                            solicitudSAT.CodEstatus = verificacionSAT.CodEstatus;
                            solicitudSAT.EstatusAuditaNET = SolicitudSAT.Status.Detenido;
                            solicitudSAT.Mensaje = verificacionSAT.Mensaje;
                            return verificacionSAT;
                        }
                        else if (verificacionSAT.CodEstatus.Equals("404"))
                        {
                            System.Threading.Thread.Sleep(60000);
                            // In a do-while, continue goes straight to the loop condition without
                            // incrementing intentos, so 404 replies do not count toward the
                            // 32-attempt limit.
                            continue; // intentar de nuevo
                        }
                    }

                    intentos++;
                    // Waiting depends on the request's status, not the verification's. A Rechazada
                    // request stops polling at once; any other status except Terminada waits
                    // before the next attempt.
                    if (verificacionSAT == null || (solicitudSAT.EstatusAuditaNET != SolicitudSAT.Status.Terminada))
                    {
                        if(solicitudSAT.EstatusAuditaNET == SolicitudSAT.Status.Rechazada)
                        {
                            break;
                        }

                        int wait;
                        // Waits 10, 20 and 30 seconds after the first three attempts, and 60
                        // seconds after each later one. If all 32 attempts run, the pauses add up
                        // to 10 + 20 + 30 + 29 × 60 = 1800 seconds.
                        switch (intentos)
                        {
                            case 1:
                                wait = 10;
                                break;
                            case 2:
                                wait = 20;
                                break;
                            case 3:
                                wait = 30;
                                break;
                            default:
                                wait = 60;
                                break;
                        }

                        SATProcessCore.Global.Funciones.Log(string.Format("Verificación [{0}] | [{1}] | [{2}] | Intento [{3}] | Esperando {4} segundos", 
                            solicitudSAT.IdSolicitud, solicitudSAT.InvoiceType, solicitudSAT.EstatusAuditaNET,
                            intentos, wait));

                        System.Threading.Thread.Sleep(wait * 1000);                        
                    }
                } while (intentos < 32 && (verificacionSAT == null || (verificacionSAT != null && solicitudSAT.EstatusAuditaNET != SolicitudSAT.Status.Terminada)));

                // Reaching 32 attempts marks the verification with NumeroCFDIs -1 and a
                // no-response message, and the request's message says verification is still in
                // progress.
                if (intentos >= 32)
                {
                    verificacionSAT.Mensaje = "No se obtuvo respuesta en la verificacion de solicitud.";
                    verificacionSAT.NumeroCFDIs = -1;

                    solicitudSAT.Mensaje = "Verificando mediante el WS del SAT";
                }
                else
                {
                    solicitudSAT.Mensaje = verificacionSAT.Mensaje;
                }

                // NumVerificaciones is not changed in this method. Once it reaches the
                // MaxIntentsMetadata setting, the request is marked Detenido whatever the
                // verification returned.
                if (solicitudSAT.NumVerificaciones >= SATProcessCore.Properties.Settings.Default.MaxIntentsMetadata)
                {
                    solicitudSAT.EstatusAuditaNET = SolicitudSAT.Status.Detenido;
                }

                return verificacionSAT;
            }
            catch (Exception ex)
            {
                throw new Exception(string.Format("ExecVerificarSolicitud: {0}", ex.Message));
            }
        }

		/// <summary>
		/// Logged with IsRetro true, so a web-service error becomes the text returned to monitor
		/// pings.
		/// </summary>
		private void Peticiones_OnRequestError(object sender, string e)
		{
			Log("Peticiones_OnRequestError=" + e);
		}
		
        /// <summary>
        /// Downloads only the first package of the verification into ExecutionPath\Importacion
        /// xml\DescargasZip\Metadatos, renames the zip and returns its new path. With
        /// ImportMetadata true, it then loads the zip into TablaTemporal and saves the daily
        /// counts. A verification with no package throws.
        /// </summary>
        private string ExecDescargarSolicitud(CLS_SolicitudInfo solicitudSAT, CLS_VerificacionInfo iVerificacion, bool ImportMetadata)
        {
            try
            {
                if (iVerificacion != null && iVerificacion.Paquetes.Count > 0)
                {
                    string pathToSave = string.Format(@"{0}\Importacion xml\DescargasZip\Metadatos\", this.ExecutionPath);

                    Log("Descargando metadatos...");
                    if(!string.IsNullOrWhiteSpace(iVerificacion.Paquetes[0].IdPaquete) && iVerificacion.Paquetes[0].IdPaquete.Length > 0)
                    {
                        // The logged path uses at most the first 36 characters of the lower-cased
                        // package id. It appears only in the log and does not decide where the
                        // download goes.
                        Log(string.Format("Ruta de descarga: {0}", Path.Combine(pathToSave, iVerificacion.Paquetes[0].IdPaquete.ToLower().Substring(0, Math.Min(36, iVerificacion.Paquetes[0].IdPaquete.Length)))));
                    }

                    CLS_Certificate_BAL certBAL = new CLS_Certificate_BAL();
                    var project = certBAL.GetByConnection(_ConnectionString, solicitudSAT.ProjectId);

                    CLS_SATWS_Peticiones Peticiones = new CLS_SATWS_Peticiones(project);

                    var msg = string.Empty;
                    CLS_DescargaInfo descargaSATInfo = new CLS_DescargaInfo(Peticiones.DownloadFromSWSATOneByOne(solicitudSAT, pathToSave, ref msg, iVerificacion.Paquetes[0]));

                    // A non-empty message from the download counts as failure even when a result
                    // object came back.
                    if (!string.IsNullOrWhiteSpace(msg))
                    {
                        throw new Exception(msg);
                    }

                    if (descargaSATInfo == null)
                    {
                        Log("La descarga no devolvió ningún valor.");
                        return null;
                    }

                    // renameZip updates RutaZip and NombreZip on descargaSATInfo, so SaveAnalysis
                    // below receives the new path and name.
                    string path = this.renameZip(descargaSATInfo, solicitudSAT);

                    if (ImportMetadata)
                    {
                        SaveAnalysis(descargaSATInfo.RutaZip, descargaSATInfo.NombreZip);
                    }

                    return path;
                }
                else
                {
                    throw new Exception("Se esperaba la información de los paquetes a descargar");
                }
            }
            catch (Exception ex)
            {
                throw new Exception(string.Format("ExecDescargarSolicitud: {0}", ex.Message));
            }
        }

        /// <summary>
        /// Unzips the package next to itself, loads its .txt files into TablaTemporal and saves
        /// one count per day of InitialDate..FinalDate.
        /// </summary>
        private void SaveAnalysis(string pathZip, string filename)
        {
            try
            {
                // Removing the file name from the zip path leaves its folder with the trailing
                // separator. For example, "...\Metadatos\X.zip" with the name "X.zip" gives
                // "...\Metadatos\". The files are extracted beside the zip.
                string filenameSinZip = pathZip.Replace(filename, "");

                if (!Directory.Exists(filenameSinZip))
                {
                    Directory.CreateDirectory(filenameSinZip);
                }
                Log("Extrayendo archivo...");

                List<string> fileList = new List<string>();
                using (ZipFile zip = ZipFile.Read(pathZip))
                {
                    // Files from an earlier extraction into the same folder are overwritten. Only
                    // the .txt files of this zip are read.
                    zip.ExtractAll(filenameSinZip, ExtractExistingFileAction.OverwriteSilently);
                    foreach (ZipEntry entry in zip)
                        if (!entry.IsDirectory && entry.FileName.EndsWith(".txt", StringComparison.OrdinalIgnoreCase))
                            fileList.Add(Path.Combine(filenameSinZip, entry.FileName));
                    zip.Dispose();
                }

                Log("Leyendo contenido de los archivos...");
                // Clear drops the rows but keeps the columns, so FileToTable2 does not rebuild the
                // structure.
                TablaTemporal.Clear();
                
                foreach (string path in fileList)
                {
                    FileToTable2(path);
                }

                // With no rows at all, nothing is saved, not even zero counts.
                if (TablaTemporal != null && TablaTemporal.Rows.Count > 0)
                {
                    // Default business objects are built first. When ConnectionString is set, both
                    // are replaced so that the company and the counts use that connection.
                    List<CLS_SatCfdiDiarioInfo> diarios = CLS_SatCfdiDiario_BAL.GetDaysFromRank(InitialDate, FinalDate);                    
                    CLS_SatCfdiDiario_BAL satDiarioBAL = new CLS_SatCfdiDiario_BAL(@"");
                    LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.DefaultBooks.CLS_CompaniaBAL companiaBAL = new CoreFoundation.eBook.BusinessLayer.DefaultBooks.CLS_CompaniaBAL();
                    LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.DefaultBooks.CLS_CompaniaInfo CompaniaInfo = companiaBAL.GetCompaniaInfo();

                    if (!string.IsNullOrWhiteSpace(ConnectionString))
                    {
                        satDiarioBAL = new CLS_SatCfdiDiario_BAL(@"") { ConnectionString = ConnectionString };
                        companiaBAL = new CoreFoundation.eBook.BusinessLayer.DefaultBooks.CLS_CompaniaBAL() { ConnectionString = ConnectionString };
                        CompaniaInfo = companiaBAL.GetCompaniaInfo();
                    }

                    Log("Guardando en base de datos...");

                    // Each day's count is the number of rows whose FechaEmision lies from 00:00:00
                    // to 23:59:59 of that day. For example, a row issued at 13:05 adds one to its
                    // own day and to no other. Days without matches are still saved, with a count
                    // of 0.
                    foreach (var diario in diarios)
                    {
                        if (Tipo == CLS_SatCfdiDiarioInfo.Tipo.Emitidos)
                        {
                            diario.TipoComprobante = CLS_SatCfdiDiarioInfo.Tipo.Emitidos;
                            var finds = TablaTemporal.Select(string.Format("FechaEmision>='{0}' AND FechaEmision<='{1}' AND RFCEmisor='{2}'", diario.Fecha, diario.Fecha.AddDays(1).AddSeconds(-1), CompaniaInfo.Rfc));
                            diario.Cantidad = finds != null ? finds.Length : 0;
                            diario.MasQuinientos = false;
                            satDiarioBAL.Save(diario);

                            Log(string.Format("Fecha: {0}, Encontrados: {1}", diario.Fecha.ToString("yyyy-MM-dd"), diario.Cantidad));
                        }

                        if (this.Tipo == CLS_SatCfdiDiarioInfo.Tipo.Recibidos)
                        {
                            diario.TipoComprobante = CLS_SatCfdiDiarioInfo.Tipo.Recibidos;
                            // Received invoices must name the company as receiver and another RFC
                            // as issuer. Invoices the company issued to itself are therefore
                            // counted only as emitted.
                            var finds = TablaTemporal.Select(string.Format("FechaEmision>='{0}' AND FechaEmision<='{1}' AND RFCReceptor='{2}' AND RFCEmisor<>'{2}'", diario.Fecha, diario.Fecha.AddDays(1).AddSeconds(-1), CompaniaInfo.Rfc));
                            diario.Cantidad = finds != null ? finds.Length : 0;
                            diario.MasQuinientos = false;
                            satDiarioBAL.Save(diario);
                            Log(string.Format("Fecha: {0}, Encontrados: {1}", diario.Fecha.ToString("yyyy-MM-dd"), diario.Cantidad));
                        }
                    }
                }
                else
                { 
                    Log("No se encontraron registros.");
                }

            }
            catch (Exception ex)
            {
                throw new Exception(string.Format("SaveAnalysis: {0}", ex.Message));
            }
        }

        /// <summary>
        /// Reads an already downloaded zip and inserts its metadata rows into the cancellation log
        /// for the given invoice type. A blank path or a missing file returns quietly.
        /// </summary>
        public void VerificacionCancelados(Project project, SolicitudSAT.InvoiceType invoiceType, string pathZip)
        {
            try
            {
                if (string.IsNullOrWhiteSpace(pathZip))
                {
                    return;
                }
                
                FileInfo file = new FileInfo(pathZip);
                
                if (!file.Exists)
                {
                    return;
                }

                if (!Directory.Exists(file.DirectoryName))
                {
                    Directory.CreateDirectory(file.DirectoryName);
                }

                Log("Extrayendo archivo...");

                // Extracts next to the zip, overwriting files of the same name.
                using (ZipFile zip = ZipFile.Read(pathZip))
                {
                    zip.ExtractAll(file.DirectoryName, ExtractExistingFileAction.OverwriteSilently);
                    zip.Dispose();
                }

                Log("Leyendo contenido de los archivos...");
                List<metadatos.CfdiMetadataReader.MetadataInfo> lstmetaInfo = new List<metadatos.CfdiMetadataReader.MetadataInfo>();
                // Unlike SaveAnalysis, this reads every .txt file in the zip's folder, including
                // files left there by earlier extractions.
                string[] fileList = Directory.GetFiles(file.DirectoryName, "*.txt");
                foreach (string path in fileList)
                {
                    metadatos.CfdiMetadataReader reader = new metadatos.CfdiMetadataReader();
                    List<metadatos.CfdiMetadataReader.MetadataInfo> odata = reader.ReadMetadata(new FileInfo(path));
                    lstmetaInfo.AddRange(odata);
                }
                
                Log("Actualizando cancelados...");

                string rfcemisor;
                LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.DefaultBooks.CLS_CompaniaBAL companiaBAL = new CoreFoundation.eBook.BusinessLayer.DefaultBooks.CLS_CompaniaBAL();
                companiaBAL.ConnectionString = project.EbookConnectionString;
                // Company data comes from the project's eBook connection. When no company is
                // found, the RFC passed on is empty.
                LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.DefaultBooks.CLS_CompaniaInfo CompaniaInfo = companiaBAL.GetCompaniaInfo();

                rfcemisor = CompaniaInfo?.Rfc ?? string.Empty;

                CLS_BitacoraCanceladosSAT_DAL bitacoraBAL = new CLS_BitacoraCanceladosSAT_DAL("");
                bitacoraBAL.InsertFromMetadata(lstmetaInfo, invoiceType, rfcemisor, project.EbookConnectionString);
            }
            catch (Exception ex)
            {
                // Unlike the other methods, this keeps the original exception as the inner
                // exception.
                throw new Exception("VerificacionCancelados: " + ex.Message, ex);
            }
        }

        /// <summary>
        /// Renames the downloaded zip to RFC_ddMMyy_T.zip, where ddMMyy is the request's start date
        /// and T is E for emitted or R for any other Tipo, and returns the new path. Returns null
        /// when the download info, its path or its name is missing.
        /// </summary>
        private string renameZip(CLS_DescargaInfo DescargaInfo, CLS_SolicitudInfo SolicitudInfo)
        {
            try
            {
                if (DescargaInfo != null)
                {
                    if (!string.IsNullOrEmpty(DescargaInfo.RutaZip) && !string.IsNullOrEmpty(DescargaInfo.NombreZip))
                    {
                        string newNombreZip = string.Format("{0}_{1}_{2}.zip",
                            SolicitudInfo.RFCSolicitante,
                            SolicitudInfo.FechaInicial.ToString("ddMMyy"),
                            Tipo == CLS_SatCfdiDiarioInfo.Tipo.Emitidos ? "E" : "R");

                        string currentfile = DescargaInfo.RutaZip, newPath;

                        // The new name replaces the old one inside RutaZip, so the zip stays in
                        // the same folder.
                        newPath = DescargaInfo.RutaZip.Replace(DescargaInfo.NombreZip, newNombreZip);
                        DescargaInfo.RutaZip = newPath;
                        DescargaInfo.NombreZip = newNombreZip;

                        // File.Move throws if a file with the new name already exists. That
                        // happens when the same RFC, start day and type are downloaded again into
                        // the same folder.
                        System.IO.File.Move(currentfile, DescargaInfo.RutaZip);

                        return DescargaInfo.RutaZip;
                    }
                }

                return null;
            }
            catch (Exception ex)
            {
                throw new Exception(string.Format("renameZip: {0}", ex.Message));
            }
        }
        #endregion

        /// <summary>
        /// Logs the message and also makes it the reply text for monitor pings.
        /// </summary>
        private void Log(string msg)
        {
            Log(msg, true);
        }
        /// <summary>
        /// Appends a timestamped line to a daily file under ExecutionPath\ServiceLog\SATProcessTMP,
        /// plus LogSubdir when set. Unless the SaveLogFiles setting is true, nothing is done, not
        /// even the ping text update. Any error, such as a null ExecutionPath, is written to the
        /// console and never thrown, so logging cannot stop the process.
        /// </summary>
        private void Log(string msg, bool IsRetro)
        {            
            try
            {
                if (!Convert.ToBoolean(SATProcessCore.Properties.Settings.Default.SaveLogFiles))
                {
                    return;
                }

                var dt = Funciones.GetDateTimeNow();

                if (IsRetro)
                {
                    MessageToServerZero = msg.Trim();
                }
                
                string carpetalog = Path.Combine(ExecutionPath, "ServiceLog", "SATProcessTMP");
                if (!string.IsNullOrWhiteSpace(LogSubdir))
                {
                    carpetalog = Path.Combine(carpetalog, LogSubdir.Trim());
                }
                
                if (!Directory.Exists(carpetalog))
                {
                    Directory.CreateDirectory(carpetalog);
                }

                // One file per day, named LOG_ANCD_yyyyMMdd.txt, with each line stamped to the
                // millisecond.
                string path = Path.Combine(carpetalog, string.Format("LOG_ANCD_{0}.txt", dt.ToString("yyyyMMdd")));
                string message = string.Format("{0} - {1}{2}", dt.ToString("yyyy-MM-dd HH:mm:ss fff"), msg, Environment.NewLine);
                File.AppendAllText(path, message);
            }
            catch (Exception ex)
            {
                Console.WriteLine("LOG: " + ex.Message);
            }
        }
    }
}
