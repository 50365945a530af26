using System;
using System.Collections;
using System.Collections.Generic;
using System.Globalization;
using System.IO;
using System.Linq;
using System.Text;
using System.Xml.Linq;
using Ionic.Zip;
using LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer;
using LORVAVEX.MINETRA.CoreFoundation.eBOOK.BusinessLayer;
using ReaderCFDI.Loader;
using SATProcessCore.DataLayer.Books;
using LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer;

namespace ImportCFDI.BusinessLayer
{
    /// <summary>
    /// Imports downloaded CFDI XML files (a zip or a folder) into the project's SAT master book
    /// gMaestraSAT: one row per stamped invoice (UUIDSAT) of the company. Returns an empty text
    /// when every file was imported, else one line per file that failed (the file is moved to
    /// the settings' error folder).
    /// </summary>
    public class CLS_ImportCFDI
    {
        public enum Product
        {
            AuditaNET
        }

        private const string MasterBook = "gMaestraSAT";

        public string ConnectionString { get; set; }
        public int ProjectId { get; set; }
        public Product ProductName { get; set; }

        public CLS_ImportCFDI(string connectionString, string product, int projectId)
        {
            ConnectionString = connectionString;
            ProjectId = projectId;
            if (Enum.TryParse(product, true, out Product productName))
                ProductName = productName;
        }

        public string ImportCFDI(string path, LoaderSettingsDto settings)
        {
            StringBuilder errors = new StringBuilder();
            string folder = path;
            if (File.Exists(path) && Path.GetExtension(path).Equals(".zip", StringComparison.OrdinalIgnoreCase))
            {
                folder = Path.Combine(Path.GetDirectoryName(path), Path.GetFileNameWithoutExtension(path));
                using (ZipFile zip = ZipFile.Read(path))
                    zip.ExtractAll(folder, ExtractExistingFileAction.OverwriteSilently);
            }
            if (!Directory.Exists(folder))
                return string.Format("No existe la ruta {0}", path);

            CLS_BookTable master = new CLS_BookTable(MasterBook, ConnectionString);
            foreach (string file in Directory.GetFiles(folder, "*.xml", SearchOption.AllDirectories))
            {
                try
                {
                    ImportFile(master, file, settings);
                    if (!settings.KeepFiles)
                        File.Delete(file);
                }
                catch (Exception ex)
                {
                    errors.AppendLine(Path.GetFileName(file) + ": " + ex.Message);
                    MoveToErrors(file, settings.FolderErrorsDefault);
                }
            }
            return errors.ToString().Trim();
        }

        private void ImportFile(CLS_BookTable master, string file, LoaderSettingsDto settings)
        {
            XElement comprobante = XDocument.Load(file).Root;
            if (comprobante == null || comprobante.Name.LocalName != "Comprobante")
                throw new Exception("El archivo no es un CFDI");
            XElement emisor = Child(comprobante, "Emisor");
            XElement receptor = Child(comprobante, "Receptor");
            XElement timbre = comprobante.Descendants().FirstOrDefault(e => e.Name.LocalName == "TimbreFiscalDigital");
            string uuid = Attribute(timbre, "UUID").ToUpper();
            if (string.IsNullOrWhiteSpace(uuid))
                throw new Exception("El CFDI no esta timbrado");

            string rfcEmisor = Attribute(emisor, "Rfc", "rfc");
            string rfcReceptor = Attribute(receptor, "Rfc", "rfc");
            string company = (settings.RFCCompany ?? string.Empty).Trim();
            bool issued = rfcEmisor.Equals(company, StringComparison.OrdinalIgnoreCase);
            if (company.Length > 0 && !issued && !rfcReceptor.Equals(company, StringComparison.OrdinalIgnoreCase))
                throw new Exception(string.Format("El CFDI no pertenece a la compañia {0}", company));

            DateTime fecha = DateTime.Parse(Attribute(comprobante, "Fecha", "fecha"), CultureInfo.InvariantCulture);
            DateTime fechaTimbrado = DateTime.Parse(Attribute(timbre, "FechaTimbrado"), CultureInfo.InvariantCulture);
            List<CLS_FieldValues> fields = new List<CLS_FieldValues>
            {
                new CLS_FieldValues("UUIDSAT", uuid, ModEnums.FieldType.Alfanumerico),
                new CLS_FieldValues("RFCEmisorSAT", rfcEmisor, ModEnums.FieldType.Alfanumerico),
                new CLS_FieldValues("RFCReceptorSAT", rfcReceptor, ModEnums.FieldType.Alfanumerico),
                new CLS_FieldValues("FechaFacturacionSAT", fecha, ModEnums.FieldType.Fecha),
                new CLS_FieldValues("FechaCertificacionSAT", fechaTimbrado, ModEnums.FieldType.Fecha),
                new CLS_FieldValues("FechaTimbradoSAT", fechaTimbrado, ModEnums.FieldType.Fecha),
                new CLS_FieldValues("AnioSAT", fecha.Year, ModEnums.FieldType.NUMERICO),
                new CLS_FieldValues("MesSAT", fecha.Month, ModEnums.FieldType.NUMERICO),
                new CLS_FieldValues("OrigenSAT", issued ? "Clientes" : "Proveedores", ModEnums.FieldType.Alfanumerico),
                new CLS_FieldValues("CanceladoSAT", 0, ModEnums.FieldType.NUMERICO)
            };

            System.Data.DataRow existing = master.SelectFirst("UUIDSAT = @UUID", new Hashtable { { "@UUID", uuid } });
            if (existing == null)
                master.Insert(fields);
            else if (settings.Overwrite)
                master.Update(Convert.ToInt32(existing["NUM_DOC"]), fields);
        }

        private static XElement Child(XElement parent, string name)
        {
            return parent.Elements().FirstOrDefault(e => e.Name.LocalName == name);
        }

        private static string Attribute(XElement element, params string[] names)
        {
            XAttribute attribute = element?.Attributes().FirstOrDefault(a => names.Contains(a.Name.LocalName));
            return attribute?.Value.Trim() ?? string.Empty;
        }

        private static void MoveToErrors(string file, string errorFolder)
        {
            if (string.IsNullOrWhiteSpace(errorFolder) || !File.Exists(file))
                return;
            Directory.CreateDirectory(errorFolder);
            string target = Path.Combine(errorFolder, Path.GetFileName(file));
            if (File.Exists(target))
                File.Delete(target);
            File.Move(file, target);
        }
    }
}
