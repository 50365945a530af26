using System;
using System.Data;
using System.Globalization;
using System.IO;
using System.Linq;
using System.Windows.Forms;
using LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.DefaultBooks;

namespace AuditaNET
{
    /// <summary>
    /// The reader of the SAT portal's list of CFDI that the portal import windows drive through their browser,
    /// written from its callers: the list's columns, its rows read from the page, the folder the XML files are
    /// saved into, and an invoice record from one row.
    /// </summary>
    public class CLS_SATBot
    {
        private static readonly string[] Columns =
        {
            "UUID", "RFC Emisor", "Razón Social Emisor", "RFC Receptor", "Razón Social Receptor",
            "Fecha de Emisión", "Fecha de Timbrado", "PAC", "Total", "Tipo Comprobante", "Estado"
        };

        /// <summary>The portal's columns, then XML (the download link of the row) and Descargado.</summary>
        public static DataTable FormatTable()
        {
            DataTable table = new DataTable();
            foreach (string column in Columns)
            {
                table.Columns.Add(column, typeof(string));
            }
            table.Columns.Add("XML", typeof(string));
            table.Columns.Add("Descargado", typeof(bool));
            return table;
        }

        /// <summary>
        /// Adds to the table the rows of the portal's results on the page: each row of a table of the page that
        /// has a cell for every column, its cells in the portal's order; the row's link, if any, is its XML.
        /// </summary>
        public void getResultsDataTable(WebBrowser Browser, DataTable Table)
        {
            if (Browser.Document == null)
            {
                return;
            }
            foreach (HtmlElement row in Browser.Document.GetElementsByTagName("tr"))
            {
                HtmlElement[] cells = row.GetElementsByTagName("td").Cast<HtmlElement>().ToArray();
                if (cells.Length < Columns.Length)
                {
                    continue;
                }
                DataRow result = Table.NewRow();
                for (int i = 0; i < Columns.Length; i++)
                {
                    result[Columns[i]] = (cells[cells.Length - Columns.Length + i].InnerText ?? string.Empty).Trim();
                }
                HtmlElement link = row.GetElementsByTagName("a").Cast<HtmlElement>().FirstOrDefault();
                if (link != null)
                {
                    result["XML"] = link.GetAttribute("href");
                }
                result["Descargado"] = false;
                Table.Rows.Add(result);
            }
        }

        /// <summary>A new folder, one for each search, where the browser's downloads of the page are saved.</summary>
        public string getFolder(WebBrowser Browser)
        {
            string folder = Path.Combine(Path.GetTempPath(), "AuditaNET", "SAT", DateTime.Now.ToString("yyyyMMddHHmmssfff"));
            Directory.CreateDirectory(folder);
            return folder;
        }

        /// <summary>Marks the row of the UUID as downloaded.</summary>
        public static void ReportRowAsDownloaded(string UUID, DataTable Table)
        {
            foreach (DataRow row in Table.Select(string.Format("[UUID] = '{0}'", UUID.Replace("'", "''"))))
            {
                row["Descargado"] = true;
            }
        }

        /// <summary>
        /// The invoice record of a row of the portal's list: its parties, dates, total and type; issued by the
        /// company (its RFC is the issuer's) it is a client's, else a supplier's, and a payroll receipt by its type.
        /// </summary>
        public static LORVAVEX.MINETRA.Satelites.Facturak.Entity.CLS_gMaestraInfo GetgMaestraInfoFromData(LORVAVEX.MINETRA.Satelites.Facturak.Entity.CLS_gMaestraInfo Info, DataRow Row, SATProcessCore.EntityObjects.CLS_GeneralConfig_Info GeneralConfig, CLS_CompaniaInfo Company)
        {
            Info.uuid = Row["UUID"].ToString();
            Info.RFCEmisor = Row["RFC Emisor"].ToString();
            Info.RazonSocialEmisor = Row["Razón Social Emisor"].ToString();
            Info.RFCReceptor = Row["RFC Receptor"].ToString();
            Info.RazonSocialReceptor = Row["Razón Social Receptor"].ToString();
            DateTime date;
            if (DateTime.TryParse(Row["Fecha de Emisión"].ToString(), out date))
            {
                Info.FechaFacturacion = date;
            }
            if (DateTime.TryParse(Row["Fecha de Timbrado"].ToString(), out date))
            {
                Info.FechaTimbrado = date;
            }
            double total;
            if (double.TryParse(Row["Total"].ToString().Replace("$", "").Replace(",", ""), NumberStyles.Any, CultureInfo.InvariantCulture, out total))
            {
                Info.Total = total;
            }
            Info.TipoComprobante = Row["Tipo Comprobante"].ToString();
            Info.EstatusSAT = Row["Estado"].ToString();
            Info.Cancelado = Info.EstatusSAT.IndexOf("Cancelado", StringComparison.OrdinalIgnoreCase) >= 0;
            if (Info.TipoComprobante.IndexOf("Nómina", StringComparison.OrdinalIgnoreCase) >= 0)
            {
                Info.Origen = BO_LibraryGuardata.gEnumOrigenes.Recibos_de_Nómina.Value;
            }
            else if (Company != null && string.Equals(Info.RFCEmisor, Company.Rfc, StringComparison.OrdinalIgnoreCase))
            {
                Info.Origen = BO_LibraryGuardata.gEnumOrigenes.Clientes.Value;
            }
            else
            {
                Info.Origen = BO_LibraryGuardata.gEnumOrigenes.Proveedores.Value;
            }
            return Info;
        }
    }

    /// <summary>The origins of the invoices in the SAT books, by the names the books store.</summary>
    public static class BO_LibraryGuardata
    {
        public sealed class gEnumOrigenes
        {
            public static readonly gEnumOrigenes Clientes = new gEnumOrigenes("Clientes");
            public static readonly gEnumOrigenes Proveedores = new gEnumOrigenes("Proveedores");
            public static readonly gEnumOrigenes Recibos_de_Nómina = new gEnumOrigenes("Recibos de Nómina");

            public string Value { get; }

            private gEnumOrigenes(string value)
            {
                Value = value;
            }
        }
    }

    /// <summary>The kind of the SAT's daily counts of CFDI, as their data class takes it (issued 0, received 1).</summary>
    public enum SatCFDITypeEnum
    {
        Invoice = 0,
        Received = 1
    }
}
