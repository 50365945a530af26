namespace LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer.SATWSProcess
{
    using global::AuditaNET.Requester;
    using LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.DefaultBooks;
    using LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.DefaultBooks;
    using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.SATWSProcess;
    using LORVAVEX.EVRERA.BusinessLayer;
    using System;
    using System.Collections.Generic;
    using System.Data;
    using System.IO;
    using System.Linq;
    using System.Text.RegularExpressions;
    using System.Threading;
    using static LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.SATWSProcess.CLS_SolicitudInfo;

    public class CLS_AnalisisMetadatos
    {
        private class MetadataInfo
        {
            public enum ColumnName
            {
                UUID,
                RFCEmisor,
                NombreEmisor,
                RfcReceptor,
                NombreReceptor,
                RfcPac,
                FechaEmision,
                FechaCertificacionSat,
                Monto,
                EfectoComprobante,
                Estatus,
                FechaCancelacion
            }

            public string Expresion { get; set; } = string.Empty;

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

            public static List<MetadataInfo> GetDefaultConfig()
            {
                return new List<MetadataInfo>
                {
                    new MetadataInfo(0, ColumnName.UUID, "", false),
                    new MetadataInfo(1, ColumnName.RFCEmisor,"", false),
                    new MetadataInfo(2, ColumnName.NombreEmisor,"", false),
                    new MetadataInfo(3, ColumnName.RfcReceptor,"", false),
                    new MetadataInfo(4, ColumnName.NombreReceptor,"", false),
                    new MetadataInfo(5, ColumnName.RfcPac,"", false),
                    new MetadataInfo(6, ColumnName.FechaEmision,"", false),
                    new MetadataInfo(7, ColumnName.FechaCertificacionSat,"", false),
                    new MetadataInfo(8, ColumnName.Monto,"", false),
                    new MetadataInfo(9, ColumnName.EfectoComprobante, "", false),
                    new MetadataInfo(10, ColumnName.Estatus, "", false),
                    new MetadataInfo(11, ColumnName.FechaCancelacion, "", true)//OPCIONAL!
                };
            }
        }

        private CLS_ServerZeroClient SZCliente;
        private string MessageToServerZero;
        private DataTable TablaTemporal = new DataTable();

        public string ExecutionPath { get; set; }
        public DateTime InitialDate { get; set; }
        public DateTime FinalDate { get; set; }
        public CLS_SatCfdiDiarioInfo.Tipo Tipo { get; set; }

        private void SZCliente_OnResquest(CLS_ServerZeroClient sender, CLS_ServerZeroClient.Request e)
        {
            try
            {
                CLS_ServerZeroClient.Response response = new CLS_ServerZeroClient.Response(e.Id);

                switch (e.ResquestType)
                {
                    case CLS_ServerZeroClient.eRequestType.Monitoreo:
                        response.OK = true;
                        response.Description = MessageToServerZero;
                        break;
                    default:
                        break;
                }
                //Enviar respuesta
                sender.SendResponse(response);
            }
            catch (Exception ex)
            {
                Log("SZCliente_OnResquest: " + ex.Message, false);
            }
        }
        public void ServerZeroConnect(string Id)
        {
            try
            {
                CLS_ServerZeroClient.Client_Info info = new CLS_ServerZeroClient.Client_Info
                {
                    Name = "Aálisis de metadatos",
                    Description = "Proceso para descargar metadatos de facturas.",
                    Module = "AuditaNet",
                    Id = string.IsNullOrWhiteSpace(Id) ? "b9f2ea22-3cac-44ec-915d-421b6c28981c" : Id,
                    Monitorable = false
                };

                SZCliente = new CLS_ServerZeroClient(info);
                SZCliente.OnResquest += new CLS_ServerZeroClient.ServerZeroRequestHandler(SZCliente_OnResquest);
                SZCliente.Connect(Properties.Settings.Default.ServerZeroHostName, Properties.Settings.Default.ServerZeroPort, 1000);
            }
            catch (Exception ex)
            {
                Log("ServerZeroConnect: " + ex.Message, false);
            }
        }
        public void ServerZeroDisconnect()
        {
            try
            {
                if (SZCliente != null)
                {
                    SZCliente.Disconnect();
                }

            }
            catch { }
        }

        public void StartProcess()
        {
            try
            {
                Log("===|INICIA ANÁLISIS DE METADATOS|===========================================================================================================", false);
                Log("Cargando datos de la empresa...");
                CLS_CompaniaBAL companiaBAL = new CLS_CompaniaBAL();
                CLS_CompaniaInfo companiaInfo = companiaBAL.GetCompaniaInfo();

                if (companiaInfo == null || companiaInfo.Id <= 0 || string.IsNullOrWhiteSpace(companiaInfo.Rfc))
                {
                    throw new Exception("No se cargó correctamente los datos de la empresa.");
                }

                //Crear solicitud
                CLS_SolicitudInfo oSolicitudInfo = new CLS_SolicitudInfo
                {
                    FechaSolicitud = DateTime.Now,
                    FechaInicial = InitialDate,
                    FechaFinal = FinalDate.AddDays(1).AddSeconds(-1),
                    RFCSolicitante = companiaInfo.Rfc,
                    RFCEmisor = Tipo == CLS_SatCfdiDiarioInfo.Tipo.Emitidos ? companiaInfo.Rfc : "",
                    RFCReceptor = Tipo == CLS_SatCfdiDiarioInfo.Tipo.Recibidos ? companiaInfo.Rfc : ""
                };
                Log($"Solicitud: {{FechaInicial: {oSolicitudInfo.FechaInicial.ToString("yyyy-MM-dd HH:mm:ss")}, FechaFinal: {oSolicitudInfo.FechaFinal.ToString("yyyy-MM-dd HH:mm:ss")}, RFCSolicitante: {oSolicitudInfo.RFCSolicitante}, TipoComprobante: {Tipo.ToString()}}}");

                ExecEnviarSolicitud(ref oSolicitudInfo);

                if ("5000" != oSolicitudInfo.CodEstatus) throw new Exception("Solicitud no aceptada.");

                CLS_VerificacionInfo oVerificacionInfo = ExecVerificarSolicitud(ref oSolicitudInfo);

                if (oSolicitudInfo.EstatusAuditaNET == Estatus.Terminada)
                {
                    ExecDescargarSolicitud(ref oSolicitudInfo, oVerificacionInfo);
                }
                else
                {
                    throw new Exception("Se terminó el proceso de validación sin un estatus válido para la descarga o fue rechazada.");
                }

                Log("Proceso finalizado correctamente");
            }
            catch (Exception ex)
            {
                Log("Ocurrió el siguiente conflicto: " + ex.Message);
                throw new Exception(ex.Message);
            }
            finally
            {
                Log($"===|FINALIZA ANÁLISIS DE METADATOS|========================================================================================================={Environment.NewLine}", false);
            }
        }

        private void CargarEstructuraTabla()
        {
            TablaTemporal.Columns.Add("No", typeof(int));
            TablaTemporal.Columns.Add("UUID");

            TablaTemporal.Columns.Add("RFCEmisor");
            TablaTemporal.Columns.Add("NombreEmisor");
            TablaTemporal.Columns.Add("RfcReceptor");
            TablaTemporal.Columns.Add("NombreReceptor");

            TablaTemporal.Columns.Add("RfcPac");
            TablaTemporal.Columns.Add("FechaEmision", typeof(DateTime));
            TablaTemporal.Columns.Add("FechaCertificacionSat");
            TablaTemporal.Columns.Add("Monto");
            TablaTemporal.Columns.Add("EfectoComprobante");
            TablaTemporal.Columns.Add("Estatus");
            TablaTemporal.Columns.Add("FechaCancelacion");
        }

        public DataTable FileToTable(string path)
        {
            try
            {
                if (TablaTemporal.Columns.Count < 1) CargarEstructuraTabla();

                //Replace de saltos de linea incorrectos.
                File.WriteAllText(path, Regex.Replace(File.ReadAllText(path), @"(?<!\r)\n", ""));

                DataRow dr;
                string[] columnsTXT, lines = File.ReadAllLines(path);
                List<MetadataInfo> metadatas = MetadataInfo.GetDefaultConfig();

                for (int i = 1; i < lines.Length; i++)
                {

                    columnsTXT = lines[i].Split('~');
                    int jumps = 0;
                    bool restart = false;

                    dr = TablaTemporal.NewRow();
                    dr[0] = i; //No

                    for (int columnIndex = 0; columnIndex < columnsTXT.Length; columnIndex++)
                    {
                        var metadata = metadatas.First(x => x.FoundIndex == columnIndex);
                        switch (metadata.Campo)
                        {
                            case MetadataInfo.ColumnName.UUID:
                                if (columnsTXT[columnIndex] != null && !string.IsNullOrWhiteSpace(columnsTXT[columnIndex]))
                                    dr[metadata.DefaultIndex] = columnsTXT[columnIndex];
                                break;
                            case MetadataInfo.ColumnName.RFCEmisor:
                                if (columnsTXT[columnIndex] != null && !string.IsNullOrWhiteSpace(columnsTXT[columnIndex]))
                                    dr[metadata.DefaultIndex] = columnsTXT[columnIndex];

                                break;
                            case MetadataInfo.ColumnName.NombreEmisor:
                                if (columnsTXT[columnIndex] != null && !string.IsNullOrWhiteSpace(columnsTXT[columnIndex]))
                                    dr[metadata.DefaultIndex] = columnsTXT[columnIndex];

                                break;
                            case MetadataInfo.ColumnName.RfcReceptor:
                                while (columnIndex < columnsTXT.Length && !CLS_RegEx.IsRFCValid(columnsTXT[columnIndex]))
                                {
                                    dr[metadatas.First(x => x.Campo == MetadataInfo.ColumnName.NombreEmisor).DefaultIndex] += columnsTXT[columnIndex];
                                    jumps++;
                                    columnIndex++;
                                }

                                if (columnIndex >= columnsTXT.Length) break;

                                restart = restart || jumps > 0;
                                metadatas.FindAll(x => x.Campo > MetadataInfo.ColumnName.RfcReceptor).ForEach(x => x.FoundIndex += jumps);
                                jumps = 0;

                                if (columnsTXT[columnIndex] != null && !string.IsNullOrWhiteSpace(columnsTXT[columnIndex]))
                                    dr[metadata.DefaultIndex] = columnsTXT[columnIndex];

                                break;
                            case MetadataInfo.ColumnName.NombreReceptor:
                                if (columnsTXT[columnIndex] != null && !string.IsNullOrWhiteSpace(columnsTXT[columnIndex]))
                                    dr[metadata.DefaultIndex] = columnsTXT[columnIndex];

                                break;
                            case MetadataInfo.ColumnName.RfcPac:
                                while (columnIndex < columnsTXT.Length && !CLS_RegEx.IsRFCValid(columnsTXT[columnIndex]))
                                {
                                    dr[metadatas.First(x => x.Campo == MetadataInfo.ColumnName.NombreReceptor).DefaultIndex] += columnsTXT[columnIndex];
                                    jumps++;
                                    columnIndex++;
                                }

                                if (columnIndex >= columnsTXT.Length) break;

                                restart = restart || jumps > 0;
                                metadatas.FindAll(x => x.Campo > MetadataInfo.ColumnName.RfcPac).ForEach(x => x.FoundIndex += jumps);
                                jumps = 0;

                                if (columnsTXT[columnIndex] != null && !string.IsNullOrWhiteSpace(columnsTXT[columnIndex]))
                                    dr[metadata.DefaultIndex] = columnsTXT[columnIndex];

                                break;
                            case MetadataInfo.ColumnName.FechaEmision:
                                if (columnsTXT[columnIndex] != null && !string.IsNullOrWhiteSpace(columnsTXT[columnIndex]))
                                    dr[metadata.DefaultIndex] = Convert.ToDateTime(columnsTXT[columnIndex].ToString());

                                break;
                            case MetadataInfo.ColumnName.FechaCertificacionSat:
                                if (columnsTXT[columnIndex] != null && !string.IsNullOrWhiteSpace(columnsTXT[columnIndex]))
                                    dr[metadata.DefaultIndex] = columnsTXT[columnIndex];

                                break;
                            case MetadataInfo.ColumnName.Monto:
                                if (columnsTXT[columnIndex] != null && !string.IsNullOrWhiteSpace(columnsTXT[columnIndex]))
                                    dr[metadata.DefaultIndex] = columnsTXT[columnIndex];

                                break;
                            case MetadataInfo.ColumnName.EfectoComprobante:
                                if (columnsTXT[columnIndex] != null && !string.IsNullOrWhiteSpace(columnsTXT[columnIndex]))
                                    dr[metadata.DefaultIndex] = columnsTXT[columnIndex];

                                break;
                            case MetadataInfo.ColumnName.Estatus:
                                if (columnsTXT[columnIndex] != null && !string.IsNullOrWhiteSpace(columnsTXT[columnIndex]))
                                    dr[metadata.DefaultIndex] = columnsTXT[columnIndex];

                                break;
                            case MetadataInfo.ColumnName.FechaCancelacion:
                                if (columnsTXT[columnIndex] != null && !string.IsNullOrWhiteSpace(columnsTXT[columnIndex]))
                                    dr[metadata.DefaultIndex] = columnsTXT[columnIndex];

                                break;
                            default:
                                break;
                        }
                    }

                    if (restart)
                    {
                        restart = false;
                        metadatas = MetadataInfo.GetDefaultConfig();
                    }

                    TablaTemporal.Rows.Add(dr);
                }

                return TablaTemporal;
            }
            catch (Exception ex)
            {
                throw new Exception($"FileToTable: {ex.Message}");
            }
        }

        private void ExecEnviarSolicitud(ref CLS_SolicitudInfo SATWSSolicitudInfo)
        {
            try
            {
                Log("Enviando solicitud...");
                string Error = CLS_SATWSProcess.SendRequestWSSAT(ref SATWSSolicitudInfo, TipoDescargaMasivaTerceros.Metadata);
                if (!string.IsNullOrEmpty(Error)) throw new Exception(Error);
            }
            catch (Exception ex)
            {
                throw new Exception($"ExecEnviarSolicitud: {ex.Message}");
            }
        }
        private CLS_VerificacionInfo ExecVerificarSolicitud(ref CLS_SolicitudInfo SATWSSolicitudInfo)
        {
            try
            {
                Log("Verificando solicitud...");
                
                CLS_VerificacionInfo cLS_VerificacionInfo = null;

                int A = 0;
                do
                {
                    cLS_VerificacionInfo = CLS_SATWSProcess.VerifyRequestWSSAT(ref SATWSSolicitudInfo);
                    A++;
                    if (cLS_VerificacionInfo == null || SATWSSolicitudInfo.EstatusAuditaNET != Estatus.Terminada)
                    {
                        if (SATWSSolicitudInfo.EstatusAuditaNET == Estatus.Rechazada) break;

                        int num;

                        switch (A)
                        {
                            case 1:
                                num = 10;
                                break;
                            case 2:
                                num = 20;
                                break;
                            case 3:
                                num = 30;
                                break;
                            default:
                                num = 60;
                                break;
                        }

                        
                        Log($"Reintento [{A}] en {num} segundos...");
                        Thread.Sleep(num * 1000);
                    }
                }
                while (A < 13 && (cLS_VerificacionInfo == null || (cLS_VerificacionInfo != null && SATWSSolicitudInfo.EstatusAuditaNET != Estatus.Terminada)));

                return cLS_VerificacionInfo;
            }
            catch (Exception ex)
            {
                throw new Exception($"ExecVerificarSolicitud: {ex.Message}");
            }
        }
        private void ExecDescargarSolicitud(ref CLS_SolicitudInfo SATWSSolicitudInfo, CLS_VerificacionInfo iVerificacion)
        {
            try
            {
                if (iVerificacion != null && iVerificacion.Paquetes.Count > 0)
                {
                    string Ruta = string.Format("{0}\\Importacion xml\\DescargasZip\\Metadatos\\", ExecutionPath);
                    Log("Descargando metadatos...");
                    if (!string.IsNullOrWhiteSpace(iVerificacion.Paquetes[0].IdPaquete) && iVerificacion.Paquetes[0].IdPaquete.Length > 0) Log($"Ruta de descarga: {Path.Combine(Ruta, iVerificacion.Paquetes[0].IdPaquete.ToLower().Substring(0, Math.Min(36, iVerificacion.Paquetes[0].IdPaquete.Length)))}");
                    string Error = string.Empty;
                    CLS_DescargaInfo oDescargaInfo = CLS_SATWSProcess.DownloadFromSWSATOneByOne(ref SATWSSolicitudInfo, Ruta, ref Error, iVerificacion.Paquetes[0]);

                    if (!string.IsNullOrEmpty(Error)) throw new Exception(Error);

                    if (oDescargaInfo != null)
                    {
                        renameZip(ref oDescargaInfo, SATWSSolicitudInfo);
                        SaveAnalysis(oDescargaInfo.RutaZip, oDescargaInfo.NombreZip);
                    }
                    else
                    {
                        Log("La descarga no devolvió ningún valor.");
                    }
                }
                else
                {
                    throw new Exception("Se esperaba la información de los paquetes a descargar");
                }
            }
            catch (Exception ex)
            {
                throw new Exception($"ExecDescargarSolicitud: {ex.Message}");
            }
        }

        private void SaveAnalysis(string pathZip, string filename)
        {
            try
            {
                var folderDir = pathZip.Replace(filename, "");
                if (!Directory.Exists(folderDir)) { Directory.CreateDirectory(folderDir); }
                Log("Extrayendo archivo...");
                List<string> files = new List<string>();
                using (Ionic.Zip.ZipFile zip = Ionic.Zip.ZipFile.Read(pathZip))
                {
                    zip.ExtractAll(folderDir, Ionic.Zip.ExtractExistingFileAction.OverwriteSilently);
                    foreach (Ionic.Zip.ZipEntry entry in zip)
                        if (!entry.IsDirectory && entry.FileName.EndsWith(".txt", StringComparison.OrdinalIgnoreCase))
                            files.Add(Path.Combine(folderDir, entry.FileName));
                    zip.Dispose();
                }
                Log("Leyendo contenido de los archivos...");

                TablaTemporal.Rows.Clear();
                foreach (string s in files)
                {
                    FileToTable(s);
                }

                if (TablaTemporal != null && TablaTemporal.Rows.Count > 0)
                {
                    List<CLS_SatCfdiDiarioInfo> Fechas = CLS_SatCfdiDiario_BAL.GetDaysFromRank(InitialDate, FinalDate);
                    CLS_SatCfdiDiario_BAL satDayBAL = new CLS_SatCfdiDiario_BAL();
                    CLS_CompaniaBAL companiaBAL = new CLS_CompaniaBAL();
                    CLS_CompaniaInfo companiaInfo = companiaBAL.GetCompaniaInfo();

                    Log("Guardando en base de datos...");
                    foreach (CLS_SatCfdiDiarioInfo item in Fechas)
                    {
                        if (Tipo == CLS_SatCfdiDiarioInfo.Tipo.Emitidos)
                        {
                            item.TipoComprobante = CLS_SatCfdiDiarioInfo.Tipo.Emitidos;

                            var cantidad = TablaTemporal.Select($"FechaEmision>='{item.Fecha}' AND FechaEmision<='{item.Fecha.AddDays(1).AddSeconds(-1)}' AND RFCEmisor='{companiaInfo.Rfc?.Replace("'", "''")}'");

                            item.Cantidad = cantidad != null && cantidad.Length > 0 ? cantidad.Length : 0;
                            item.MasQuinientos = false;

                            satDayBAL.Save(item);

                            Log($"Fecha: {item.Fecha.ToString("yyyy-MM-dd")}, Encontrados: {item.Cantidad}");
                        }

                        if (Tipo == CLS_SatCfdiDiarioInfo.Tipo.Recibidos)
                        {
                            item.TipoComprobante = CLS_SatCfdiDiarioInfo.Tipo.Recibidos;

                            var cantidad = TablaTemporal.Select($"FechaEmision>='{item.Fecha}' AND FechaEmision<='{item.Fecha.AddDays(1).AddSeconds(-1)}' AND RFCReceptor='{companiaInfo.Rfc?.Replace("'", "''")}' AND RFCEmisor<>'{companiaInfo.Rfc?.Replace("'", "''")}'");

                            item.Cantidad = cantidad != null && cantidad.Length > 0 ? cantidad.Length : 0;

                            item.MasQuinientos = false;

                            satDayBAL.Save(item);

                            Log($"Fecha: {item.Fecha.ToString("yyyy-MM-dd")}, Encontrados: {item.Cantidad}");
                        }

                        Thread.Sleep(500);
                    }
                }
                else
                {
                    Log("No se encontraron registros.");
                }
            }
            catch (Exception exe)
            {
                throw new Exception($"SaveAnalysis: {exe.Message}");
            }
        }

        private void renameZip(ref CLS_DescargaInfo DescargaInfo, CLS_SolicitudInfo SolicitudInfo)
        {
            try
            {
                if (DescargaInfo != null && !string.IsNullOrEmpty(DescargaInfo.RutaZip) && !string.IsNullOrEmpty(DescargaInfo.NombreZip))
                {
                    string nombreZip = $"{SolicitudInfo.RFCSolicitante}_{SolicitudInfo.FechaInicial.ToString("ddMMyy")}_{(Tipo == CLS_SatCfdiDiarioInfo.Tipo.Emitidos ? "E" : "R")}.zip";
                    string rutaZip = DescargaInfo.RutaZip;

                    DescargaInfo.RutaZip = DescargaInfo.RutaZip.Replace(DescargaInfo.NombreZip, nombreZip);
                    DescargaInfo.NombreZip = nombreZip;

                    File.Move(rutaZip, DescargaInfo.RutaZip);
                }
            }
            catch (Exception ex)
            {
                throw new Exception($"renameZip: {ex.Message}");
            }
        }

        private void Log(string msg)
        {
            Log(msg, true);
        }

        private void Log(string msg, bool IsRetro)
        {
            try
            {
                if (IsRetro)
                {
                    MessageToServerZero = msg.Trim();
                }

                string Ruta = Path.Combine(ExecutionPath, "AuditaNetTMP");
                if (!Directory.Exists(Ruta)) Directory.CreateDirectory(Ruta);
                string archivo = Path.Combine(Ruta, string.Format("LOG_ANCT_{0}.txt", DateTime.Now.ToString("yyyyMMdd")));

                string texto = string.Format("{0} - {1}{2}", DateTime.Now.ToString("yyyy-MM-dd HH:mm:ss fff"), msg, Environment.NewLine);
                File.AppendAllText(archivo, texto);
            }
            catch (Exception exl)
            {
                Console.WriteLine("LOG: " + exl.Message);
            }
        }
    }
}
