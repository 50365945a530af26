/*
 * Automates the SAT CFDI portal inside a Windows Forms WebBrowser to find issued and received
 * CFDIs over a date span, which is cut into time ranges that are searched one at a time and
 * tracked in static DataTables. SetInitialsRanksInvoice and SetInitialsRanksReceived seed
 * AllRanks, and for received CFDIs also MonthsOfReceived. NextRankInvoice and NextRankReceived
 * then fill the search form for the newest pending rank and poll the page until a result panel
 * shows. Each rank is then closed as empty, split in two when the portal shows its record-limit
 * panel, or scraped. Scraped rows go to the database through CLS_SATProcess_DAL, or into
 * dtMetadata when IsMetadata is set, and saved batches start AuditaNET.exe helper processes. All
 * run state lives in static members, each table must be created by its Verify*Columns method
 * before use, and waits rely on a Windows Forms timer pumped by Application.DoEvents.
 */
using System;
using System.Collections.Generic;
using System.Data;
using System.IO;
using System.Linq;
using System.Threading;
using System.Windows.Forms;
using LORVAVEX.MINETRA.CoreFoundation.Guarata_Core;
using LORVAVEX.MINETRA.Foundation;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.DataLayer.SATProcess;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.SATProcess;
using LORVAVEX.EVRERA;
using DevExpress.XtraEditors;
using LORVAVEX.MINETRA.Satelites.Guardata.Core.EntityObjects;
using LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.DefaultBooks;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.DataLayer.NET;
using System.Diagnostics;

namespace LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer.SATProcess
{
    // Process here is the system's: the library's namespace BusinessLayer.Process would hide it from the usings above
    using Process = System.Diagnostics.Process;

    // the browser control: inside the Core namespace the name alone means the Core.WebBrowser namespace
    using WebBrowser = System.Windows.Forms.WebBrowser;
    public class CLS_SATProcess
    {
        /// <summary>
        /// Read without null checks by CanSearchMonth (TryMonth), GetMaestraFromMetadata
        /// (TipoFecha) and the rank seeding methods (IntervalDays, PartDay1, PartDay2), so it has
        /// to be assigned before any of them runs.
        /// </summary>
        public static CLS_GeneralConfig_Info GeneralConfig;

        /// <summary>
        /// Searches allowed per page load. When NumClickSearch or NumClickSearchReceived has
        /// reached this value, the Next* methods reset the counter, set the Expired flag and reload
        /// the query page instead of searching, so the call after the 200th search reloads.
        /// </summary>
        private const int LimitAttempts = 200;

        /// <summary>
        /// Portal addresses. The two query pages are the targets of every reload after a timeout or
        /// the attempt limit, and LoadSATProcessCFDI builds download URLs on a prefix equal to
        /// MainPage.
        /// </summary>
        public class SATLinks
        {
            public const string MainPage = "https://portalcfdi.facturaelectronica.sat.gob.mx/";
            public const string FIELPage = "https://cfdiau.sat.gob.mx/nidp/app/login?id=SATx509Custom";
            public const string InvoicePage = "https://portalcfdi.facturaelectronica.sat.gob.mx/ConsultaEmisor.aspx/";
            public const string ReceivedPage = "https://portalcfdi.facturaelectronica.sat.gob.mx/ConsultaReceptor.aspx/";
            public const string LogoutPartPage = "https://cfdiau.sat.gob.mx/nidp/lofc.jsp";
            public const string LoginPartPage = "https://cfdiau.sat.gob.mx/nidp/wsfed/ep?id=SATUPCFDiCon";
            public const string LogoutLink = "/logout.aspx?salir=y";
        }

        /// <summary>
        /// Column names of the static DataTables. Each nested class lists the columns that one
        /// Verify*Columns method creates, and the filters built with string.Format rely on these
        /// exact names.
        /// </summary>
        public class ColumnNames
        {
            public class CFDITypeSelected
            {
                public const string Id = "Id";
                public const string Finished = "Finished";
            }

            /// <summary>
            /// Columns of AllRanks. Id is the primary key and ParentId is the rank a split came
            /// from (0 for seeded and month ranks). Processed marks a finished search, and
            /// CanDownload stays DBNull until UpdateRank or UpdateRankByMonth records whether the
            /// range had results.
            /// </summary>
            public class Ranks
            {
                public const string Id = "Id";
                public const string InitialDate = "InitialDate";
                public const string FinalDate = "FinalDate";
                public const string CFDIType = "CFDIType";
                public const string ParentId = "ParentId";
                public const string Processed = "Processed";
                public const string CanDownload = "CanDownload";
            }

            /// <summary>
            /// Columns of the batch that BuildAndSaveCFDIs sends to the database. Downloaded and
            /// Imported are always written as 0 here and Cancelled as 1 or 0, while
            /// DateCancellation is filled only for cancelled rows.
            /// </summary>
            public class SATProcessCFDI
            {
                public const string SessionId = "SessionId";
                public const string UUID = "UUID";
                public const string CFDIType = "CFDIType";
                public const string URL = "URL";
                public const string Downloaded = "Downloaded";
                public const string Imported = "Imported";
                public const string Cancelled = "Cancelled";
                public const string DateCancellation = "DateCancellation";
            }

            /// <summary>
            /// Columns for cancelled CFDIs. LoadSATProcessCFDI fills every column for cancelled
            /// received rows, while LoadSATCFDICancelled fills only UUID and FechaCancelacion.
            /// </summary>
            public class SATProcessCANC
            {
                public const string SessionId = "SessionId";
                public const string UUID = "UUID";
                public const string EmisorRFC = "EmisorRFC";
                public const string EmisorRS = "EmisorRS";
                public const string ReceptorRFC = "ReceptorRFC";
                public const string ReceptorRS = "ReceptorRS";
                public const string FechaEmision = "FechaEmision";
                public const string FechaTimbrado = "FechaTimbrado";
                public const string Total = "Total";
                public const string TipoComprobante = "TipoComprobante";
                public const string FechaCancelacion = "FechaCancelacion";
            }

            /// <summary>
            /// Columns of MonthsOfReceived: the first and last second of a whole month, and whether
            /// a month-wide received search has already been queued for it.
            /// </summary>
            public class MonthsReceived
            {
                public const string StartMonth = "StartMonth";
                public const string EndMonth = "EndMonth";
                public const string Checked = "Checked";
            }

            /// <summary>
            /// Value is the code written to the portal's complements dropdown, and Text is what the
            /// editor combo shows.
            /// </summary>
            public class Complements
            {
                public const string Value = "Value";
                public const string Text = "Text";
            }

            /// <summary>
            /// Columns of the RFC queue. RFCType holds the int value of the CFDIType the RFC is
            /// searched under, and IsProcessed closes an entry.
            /// </summary>
            public class RFCs
            {
                public const string Id = "Id";
                public const string RFC = "RFC";
                public const string RFCType = "RFCType";
                public const string IsProcessed = "IsProcessed";
            }

            /// <summary>
            /// Columns of the UUID queue, kept in the same way as the RFC queue, with UUIDType
            /// holding the CFDIType int.
            /// </summary>
            public class UUIDs
            {
                public const string Id = "Id";
                public const string UUID = "UUID";
                public const string UUIDType = "UUIDType";
                public const string IsProcessed = "IsProcessed";
            }

            public class Metadata
            {
                public const string UUID = "UUID";
                public const string RFCEmisor = "RFCEmisor";
                public const string RazonSocialEmisor = "RazonSocialEmisor";
                public const string RFCReceptor = "RFCReceptor";
                public const string RazonSocialReceptor = "RazonSocialReceptor";
                public const string FechaEmision = "FechaEmision";
                public const string FechaCertificacion = "FechaCertificacion";
                public const string TipoComprobante = "TipoComprobante";
                public const string Total = "Total";
                public const string Vigente = "Vigente";
                public const string FechaCancelacion = "FechaCancelacion";
            }

            /// <summary>
            /// Columns for rows that can be cancelled without acceptance. TipoComprobante holds the
            /// int of CurrentCFDIType (0 or 1), not the type text the portal shows.
            /// </summary>
            public class CANCEnProceso
            {
                public const string UUID = "UUID";
                public const string EmisorRFC = "EmisorRFC";
                public const string ReceptorRFC = "ReceptorRFC";
                public const string Total = "Total";
                public const string TipoComprobante = "TipoComprobante";
            }
        }

        /// <summary>
        /// Element ids on the portal's query pages, looked up with GetElementById. Most Received
        /// ids equal the Invoice ones, which is why NextRankReceived's wait loop and every
        /// result-table parser can use the Invoice constants on the received page.
        /// </summary>
        public class ControlNamesSAT
        {
            public class Invoice
            {
                public const string UUIDCtrl = "ctl00_MainContent_TxtUUID";
                public const string FolioCtrl = "ctl00_MainContent_RdoFolioFiscal";
                public const string DateCtrl = "ctl00_MainContent_RdoFechas";
                public const string RFCCtrl = "ctl00_MainContent_TxtRfcReceptor";
                /// <summary>
                /// Date text boxes receive the date as dd/MM/yyyy through InnerText, while the
                /// hour, minute and second dropdowns receive unpadded numbers through their value
                /// attribute.
                /// </summary>
                public const string InitialDateCtrl = "ctl00_MainContent_CldFechaInicial2_Calendario_text";
                public const string FinalDateCtrl = "ctl00_MainContent_CldFechaFinal2_Calendario_text";
                public const string SearchCtrl = "ctl00_MainContent_BtnBusqueda";
                public const string ProgressCtrl = "ctl00_MainContent_UpdateProgress1";
                public const string InitialHourCtrl = "ctl00_MainContent_CldFechaInicial2_DdlHora";
                public const string InitialMinuteCtrl = "ctl00_MainContent_CldFechaInicial2_DdlMinuto";
                public const string InitialSecondCtrl = "ctl00_MainContent_CldFechaInicial2_DdlSegundo";
                public const string FinalHourCtrl = "ctl00_MainContent_CldFechaFinal2_DdlHora";
                public const string FinalMinuteCtrl = "ctl00_MainContent_CldFechaFinal2_DdlMinuto";
                public const string FinalSecondCtrl = "ctl00_MainContent_CldFechaFinal2_DdlSegundo";
                public const string NoResultsCtrl = "ctl00_MainContent_PnlNoResultados";
                public const string SiResultCtrl = "ctl00_MainContent_PnlResultados";
                /// <summary>
                /// Receives CurrentSettings.Complement as its value whenever that setting is not
                /// empty.
                /// </summary>
                public const string ComplementCtrl = "ddlComplementos";
                /// <summary>
                /// Checked only after the results panel shows. The panel's mere presence means the
                /// portal hit its record limit for the range, which triggers splitting instead of
                /// scraping.
                /// </summary>
                public const string LimitPanelCtrl = "ctl00_MainContent_PnlLimiteRegistros";
                public const string ResultTableCtrl = "ctl00_MainContent_tblResult";
                /// <summary>
                /// Set to 0 for a cancelled search, and to 1 together with StatusCurrentCtrl set to
                /// 1 for a cancelled-in-process search.
                /// </summary>
                public const string StatusCtrl = "ctl00_MainContent_DdlEstadoComprobante";
                public const string StatusCurrentCtrl = "ddlVigente";
            }

            public class Received
            {
                public const string UUIDCtrl = "ctl00_MainContent_TxtUUID";
                public const string FolioCtrl = "ctl00_MainContent_RdoFolioFiscal";
                public const string DateCtrl = "ctl00_MainContent_RdoFechas";
                public const string RFCCtrl = "ctl00_MainContent_TxtRfcReceptor";
                /// <summary>
                /// The received page is queried by year, month and day plus an hour-minute-second
                /// window. Received ranks are therefore cut within a single day, unless a whole
                /// month is tried with the day left empty.
                /// </summary>
                public const string YearCtrl = "DdlAnio";
                public const string MonthCtrl = "ctl00_MainContent_CldFecha_DdlMes";
                public const string DayCtrl = "ctl00_MainContent_CldFecha_DdlDia";
                public const string InitialHourCtrl = "ctl00_MainContent_CldFecha_DdlHora";
                public const string InitialMinuteCtrl = "ctl00_MainContent_CldFecha_DdlMinuto";
                public const string InitialSecondCtrl = "ctl00_MainContent_CldFecha_DdlSegundo";
                public const string FinalHourCtrl = "ctl00_MainContent_CldFecha_DdlHoraFin";
                public const string FinalMinuteCtrl = "ctl00_MainContent_CldFecha_DdlMinutoFin";
                public const string FinalSecondCtrl = "ctl00_MainContent_CldFecha_DdlSegundofin";
                public const string SearchCtrl = "ctl00_MainContent_BtnBusqueda";
                public const string ProgressCtrl = "ctl00_MainContent_UpdateProgress1";
                public const string NoResultsCtrl = "ctl00_MainContent_PnlNoResultados";
                public const string SiResultCtrl = "ctl00_MainContent_PnlResultados";
                public const string ComplementCtrl = "ddlComplementos";
                public const string LimitPanelCtrl = "ctl00_MainContent_PnlLimiteRegistros";
                public const string StatusCtrl = "ctl00_MainContent_DdlEstadoComprobante";
                public const string StatusCurrentCtrl = "ddlVigente";
            }
        }

        /// <summary>
        /// Stored as its int value in AllRanks, CFDITypeSelected, RFCs, UUIDs and SATProcessCFDI,
        /// and compared as that int in their filters. Changing these numbers would change what
        /// existing rows and filters mean.
        /// </summary>
        public enum CFDIType : int
        {
            Invoice = 0,
            Received = 1,
        }

        public enum ProcessScreen : int
        {
            xANC210015 = 1,
            xANC210016 = 2,
            xANC390010 = 3,
            xANC400010 = 4,
            xANC400011 = 4,
        }
        /// <summary>
        /// Workflow stage marker. In this class only SelectByDate (GoToSelectByDate) and the
        /// timeout and attempt-limit paths (IntoSelectCFDIType) assign it.
        /// </summary>
        public enum SATStep
        {
            Login,
            GoToSelectCFDIType,
            IntoSelectCFDIType,
            GoToSelectByDate,
            IntoSelectByDate,
            SearchFinished,
            SearchFailed,
            Quiet,
            OnlyRefresh,
            None,
            Logout
        }

        public static string CurrentLink { get; set; }
        public static SATStep CurrentStep { get; set; }

        /// <summary>
        /// Chooses which page ids, counters, queues and tables the shared methods use.
        /// BuildAndSaveCFDIs, the parsers and the RFC and UUID queues all read it.
        /// </summary>
        public static CFDIType CurrentCFDIType { get; set; }
        public static string CurrentComplement { get; set; }
        /// <summary>
        /// Bounds of the rank being searched, copied from CurrentRank. They fill the form and feed
        /// the progress refreshes, and for received CFDIs they pick the month whose ranks
        /// UpdateRankByMonth closes.
        /// </summary>
        public static DateTime CurrentInitialDate { get; set; }
        public static DateTime CurrentFinalDate { get; set; }
        /// <summary>
        /// Rank taken from AllRanks when NextRankInvoice or NextRankReceived starts. A default
        /// value, with year 1, means no rank of that type is pending.
        /// </summary>
        public static Rank CurrentRank { get; set; }
        /// <summary>
        /// Set true by LaunchDownload, LaunchImport and LaunchImportReceived. BuildAndSaveCFDIs
        /// starts each helper process only while its flag is false, and this class never sets the
        /// flags back.
        /// </summary>
        public static bool DownloadRunning { get; set; }
        public static bool ImportRunning { get; set; }
        public static bool ImportReceivedRunning { get; set; }

        /// <summary>
        /// Value copy of one AllRanks row. GetLastRankToProcess fills only Initial, Final and CFDI.
        /// </summary>
        public struct Rank
        {
            public DateTime Initial;
            public DateTime Final;
            public CFDIType CFDI;
            public int Amount;
        }

        /// <summary>
        /// One row per CFDI type to search, keyed by the type's int, with Finished marking types
        /// whose search is done.
        /// </summary>
        public static DataTable CFDITypeSelected { get; set; }
        /// <summary>
        /// Every date range to search, pending or done. The Next* methods always take the pending
        /// rank with the highest Id.
        /// </summary>
        public static DataTable AllRanks { get; set; }
        /// <summary>
        /// Whole months of the received span that may be tried with one month-wide search.
        /// SetInitialsRanksReceived fills it and CanSearchMonth consults it.
        /// </summary>
        public static DataTable MonthsOfReceived { get; set; }
        public static DataTable SATProcessCFDI { get; set; }
        public static DataTable SATProcessCANC { get; set; }
        public static DataTable AllComplements { get; set; }
        public static DataTable RFCs { get; set; }
        public static DataTable UUIDs { get; set; }
        public static DataTable CANCEnProceso { get; set; }
        /// <summary>
        /// Current session settings. Id tags every saved row and cookie record and is passed to the
        /// helper processes, and Complement, when not empty, is written to the complements
        /// dropdown.
        /// </summary>
        public static CLS_SATProcess_Info CurrentSettings { get; set; }

        /// <summary>
        /// Set to false whenever a NextRankInvoice call starts, and to true when that call's range
        /// returned results.
        /// </summary>
        public static bool HasResultRanks { get; set; }
        /// <summary>
        /// Month-wide received search state. TrySearchMonth is set when a month rank is queued and
        /// TriedSearchMonth when its form is filled with an empty day, and both return to false
        /// once that search's outcome is recorded.
        /// </summary>
        public static bool TriedSearchMonth { get; set; }
        public static bool TrySearchMonth { get; set; }
        /// <summary>
        /// Comma-terminated list of instants, written as yyyy-MM-dd H:mm:ss, whose range was under
        /// one second wide yet still showed the limit panel, so it could not be split further.
        /// </summary>
        public static string Times500Invoices { get; set; }
        public static string Times500Received { get; set; }

        /// <summary>
        /// SearchCancelled switches the form to cancelled CFDIs and switches BuildAndSaveCFDIs to
        /// status updates. SearchCancelledInProcess additionally routes the scraped rows to
        /// CANCEnProceso.
        /// </summary>
        public static bool SearchCancelled { get; set; }
        public static bool SearchCancelledInProcess { get; set; }
        /// <summary>
        /// Per-batch list of [UUID, cancellation date text] pairs for issued CFDIs, rebuilt for
        /// each cancelled batch. The Amount counters below accumulate across batches.
        /// </summary>
        public static List<string[]> UUIDsCancelled { get; set; }
        public static int AmountUUIDsCancelled { get; set; }
        public static int AmountUUIDsInvoicesCancelled { get; set; }
        public static int AmountUUIDsReceivedCancelled { get; set; }

        public static bool IsAutoImport { get; set; }
        /// <summary>
        /// Searches made since the last reload. NextRankInvoice, NextUUIDInvoice and
        /// NextUUIDReceived share NumClickSearch, and only NextRankReceived uses
        /// NumClickSearchReceived.
        /// </summary>
        public static int NumClickSearch { get; set; }
        public static int NumClickSearchReceived { get; set; }
        /// <summary>
        /// Set true when a search stops on a timeout or on the attempt limit, and set false when
        /// the next search of the same kind starts.
        /// </summary>
        public static bool ExpiredNumClickSearch { get; set; }
        public static bool ExpiredNumClickSearchReceived { get; set; }
        /// <summary>
        /// When not empty, it is written to the RFC box on every range search of the matching type,
        /// and it suppresses the date-range progress refresh. The UUID methods also set it to the
        /// UUID just found.
        /// </summary>
        public static string CurrentRFC { get; set; }
        public static string CurrentUUID { get; set; }
        /// <summary>
        /// Every UUID saved during the run. LoadSATProcessCFDI skips rows whose UUID is already
        /// here, across ranks and batches.
        /// </summary>
        public static List<string> AllUUIDs { get; set; }

        /// <summary>
        /// Count of ranks ever added. AddRank uses it for the next Id, so Ids keep growing even
        /// after ClearRanksProcessed removes rows.
        /// </summary>
        public static int RankCount { get; set; }

        /// <summary>
        /// When true, results go into dtMetadata through BuildMetadata instead of being saved, no
        /// cookie is stored for empty or over-limit ranges, and progress goes to ProgressMetadata.
        /// </summary>
        public static bool IsMetadata { get; set; }
        public static DataTable dtMetadata { get; set; }
        public static CLS_CompaniaInfo CompanyInfo { get; set; }
        /// <summary>
        /// Progress bar whose Tag has to hold total seconds, done seconds and a label, separated by
        /// '|', before RefreshProgressMetadata runs.
        /// </summary>
        public static ProgressBarControl ProgressMetadata { get; set; }
        /// <summary>
        /// True only while SelectByDate waits, so StartWait picks the shorter 60-second timeout.
        /// </summary>
        public static bool IsSelectingByDate { get; set; }

        #region Complementos

        /// <summary>
        /// Looks up the complement code for a displayed text in AllComplements and returns the
        /// first match, or -1 as text when none matches. For example, Terceros returns 32768, the
        /// first of its two rows.
        /// </summary>
        public static string GetValueFromCombo(ComboBoxEdit cmb, string Txt)
        {
            DataRow[] rws = AllComplements.Select(string.Format("{0}='{1}'",
                ColumnNames.Complements.Text,
                Txt));
            return rws != null && rws.Count() > 0 ? rws[0][ColumnNames.Complements.Value].ToString() : "-1";
        }

        /// <summary>
        /// Reverse lookup: returns the display text for a code, or -1 as text when no row has that
        /// code.
        /// </summary>
        public static string GetTextFromCombo(ComboBoxEdit cmb, string Value)
        {
            DataRow[] rws = AllComplements.Select(string.Format("{0}='{1}'",
                ColumnNames.Complements.Value,
                Value));
            return rws != null && rws.Count() > 0 ? rws[0][ColumnNames.Complements.Text].ToString() : "-1";
        }

        /// <summary>
        /// Creates AllComplements if needed, then appends the fixed list of codes and texts to it
        /// and to the combo. Rows are appended on every call, so a second call lists each entry
        /// twice.
        /// </summary>
        public static void VerifyComplementsTable(ComboBoxEdit cmb)
        {
            if (AllComplements == null)
            {
                AllComplements = new DataTable("AllComplements");
            }

            if (AllComplements.Columns.Count == 0)
            {
                AllComplements.Columns.Add(new DataColumn(ColumnNames.Complements.Value, typeof(string)));
                AllComplements.Columns.Add(new DataColumn(ColumnNames.Complements.Text, typeof(string)));
            }

            AllComplements.Rows.Add(new object[] { "0", "No Aplica" });
            AllComplements.Rows.Add(new object[] { "8", "Estándar" });
            AllComplements.Rows.Add(new object[] { "4294967296", "Acreditamiento de IEPS" });
            AllComplements.Rows.Add(new object[] { "8388608", "Aerolíneas" });
            AllComplements.Rows.Add(new object[] { "1073741824", "Certificado de Destrucción" });
            AllComplements.Rows.Add(new object[] { "17179869184", "Comercio Exterior" });
            AllComplements.Rows.Add(new object[] { "274877906944", "Comercio Exterior 1.1" });
            AllComplements.Rows.Add(new object[] { "4", "Compra Venta de Divisas" });
            AllComplements.Rows.Add(new object[] { "16777216", "Consumo de Combustibles" });
            AllComplements.Rows.Add(new object[] { "64", "Donatarias" });
            AllComplements.Rows.Add(new object[] { "256", "Estado De Cuenta Bancario" });
            AllComplements.Rows.Add(new object[] { "8589934592", "Estado de cuenta de combustibles de monederos electrónicos." });
            AllComplements.Rows.Add(new object[] { "68719476736", "INE 1.1" });
            AllComplements.Rows.Add(new object[] { "1024", "Instituciones Educativas Privadas (Pago de colegiatura)" });
            AllComplements.Rows.Add(new object[] { "4096", "Leyendas Fiscales" });
            AllComplements.Rows.Add(new object[] { "524288", "Mis Cuentas" });
            AllComplements.Rows.Add(new object[] { "67108864", "Notarios Públicos" });
            AllComplements.Rows.Add(new object[] { "536870912", "Obras de artes y antigÜedades" });
            AllComplements.Rows.Add(new object[] { "2048", "Otros Derechos e Impuestos" });
            AllComplements.Rows.Add(new object[] { "4194304", "Pago en Especie" });
            AllComplements.Rows.Add(new object[] { "8192", "Persona Física Integrante de Coordinado" });
            AllComplements.Rows.Add(new object[] { "549755813888", "Recepción de Pagos" });
            AllComplements.Rows.Add(new object[] { "128", "Recibo de donativo" });
            AllComplements.Rows.Add(new object[] { "1048576", "Recibo de Pago de Salarios" });
            AllComplements.Rows.Add(new object[] { "137438953472", "Recibo de Pago de Salarios 1.2" });
            AllComplements.Rows.Add(new object[] { "32", "Sector de Ventas al Detalle (Detallista)" });
            AllComplements.Rows.Add(new object[] { "268435456", "Servicios de construcción" });
            AllComplements.Rows.Add(new object[] { "16384", "SPEI de Tercero a Tercero" });
            AllComplements.Rows.Add(new object[] { "2147483648", "Sustitución y renovación vehicular" });
            AllComplements.Rows.Add(new object[] { "32768", "Terceros" });
            AllComplements.Rows.Add(new object[] { "65536", "Terceros" });
            AllComplements.Rows.Add(new object[] { "16", "Turista o Pasajero Extranjero" });
            AllComplements.Rows.Add(new object[] { "33554432", "Vales de Despensa" });
            AllComplements.Rows.Add(new object[] { "134217728", "Vehículo Usado" });
            AllComplements.Rows.Add(new object[] { "2097152", "Venta de Vehiculos" });

            // Combo items are added in table order, so item order matches row order, and later
            // lookups go through the text.
            foreach(DataRow rw in AllComplements.Rows)
            {
                cmb.Properties.Items.Add(rw[ColumnNames.Complements.Text]);
            }
        }

        #endregion

        #region CFDI Types

        /// <summary>
        /// Creates CFDITypeSelected once, with Id as primary key. Later calls leave the existing
        /// table and its rows as they are.
        /// </summary>
        private static void VerifyFindTypeColumns()
        {
            if (CFDITypeSelected == null)
            {
                CFDITypeSelected = new DataTable("CFDITypeSelected");
            }

            if (CFDITypeSelected.Columns.Count == 0)
            {
                CFDITypeSelected.Columns.Add(new DataColumn(ColumnNames.CFDITypeSelected.Id, typeof(int)));
                CFDITypeSelected.Columns.Add(new DataColumn(ColumnNames.CFDITypeSelected.Finished, typeof(bool)));

                DataColumn[] PrimaryKeyColumns = new DataColumn[1];
                PrimaryKeyColumns[0] = CFDITypeSelected.Columns[ColumnNames.CFDITypeSelected.Id];
                CFDITypeSelected.PrimaryKey = PrimaryKeyColumns;
            }
        }

        /// <summary>
        /// Queues a CFDI type as not finished. Adding the same type twice throws a
        /// ConstraintException, because Id is the primary key.
        /// </summary>
        public static void AddCFDIType(CFDIType Id)
        {
            VerifyFindTypeColumns();
            DataRow newRow = CFDITypeSelected.NewRow();
            newRow[ColumnNames.CFDITypeSelected.Id] = Id;
            newRow[ColumnNames.CFDITypeSelected.Finished] = false;
            CFDITypeSelected.Rows.Add(newRow);
        }

        /// <summary>
        /// Marks a queued type as finished. Find returns null for a type that was never added, and
        /// the call then throws a NullReferenceException.
        /// </summary>
        public static void SetCFDITypeAsFinished(CFDIType Id)
        {
            CFDITypeSelected.Rows.Find((int)Id).BeginEdit();
            CFDITypeSelected.Rows.Find((int)Id)[ColumnNames.CFDITypeSelected.Finished] = true;
            CFDITypeSelected.Rows.Find((int)Id).EndEdit();
        }

        /// <summary>
        /// True while any queued type is unfinished. The table has to exist already.
        /// </summary>
        public static bool CanFindCFDIType()
        {
            return CFDITypeSelected.Select(string.Format("{0}=false",
                ColumnNames.CFDITypeSelected.Finished)).Count() > 0;
        }

        /// <summary>
        /// Returns the first unfinished type in primary-key order, so Invoice (0) comes before
        /// Received (1). With none left the indexer throws, so check CanFindCFDIType first.
        /// </summary>
        public static CFDIType GetNextType()
        {
            return (CFDIType)CFDITypeSelected.Select(string.Format("{0}=false",
                ColumnNames.CFDITypeSelected.Finished))[0][ColumnNames.CFDITypeSelected.Id];
        }

        /// <summary>
        /// Marks every queued type as finished, whatever its type.
        /// </summary>
        public static void SetAllCFDITypeAsFinished()
        {
            for (int i = 0; i < CFDITypeSelected.Rows.Count; i++)
            {
                CFDITypeSelected.Rows[i].BeginEdit();
                CFDITypeSelected.Rows[i][ColumnNames.CFDITypeSelected.Finished] = true;
                CFDITypeSelected.Rows[i].EndEdit();
            }
        }

        #endregion

        #region All Ranks

        /// <summary>
        /// Creates AllRanks once, with Id as primary key. The key lets UpdateRank use Rows.Find and
        /// makes an unsorted Select return rows in Id order.
        /// </summary>
        public static void VerifyRankColumns()
        {
            if (AllRanks == null)
            {
                AllRanks = new DataTable("AllRanks");
            }

            if (AllRanks.Columns.Count == 0)
            {
                AllRanks.Columns.Add(new DataColumn(ColumnNames.Ranks.Id, typeof(int)));
                AllRanks.Columns.Add(new DataColumn(ColumnNames.Ranks.InitialDate, typeof(DateTime)));
                AllRanks.Columns.Add(new DataColumn(ColumnNames.Ranks.FinalDate, typeof(DateTime)));
                AllRanks.Columns.Add(new DataColumn(ColumnNames.Ranks.CFDIType, typeof(int)));
                AllRanks.Columns.Add(new DataColumn(ColumnNames.Ranks.ParentId, typeof(int)));
                AllRanks.Columns.Add(new DataColumn(ColumnNames.Ranks.Processed, typeof(bool)));
                AllRanks.Columns.Add(new DataColumn(ColumnNames.Ranks.CanDownload, typeof(bool)));

                DataColumn[] PrimaryKeyColumns = new DataColumn[1];
                PrimaryKeyColumns[0] = AllRanks.Columns[ColumnNames.Ranks.Id];
                AllRanks.PrimaryKey = PrimaryKeyColumns;
            }            
        }

        /// <summary>
        /// Appends a pending rank. The seeding methods call it with ParentId 0, the split branches
        /// with the split rank's Id, and NextRankReceived with 0 for month-wide tries.
        /// </summary>
        public static void AddRank(DateTime Initial, DateTime Final, CFDIType T, int ParentId)
        {
            VerifyRankColumns();
            DataRow newRow = AllRanks.NewRow();
            newRow[ColumnNames.Ranks.InitialDate] = Initial;
            newRow[ColumnNames.Ranks.FinalDate] = Final;
            newRow[ColumnNames.Ranks.CFDIType] = T;
            newRow[ColumnNames.Ranks.ParentId] = ParentId;
            newRow[ColumnNames.Ranks.Processed] = false;
            // DBNull means the rank has not been searched yet. UpdateRank and UpdateRankByMonth
            // later store true or false.
            newRow[ColumnNames.Ranks.CanDownload] = DBNull.Value;
            // Ids run upward from RankCount + 1, so the newest rank has the highest Id and is the
            // next one GetLastRankToProcess returns.
            newRow[ColumnNames.Ranks.Id] = RankCount + 1;
            AllRanks.Rows.Add(newRow);
            RankCount++;
        }

        /// <summary>
        /// Records a finished search for one rank: Processed becomes true, and CanDownload tells
        /// whether rows were scraped from it. An unknown Id makes Find return null and the call
        /// throw.
        /// </summary>
        public static void UpdateRank(int Id, bool CanDownload)
        {
            AllRanks.Rows.Find(Id).BeginEdit();
            AllRanks.Rows.Find(Id)[ColumnNames.Ranks.Processed] = true;
            AllRanks.Rows.Find(Id)[ColumnNames.Ranks.CanDownload] = CanDownload;
            AllRanks.Rows.Find(Id).EndEdit();
        }

        /// <summary>
        /// Closes every rank whose start falls inside the given month, whether pending or not, with
        /// the given CanDownload value. It runs after a month-wide received search, so the per-day
        /// ranks of that month are not searched again.
        /// </summary>
        public static void UpdateRankByMonth(int yy, int mm, bool CanDownload)
        {
            DateTime ini = new DateTime(yy, mm, 1);
            // The month ends one second before the next month starts. For example, month 2 of a
            // non-leap year runs from the 1st 00:00:00 to the 28th 23:59:59.
            DateTime end = ini.AddMonths(1).AddSeconds(-1);
            for (int i = 0; i < AllRanks.Rows.Count; i++)
            {
                DateTime dt = Convert.ToDateTime(AllRanks.Rows[i][ColumnNames.Ranks.InitialDate]);
                if (dt >= ini && dt <= end)
                {
                    AllRanks.Rows[i].BeginEdit();
                    AllRanks.Rows[i][ColumnNames.Ranks.Processed] = true;
                    AllRanks.Rows[i][ColumnNames.Ranks.CanDownload] = CanDownload;
                    AllRanks.Rows[i].EndEdit();
                }
            }
        }

        /// <summary>
        /// Finds a rank's Id from its exact bounds and type, matching the dates through their text
        /// form in the filter. It returns 0 when nothing matches, a value no AddRank Id takes while
        /// RankCount starts at zero.
        /// </summary>
        public static int GetIdRank(DateTime Initial, DateTime Final, CFDIType T)
        {
            int k = 0;
            string flt = string.Format("{0}='{1}' AND {2}='{3}' AND {4}={5}",
                ColumnNames.Ranks.InitialDate, Initial,
                ColumnNames.Ranks.FinalDate, Final,
                ColumnNames.Ranks.CFDIType, (int)T);
            DataRow[] rwsRanks = AllRanks.Select(flt);
            if (rwsRanks != null && rwsRanks.Count() > 0)
            {
                k = (int)rwsRanks[0][ColumnNames.Ranks.Id];
            }
            return k;
        }

        /// <summary>
        /// Returns the pending rank of the given type with the highest Id. When none is pending it
        /// returns a default Rank whose dates are DateTime.MinValue, and callers test Final.Year ==
        /// 1 for that case.
        /// </summary>
        public static Rank GetLastRankToProcess(CFDIType T)
        {
            Rank r = new Rank();
            string flt = string.Format("{0}={1} AND {2}={3}",
                ColumnNames.Ranks.Processed, false,
                ColumnNames.Ranks.CFDIType, (int)T);
            DataRow[] rwsRanks = AllRanks.Select(flt);
            if (rwsRanks != null && rwsRanks.Count() > 0)
            {
                // Rows come back in primary-key order, so the last element is the newest rank.
                // This is why the halves added by a split are searched before older ranks.
                r.Initial = (DateTime)rwsRanks[rwsRanks.Count() - 1][ColumnNames.Ranks.InitialDate];
                r.Final = (DateTime)rwsRanks[rwsRanks.Count() - 1][ColumnNames.Ranks.FinalDate];
                r.CFDI = (CFDIType)rwsRanks[rwsRanks.Count() - 1][ColumnNames.Ranks.CFDIType];
            }
            return r;
        }

        /// <summary>
        /// Marks every pending rank of both types as processed without touching CanDownload, so a
        /// following NextRank* call finds nothing left to search.
        /// </summary>
        public static void SetAllRanksAsProcessed()
        {
            string flt = string.Format("{0}={1}",
                ColumnNames.Ranks.Processed, false);
            DataRow[] rws = AllRanks.Select(flt);
            foreach (DataRow rw in rws)
            {
                rw.BeginEdit();
                rw[ColumnNames.Ranks.Processed] = true;
                rw.EndEdit();
            }
        }

        /// <summary>
        /// Deletes the processed ranks of one type and keeps its pending ranks and all ranks of the
        /// other type. It runs when the attempt limit is reached.
        /// </summary>
        public static void ClearRanksProcessed(CFDIType T)
        {
            List<DataRow> rwsToRemove = new List<DataRow>();
            string flt = string.Format("{0}={1} AND {2}={3}",
                ColumnNames.Ranks.CFDIType, (int)T,
                ColumnNames.Ranks.Processed, true);
            foreach (DataRow rw in AllRanks.Rows)
            {
                if ((int)rw[ColumnNames.Ranks.CFDIType] == (int)T && (bool)rw[ColumnNames.Ranks.Processed])
                {
                    rwsToRemove.Add(rw);
                }
            }

            // Rows are collected first and removed afterwards, because removing from AllRanks.Rows
            // while enumerating it would invalidate the enumerator.
            foreach (DataRow rw in rwsToRemove)
            {
                AllRanks.Rows.Remove(rw);
            }
        }

        #endregion

        #region Months of Received

        /// <summary>
        /// Creates MonthsOfReceived once. It has no primary key, so months are found by filtering
        /// on both bounds.
        /// </summary>
        public static void VerifyMonthColumns()
        {
            if (MonthsOfReceived == null)
            {
                MonthsOfReceived = new DataTable("MonthsOfReceived");
            }

            if (MonthsOfReceived.Columns.Count == 0)
            {
                MonthsOfReceived.Columns.Add(new DataColumn(ColumnNames.MonthsReceived.StartMonth, typeof(DateTime)));
                MonthsOfReceived.Columns.Add(new DataColumn(ColumnNames.MonthsReceived.EndMonth, typeof(DateTime)));
                MonthsOfReceived.Columns.Add(new DataColumn(ColumnNames.MonthsReceived.Checked, typeof(bool)));
            }
        }

        /// <summary>
        /// Adds a month as not yet tried. CheckMonth and CanSearchMonth match a row only if its
        /// bounds equal the month's first second and its last second exactly.
        /// </summary>
        public static void AddMonthReceived(DateTime i, DateTime f)
        {
            VerifyMonthColumns();
            DataRow newRow = MonthsOfReceived.NewRow();
            newRow[ColumnNames.MonthsReceived.StartMonth] = i;
            newRow[ColumnNames.MonthsReceived.EndMonth] = f;
            newRow[ColumnNames.MonthsReceived.Checked] = false;
            MonthsOfReceived.Rows.Add(newRow);
        }

        /// <summary>
        /// Marks the month starting at i as tried, rebuilding its end as the month's last second.
        /// Nothing happens if no row has exactly these bounds.
        /// </summary>
        public static void CheckMonth(DateTime i)
        {
            int totDays = DateTime.DaysInMonth(i.Year, i.Month);
            DateTime fc = new DateTime(i.Year, i.Month, totDays);
            fc = fc.AddDays(1).AddSeconds(-1);
            DataRow[] rwMonth = MonthsOfReceived.Select(string.Format("{0}='{1}' AND {2}='{3}'",
                ColumnNames.MonthsReceived.StartMonth, i,
                ColumnNames.MonthsReceived.EndMonth, fc));
            if (rwMonth != null && rwMonth.Count() > 0)
            {
                rwMonth[0].BeginEdit();
                rwMonth[0][ColumnNames.MonthsReceived.Checked] = true;
                rwMonth[0].EndEdit();
            }
        }

        /// <summary>
        /// True only when the config allows month tries and MonthsOfReceived holds an untried row
        /// whose start equals initial exactly and whose end is the month's last second. A rank
        /// starting mid-month therefore never qualifies.
        /// </summary>
        public static bool CanSearchMonth(DateTime initial)
        {
            //Validar si está habilitada la opción en Config
            if (!GeneralConfig.TryMonth)
                return false;

            if (MonthsOfReceived == null)
                return false;

            if (MonthsOfReceived.Rows.Count == 0)
                return false;

            // For example, when initial is the 1st of a 30-day month, totDays is 30 and fc becomes
            // the 30th at 23:59:59.
            int totDays = DateTime.DaysInMonth(initial.Year, initial.Month);
            DateTime fc = new DateTime(initial.Year, initial.Month, totDays);
            fc = fc.AddDays(1).AddSeconds(-1);
            DataRow[] rwMonth = MonthsOfReceived.Select(string.Format("{0}='{1}' AND {2}='{3}' AND {4}={5}",
                ColumnNames.MonthsReceived.StartMonth, initial,
                ColumnNames.MonthsReceived.EndMonth, fc,
                ColumnNames.MonthsReceived.Checked, false));
            if (rwMonth != null && rwMonth.Count() > 0)
            {
                return true;
            }
            return false;
        }
        #endregion

        #region SATProcessCFDI

        /// <summary>
        /// Creates SATProcessCFDI once. BuildAndSaveCFDIs clears and refills it for every batch, so
        /// it has to exist before the first batch.
        /// </summary>
        public static void VerifySATProcessCFDIColumns()
        {
            if (SATProcessCFDI == null)
            {
                SATProcessCFDI = new DataTable("SATProcessCFDI");
            }

            if (SATProcessCFDI.Columns.Count == 0)
            {
                SATProcessCFDI.Columns.Add(new DataColumn(ColumnNames.SATProcessCFDI.SessionId, typeof(int)));
                SATProcessCFDI.Columns.Add(new DataColumn(ColumnNames.SATProcessCFDI.UUID, typeof(string)));
                SATProcessCFDI.Columns.Add(new DataColumn(ColumnNames.SATProcessCFDI.URL, typeof(string)));
                SATProcessCFDI.Columns.Add(new DataColumn(ColumnNames.SATProcessCFDI.CFDIType, typeof(int)));
                SATProcessCFDI.Columns.Add(new DataColumn(ColumnNames.SATProcessCFDI.Downloaded, typeof(int)));
                SATProcessCFDI.Columns.Add(new DataColumn(ColumnNames.SATProcessCFDI.Imported, typeof(int)));
                SATProcessCFDI.Columns.Add(new DataColumn(ColumnNames.SATProcessCFDI.Cancelled, typeof(int)));
                SATProcessCFDI.Columns.Add(new DataColumn(ColumnNames.SATProcessCFDI.DateCancellation, typeof(DateTime)));
            }
        }

        /// <summary>
        /// Creates SATProcessCANC once. BuildAndSaveCFDIs clears it in both normal and cancelled
        /// batches, so it has to exist before the first one.
        /// </summary>
        public static void VerifySATProcessCANCColumns()
        {
            if (SATProcessCANC == null)
            {
                SATProcessCANC = new DataTable("SATProcessCANC");
            }

            if (SATProcessCANC.Columns.Count == 0)
            {
                SATProcessCANC.Columns.Add(new DataColumn(ColumnNames.SATProcessCANC.SessionId, typeof(int)));
                SATProcessCANC.Columns.Add(new DataColumn(ColumnNames.SATProcessCANC.UUID, typeof(string)));
                SATProcessCANC.Columns.Add(new DataColumn(ColumnNames.SATProcessCANC.EmisorRFC, typeof(string)));
                SATProcessCANC.Columns.Add(new DataColumn(ColumnNames.SATProcessCANC.EmisorRS, typeof(string)));
                SATProcessCANC.Columns.Add(new DataColumn(ColumnNames.SATProcessCANC.ReceptorRFC, typeof(string)));
                SATProcessCANC.Columns.Add(new DataColumn(ColumnNames.SATProcessCANC.ReceptorRS, typeof(string)));
                SATProcessCANC.Columns.Add(new DataColumn(ColumnNames.SATProcessCANC.FechaEmision, typeof(DateTime)));
                SATProcessCANC.Columns.Add(new DataColumn(ColumnNames.SATProcessCANC.FechaTimbrado, typeof(DateTime)));
                SATProcessCANC.Columns.Add(new DataColumn(ColumnNames.SATProcessCANC.Total, typeof(decimal)));
                SATProcessCANC.Columns.Add(new DataColumn(ColumnNames.SATProcessCANC.TipoComprobante, typeof(string)));
                SATProcessCANC.Columns.Add(new DataColumn(ColumnNames.SATProcessCANC.FechaCancelacion, typeof(DateTime)));
            }
        }

        #endregion

        #region Metadata

        /// <summary>
        /// Creates dtMetadata once. BuildMetadata only appends to it, so it accumulates the rows of
        /// every range of a metadata run.
        /// </summary>
        public static void VerifyMetadataColumns()
        {
            if (dtMetadata == null)
            {
                dtMetadata = new DataTable("Metadata");
            }

            if (dtMetadata.Columns.Count == 0)
            {
                dtMetadata.Columns.Add(new DataColumn(ColumnNames.Metadata.UUID, typeof(string)));
                dtMetadata.Columns.Add(new DataColumn(ColumnNames.Metadata.RFCEmisor, typeof(string)));
                dtMetadata.Columns.Add(new DataColumn(ColumnNames.Metadata.RazonSocialEmisor, typeof(string)));
                dtMetadata.Columns.Add(new DataColumn(ColumnNames.Metadata.RFCReceptor, typeof(string)));
                dtMetadata.Columns.Add(new DataColumn(ColumnNames.Metadata.RazonSocialReceptor, typeof(string)));
                dtMetadata.Columns.Add(new DataColumn(ColumnNames.Metadata.FechaEmision, typeof(DateTime)));
                dtMetadata.Columns.Add(new DataColumn(ColumnNames.Metadata.FechaCertificacion, typeof(DateTime)));
                dtMetadata.Columns.Add(new DataColumn(ColumnNames.Metadata.TipoComprobante, typeof(string)));
                dtMetadata.Columns.Add(new DataColumn(ColumnNames.Metadata.Total, typeof(decimal)));
                dtMetadata.Columns.Add(new DataColumn(ColumnNames.Metadata.Vigente, typeof(bool)));
                dtMetadata.Columns.Add(new DataColumn(ColumnNames.Metadata.FechaCancelacion, typeof(DateTime)));
            }
        }

        /// <summary>
        /// Turns one dtMetadata row into a master record. It picks the filing date per
        /// GeneralConfig.TipoFecha, labels the row by whether the company issued it, and looks up
        /// the unclassified grouping for that origin and type. A null row returns null.
        /// </summary>
        public CLS_gMaestraInfo GetMaestraFromMetadata(DataRow rw)
        {
            if (rw == null)
                return null;

            CLS_IoXML_BAL ioXML = new CLS_IoXML_BAL();
            // Only the exact text Fecha de Facturación selects the emission date. Any other
            // setting takes Año and Mes from the certification date.
            DateTime dtInvoice = GeneralConfig.TipoFecha == "Fecha de Facturación" ?
                Convert.ToDateTime(rw[ColumnNames.Metadata.FechaEmision].ToString()) :
                Convert.ToDateTime(rw[ColumnNames.Metadata.FechaCertificacion].ToString());
            int year = dtInvoice.Year;
            string month = ioXML.GetMonthName(dtInvoice);
            string tipoC = ioXML.getTipoComprobante(rw[ColumnNames.Metadata.TipoComprobante].ToString());
            // Rows issued by CompanyInfo.Rfc are labelled Clientes and all others Proveedores, so
            // CompanyInfo has to be set.
            string origen = rw[ColumnNames.Metadata.RFCEmisor].ToString() == CompanyInfo.Rfc ?
                "Clientes" : "Proveedores";
            CLS_AgrupacionesInfo agrInfo = new CLS_AgrupacionesSAT_BAL().GetAgrupacionSinClasificar(origen, tipoC);
            // AgrupacionId falls back to 0 when no unclassified grouping exists for the origin and
            // type.
            int id = agrInfo != null ? agrInfo.Id : 0;
            // A DBNull total becomes 0, Cancelado is the negation of Vigente, and a missing
            // cancellation date becomes default(DateTime).
            CLS_gMaestraInfo eInfo = new CLS_gMaestraInfo()
            {
                uuid = rw[ColumnNames.Metadata.UUID].ToString(),
                RFCEmisor = rw[ColumnNames.Metadata.RFCEmisor].ToString(),
                RazonSocialEmisor = rw[ColumnNames.Metadata.RazonSocialEmisor].ToString(),
                RFCReceptor = rw[ColumnNames.Metadata.RFCReceptor].ToString(),
                RazonSocialReceptor = rw[ColumnNames.Metadata.RazonSocialReceptor].ToString(),
                FechaFacturacion = Convert.ToDateTime(rw[ColumnNames.Metadata.FechaEmision].ToString()),
                FechaTimbrado = Convert.ToDateTime(rw[ColumnNames.Metadata.FechaCertificacion].ToString()),
                Total = rw[ColumnNames.Metadata.Total] != DBNull.Value ? Convert.ToDouble(rw[ColumnNames.Metadata.Total]) : 0,
                TipoComprobante = tipoC,
                Cancelado = !Convert.ToBoolean(rw[ColumnNames.Metadata.Vigente].ToString()),
                FechaCancelacion = rw[ColumnNames.Metadata.FechaCancelacion] == DBNull.Value ? new DateTime() :
                    Convert.ToDateTime(rw[ColumnNames.Metadata.FechaCancelacion]),
                Origen = origen,
                Mes = month,
                Año = year,
                AgrupacionId = id
            };
            return eInfo;
        }

        /// <summary>
        /// Copies the master record's id, UUID, total, dates and parties into a comprobante.
        /// IdgMaestra takes whatever gInfo.ID holds at call time.
        /// </summary>
        public CLS_gComprobanteInfo GetComprobanteFromMaestra(CLS_gMaestraInfo gInfo)
        {
            CLS_gComprobanteInfo cInfo = new CLS_gComprobanteInfo()
            {
                IdgMaestra = gInfo.ID,
                UUID = gInfo.uuid,
                Total = gInfo.Total,
                InvoiceDate = gInfo.FechaFacturacion,
                FechaTimbrado = gInfo.FechaTimbrado,
                EmisorRFC = gInfo.RFCEmisor,
                EmisorRazonSocial = gInfo.RazonSocialEmisor,
                ReceptorRFC = gInfo.RFCReceptor,
                ReceptorRazonSocial = gInfo.RazonSocialReceptor
            };
            return cInfo;
        }

        #endregion

        #region CANCEnProceso

        /// <summary>
        /// Creates CANCEnProceso once. LoadCANCEnProceso only appends, so rows accumulate across
        /// ranges.
        /// </summary>
        public static void VerifyCANCEnProcesoColumns()
        {
            if (CANCEnProceso == null)
            {
                CANCEnProceso = new DataTable("CANCEnProceso");
            }

            if (CANCEnProceso.Columns.Count == 0)
            {
                CANCEnProceso.Columns.Add(new DataColumn(ColumnNames.CANCEnProceso.UUID, typeof(string)));
                CANCEnProceso.Columns.Add(new DataColumn(ColumnNames.CANCEnProceso.EmisorRFC, typeof(string)));
                CANCEnProceso.Columns.Add(new DataColumn(ColumnNames.CANCEnProceso.ReceptorRFC, typeof(string)));
                CANCEnProceso.Columns.Add(new DataColumn(ColumnNames.CANCEnProceso.Total, typeof(decimal)));
                CANCEnProceso.Columns.Add(new DataColumn(ColumnNames.CANCEnProceso.TipoComprobante, typeof(int)));
            }
        }
        #endregion

        /// <summary>
        /// The Next* and Load* methods take a browser parameter with this name, and inside them the
        /// parameter hides this property.
        /// </summary>
        public WebBrowser SATWebBrowser { get; set; }

        /// <summary>
        /// Clicks the search-by-date option for the current type and waits until the RFC box exists
        /// and is enabled, using the 60-second timeout. It returns a Spanish timeout message or an
        /// empty string, and for any other type it does nothing.
        /// </summary>
        public static string SelectByDate(WebBrowser SATWebBrowser)
        {
            CurrentStep = SATStep.GoToSelectByDate;
            if (CurrentCFDIType == CFDIType.Invoice)
            {
                SATWebBrowser.Document.GetElementById(ControlNamesSAT.Invoice.DateCtrl).InvokeMember("Click");

                //  El proceso tiene que hacer click en esta opción y esperar que el control se habilite.
                IsSelectingByDate = true;
                StartWait();
                while (true)
                {
                    // On a timeout the tick handler has already stopped the timer, which is why
                    // this return skips EndWait.
                    if (TimeOutExpired)
                        return "Tiempo de Espera Expirado.";

                    // The wait timer is a Windows Forms timer, so its Tick fires only while
                    // messages are pumped. DoEvents lets both the timer and the browser run inside
                    // this busy loop.
                    Application.DoEvents();
                    HtmlElement ctrl = SATWebBrowser.Document.GetElementById(ControlNamesSAT.Invoice.RFCCtrl);
                    // A missing or still disabled box means the page has not finished switching to
                    // date search, so polling continues.
                    if (ctrl == null || string.Equals(ctrl.GetAttribute("disabled"), "disabled"))
                    {
                        continue;
                    }
                    break;
                }
                EndWait();
                IsSelectingByDate = false;
            }
            else if (CurrentCFDIType == CFDIType.Received)
            {
                SATWebBrowser.Document.GetElementById(ControlNamesSAT.Received.DateCtrl).InvokeMember("Click");
                IsSelectingByDate = true;
                StartWait();
                while (true)
                {
                    //  El proceso tiene que hacer click en esta opción y esperar que el control se habilite.
                    if (TimeOutExpired)
                    {
                        return "Tiempo de Espera Expirado.";
                    }

                    Application.DoEvents();
                    HtmlElement ctrl = SATWebBrowser.Document.GetElementById(ControlNamesSAT.Received.RFCCtrl);
                    if (ctrl == null || string.Equals(ctrl.GetAttribute("disabled"),
                        "disabled"))
                    {
                        continue;
                    }
                    break;
                }
                EndWait();
                IsSelectingByDate = false;
            }

            return string.Empty;
        }

        /// <summary>
        /// Searches issued CFDIs for the newest pending Invoice rank, handles the outcome and calls
        /// itself for the next rank. The chain ends when no rank is pending, when a search times
        /// out, or when the attempt limit forces a reload.
        /// </summary>
        public void NextRankInvoice(WebBrowser SATWebBrowser, CLS_SATProgress SATProgress)
        {
            HasResultRanks = false;
            //Generar siguiente rango
            CurrentRank = GetLastRankToProcess(CFDIType.Invoice);
            // A Final in year 1 is the default Rank, meaning every Invoice rank has been
            // processed.
            if (CurrentRank.Final.Year == 1)
                return;
            CurrentInitialDate = CurrentRank.Initial;
            CurrentFinalDate = CurrentRank.Final;
            // The Id is looked up again from the bounds, because Rank carries no Id.
            int Id = GetIdRank(CurrentInitialDate, CurrentFinalDate, CFDIType.Invoice);

            ExpiredNumClickSearch = false;

            // At the limit, finished ranks are dropped, the counter restarts and the issued page
            // is reloaded. The pending rank stays unsearched for the next round.
            if (NumClickSearch == LimitAttempts)
            {
                ClearRanksProcessed(CFDIType.Invoice);
                NumClickSearch = 0;
                ExpiredNumClickSearch = true;
                CurrentStep = SATStep.IntoSelectCFDIType;
                SATWebBrowser.Navigate(SATLinks.InvoicePage);
                return;
            }

            NumClickSearch++;

            //Definir fechas inicial y final del rango
            SATWebBrowser.Document.GetElementById(ControlNamesSAT.Invoice.InitialDateCtrl).InnerText = CurrentInitialDate.ToString("dd/MM/yyyy");
            // Each time dropdown gets its number without padding; for 09:05:00 the hour is 9 and
            // the minute 5.
            SATWebBrowser.Document.GetElementById(ControlNamesSAT.Invoice.InitialHourCtrl).SetAttribute("value", CurrentInitialDate.Hour.ToString());
            SATWebBrowser.Document.GetElementById(ControlNamesSAT.Invoice.InitialMinuteCtrl).SetAttribute("value", CurrentInitialDate.Minute.ToString());
            SATWebBrowser.Document.GetElementById(ControlNamesSAT.Invoice.InitialSecondCtrl).SetAttribute("value", CurrentInitialDate.Second.ToString());
            SATWebBrowser.Document.GetElementById(ControlNamesSAT.Invoice.FinalDateCtrl).InnerText = CurrentFinalDate.ToString("dd/MM/yyyy");
            SATWebBrowser.Document.GetElementById(ControlNamesSAT.Invoice.FinalHourCtrl).SetAttribute("value", CurrentFinalDate.Hour.ToString());
            SATWebBrowser.Document.GetElementById(ControlNamesSAT.Invoice.FinalMinuteCtrl).SetAttribute("value", CurrentFinalDate.Minute.ToString());
            SATWebBrowser.Document.GetElementById(ControlNamesSAT.Invoice.FinalSecondCtrl).SetAttribute("value", CurrentFinalDate.Second.ToString());

            // Complementos
            if (!string.IsNullOrEmpty(CurrentSettings.Complement))
            {
                //  Se envía el número del complemento seleccionado en la configuración del sistema.
                SATWebBrowser.Document.GetElementById(ControlNamesSAT.Invoice.ComplementCtrl).SetAttribute(
                    "value", CurrentSettings.Complement);
            }

            // CurrentRFC persists between calls, so once it is set, every later issued range
            // search is narrowed to that RFC.
            if (!string.IsNullOrEmpty(CurrentRFC) && CurrentCFDIType == CFDIType.Invoice)
            {
                //El sistema puede pedir la descarga indidual de cada CFDI a partir del RFC del cliente
                SATWebBrowser.Document.GetElementById(ControlNamesSAT.Invoice.RFCCtrl).SetAttribute(
                    "value", CurrentRFC);
            }

            // Both status blocks can apply. When both flags are set, the second block leaves the
            // status dropdown at 1.
            if (SearchCancelled) //Cancelados
            {
                SATWebBrowser.Document.GetElementById(ControlNamesSAT.Invoice.StatusCtrl).SetAttribute(
                    "value", "0");
            }

            if (SearchCancelledInProcess) //Cancelado Sin Aceptación
            {
                SATWebBrowser.Document.GetElementById(ControlNamesSAT.Invoice.StatusCtrl).SetAttribute(
                    "value", "1");
                SATWebBrowser.Document.GetElementById(ControlNamesSAT.Invoice.StatusCurrentCtrl).SetAttribute(
                    "value", "1"); //Vigente
            }

            SATWebBrowser.Document.GetElementById(ControlNamesSAT.Invoice.SearchCtrl).InvokeMember("Click");

            int waitCount = 0;
            bool NoResults = false;
            bool LimitPanelExist = false;
            // The one-second pause comes before the wait timer starts, so it does not count toward
            // the timeout.
            Thread.Sleep(1000);
            // IsSelectingByDate is false here, so the timeout is 180 seconds.
            StartWait();
            while (true)
            {
                //El sistema debe esperar que cargue la siguiente página con los datos de la ida
                if (TimeOutExpired)
                {
                    break;
                }

                Application.DoEvents();
                HtmlElement ProgressBar = SATWebBrowser.Document.GetElementById(ControlNamesSAT.Invoice.ProgressCtrl);
                // The progress indicator hidden with exactly this inline style means the postback
                // has finished. Until then, and while the element is missing, polling continues.
                if (ProgressBar != null && string.Equals(ProgressBar.Style, "display: none;"))
                {
                    //Validar si existen resultados
                    HtmlElement NoResultsctrl = SATWebBrowser.Document.GetElementById(ControlNamesSAT.Invoice.NoResultsCtrl);
                    if (NoResultsctrl != null)
                    {
                        // The no-results panel counts as shown only when its style text is exactly
                        // this string.
                        if (NoResultsctrl != null && string.Equals(NoResultsctrl.Style,
                            "text-align: center; display: inline;"))
                        {
                            NoResults = true;
                            NoResultsctrl = null;
                            break;
                        }
                        else
                        {
                            HtmlElement HasResults = SATWebBrowser.Document.GetElementById(ControlNamesSAT.Invoice.SiResultCtrl);
                            if (HasResults != null && string.Equals(HasResults.Style, "display: inline;"))
                            {
                                // Once the results panel is visible, the limit panel is detected
                                // by its existence alone, not by its style.
                                LimitPanelExist = SATWebBrowser.Document.GetElementById(ControlNamesSAT.Invoice.LimitPanelCtrl) != null;
                                HasResults = null;
                                break;
                            }
                            // waitCount counts polls where the progress indicator is hidden but
                            // neither panel shows, and after 100000 such polls the range is
                            // treated as empty. If the no-results element is missing altogether,
                            // only the timer can end the loop.
                            if (waitCount > 100000)
                            {
                                NoResultsctrl = null;
                                NoResults = true;
                                break;
                            }
                            else
                            {
                                HasResults = null;
                                waitCount++;
                            }
                        }
                    }
                    NoResultsctrl = null;
                }
                ProgressBar = null;
            }
            EndWait();

            // TimeOutExpired is false here unless the timer fired, because StartWait cleared it.
            // On a timeout the rank stays pending, so it is searched again after the reload.
            if (TimeOutExpired)
            {
                ExpiredNumClickSearch = true;
                CurrentStep = SATStep.IntoSelectCFDIType;
                SATWebBrowser.Navigate(SATLinks.InvoicePage);
                return;
            }

            // Empty range: the rank is closed with CanDownload false and the next rank is
            // searched.
            if (NoResults)
            {
                //Si no se encuentran resultados se debe quedar el resultado de "No encontrado" y se continua con el siguiente rango.
                if (!IsMetadata)
                {
                    //Se debe enviar le Cookie al SP de navegación para registrar eso en la tabla
                    string sCookie = XMLSATHandler.getCookie(SATWebBrowser.Document.Url.ToString());
                    // Outside metadata mode, the session id and the browser's cookie for the
                    // current URL are stored through the DAL even when nothing was found.
                    CLS_SATProcess_DAL.SetCookieToProcces(CurrentSettings.Id, sCookie);
                }

                // Progress follows date ranges only, so searches narrowed by CurrentRFC do not
                // refresh it.
                if (string.IsNullOrEmpty(CurrentRFC))
                {
                    if (IsMetadata)
                        RefreshProgressMetadata();
                    else
                        SATProgress.Refresh(CurrentInitialDate, CurrentFinalDate, (int)CurrentCFDIType);
                }

                UpdateRank(Id, false);
                NextRankInvoice(SATWebBrowser, SATProgress);
                return;
            }

            // Over-limit range: the rank is closed without results and replaced by two halves,
            // unless it is already less than one second wide.
            if (LimitPanelExist) //Para Invoice y Received
            {
                #region No hay 500 resultados

                //Debe dividirse el intervalo actual en mitades para cada envio
                //  Eso debe ser hasta atender 500 facturas por envio (Cuando ocurra el caso)
                //  En este caso se debe ver el caso para buscar el punto exacto de dividir el intervalo de tal forma
                //  que se aproxime a 499, ya que si buscara 500 SAT no lo puede atender de acuerdo al sitio web.

                if (!IsMetadata)
                {
                    //Se debe enviar le Cookie al SP de navegación para registrar eso en la tabla
                    string sCookie = XMLSATHandler.getCookie(SATWebBrowser.Document.Url.ToString());
                    CLS_SATProcess_DAL.SetCookieToProcces(CurrentSettings.Id, sCookie);
                }

                UpdateRank(Id, false);

                TimeSpan t = CurrentFinalDate - CurrentInitialDate;
                // A range shorter than a second cannot be halved. Its start is logged in
                // Times500Invoices and the search moves on without scraping that range.
                if (t.TotalSeconds < 1)
                {
                    Times500Invoices = Times500Invoices + string.Format("{0},", CurrentInitialDate.ToString("yyyy-MM-dd H:mm:ss"));
                    NextRankInvoice(SATWebBrowser, SATProgress);
                    return;
                }

                // Halving uses the largest unit with a nonzero part. With t of 10 days, day is 5
                // and the split falls at Initial plus 5 days; with t.Days of 1, the split falls
                // exactly one day after Initial.
                int day = t.Days == 1 ? 1 : t.Days > 1 ? t.Days / 2 : 0;
                DateTime PartInitial = new DateTime();
                DateTime PartFinal = new DateTime();
                bool Allow = true;
                if (day > 0)
                {
                    PartInitial = CurrentInitialDate.AddDays(day).AddSeconds(-1);
                    PartFinal = CurrentInitialDate.AddDays(day);
                }
                else
                {
                    // With less than a day left, hours are halved, and one hour is added when the
                    // half is above 1. With t of 23:59:59, hour is 11, so the ranges become
                    // 00:00:00 to 11:59:59 and 12:00:00 to 23:59:59.
                    int hour = t.Hours == 1 ? 1 : t.Hours > 1 ? t.Hours / 2 : 0;
                    if (hour > 0)
                    {
                        PartInitial = CurrentInitialDate.AddHours(hour + (hour > 1 ? 1 : 0)).AddSeconds(-1);
                        PartFinal = CurrentInitialDate.AddHours(hour + (hour > 1 ? 1 : 0));
                    }
                    else
                    {
                        // Minutes follow the same rule: t of 0:59:59 gives minute 29, plus 1, so
                        // the split falls at Initial plus 30 minutes.
                        int minute = t.Minutes == 1 ? 1 : t.Minutes > 1 ? t.Minutes / 2 : 0;
                        if (minute > 0)
                        {
                            PartInitial = CurrentInitialDate.AddMinutes(minute + (minute > 1 ? 1 : 0)).AddSeconds(-1);
                            PartFinal = CurrentInitialDate.AddMinutes(minute + (minute > 1 ? 1 : 0));
                        }
                        else
                        {
                            // Seconds follow the same rule. t of 59 seconds splits at Initial plus
                            // 30 seconds, and t of 1 second yields two one-instant ranges. If no
                            // unit gives a positive half, no new rank is added.
                            int second = t.Seconds == 1 ? 1 : t.Seconds > 1 ? t.Seconds / 2 : 0;
                            if (second > 0)
                            {
                                PartInitial = CurrentInitialDate.AddSeconds(second + (second > 1 ? 1 : 0)).AddSeconds(-1);
                                PartFinal = CurrentInitialDate.AddSeconds(second + (second > 1 ? 1 : 0));
                            }
                            else
                            {
                                Allow = false;
                            }
                        }
                    }
                }

                if (Allow)
                {
                    // The later half is added first and the earlier half last, so the earlier half
                    // gets the higher Id and is searched next.
                    AddRank(PartFinal, CurrentFinalDate, CFDIType.Invoice, Id);
                    AddRank(CurrentInitialDate, PartInitial, CFDIType.Invoice, Id);
                }
                NextRankInvoice(SATWebBrowser, SATProgress);
                return;

                #endregion
            }
            else
            {
                #region Si hay resultado

                HasResultRanks = true;

                // The rank is closed with CanDownload true before scraping, so it is not left
                // pending if the scrape throws.
                UpdateRank(Id, true);
                if (IsMetadata)
                {
                    BuildMetadata(SATWebBrowser);
                }
                else
                {
                    BuildAndSaveCFDIs(SATWebBrowser, SATProgress);
                }
                // Successful ranges also recurse, so the call stack grows by one frame for each
                // searched rank until the chain ends.
                NextRankInvoice(SATWebBrowser, SATProgress);

                #endregion
            }
        }        
        
        /// <summary>
        /// Searches issued CFDIs by the single UUID in CurrentUUID instead of by date, then saves
        /// the rows. Unlike the rank search, it does not recurse and has no limit-panel handling.
        /// </summary>
        public void NextUUIDInvoice(WebBrowser SATWebBrowser, CLS_SATProgress SATProgress)
        {
            #region Buscar UUID

            ExpiredNumClickSearch = false;

            // Shares NumClickSearch with NextRankInvoice, so range and UUID searches together
            // count toward LimitAttempts.
            if (NumClickSearch == LimitAttempts)
            {
                NumClickSearch = 0;
                ExpiredNumClickSearch = true;
                CurrentStep = SATStep.IntoSelectCFDIType;
                SATWebBrowser.Navigate(SATLinks.InvoicePage);
                return;
            }

            NumClickSearch++;

            //Ingresar el UUID
            if (!string.IsNullOrEmpty(CurrentUUID) && CurrentCFDIType == CFDIType.Invoice)
            {
                //El sistema puede pedir la descarga indidual de cada CFDI a partir del UUID
                SATWebBrowser.Document.GetElementById(ControlNamesSAT.Invoice.UUIDCtrl).SetAttribute(
                    "value", CurrentUUID);
            }
            SATWebBrowser.Document.GetElementById(ControlNamesSAT.Invoice.SearchCtrl).InvokeMember("Click");

            int t = 0;
            bool NoResults = false;
            Thread.Sleep(1000);
            StartWait();
            while (true)
            {
                //El sistema debe esperar que cargue la siguiente página con los datos de la ida
                if (TimeOutExpired)
                {
                    break;
                }

                Application.DoEvents();
                HtmlElement ProgressBar = SATWebBrowser.Document.GetElementById(ControlNamesSAT.Invoice.ProgressCtrl);
                if (ProgressBar != null && string.Equals(ProgressBar.Style, "display: none;"))
                {
                    //Validar si existen resultados
                    HtmlElement NoResultsctrl = SATWebBrowser.Document.GetElementById(ControlNamesSAT.Invoice.NoResultsCtrl);
                    if (NoResultsctrl != null)
                    {
                        if (NoResultsctrl != null && string.Equals(NoResultsctrl.Style,
                            "text-align: center; display: inline;"))
                        {
                            NoResults = true;
                            NoResultsctrl = null;
                            break;
                        }
                        else
                        {
                            HtmlElement HasResults = SATWebBrowser.Document.GetElementById(ControlNamesSAT.Invoice.SiResultCtrl);
                            if (HasResults != null && string.Equals(HasResults.Style, "display: inline;"))
                            {
                                HasResults = null;
                                break;
                            }
                            if (t > 100000)
                            {
                                NoResultsctrl = null;
                                NoResults = true;
                                break;
                            }
                            else
                            {
                                HasResults = null;
                                t++;
                            }
                        }
                    }
                    NoResultsctrl = null;
                }
                ProgressBar = null;
            }
            EndWait();

            if (TimeOutExpired)
            {
                ExpiredNumClickSearch = true;
                CurrentStep = SATStep.IntoSelectCFDIType;
                SATWebBrowser.Navigate(SATLinks.InvoicePage);
                return;
            }

            // An unknown UUID only records the cookie; nothing is saved and progress is not
            // refreshed.
            if (NoResults)
            {
                //Se debe enviar le Cookie al SP de navegación para registrar eso en la tabla
                string sCookie = XMLSATHandler.getCookie(SATWebBrowser.Document.Url.ToString());
                CLS_SATProcess_DAL.SetCookieToProcces(CurrentSettings.Id, sCookie);
                return;
            }

            // Setting CurrentRFC makes BuildAndSaveCFDIs skip the date-range progress refresh, and
            // the value stays set after this call.
            CurrentRFC = CurrentUUID;

            #endregion

            BuildAndSaveCFDIs(SATWebBrowser, SATProgress);
        }       

        /// <summary>
        /// Received counterpart of NextUUIDInvoice. It uses the received page ids, but the same
        /// NumClickSearch and ExpiredNumClickSearch as the issued searches.
        /// </summary>
        public void NextUUIDReceived(WebBrowser SATWebBrowser, CLS_SATProgress SATProgress)
        {
            #region Buscar UUID

            ExpiredNumClickSearch = false;

            if (NumClickSearch == LimitAttempts)
            {
                NumClickSearch = 0;
                ExpiredNumClickSearch = true;
                CurrentStep = SATStep.IntoSelectCFDIType;
                SATWebBrowser.Navigate(SATLinks.ReceivedPage);
                return;
            }

            NumClickSearch++;

            //Ingresar el UUID
            if (!string.IsNullOrEmpty(CurrentUUID) && CurrentCFDIType == CFDIType.Received)
            {
                //El sistema puede pedir la descarga indidual de cada CFDI a partir del UUID
                SATWebBrowser.Document.GetElementById(ControlNamesSAT.Received.UUIDCtrl).SetAttribute(
                    "value", CurrentUUID);
            }
            SATWebBrowser.Document.GetElementById(ControlNamesSAT.Received.SearchCtrl).InvokeMember("Click");

            int t = 0;
            bool NoResults = false;
            Thread.Sleep(1000);
            StartWait();
            while (true)
            {
                //El sistema debe esperar que cargue la siguiente página con los datos de la ida
                if (TimeOutExpired)
                {
                    break;
                }

                Application.DoEvents();
                HtmlElement ProgressBar = SATWebBrowser.Document.GetElementById(ControlNamesSAT.Received.ProgressCtrl);
                if (ProgressBar != null && string.Equals(ProgressBar.Style, "display: none;"))
                {
                    //Validar si existen resultados
                    HtmlElement NoResultsctrl = SATWebBrowser.Document.GetElementById(ControlNamesSAT.Received.NoResultsCtrl);
                    if (NoResultsctrl != null)
                    {
                        if (NoResultsctrl != null && string.Equals(NoResultsctrl.Style,
                            "text-align: center; display: inline;"))
                        {
                            NoResults = true;
                            NoResultsctrl = null;
                            break;
                        }
                        else
                        {
                            HtmlElement HasResults = SATWebBrowser.Document.GetElementById(ControlNamesSAT.Received.SiResultCtrl);
                            if (HasResults != null && string.Equals(HasResults.Style, "display: inline;"))
                            {
                                HasResults = null;
                                break;
                            }
                            if (t > 100000)
                            {
                                NoResultsctrl = null;
                                NoResults = true;
                                break;
                            }
                            else
                            {
                                HasResults = null;
                                t++;
                            }
                        }
                    }
                    NoResultsctrl = null;
                }
                ProgressBar = null;
            }
            EndWait();

            if (TimeOutExpired)
            {
                ExpiredNumClickSearch = true;
                CurrentStep = SATStep.IntoSelectCFDIType;
                SATWebBrowser.Navigate(SATLinks.ReceivedPage);
                return;
            }

            if (NoResults)
            {
                //Se debe enviar le Cookie al SP de navegación para registrar eso en la tabla
                string sCookie = XMLSATHandler.getCookie(SATWebBrowser.Document.Url.ToString());
                CLS_SATProcess_DAL.SetCookieToProcces(CurrentSettings.Id, sCookie);
                return;
            }

            CurrentRFC = CurrentUUID;

            #endregion

            BuildAndSaveCFDIs(SATWebBrowser, SATProgress);
        }

        /// <summary>
        /// Searches received CFDIs for the newest pending Received rank and recurses like
        /// NextRankInvoice. When CanSearchMonth allows, it first tries a whole month in one search.
        /// </summary>
        public void NextRankReceived(WebBrowser SATWebBrowser, CLS_SATProgress SATProgress)
        {
            //Generar siguiente rango
            CurrentRank = GetLastRankToProcess(CFDIType.Received);
            if (CurrentRank.Final.Year == 1)
                return;
            CurrentInitialDate = CurrentRank.Initial;
            CurrentFinalDate = CurrentRank.Final;
            int Id = GetIdRank(CurrentInitialDate, CurrentFinalDate, CFDIType.Received);

            ExpiredNumClickSearchReceived = false;

            // Has its own counter and Expired flag, so issued and received searches reach
            // LimitAttempts independently.
            if (NumClickSearchReceived == LimitAttempts)
            {
                ClearRanksProcessed(CFDIType.Received);
                NumClickSearchReceived = 0;
                ExpiredNumClickSearchReceived = true;
                CurrentStep = SATStep.IntoSelectCFDIType;
                SATWebBrowser.Navigate(SATLinks.ReceivedPage);
                return;
            }

            // The counter grows before the month check, so queueing a month rank also uses up one
            // attempt.
            NumClickSearchReceived++;

            //Definir fechas inicial y final del rango

            //Verificar cuando el rango sea todo un mes primero debemos buscar
            if (CanSearchMonth(CurrentInitialDate))
            {
                // Queues a rank that covers the whole month from CurrentInitialDate. Being the
                // newest rank, it is taken by the recursive call, while the per-day rank that was
                // current stays pending.
                AddRank(CurrentInitialDate, CurrentInitialDate.AddMonths(1).AddSeconds(-1), CFDIType.Received, 0);
                TrySearchMonth = true;
                TriedSearchMonth = false;
                // Marking the month as tried stops CanSearchMonth from queueing it again, so the
                // recursive call fills the form instead.
                CheckMonth(CurrentInitialDate);
                NextRankReceived(SATWebBrowser, SATProgress);
                return;
            }
            else
            {
                //Seleccionar Año
                SATWebBrowser.Document.GetElementById(ControlNamesSAT.Received.YearCtrl)
                    .SetAttribute("value", CurrentInitialDate.Year.ToString());

                //Seleccionar Mes                
                SATWebBrowser.Document.GetElementById(ControlNamesSAT.Received.MonthCtrl)
                    .SetAttribute("value", CurrentInitialDate.Month.ToString());

                //Seleccionar Dia
                if (TrySearchMonth && !TriedSearchMonth)
                {
                    // First pass over a queued month rank: the day dropdown is left empty so the
                    // month is searched at once, with hours taken from the rank's 00:00:00 start
                    // and 23:59:59 end.
                    TriedSearchMonth = true;
                    SATWebBrowser.Document.GetElementById(ControlNamesSAT.Received.DayCtrl)
                        .SetAttribute("value", string.Empty);
                }
                else
                {
                    // Any other search picks the day as two digits, for example 05.
                    SATWebBrowser.Document.GetElementById(ControlNamesSAT.Received.DayCtrl)
                        .SetAttribute("value", CurrentInitialDate.Day.ToString("D2"));
                }


                //Seleccionar Horas de inicio
                SATWebBrowser.Document.GetElementById(ControlNamesSAT.Received.InitialHourCtrl)
                    .SetAttribute("value", CurrentInitialDate.Hour.ToString());
                SATWebBrowser.Document.GetElementById(ControlNamesSAT.Received.InitialMinuteCtrl)
                    .SetAttribute("value", CurrentInitialDate.Minute.ToString());
                SATWebBrowser.Document.GetElementById(ControlNamesSAT.Received.InitialSecondCtrl)
                    .SetAttribute("value", CurrentInitialDate.Second.ToString());

                //Seleccionar Horas de final
                SATWebBrowser.Document.GetElementById(ControlNamesSAT.Received.FinalHourCtrl)
                    .SetAttribute("value", CurrentFinalDate.Hour.ToString());
                SATWebBrowser.Document.GetElementById(ControlNamesSAT.Received.FinalMinuteCtrl)
                    .SetAttribute("value", CurrentFinalDate.Minute.ToString());
                SATWebBrowser.Document.GetElementById(ControlNamesSAT.Received.FinalSecondCtrl)
                    .SetAttribute("value", CurrentFinalDate.Second.ToString());
            }                

            // Complementos
            if (!string.IsNullOrEmpty(CurrentSettings.Complement))
            {
                //  Se envía el número del complemento seleccionado en la configuración del sistema.
                SATWebBrowser.Document.GetElementById(ControlNamesSAT.Received.ComplementCtrl).SetAttribute(
                    "value", CurrentSettings.Complement);
            }

            if (!string.IsNullOrEmpty(CurrentRFC) && CurrentCFDIType == CFDIType.Received)
            {
                //El sistema puede pedir la descarga indidual de cada CFDI a partir del RFC del cliente
                SATWebBrowser.Document.GetElementById(ControlNamesSAT.Received.RFCCtrl).SetAttribute(
                    "value", CurrentRFC);
            }

            if (SearchCancelled) //Cancelados
            {
                SATWebBrowser.Document.GetElementById(ControlNamesSAT.Received.StatusCtrl).SetAttribute(
                    "value", "0");
            }

            if (SearchCancelledInProcess) //Cancelado Sin Aceptación
            {
                SATWebBrowser.Document.GetElementById(ControlNamesSAT.Received.StatusCtrl).SetAttribute(
                    "value", "1");
                SATWebBrowser.Document.GetElementById(ControlNamesSAT.Received.StatusCurrentCtrl).SetAttribute(
                    "value", "1"); //Vigente
            }

            SATWebBrowser.Document.GetElementById(ControlNamesSAT.Received.SearchCtrl).InvokeMember("Click");

            int waitCount = 0;
            bool NoResults = false;
            bool LimitPanelExist = false;
            Thread.Sleep(1000);
            StartWait();
            while (true)
            {
                //El sistema debe esperar que cargue la siguiente página con los datos de la ida
                if (TimeOutExpired)
                {
                    break;
                }

                Application.DoEvents();
                // These are the Invoice constants, whose values match the received page's ids, so
                // the same elements are read.
                HtmlElement ProgressBar = SATWebBrowser.Document.GetElementById(ControlNamesSAT.Invoice.ProgressCtrl);
                if (ProgressBar != null && string.Equals(ProgressBar.Style, "display: none;"))
                {
                    //Validar si existen resultados
                    HtmlElement NoResultsctrl = SATWebBrowser.Document.GetElementById(ControlNamesSAT.Invoice.NoResultsCtrl);
                    if (NoResultsctrl != null)
                    {
                        if (NoResultsctrl != null && string.Equals(NoResultsctrl.Style,
                            "text-align: center; display: inline;"))
                        {
                            NoResults = true;
                            NoResultsctrl = null;
                            break;
                        }
                        else
                        {
                            HtmlElement HasResults = SATWebBrowser.Document.GetElementById(ControlNamesSAT.Invoice.SiResultCtrl);
                            if (HasResults != null && string.Equals(HasResults.Style, "display: inline;"))
                            {
                                LimitPanelExist = SATWebBrowser.Document.GetElementById(ControlNamesSAT.Invoice.LimitPanelCtrl) != null;
                                HasResults = null;
                                break;
                            }
                            if (waitCount > 100000)
                            {
                                NoResultsctrl = null;
                                NoResults = true;
                                break;
                            }
                            else
                            {
                                HasResults = null;
                                waitCount++;
                            }
                        }
                    }
                    NoResultsctrl = null;
                }
                ProgressBar = null;
            }
            EndWait();

            if (TimeOutExpired)
            {
                ExpiredNumClickSearchReceived = true;
                CurrentStep = SATStep.IntoSelectCFDIType;
                SATWebBrowser.Navigate(SATLinks.ReceivedPage);
                return;
            }

            if (NoResults)
            {
                //Si no se encuentran resultados se debe quedar el resultado de "No encontrado" y se continua con el siguiente rango.
                if (!IsMetadata)
                {
                    //Se debe enviar le Cookie al SP de navegación para registrar eso en la tabla
                    string sCookie = XMLSATHandler.getCookie(SATWebBrowser.Document.Url.ToString());
                    CLS_SATProcess_DAL.SetCookieToProcces(CurrentSettings.Id, sCookie);
                }

                if (string.IsNullOrEmpty(CurrentRFC))
                {
                    if (IsMetadata)
                        RefreshProgressMetadata();
                    else
                        SATProgress.Refresh(CurrentInitialDate, CurrentFinalDate, (int)CurrentCFDIType);
                }

                // Empty month-wide search: every rank starting in that month is closed as empty,
                // so the month's per-day ranks are skipped.
                if (TriedSearchMonth)
                {
                    int yy = CurrentInitialDate.Year;
                    int mm = CurrentInitialDate.Month;
                    UpdateRankByMonth(yy, mm, false);
                    TrySearchMonth = false;
                    TriedSearchMonth = false;
                }
                else
                {
                    UpdateRank(Id, false);
                }

                NextRankReceived(SATWebBrowser, SATProgress);
                return;
            }

            if (LimitPanelExist)
            {
                #region No hay 500 resultados

                if (!IsMetadata)
                {
                    //Se debe enviar le Cookie al SP de navegación para registrar eso en la tabla
                    string sCookie = XMLSATHandler.getCookie(SATWebBrowser.Document.Url.ToString());
                    CLS_SATProcess_DAL.SetCookieToProcces(CurrentSettings.Id, sCookie);
                }

                UpdateRank(Id, false);

                // A month that hits the limit is closed only as a month rank. Its per-day ranks
                // are still pending and are searched one by one next.
                if (TriedSearchMonth)
                {
                    //La búsqueda por mes se descarta y se continúa con los rangos del mes
                    TrySearchMonth = false;
                    TriedSearchMonth = false;
                }
                else
                {
                    //Debe dividirse el intervalo actual en mitades para cada envio
                    //  Eso debe ser hasta atender 500 facturas por envio (Cuando ocurra el caso)
                    //  Se dividen las horas, luego los minutos y al final los segundos.

                    TimeSpan t = CurrentFinalDate - CurrentInitialDate;
                    if (t.TotalSeconds < 1)
                    {
                        Times500Received = Times500Received + string.Format("{0},", CurrentInitialDate.ToString("yyyy-MM-dd H:mm:ss"));                        
                        NextRankReceived(SATWebBrowser, SATProgress);
                        return;
                    }

                    DateTime PartInitial = new DateTime();
                    DateTime PartFinal = new DateTime();
                    bool Allow = true;

                    // Received ranks are split by hours, then minutes, then seconds, with the same
                    // half-plus-one rule as issued ranks. Days are not considered, because
                    // received ranks are seeded at most one day wide.
                    int hour = t.Hours == 1 ? 1 : t.Hours > 1 ? t.Hours / 2 : 0;
                    if (hour > 0)
                    {
                        PartInitial = CurrentInitialDate.AddHours(hour + (hour > 1 ? 1 : 0)).AddSeconds(-1);
                        PartFinal = CurrentInitialDate.AddHours(hour + (hour > 1 ? 1 : 0));
                    }
                    else
                    {
                        int minute = t.Minutes == 1 ? 1 : t.Minutes > 1 ? t.Minutes / 2 : 0;
                        if (minute > 0)
                        {
                            PartInitial = CurrentInitialDate.AddMinutes(minute + (minute > 1 ? 1 : 0)).AddSeconds(-1);
                            PartFinal = CurrentInitialDate.AddMinutes(minute + (minute > 1 ? 1 : 0));
                        }
                        else
                        {
                            int second = t.Seconds == 1 ? 1 : t.Seconds > 1 ? t.Seconds / 2 : 0;
                            if (second > 0)
                            {
                                PartInitial = CurrentInitialDate.AddSeconds(second + (second > 1 ? 1 : 0)).AddSeconds(-1);
                                PartFinal = CurrentInitialDate.AddSeconds(second + (second > 1 ? 1 : 0));
                            }
                            else
                            {
                                Allow = false;
                            }
                        }
                    }

                    if (Allow)
                    {
                        // As in the issued split, the earlier half is added last, so it is
                        // searched next.
                        AddRank(PartFinal, CurrentFinalDate, CFDIType.Received, Id);
                        AddRank(CurrentInitialDate, PartInitial, CFDIType.Received, Id);
                    }
                }
                NextRankReceived(SATWebBrowser, SATProgress);
                return;

                #endregion
            }
            else
            {
                #region Si hay resultado

                // A month-wide search with results closes every rank of that month as
                // downloadable, then scrapes the month's rows once.
                if (TriedSearchMonth)
                {
                    int yy = CurrentInitialDate.Year;
                    int mm = CurrentInitialDate.Month;
                    UpdateRankByMonth(yy, mm, true);
                    TrySearchMonth = false;
                    TriedSearchMonth = false;
                }
                else
                {
                    UpdateRank(Id, true);
                }
                if (IsMetadata)
                {
                    BuildMetadata(SATWebBrowser);
                }
                else
                {
                    BuildAndSaveCFDIs(SATWebBrowser, SATProgress);
                }
                NextRankReceived(SATWebBrowser, SATProgress);

                #endregion
            }
        }

        /// <summary>
        /// Handles the rows of one result page. A normal search parses them into SATProcessCFDI and
        /// SATProcessCANC, stores the cookie, inserts both tables and starts the helper processes
        /// not yet running. A cancelled search updates statuses or collects in-process
        /// cancellations instead.
        /// </summary>
        private void BuildAndSaveCFDIs(WebBrowser SATWebBrowser, CLS_SATProgress SATProgress)
        {
            if (!SearchCancelled)
            {
                // Both tables hold only the current page's batch, so they are emptied before
                // parsing. AllUUIDs keeps the run-wide list that stops UUIDs from being added
                // twice.
                SATProcessCFDI.Rows.Clear();
                SATProcessCANC.Rows.Clear();

                if (AllUUIDs == null)
                {
                    AllUUIDs = new List<string>();
                }

                LoadSATProcessCFDI(SATWebBrowser);

                string sCookie = XMLSATHandler.getCookie(SATWebBrowser.Document.Url.ToString());
                // Unlike the empty-range paths, a non-empty message from the DAL here stops the
                // batch by throwing before anything is inserted.
                string MsgError = CLS_SATProcess_DAL.SetCookieToProcces(CurrentSettings.Id, sCookie);
                if (!string.IsNullOrEmpty(MsgError))
                {
                    throw new Exception(MsgError);
                }

                CLS_SATProcess_DAL.InsertCFDI(SATProcessCFDI);
                CLS_SATProcess_DAL.InsertCANC(SATProcessCANC);
                // The helpers start after the first insert of the run, and their flags keep them
                // from being started again for later batches.
                if (!DownloadRunning)
                {
                    LaunchDownload();
                }
                // Only the import helper for the current type is started; the other one starts
                // when a batch of that type is saved.
                if (CurrentCFDIType == CFDIType.Invoice && !ImportRunning)
                {
                    LaunchImport();
                }
                if (CurrentCFDIType == CFDIType.Received && !ImportReceivedRunning)
                {
                    LaunchImportReceived();
                }
            }
            else
            {
                if (SearchCancelledInProcess)
                {
                    LoadCANCEnProceso(SATWebBrowser);
                }
                else
                {
                    // The list is replaced for each batch, so SetStatusByUUIDs and the counters
                    // below see only this page's rows.
                    UUIDsCancelled = new List<string[]>();

                    SATProcessCANC.Rows.Clear();

                    LoadSATCFDICancelled(SATWebBrowser);

                    // Issued cancellations go to the DAL as pairs of UUID and date text with the
                    // status Cancelado, and received ones go as the SATProcessCANC table.
                    if (CurrentCFDIType == CFDIType.Invoice)
                    {
                        CLS_SATProcess_DAL.SetStatusByUUIDs(
                            UUIDsCancelled,
                            "Cancelado"
                        );

                        AmountUUIDsCancelled += UUIDsCancelled.Count;
                        AmountUUIDsInvoicesCancelled += UUIDsCancelled.Count;

                        // FoundCancelled receives this batch's count, while the Amount counters
                        // keep the running totals.
                        SATProgress.FoundCancelled = UUIDsCancelled.Count;
                    }
                    if (CurrentCFDIType == CFDIType.Received)
                    {
                        CLS_SATProcess_DAL.SetStatusByUUID(SATProcessCANC);

                        AmountUUIDsCancelled += SATProcessCANC.Rows.Count;
                        AmountUUIDsReceivedCancelled += SATProcessCANC.Rows.Count;

                        SATProgress.FoundCancelled = SATProcessCANC.Rows.Count;
                    }
                }

            }

            if (string.IsNullOrEmpty(CurrentRFC))
            {
                SATProgress.Refresh(CurrentInitialDate, CurrentFinalDate, (int)CurrentCFDIType);
            }
        }

        /// <summary>
        /// Parses the current page's result table. Rows after the first tr of each child element
        /// that have exactly 22 cells and an unseen UUID become SATProcessCFDI rows, and cancelled
        /// received rows are also copied into SATProcessCANC with parties, dates, type and total.
        /// </summary>
        public void LoadSATProcessCFDI(WebBrowser m_Browser)
        {
            foreach (HtmlElement oItem in ((HtmlElement)m_Browser.Document.GetElementById(ControlNamesSAT.Invoice.ResultTableCtrl)).Children)
            {
                HtmlElementCollection TRItems = oItem.GetElementsByTagName("tr");

                int ini = 0;
                foreach (HtmlElement tr in TRItems)
                {
                    // The first tr under each child is the header row and is skipped; ini restarts
                    // for every child.
                    if (ini == 0)
                    {
                        ini++;
                        continue;
                    }

                    HtmlElementCollection TDItems = tr.GetElementsByTagName("td");

                    // Cells are read by position: 0 download button, 8 UUID, 9 to 12 issuer and
                    // receiver RFC and name, 13 and 14 emission and certification dates, 16 total,
                    // 17 type, 19 state and 21 cancellation date. Rows with any other cell count
                    // are ignored.
                    if (TDItems != null && TDItems.Count == 22 && !AllUUIDs.Contains(TDItems[8].InnerText))
                    //Este condicional evita agregar un UUID que se repite en la tabla.
                    {
                        AllUUIDs.Add(TDItems[8].InnerText);

                        DataRow newRow = SATProcessCFDI.NewRow();

                        // The download path is the button's HTML text from RecuperaCfdi up to the
                        // first quote-comma-quote sequence, prefixed with the portal root. Rows
                        // without the button keep a DBNull URL.
                        if (TDItems[0].GetElementsByTagName("span")["BtnDescarga"] != null)
                        {
                            //Se extrae la ruta de descarga del botón de descarga.
                            int ini1 = TDItems[0].GetElementsByTagName("span")["BtnDescarga"].OuterHtml.IndexOf("RecuperaCfdi");
                            int fin1 = TDItems[0].GetElementsByTagName("span")["BtnDescarga"].OuterHtml.IndexOf("','");

                            newRow[ColumnNames.SATProcessCFDI.URL] = "https://portalcfdi.facturaelectronica.sat.gob.mx/" +
                                TDItems[0].GetElementsByTagName("span")["BtnDescarga"].OuterHtml.Substring(ini1, fin1 - ini1);
                        }

                        newRow[ColumnNames.SATProcessCFDI.UUID] = !string.IsNullOrEmpty(TDItems[8].InnerText) ?
                            TDItems[8].InnerText : string.Empty;
                        // A state text containing CANCELADO, in upper case, marks the row as
                        // cancelled, and only then is the cancellation date parsed from cell 21.
                        newRow[ColumnNames.SATProcessCFDI.Cancelled] = TDItems[19].InnerText.ToUpper().Contains("CANCELADO") ? 1 : 0;
                        newRow[ColumnNames.SATProcessCFDI.SessionId] = CurrentSettings.Id;
                        newRow[ColumnNames.SATProcessCFDI.CFDIType] = CurrentCFDIType;
                        newRow[ColumnNames.SATProcessCFDI.Downloaded] = 0;
                        newRow[ColumnNames.SATProcessCFDI.Imported] = 0;

                        if (newRow[ColumnNames.SATProcessCFDI.Cancelled].ToString().Equals("1"))
                        {
                            newRow[ColumnNames.SATProcessCFDI.DateCancellation] = Convert.ToDateTime(TDItems[21].InnerText);
                        }

                        SATProcessCFDI.Rows.Add(newRow);

                        //Agregamos los Cancelados de Recibidos
                        if (Convert.ToBoolean(newRow[ColumnNames.SATProcessCFDI.Cancelled]) &&
                            CurrentCFDIType == CFDIType.Received)
                        {
                            // Cancelled received rows are copied into SATProcessCANC, so
                            // BuildAndSaveCFDIs inserts them as cancellations too.
                            DataRow nRow = SATProcessCANC.NewRow();

                            nRow[ColumnNames.SATProcessCANC.SessionId] = CurrentSettings.Id;
                            nRow[ColumnNames.SATProcessCANC.UUID] = !string.IsNullOrEmpty(TDItems[8].InnerText) ?
                                TDItems[8].InnerText : string.Empty;
                            nRow[ColumnNames.SATProcessCANC.EmisorRFC] = TDItems[9].InnerText;
                            nRow[ColumnNames.SATProcessCANC.EmisorRS] = TDItems[10].InnerText;
                            nRow[ColumnNames.SATProcessCANC.ReceptorRFC] = TDItems[11].InnerText;
                            nRow[ColumnNames.SATProcessCANC.ReceptorRS] = TDItems[12].InnerText;
                            nRow[ColumnNames.SATProcessCANC.FechaEmision] = Convert.ToDateTime(TDItems[13].InnerText);
                            nRow[ColumnNames.SATProcessCANC.FechaTimbrado] = Convert.ToDateTime(TDItems[14].InnerText);
                            nRow[ColumnNames.SATProcessCANC.TipoComprobante] = TDItems[17].InnerText;
                            nRow[ColumnNames.SATProcessCANC.FechaCancelacion] = Convert.ToDateTime(TDItems[21].InnerText);
                            try
                            {
                                // The total is parsed after stripping $ and thousands commas, so
                                // $1,234.50 becomes 1234.50. Text that still fails to parse is
                                // stored as DBNull.
                                nRow[ColumnNames.SATProcessCANC.Total] = Convert.ToDecimal(TDItems[16].InnerText.Replace("$", "").Replace(",", ""));
                            }
                            catch
                            {
                                nRow[ColumnNames.SATProcessCANC.Total] = DBNull.Value;
                            }

                            SATProcessCANC.Rows.Add(nRow);
                        }
                    }
                }
            }
        }

        /// <summary>
        /// Parses a cancelled-search page. Issued rows become [UUID, cancellation date text] pairs
        /// in UUIDsCancelled, and received rows become SATProcessCANC rows holding only the UUID
        /// and the parsed cancellation date. Unlike LoadSATProcessCFDI, it does not consult
        /// AllUUIDs.
        /// </summary>
        public void LoadSATCFDICancelled(WebBrowser m_Browser)
        {
            foreach (HtmlElement oItem in ((HtmlElement)m_Browser.Document.GetElementById(ControlNamesSAT.Invoice.ResultTableCtrl)).Children)
            {
                HtmlElementCollection TRItems = oItem.GetElementsByTagName("tr");

                int ini = 0;
                foreach (HtmlElement tr in TRItems)
                {
                    if (ini == 0)
                    {
                        ini++;
                        continue;
                    }

                    HtmlElementCollection TDItems = tr.GetElementsByTagName("td");

                    if (TDItems != null && TDItems.Count == 22)
                    {
                        if (CurrentCFDIType == CFDIType.Invoice)
                        {
                            // The cancellation date stays as text here, and BuildAndSaveCFDIs
                            // hands the pairs to SetStatusByUUIDs unchanged.
                            UUIDsCancelled.Add(new string[] { TDItems[8].InnerText, TDItems[21].InnerText });
                        }
                        if (CurrentCFDIType == CFDIType.Received)
                        {
                            DataRow nRow = SATProcessCANC.NewRow();

                            nRow[ColumnNames.SATProcessCANC.UUID] = TDItems[8].InnerText;
                            nRow[ColumnNames.SATProcessCANC.FechaCancelacion] = Convert.ToDateTime(TDItems[21].InnerText);

                            SATProcessCANC.Rows.Add(nRow);
                        }
                    }
                }
            }
        }

        /// <summary>
        /// Collects rows whose cell 18 reads exactly Cancelable sin aceptación into CANCEnProceso,
        /// with the UUID, both RFCs, the parsed total and the current type's int.
        /// </summary>
        public void LoadCANCEnProceso(WebBrowser m_Browser)
        {
            foreach (HtmlElement oItem in ((HtmlElement)m_Browser.Document.GetElementById(ControlNamesSAT.Invoice.ResultTableCtrl)).Children)
            {
                HtmlElementCollection TRItems = oItem.GetElementsByTagName("tr");

                int ini = 0;
                foreach (HtmlElement tr in TRItems)
                {
                    if (ini == 0)
                    {
                        ini++;
                        continue;
                    }

                    HtmlElementCollection TDItems = tr.GetElementsByTagName("td");

                    // The comparison is exact and case-sensitive, so any other wording or spacing
                    // leaves the row out.
                    if (TDItems != null && TDItems.Count == 22 && TDItems[18].InnerText == "Cancelable sin aceptación")
                    {
                        DataRow nRow = CANCEnProceso.NewRow();

                        nRow[ColumnNames.CANCEnProceso.UUID] = TDItems[8].InnerText;
                        nRow[ColumnNames.CANCEnProceso.EmisorRFC] = TDItems[9].InnerText;
                        nRow[ColumnNames.CANCEnProceso.ReceptorRFC] = TDItems[11].InnerText;

                        nRow[ColumnNames.CANCEnProceso.TipoComprobante] = (int)CurrentCFDIType;
                        try
                        {
                            nRow[ColumnNames.CANCEnProceso.Total] = Convert.ToDecimal(TDItems[16].InnerText.Replace("$", "").Replace(",", ""));
                        }
                        catch
                        {
                            nRow[ColumnNames.CANCEnProceso.Total] = DBNull.Value;
                        }

                        CANCEnProceso.Rows.Add(nRow);
                    }
                }
            }
        }

        /// <summary>
        /// Copies each 22-cell result row into dtMetadata, assigning the dates as text that the
        /// DateTime columns convert on assignment, then advances the metadata progress bar by the
        /// current range.
        /// </summary>
        private void BuildMetadata(WebBrowser m_Browser)
        {
            foreach (HtmlElement oItem in m_Browser.Document.GetElementById(ControlNamesSAT.Invoice.ResultTableCtrl).Children)
            {
                HtmlElementCollection TRItems = oItem.GetElementsByTagName("tr");

                int ini = 0;
                foreach (HtmlElement tr in TRItems)
                {
                    if (ini == 0)
                    {
                        ini++;
                        continue;
                    }

                    HtmlElementCollection TDItems = tr.GetElementsByTagName("td");

                    if (TDItems != null && TDItems.Count == 22)
                    {
                        //En recibidos no se agregan los CFDI donde el emisor es también el receptor
                        if (CurrentCFDIType == CFDIType.Invoice ||
                            (CurrentCFDIType == CFDIType.Received && TDItems[9].InnerText != TDItems[11].InnerText))
                        {
                            DataRow newRow = dtMetadata.NewRow();

                            newRow[ColumnNames.Metadata.UUID] = TDItems[8].InnerText;
                            newRow[ColumnNames.Metadata.RFCEmisor] = TDItems[9].InnerText;
                            newRow[ColumnNames.Metadata.RazonSocialEmisor] = TDItems[10].InnerText;
                            newRow[ColumnNames.Metadata.RFCReceptor] = TDItems[11].InnerText;
                            newRow[ColumnNames.Metadata.RazonSocialReceptor] = TDItems[12].InnerText;
                            newRow[ColumnNames.Metadata.FechaEmision] = TDItems[13].InnerText;
                            newRow[ColumnNames.Metadata.FechaCertificacion] = TDItems[14].InnerText;
                            newRow[ColumnNames.Metadata.TipoComprobante] = TDItems[17].InnerText;
                            // Vigente is 1 when the state text contains VIGENTE, in upper case,
                            // and 0 otherwise. FechaCancelacion is kept only for received rows
                            // that are not current.
                            newRow[ColumnNames.Metadata.Vigente] = TDItems[19].InnerText.ToUpper().Contains("VIGENTE") ? 1 : 0;

                            if (!Convert.ToBoolean(newRow[ColumnNames.Metadata.Vigente]) && CurrentCFDIType == CFDIType.Received)
                            {
                                newRow[ColumnNames.Metadata.FechaCancelacion] = TDItems[21].InnerText;
                            }

                            try
                            {
                                newRow[ColumnNames.Metadata.Total] = Convert.ToDecimal(TDItems[16].InnerText.Replace("$", "").Replace(",", ""));
                            }
                            catch
                            {
                                newRow[ColumnNames.Metadata.Total] = DBNull.Value;
                            }

                            dtMetadata.Rows.Add(newRow);
                        }
                    }
                }
            }

            // Progress advances once per scraped range here; empty ranges advance it from the
            // no-results branches instead.
            RefreshProgressMetadata();
        }

        /// <summary>
        /// Adds the current range's length in seconds to the done count kept in the bar's Tag and
        /// shows done over total as a percentage. It then rewrites the Tag with the new count and a
        /// label for the current type.
        /// </summary>
        private void RefreshProgressMetadata()
        {
            //El Tag guarda: total de segundos|segundos avanzados|tipo
            string[] tagParts = ProgressMetadata.Tag.ToString().Split('|');
            double totalSeconds = Convert.ToDouble(tagParts[0]);
            double doneSeconds = Convert.ToDouble(tagParts[1]);
            // For example, a Tag of 864000|0|Emitidos and a range of 86399 seconds give advanced
            // 86399, about 10 percent. Over-limit ranges never reach this, so only the halves that
            // finish are counted.
            double advanced = (CurrentFinalDate - CurrentInitialDate).TotalSeconds + doneSeconds;
            double percent = 100d * advanced / totalSeconds;

            ProgressMetadata.Tag = string.Format("{0}|{1}|{2}", totalSeconds, advanced,
                CurrentCFDIType == CFDIType.Invoice ? "Emitidos" : "Recibidos");
            ProgressMetadata.EditValue = percent;
            Application.DoEvents();
        }

        #region Descargar

        /// <summary>
        /// Starts AuditaNET.exe from the application folder in a hidden window, passing the login,
        /// the password, a fixed four-letter argument, the session id and the project code. It then
        /// flags the download as running without waiting for the process.
        /// </summary>
        public static void LaunchDownload()
        {
            Process p = new Process();
            p.StartInfo.FileName = Path.Combine(Application.StartupPath, "AuditaNET.exe");
            // The project code goes last as one bracketed token, [ProjectId=...].
            string args = string.Format("{0} {1} {2} {3} [ProjectId={4}]",
                GLOBAL.gUsuario.Login,
                GLOBAL.gUsuario.Password, "ANBM", CurrentSettings.Id.ToString(), GLOBAL.CONFIG.ProjectCode);

            p.StartInfo.Arguments = args;
            p.StartInfo.WindowStyle = ProcessWindowStyle.Hidden;
            p.StartInfo.WorkingDirectory = System.Environment.CurrentDirectory;
            p.Start();

            DownloadRunning = true;
        }

        #endregion

        #region Importar

        /// <summary>
        /// Same launch as LaunchDownload, with a different fixed argument and an extra 0 before the
        /// project code. LaunchImportReceived passes 1 in that place, the same numbers as
        /// CFDIType.Invoice and Received.
        /// </summary>
        public static void LaunchImport()
        {
            Process p = new Process();
            p.StartInfo.FileName = Path.Combine(Application.StartupPath, "AuditaNET.exe");
            string args = string.Format("{0} {1} {2} {3} {4} [ProjectId={5}]",
                GLOBAL.gUsuario.Login,
                GLOBAL.gUsuario.Password, "ANBN", CurrentSettings.Id.ToString(), 0, GLOBAL.CONFIG.ProjectCode);

            p.StartInfo.Arguments = args;
            p.StartInfo.WindowStyle = ProcessWindowStyle.Hidden;
            p.StartInfo.WorkingDirectory = System.Environment.CurrentDirectory;
            p.Start();

            ImportRunning = true;
        }

        public static void LaunchImportReceived()
        {
            Process p = new Process();
            p.StartInfo.FileName = Path.Combine(Application.StartupPath, "AuditaNET.exe");
            string args = string.Format("{0} {1} {2} {3} {4} [ProjectId={5}]",
                GLOBAL.gUsuario.Login,
                GLOBAL.gUsuario.Password, "ANBN", CurrentSettings.Id.ToString(), 1, GLOBAL.CONFIG.ProjectCode);

            p.StartInfo.Arguments = args;
            p.StartInfo.WindowStyle = ProcessWindowStyle.Hidden;
            p.StartInfo.WorkingDirectory = System.Environment.CurrentDirectory;
            p.Start();

            ImportReceivedRunning = true;
        }

        #endregion

        #region Reporte

        /// <summary>
        /// Launches AuditaNET.exe with another fixed argument, passing 1 when IsAutoImport is set
        /// and 0 otherwise. It sets no running flag, so every call starts a new process.
        /// </summary>
        public static void LaunchReport()
        {
            Process p = new Process();
            p.StartInfo.FileName = Path.Combine(Application.StartupPath, "AuditaNET.exe");
            string args = string.Format("{0} {1} {2} {3} {4} [ProjectId={5}]",
                GLOBAL.gUsuario.Login,
                GLOBAL.gUsuario.Password, "ANBO", CurrentSettings.Id.ToString(), IsAutoImport ? 1 : 0, GLOBAL.CONFIG.ProjectCode);

            p.StartInfo.Arguments = args;
            p.StartInfo.WindowStyle = ProcessWindowStyle.Hidden;
            p.StartInfo.WorkingDirectory = System.Environment.CurrentDirectory;
            p.Start();
        }
        /// <summary>
        /// Launches AuditaNET.exe with the caller's Result string in the place where the other
        /// launchers pass the session id.
        /// </summary>
        public static void LaunchReportCancelled(string Result)
        {
            Process p = new Process();
            p.StartInfo.FileName = Path.Combine(Application.StartupPath, "AuditaNET.exe");
            string args = string.Format("{0} {1} {2} {3} [ProjectId={4}]",
                GLOBAL.gUsuario.Login,
                GLOBAL.gUsuario.Password, "ANBP", Result, GLOBAL.CONFIG.ProjectCode);

            p.StartInfo.Arguments = args;
            p.StartInfo.WindowStyle = ProcessWindowStyle.Hidden;
            p.StartInfo.WorkingDirectory = System.Environment.CurrentDirectory;
            p.Start();
        }

        #endregion

        #region Others

        public static int SaveProcessENC()
        {
            return 0;
        }

        public static int SaveProcessDET()
        {
            return 0;
        }

        #endregion

        #region RFCs

        /// <summary>
        /// Creates the RFC queue once, with Id as primary key. AddRFC does not call this method, so
        /// it has to run first.
        /// </summary>
        public static void VerifyRFCsColumns()
        {
            if (RFCs == null)
            {
                RFCs = new DataTable("RFCs");
            }

            if (RFCs.Columns.Count == 0)
            {
                RFCs.Columns.Add(new DataColumn(ColumnNames.RFCs.Id, typeof(int)));
                RFCs.Columns.Add(new DataColumn(ColumnNames.RFCs.RFC, typeof(string)));
                RFCs.Columns.Add(new DataColumn(ColumnNames.RFCs.RFCType, typeof(string)));
                RFCs.Columns.Add(new DataColumn(ColumnNames.RFCs.IsProcessed, typeof(bool)));

                DataColumn[] PrimaryKeyColumns = new DataColumn[1];
                PrimaryKeyColumns[0] = RFCs.Columns[ColumnNames.RFCs.Id];
                RFCs.PrimaryKey = PrimaryKeyColumns;
            }
        }

        /// <summary>
        /// True while an RFC of the current type is still unprocessed.
        /// </summary>
        public static bool CanGetNextRFC()
        {
            string Filt = string.Format("{0}=false and {1}={2}",
                ColumnNames.RFCs.IsProcessed,
                ColumnNames.RFCs.RFCType, (int)CurrentCFDIType);
            return RFCs.Select(Filt).Count() > 0;
        }

        /// <summary>
        /// Returns the first unprocessed RFC of the current type in Id order. With none left the
        /// indexer throws, so check CanGetNextRFC first.
        /// </summary>
        public static string GetNextRFC()
        {
            string Filt = string.Format("{0}=false and {1}={2}",
                ColumnNames.RFCs.IsProcessed,
                ColumnNames.RFCs.RFCType, (int)CurrentCFDIType);
            return RFCs.Select(Filt)[0][ColumnNames.RFCs.RFC].ToString();
        }

        /// <summary>
        /// Appends an unprocessed RFC with an Id one past the current row count. Adding the same
        /// RFC twice keeps both rows.
        /// </summary>
        public static void AddRFC(string _rfc, CFDIType T)
        {
            DataRow newRow = RFCs.NewRow();
            newRow[ColumnNames.RFCs.RFC] = _rfc;
            newRow[ColumnNames.RFCs.RFCType] = (int)T;
            newRow[ColumnNames.RFCs.IsProcessed] = false;
            newRow[ColumnNames.RFCs.Id] = RFCs.Rows.Count + 1;
            RFCs.Rows.Add(newRow);
        }

        /// <summary>
        /// Marks the first row with this RFC and the current type as processed; with no match, the
        /// indexer throws.
        /// </summary>
        public static void SetRFCAsProcessed(string _rfc)
        {
            string Filt = string.Format("{0}='{1}' and {2}={3}",
               ColumnNames.RFCs.RFC, _rfc,
                ColumnNames.RFCs.RFCType, (int)CurrentCFDIType);
            RFCs.Select(Filt)[0].BeginEdit();
            RFCs.Select(Filt)[0][ColumnNames.RFCs.IsProcessed] = true;
            RFCs.Select(Filt)[0].EndEdit();
        }

        /// <summary>
        /// True when any RFC, processed or not, is queued for the current type.
        /// </summary>
        public static bool HasRFC()
        {
            string Filt = string.Format("{0}={1}",
                ColumnNames.RFCs.RFCType, (int)CurrentCFDIType);
            return RFCs.Select(Filt).Count() > 0;
        }

        /// <summary>
        /// True while no RFC of the current type has been processed yet, including when none is
        /// queued.
        /// </summary>
        public static bool IsFirstRFC()
        {
            string Filt = string.Format("{0}={1} and {2}=true",
                ColumnNames.RFCs.RFCType, (int)CurrentCFDIType,
                ColumnNames.RFCs.IsProcessed);
            return RFCs.Select(Filt).Count() <= 0;
        }

        /// <summary>
        /// Marks every pending RFC of both types as processed.
        /// </summary>
        public static void SetAllRFCsAsProcessed()
        {
            string Filt = string.Format("{0}={1}",
                ColumnNames.RFCs.IsProcessed, false);
            DataRow[] rws = RFCs.Select(Filt);
            foreach (DataRow rw in rws)
            {
                rw.BeginEdit();
                rw[ColumnNames.RFCs.IsProcessed] = true;
                rw.EndEdit();
            }
        }

        #endregion

        #region UUIDs

        /// <summary>
        /// UUID queue built like the RFC queue: create it here before AddUUID, take entries with
        /// CanGetNextUUID and GetNextUUID, and close them with SetUUIDAsProcessed.
        /// </summary>
        public static void VerifyUUIDsColumns()
        {
            if (UUIDs == null)
            {
                UUIDs = new DataTable("UUIDs");
            }

            if (UUIDs.Columns.Count == 0)
            {
                UUIDs.Columns.Add(new DataColumn(ColumnNames.UUIDs.Id, typeof(int)));
                UUIDs.Columns.Add(new DataColumn(ColumnNames.UUIDs.UUID, typeof(string)));
                UUIDs.Columns.Add(new DataColumn(ColumnNames.UUIDs.UUIDType, typeof(string)));
                UUIDs.Columns.Add(new DataColumn(ColumnNames.UUIDs.IsProcessed, typeof(bool)));

                DataColumn[] PrimaryKeyColumns = new DataColumn[1];
                PrimaryKeyColumns[0] = UUIDs.Columns[ColumnNames.UUIDs.Id];
                UUIDs.PrimaryKey = PrimaryKeyColumns;
            }
        }

        public static bool CanGetNextUUID()
        {
            string Filt = string.Format("{0}=false and {1}={2}",
                ColumnNames.UUIDs.IsProcessed,
                ColumnNames.UUIDs.UUIDType, (int)CurrentCFDIType);
            return UUIDs.Select(Filt).Count() > 0;
        }

        /// <summary>
        /// Throws when no UUID of the current type is pending, so check CanGetNextUUID first.
        /// </summary>
        public static string GetNextUUID()
        {
            string Filt = string.Format("{0}=false and {1}={2}",
                ColumnNames.UUIDs.IsProcessed,
                ColumnNames.UUIDs.UUIDType, (int)CurrentCFDIType);
            return UUIDs.Select(Filt)[0][ColumnNames.UUIDs.UUID].ToString();
        }

        /// <summary>
        /// The Id is one past the row count, and duplicate UUIDs are kept as separate rows.
        /// </summary>
        public static void AddUUID(string _uuid, CFDIType T)
        {
            DataRow newRow = UUIDs.NewRow();
            newRow[ColumnNames.UUIDs.UUID] = _uuid;
            newRow[ColumnNames.UUIDs.UUIDType] = (int)T;
            newRow[ColumnNames.UUIDs.IsProcessed] = false;
            newRow[ColumnNames.UUIDs.Id] = UUIDs.Rows.Count + 1;
            UUIDs.Rows.Add(newRow);
        }

        /// <summary>
        /// Closes the first matching UUID of the current type and throws when none matches.
        /// </summary>
        public static void SetUUIDAsProcessed(string _uuid)
        {
            string Filt = string.Format("{0}='{1}' and {2}={3}",
               ColumnNames.UUIDs.UUID, _uuid,
                ColumnNames.UUIDs.UUIDType, (int)CurrentCFDIType);
            UUIDs.Select(Filt)[0].BeginEdit();
            UUIDs.Select(Filt)[0][ColumnNames.UUIDs.IsProcessed] = true;
            UUIDs.Select(Filt)[0].EndEdit();
        }

        public static bool HasUUID()
        {
            string Filt = string.Format("{0}={1}",
                ColumnNames.UUIDs.UUIDType, (int)CurrentCFDIType);
            return UUIDs.Select(Filt).Count() > 0;
        }

        /// <summary>
        /// True until a UUID of the current type is processed, and also when none is queued.
        /// </summary>
        public static bool IsFirstUUID()
        {
            string Filt = string.Format("{0}={1} and {2}=true",
                ColumnNames.UUIDs.UUIDType, (int)CurrentCFDIType,
                ColumnNames.UUIDs.IsProcessed);
            return UUIDs.Select(Filt).Count() <= 0;
        }

        /// <summary>
        /// Closes every pending UUID of both types.
        /// </summary>
        public static void SetAllUUIDsAsProcessed()
        {
            string Filt = string.Format("{0}={1}",
                ColumnNames.UUIDs.IsProcessed, false);
            DataRow[] rws = UUIDs.Select(Filt);
            foreach (DataRow rw in rws)
            {
                rw.BeginEdit();
                rw[ColumnNames.UUIDs.IsProcessed] = true;
                rw.EndEdit();
            }
        }

        #endregion

        #region Wait Timer

        /// <summary>
        /// One shared timer guards every wait, and TimeOutExpired is the flag the polling loops
        /// read.
        /// </summary>
        private static System.Windows.Forms.Timer WaitTimer { get; set; }
        private static bool TimeOutExpired { get; set; }

        /// <summary>
        /// On a timeout the timer stops itself and raises the flag, so it fires once per StartWait.
        /// </summary>
        private static void WaitTimer_Tick(object sender, EventArgs e)
        {
            EndWait();
            TimeOutExpired = true;
        }

        /// <summary>
        /// Creates the timer and hooks its handler on first use, then restarts it and clears the
        /// flag. The interval is 60 seconds while SelectByDate waits and 180 seconds for searches.
        /// </summary>
        private static void StartWait()
        {
            if (WaitTimer == null)
            {
                WaitTimer = new System.Windows.Forms.Timer();
                WaitTimer.Tick += new EventHandler(WaitTimer_Tick);
            }

            WaitTimer.Interval = IsSelectingByDate ? 60000 : 180000;

            WaitTimer.Start();
            // Tick runs only when messages are pumped, so clearing the flag just after Start
            // cannot lose a tick.
            TimeOutExpired = false;
        }

        /// <summary>
        /// Stops the timer without touching the flag, so a timeout seen before this call stays
        /// visible to the caller.
        /// </summary>
        private static void EndWait()
        {
            WaitTimer.Stop();
        }

        #endregion

        #region Dynamic Rank

        /// <summary>
        /// Divide cada fecha de la lista en el número de partes indicado
        /// </summary>
        /// <param name="DateList"></param>
        /// <param name="Parts"></param>
        /// <returns></returns>
        public static DataTable SplitDates(List<DateTime> DateList, int Parts)
        {
            try
            {
                // Slice length: up to 24 parts gives 24/Parts hours, so 4 parts give 6 hours.
                // Exactly 48 parts give 30 minutes, and any other larger count gives 15 minutes.
                int interval = Parts <= 24 ? (24 / Parts) : Parts == 48 ? 30 : 15;
                DataTable dtResult = new DataTable();
                dtResult.Columns.Add("StartDate", System.Type.GetType("System.DateTime"));
                dtResult.Columns.Add("EndDate", System.Type.GetType("System.DateTime"));
                foreach (DateTime date in DateList)
                {
                    for (int i = 0; i < Parts; i++)
                    {
                        DataRow dr = dtResult.NewRow();
                        if (Parts <= 24)
                        {
                            // Slices start at midnight of each date, whatever its time, and end
                            // one second before the next slice. With 4 parts the second slice runs
                            // from 06:00:00 to 11:59:59.
                            dr["StartDate"] = date.Date.AddHours(interval * i);
                            dr["EndDate"] = date.Date.AddHours(interval * (i + 1)).AddSeconds(-1);
                        }
                        else
                        {
                            dr["StartDate"] = date.Date.AddMinutes(interval * i);
                            dr["EndDate"] = date.Date.AddMinutes(interval * (i + 1)).AddSeconds(-1);
                        }
                        // Each slice is inserted at the top, so the table ends up in reverse time
                        // order, with the last slice of the last date as row 0.
                        dtResult.Rows.InsertAt(dr, 0);
                    }
                }
                return dtResult;
            }
            catch (Exception ex)
            {
                // Any failure, such as a Parts of 0 dividing by zero, is rethrown as a plain
                // Exception whose message starts with SplitDays:.
                throw new Exception(string.Format("SplitDays: {0}", ex.Message));
            }
        }

        /// <summary>
        /// Seeds AllRanks with Invoice ranks. With PartDay1 of 1 the span is cut backward from fin
        /// into IntervalDays-long ranks; otherwise every day is cut into PartDay1 slices. Ranks are
        /// added latest-first, so the earliest is searched first.
        /// </summary>
        public static void SetInitialsRanksInvoice(DateTime ini, DateTime fin, CFDIType T)
        {
            int Interval = GeneralConfig.IntervalDays;
            int Part1 = GeneralConfig.PartDay1;

            if (Part1 == 1)
            {
                // A span no longer than Interval days becomes a single rank.
                if ((fin - ini).TotalDays <= Interval)
                {
                    AddRank(ini, fin, T, 0);
                    return;
                }

                TimeSpan ts = fin - ini;
                // Integer division fixes the number of full blocks. From the 1st 00:00:00 to the
                // 31st 23:59:59 with Interval 7, ts.Days is 30, so four blocks are added, ending
                // at 23:59:59 on the 31st, 24th, 17th and 10th.
                double dtxFEcha = ts.Days / Interval;
                DateTime E = ini;

                for (int i = 0; i < dtxFEcha; i++)
                {
                    E = fin.AddDays(Interval * -1).AddSeconds(1);
                    AddRank(E, fin, T, 0);
                    fin = E.AddSeconds(-1);
                }
                // The remainder before the last block, here the 1st 00:00:00 to the 3rd 23:59:59,
                // becomes one more rank when E is later than ini.
                if ((E - ini).TotalSeconds > 0)
                {
                    AddRank(ini, fin, T, 0);
                }
            }
            else
            {
                // Every calendar day from ini through ini plus ts.Days is sliced, so the first and
                // last days are covered from midnight to midnight even if ini and fin carry times.
                List<DateTime> dtratens = new List<DateTime>();
                TimeSpan ts = fin - ini;
                for (int i = 0; i <= ts.Days; i++)
                {
                    dtratens.Add(ini.AddDays(i));
                }
                DataTable dt = SplitDates(dtratens, Part1);
                // Ranks follow the reversed SplitDates order, so the earliest slice is added last
                // and searched first.
                foreach (DataRow dr in dt.Rows)
                {
                    AddRank(Convert.ToDateTime(dr[0]),
                            Convert.ToDateTime(dr[1]),
                            T, 0);
                }
            }
        }

        /// <summary>
        /// Seeds AllRanks with Received ranks at most one day wide. With PartDay2 of 1 the span is
        /// cut at month ends, whole months are registered in MonthsOfReceived, and each segment is
        /// cut backward into one-day ranks; otherwise each day is sliced by SplitDates.
        /// </summary>
        public static void SetInitialsRanksReceived(DateTime ini, DateTime fin, CFDIType T)
        {
            // Fixed at one day, because the received form searches within a single day.
            int Interval = 1;
            int Part2 = GeneralConfig.PartDay2;

            DataTable dtMonths = new DataTable();
            dtMonths.Columns.Add("IniMonth", typeof(DateTime));
            dtMonths.Columns.Add("EndMonth", typeof(DateTime));

            TimeSpan ts = fin.Subtract(ini);
            if (Part2 == 1)
            {
                DateTime dia = ini;
                DateTime IniMonth = ini;
                int cntDias = 0;
                for (int i = 0; i <= ts.Days; i++)
                {
                    bool Added = false;
                    // On the last day of a month, the segment from that month's start (or from
                    // ini) to the end of the day is recorded, with cntDias counting the days
                    // walked since then. For ini on the 15th of a 31-day month at 00:00, cntDias
                    // is 16 on the 31st and the segment runs from the 15th 00:00:00 to the 31st
                    // 23:59:59.
                    if (dia.Day == DateTime.DaysInMonth(dia.Year, dia.Month))
                    {
                        dtMonths.Rows.Add(new object[] {
                            dia.AddDays(cntDias * -1),
                            dia.AddDays(1).AddSeconds(-1)
                        });

                        // Only a segment starting exactly on the 1st at 00:00:00 is a whole month,
                        // so a span opening mid-month registers no month for its first segment.
                        DataRow[] rwsM = dtMonths.Select(
                            string.Format("IniMonth='{0}'",
                                new DateTime(dia.Year, dia.Month, 1, 0, 0, 0)));

                        if (rwsM != null && rwsM.Length > 0)
                        {
                            AddMonthReceived(
                                dia.AddDays(cntDias * -1),
                                dia.AddDays(1).AddSeconds(-1)
                            );
                        }
                        // IniMonth becomes the month's last second, so a trailing segment can
                        // start one second later, on the next 1st at 00:00:00.
                        IniMonth = dia.AddDays(1).AddSeconds(-1);

                        dia = dia.AddDays(1);

                        cntDias = 0;
                        Added = true;
                    }
                    else
                    {
                        // On the final day, if the span did not end on a month end, a trailing
                        // segment runs to fin, starting from ini when no month end was passed and
                        // otherwise from the next month's start.
                        if (i == ts.Days && IniMonth < fin)
                        {
                            dtMonths.Rows.Add(new object[] {
                                IniMonth == ini ? IniMonth : IniMonth.AddSeconds(1),
                                fin
                            });
                        }
                    }
                    if (!Added)
                    {
                        dia = dia.AddDays(1);
                        cntDias++;
                    }
                }

                // Segments are walked from last to first and each is cut backward from its end, so
                // the earliest day of the span gets the highest Id and is searched first.
                for (int i = dtMonths.Rows.Count - 1; i >= 0; i--)
                {
                    DateTime dtIni = Convert.ToDateTime(dtMonths.Rows[i]["IniMonth"]);
                    DateTime dtEnd = Convert.ToDateTime(dtMonths.Rows[i]["EndMonth"]);

                    TimeSpan dif = dtEnd - dtIni;
                    if (dif.TotalDays <= Interval)
                    {
                        AddRank(dtIni, dtEnd, T, 0);
                        continue;
                    }

                    double dtxFEcha = dif.Days / Interval;
                    DateTime L = dtIni;

                    // For example, a segment from the 1st 00:00:00 to the 30th 23:59:59 has
                    // dif.Days of 29, giving one-day ranks for the 30th down to the 2nd; the 1st
                    // is then added by the remainder check below.
                    for (int e = 0; e < dtxFEcha; e++)
                    {
                        L = dtEnd.AddDays(Interval * -1).AddSeconds(1);
                        AddRank(L, dtEnd, T, 0);
                        dtEnd = L.AddSeconds(-1);
                    }
                    if ((L - dtIni).TotalSeconds > 0)
                    {
                        AddRank(dtIni, dtEnd, T, 0);
                    }
                }
            }
            else
            {
                // Any other PartDay2 value slices each day of the span with SplitDates, as for
                // issued ranks.
                List<DateTime> dtratens = new List<DateTime>();
                for (int i = 0; i <= ts.Days; i++)
                {
                    dtratens.Add(ini.AddDays(i));
                }
                DataTable dt = SplitDates(dtratens, Part2);
                foreach (DataRow dr in dt.Rows)
                {
                    AddRank(Convert.ToDateTime(dr[0]),
                            Convert.ToDateTime(dr[1]),
                            T, 0);
                }
            }
        }

        #endregion
    }
}
