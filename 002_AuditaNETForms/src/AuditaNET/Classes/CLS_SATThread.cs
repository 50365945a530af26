/*
 * Automates a WinForms WebBrowser through the SAT CFDI web portal to search issued (Invoice) and
 * received vouchers over a date range, keeping that range as sub-ranges ("ranks") in in-memory
 * DataTables. The caller sets the browser, GeneralConfig, CurrentSettings, CallBack and the range,
 * and adds the CFDI types. StartSearch then hooks DocumentCompleted and navigates, and each
 * completed page is dispatched on CurrentStep to SearchCFDI, GetInvoices or GetReceived. Those
 * methods take the newest unprocessed rank, fill the query form, click search and poll the page
 * with DoEvents until results, no results or a timeout appear. A rank that shows the record-limit
 * panel is split into two child ranks, and a one-second rank that still hits it is reported
 * through REFRESH500. Progress, parsed metadata and the end of a search go out through
 * CallBack.FireEvent; each page load runs at most 250 searches before processed ranks are dropped
 * and the page is reloaded to continue.
 */
using System;
using System.Collections.Generic;
using System.Data;
using System.Linq;
using System.Reflection;
using System.Windows.Forms;


using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.SATProcess;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects;
using LORVAVEX.EVRERA.BackgroundTask;

namespace AuditaNET.Classes
{
    /// <summary>
    /// Holds the whole state of one search session in instance fields, and the browser's
    /// DocumentCompleted event moves it forward. The polling loops pump the message loop
    /// themselves, so they run on the thread that owns the browser and block that thread until each
    /// search settles.
    /// </summary>
    public class CLS_SATThread
    {
        /// <summary>
        /// Timeout for the polling loops, set in StartWait to 300000 ms (five minutes). A Forms
        /// timer ticks through the message loop, so the timeout is only noticed because the loops
        /// call DoEvents.
        /// </summary>
        System.Windows.Forms.Timer WaitTimer;
        /// <summary>
        /// Cleared by StartWait and set by WaitTimer_Tick. SelectByDate, NextRankInvoice and
        /// NextRankReceived leave their polling loops when it turns true.
        /// </summary>
        bool TimeOutExpired;
        /// <summary>
        /// Pumps the message loop once per second while it runs; StartDoEvents starts it and
        /// EndDoEventsTimer stops it.
        /// </summary>
        System.Windows.Forms.Timer DoEventsTimer;
        /// <summary>
        /// The browser being driven, assigned by one of the SetBrowser overloads. StartSearch
        /// refuses to run while it is null.
        /// </summary>
        private WebBrowser SATWebBrowser { get; set; }

        /// <summary>
        /// Must be set before StartSearch. When the DocumentCompleted handler catches an exception,
        /// the message is stored in its Comments and later sent with FINISHONESEARCH.
        /// </summary>
        public CLS_SATProcess_Info CurrentSettings { get; set; }

        /// <summary>
        /// Created in the constructor. Each caught exception is appended as "Method:message", and
        /// GetErrorList hands out this same list instance.
        /// </summary>
        private List<String> ErrorList { get; set; }
        private DataTable dtInitialDates { get; set; }
        /// <summary>
        /// One row per date sub-range to search, holding its type, the id of the rank it was split
        /// from, a processed flag and whether results were found. VerifyRankColumns creates it
        /// lazily on the first AddRank.
        /// </summary>
        private DataTable AllRanks { get; set; }
        /// <summary>
        /// Months of the received range that may be tried as one whole-month search. Checked marks
        /// a month already tried, so each month is tried at most once.
        /// </summary>
        private DataTable MonthsOfReceived { get; set; }

        #region "Properties"

        /// <summary>
        /// Drives the page-load state machine. The handler acts on GoToSelectCFDIType and
        /// IntoSelectCFDIType, and SearchFinished or SearchFailed make its finally block unhook the
        /// event.
        /// </summary>
        SATStep CurrentStep { get; set; }
        /// <summary>
        /// The page the state machine expects next. The handler compares it with SATLinks constants
        /// to decide whether the main page or a query page has loaded.
        /// </summary>
        String CurrentLink { get; set; }

        /// <summary>
        /// Queue of requested voucher types, keyed by the enum's int value, each with a Finished
        /// flag. It is created by AddCFDIType.
        /// </summary>
        DataTable CFDITypeSelected { get; set; }
        public CFDIType CurrentCFDIType { get; set; }
        public CLS_GeneralConfig_Info GeneralConfig { get; set; }

        /// <summary>
        /// Receives every progress and finish event. It must be set before StartSearch, because
        /// even the validation failure path calls FinishSearch, which dereferences it.
        /// </summary>
        public LORVAVEX.EVRERA.BackgroundTask.CLS_BackgroundCallBack CallBack { get; set; }

        int NumClickSearch { get; set; }
        int NumClickSearchReceived { get; set; }
        /// <summary>
        /// Set when a batch of 250 invoice searches ends or a search times out. On the next load of
        /// the invoice page, GetInvoices then skips reseeding and continues with the ranks still
        /// unprocessed.
        /// </summary>
        bool ExpiredNumClickSearch { get; set; }
        /// <summary>
        /// Same role as ExpiredNumClickSearch, for received vouchers.
        /// </summary>
        bool ExpiredNumClickSearchReceived { get; set; }

        /// <summary>
        /// Start of the whole requested range, set by SetRankInitial. A year of 1 (the DateTime
        /// default) makes StartSearch fail as unset.
        /// </summary>
        DateTime InitialDate { get; set; }
        DateTime FinalDate { get; set; }

        /// <summary>
        /// Source of rank ids. It only grows, even when ClearRanksProcessed removes rows, so ids
        /// are not reused within one instance.
        /// </summary>
        int RankCount { get; set; }
        /// <summary>
        /// Rank picked by GetLastRankToProcess. Its dates are copied to CurrentInitialDate and
        /// CurrentFinalDate, which the form filling, splitting and progress code read.
        /// </summary>
        Rank CurrentRank { get; set; }
        DateTime CurrentInitialDate { get; set; }
        DateTime CurrentFinalDate { get; set; }

        /// <summary>
        /// Overwritten by StartSearch's argument. Only AnalysisMetadata changes behaviour: it
        /// enables metadata parsing, progress events and FINISHONESEARCH from the handler.
        /// </summary>
        SearchType CurrentSearchType { get; set; }

        /// <summary>
        /// Comma-terminated list of timestamps, in "yyyy-MM-dd H:mm:ss" form, whose one-second
        /// invoice range still showed the limit panel. It is only appended to here and starts as
        /// null.
        /// </summary>
        public string Times500Invoices { get; set; }
        /// <summary>
        /// Same list for received vouchers, appended in NextRankReceived.
        /// </summary>
        public string Times500Received { get; set; }

        /// <summary>
        /// Rows parsed from the result table of the latest search. It is cleared at the start of
        /// each BuildMetadata, so each REFRESHDATA event carries only that page's rows.
        /// </summary>
        DataTable dtMetadata { get; set; }
        /// <summary>
        /// Set by NextRankReceived when it actually sends a whole-month search (blank day). After
        /// that search's outcome is handled it is reset together with TrySearchMonth.
        /// </summary>
        bool TriedSearchMonth { get; set; }
        /// <summary>
        /// Set by GetReceived when it queues a whole-month try. It asks NextRankReceived to blank
        /// the day selector on its next search only.
        /// </summary>
        bool TrySearchMonth { get; set; }

        #endregion


        #region "Helper"

        #region "CFDIType"

        /// <summary>
        /// Builds the Id/Finished schema once. The Columns.Count check makes repeated calls add
        /// nothing.
        /// </summary>
        private void VerifyFindTypeColumns()
        {
            if (CFDITypeSelected == null)
            {
                CFDITypeSelected = new DataTable("CFDITypeSelected");
            }
            if (CFDITypeSelected.Columns.Count == 0)
            {
                CFDITypeSelected.Columns.Add(new DataColumn(ColumnNames.CFDITypeSelected.Id, typeof(int)));
                CFDITypeSelected.Columns.Add(new DataColumn(ColumnNames.CFDITypeSelected.Finished, typeof(bool)));
                // The primary key lets SetCFDITypeAsFinished use Rows.Find. It also makes adding
                // the same type twice throw a ConstraintException.
                CFDITypeSelected.PrimaryKey = new DataColumn[] { CFDITypeSelected.Columns[ColumnNames.CFDITypeSelected.Id] };
            }
        }

        /// <summary>
        /// Queues a voucher type as unfinished. StartSearch requires at least one unfinished type,
        /// and this call also creates the table that CanFindCFDIType reads.
        /// </summary>
        public void AddCFDIType(CFDIType Id)
        {
            VerifyFindTypeColumns();
            DataRow NewRow = CFDITypeSelected.NewRow();
            NewRow[ColumnNames.CFDITypeSelected.Id] = Id;
            NewRow[ColumnNames.CFDITypeSelected.Finished] = false;
            CFDITypeSelected.Rows.Add(NewRow);
        }

        /// <summary>
        /// True while any queued type is still unfinished. The table only exists after AddCFDIType,
        /// so with no type ever added the Select call throws, and StartSearch's catch reports it.
        /// </summary>
        private bool CanFindCFDIType()
        {
            return CFDITypeSelected.Select(
                string.Format("{0}=false",
                ColumnNames.CFDITypeSelected.Finished)).Count() > 0;
        }

        /// <summary>
        /// Returns the first unfinished row's type. Callers check CanFindCFDIType first, because
        /// indexing [0] of an empty Select result throws. For example, with Invoice and Received
        /// both queued and unfinished, Invoice is returned until it is marked finished.
        /// </summary>
        private CFDIType GetNextType()
        {
            return (CFDIType)CFDITypeSelected.Select(
                string.Format("{0}=false",
                ColumnNames.CFDITypeSelected.Finished))[0][ColumnNames.CFDITypeSelected.Id];
        }

        /// <summary>
        /// Marks a type finished, so GetNextType moves on and CanFindCFDIType turns false after the
        /// last one. The type must have been queued, otherwise Find returns null.
        /// </summary>
        private void SetCFDITypeAsFinished(CFDIType Id)
        {
            CFDITypeSelected.Rows.Find((int)Id).BeginEdit();
            CFDITypeSelected.Rows.Find((int)Id)[ColumnNames.CFDITypeSelected.Finished] = true;
            CFDITypeSelected.Rows.Find((int)Id).EndEdit();
        }

        #endregion

        #region "Rank"

        /// <summary>
        /// Builds the rank schema once, with Id as primary key so UpdateRank can use Rows.Find.
        /// </summary>
        private void VerifyRankColumns()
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
                AllRanks.PrimaryKey = new DataColumn[] { AllRanks.Columns[ColumnNames.Ranks.Id] };
            }
        }

        /// <summary>
        /// Appends an unprocessed rank with a new id of RankCount + 1. ParentId is 0 for seeded
        /// ranks and the id of the split rank for halves, and CanDownload stays DBNull until the
        /// rank has been searched.
        /// </summary>
        private void AddRank(DateTime Initial, DateTime Final, CFDIType T, int ParentId)
        {
            VerifyRankColumns();
            DataRow NewRow = AllRanks.NewRow();
            NewRow[ColumnNames.Ranks.InitialDate] = Initial;
            NewRow[ColumnNames.Ranks.FinalDate] = Final;
            NewRow[ColumnNames.Ranks.CFDIType] = T;
            NewRow[ColumnNames.Ranks.ParentId] = ParentId;
            NewRow[ColumnNames.Ranks.Processed] = false;
            NewRow[ColumnNames.Ranks.CanDownload] = DBNull.Value;
            NewRow[ColumnNames.Ranks.Id] = RankCount + 1;
            AllRanks.Rows.Add(NewRow);
            RankCount++;
        }

        /// <summary>
        /// Returns the last matching row, which is the newest unprocessed rank of the type. When
        /// none is left it returns a default Rank whose Final has year 1, and callers stop on that.
        /// Because halves are added second half first, the first half is searched next: a rank from
        /// day 1 00:00 to day 3 00:00 that hits the limit gives day 2 00:00 to day 3 00:00 (id 2),
        /// then day 1 00:00 to day 1 23:59:59 (id 3), and id 3 is picked.
        /// </summary>
        private Rank GetLastRankToProcess(CFDIType T)
        {
            Rank R = new Rank();
            string xWhere = string.Format("{0}={1} AND {2}={3}",
                ColumnNames.Ranks.Processed, false,
                ColumnNames.Ranks.CFDIType, (int)T);
            DataRow[] LstRanks = AllRanks.Select(xWhere);
            if (LstRanks != null && LstRanks.Count() > 0)
            {
                R.Initial = (DateTime)LstRanks[LstRanks.Count() - 1][ColumnNames.Ranks.InitialDate];
                R.Final = (DateTime)LstRanks[LstRanks.Count() - 1][ColumnNames.Ranks.FinalDate];
                R.CFDI = (CFDIType)LstRanks[LstRanks.Count() - 1][ColumnNames.Ranks.CFDIType];
            }
            return R;
        }

        /// <summary>
        /// Finds a rank's id by its exact start, end and type, with the dates embedded as quoted
        /// text in the filter. It returns 0 when nothing matches, and the first match when the same
        /// range was added more than once.
        /// </summary>
        private int GetIdRank(DateTime Initial, DateTime Final, CFDIType T)
        {
            int R = 0;
            string xWhere = string.Format("{0}='{1}' AND {2}='{3}' AND {4}={5}",
                ColumnNames.Ranks.InitialDate, Initial,
                ColumnNames.Ranks.FinalDate, Final,
                ColumnNames.Ranks.CFDIType, (int)T);
            DataRow[] LstRanks = AllRanks.Select(xWhere);
            if (LstRanks != null && LstRanks.Count() > 0)
            {
                R = (int)LstRanks[0][ColumnNames.Ranks.Id];
            }
            return R;
        }

         
        /// <summary>
        /// Removes the processed ranks of one type before the query page is reloaded after a
        /// 250-search batch, so only unfinished work remains in AllRanks.
        /// </summary>
        private void ClearRanksProcessed(CFDIType T)
        {
            List<DataRow> Delete = new List<DataRow>();
            string xWhere = string.Format("{0}={1} AND {2}={3}",
                ColumnNames.Ranks.CFDIType, (int)T,
                ColumnNames.Ranks.Processed, true);

            // Matching rows are collected first and removed afterwards, because removing rows
            // while enumerating AllRanks.Rows would break the enumeration.
            foreach (DataRow R in AllRanks.Rows)
            {
                if ((int)(R[ColumnNames.Ranks.CFDIType])== (int)T && (bool)R[ColumnNames.Ranks.Processed])
                {
                    Delete.Add(R);
                }
            }

            foreach (DataRow D in Delete)
            {
                AllRanks.Rows.Remove(D);
            }
        }

        /// <summary>
        /// Marks one rank as searched and records whether results were found. The Id comes from
        /// GetIdRank for the current range.
        /// </summary>
        private void UpdateRank(int Id, bool CanDownload)
        {
            AllRanks.Rows.Find(Id).BeginEdit();
            AllRanks.Rows.Find(Id)[ColumnNames.Ranks.Processed] = true;
            AllRanks.Rows.Find(Id)[ColumnNames.Ranks.CanDownload] = CanDownload;
            AllRanks.Rows.Find(Id).EndEdit();
        }

        /// <summary>
        /// Marks every rank whose start falls inside the given month as searched, for both voucher
        /// types because no type filter is applied. It is used after a whole-month received search
        /// settles the month at once.
        /// </summary>
        private void UpdateRankByMonth(int yy, int mm, bool CanDownload)
        {
            DateTime Month = new DateTime(yy, mm, 1);
            // Last second of the month: for month 4 that is day 30 at 23:59:59, which is the first
            // of month 5 minus one second.
            DateTime EndMonth = Month.AddMonths(1).AddSeconds(-1);
            for (int i = 0; i < AllRanks.Rows.Count; i++)
            {
                DateTime InitialDate = Convert.ToDateTime(AllRanks.Rows[i][ColumnNames.Ranks.InitialDate]);
                if (InitialDate >= Month && InitialDate <= EndMonth)
                {
                    AllRanks.Rows[i].BeginEdit();
                    AllRanks.Rows[i][ColumnNames.Ranks.Processed] = true;
                    AllRanks.Rows[i][ColumnNames.Ranks.CanDownload] = CanDownload;
                    AllRanks.Rows[i].EndEdit();
                }
            }
        }

        #endregion

        #region "MonthsReceived"

        /// <summary>
        /// Builds the month schema once. There is no primary key, so CheckMonth and CanSearchMonth
        /// look rows up with Select.
        /// </summary>
        private void VerifyMonthColumns()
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
        /// Registers a month segment as not yet tried as a whole-month search.
        /// </summary>
        private void AddMonthReceived(DateTime i, DateTime f)
        {
            VerifyMonthColumns();
            DataRow NewRow = MonthsOfReceived.NewRow();
            NewRow[ColumnNames.MonthsReceived.StartMonth] = i;
            NewRow[ColumnNames.MonthsReceived.EndMonth] = f;
            NewRow[ColumnNames.MonthsReceived.Checked] = false;
            MonthsOfReceived.Rows.Add(NewRow);
        }

        /// <summary>
        /// Marks as tried the month row that starts exactly at the given moment and ends at that
        /// month's last second. If no such row exists, nothing changes.
        /// </summary>
        private void CheckMonth(DateTime i)
        {
            int Days = DateTime.DaysInMonth(i.Year, i.Month);
            DateTime fin = new DateTime(i.Year, i.Month, Days);
            // The last day plus one day minus one second gives the month's final second, for
            // example day 30 00:00 becoming day 30 23:59:59 in a 30-day month.
            fin = fin.AddDays(1).AddSeconds(-1);
            string xWhere = string.Format("{0}='{1}' AND {2}='{3}'",
                ColumnNames.MonthsReceived.StartMonth, i,
                ColumnNames.MonthsReceived.EndMonth, fin);
            DataRow[] MonthSelected = MonthsOfReceived.Select(xWhere);
            if (MonthSelected != null && MonthSelected.Count() > 0)
            {
                MonthSelected[0].BeginEdit();
                MonthSelected[0][ColumnNames.MonthsReceived.Checked] = true;
                MonthSelected[0].EndEdit();
            }
        }

        /// <summary>
        /// True only when the TryMonth setting is on, months have been registered, and an untried
        /// row starts exactly at the given moment and ends at that month's last second. Any rank
        /// not starting at such a registered month start gets false.
        /// </summary>
        private bool CanSearchMonth(DateTime initial)
        {
            if (!GeneralConfig.TryMonth)
            {
                return false;
            }
            if (MonthsOfReceived == null)
            {
                return false;
            }
            if (MonthsOfReceived.Rows.Count == 0)
            {
                return false;
            }
            int Days = DateTime.DaysInMonth(initial.Year, initial.Month);
            DateTime fin = new DateTime(initial.Year, initial.Month, Days);
            fin = fin.AddDays(1).AddSeconds(-1);
            string xWhere = string.Format("{0}='{1}' AND {2}='{3}' AND {4}={5}",
                ColumnNames.MonthsReceived.StartMonth, initial,
                ColumnNames.MonthsReceived.EndMonth, fin,
                ColumnNames.MonthsReceived.Checked, false);
            DataRow[] MonthSelected = MonthsOfReceived.Select(xWhere);
            if (MonthSelected != null && MonthSelected.Count() > 0)
            {
                return true;
            }
            return false;
        }

        #endregion

        #region "Metadata"

        /// <summary>
        /// Builds the schema of the parsed result rows once. Dates and Total are typed columns, so
        /// the text placed in them by BuildMetadata is converted on assignment.
        /// </summary>
        public void VerifyMetadataColumns()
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
                dtMetadata.Columns.Add(new DataColumn(ColumnNames.Metadata.Total, typeof(Decimal)));
                dtMetadata.Columns.Add(new DataColumn(ColumnNames.Metadata.Vigente, typeof(bool)));
                dtMetadata.Columns.Add(new DataColumn(ColumnNames.Metadata.FechaCancelacion, typeof(DateTime)));
            }
        }

        #endregion

        #endregion

        #region "Class Methods"

        /// <summary>
        /// Portal addresses used for navigation. The handler treats landing on the same addresses
        /// as LogoutPartPage or LoginPartPage as an expired session.
        /// </summary>
        public class SATLinks
        {
            public const String MainPage = "https://portalcfdi.facturaelectronica.sat.gob.mx/";
            public const String FIELPage = "https://cfdiau.sat.gob.mx/nidp/app/login?id=SATx509Custom";
            public const String InvoicePage = "https://portalcfdi.facturaelectronica.sat.gob.mx/ConsultaEmisor.aspx/";
            public const String ReceivedPage = "https://portalcfdi.facturaelectronica.sat.gob.mx/ConsultaReceptor.aspx/";
            public const String LogoutPartPage = "https://cfdiau.sat.gob.mx/nidp/lofc.jsp";
            public const String LoginPartPage = "https://cfdiau.sat.gob.mx/nidp/wsfed/ep?id=SATUPCFDiCon";
            public const String LogoutLink = "/logout.aspx?salir=y";
            public SATLinks()
            {

            }
        }

        /// <summary>
        /// Column names shared by the in-memory tables. The filter strings are built from them, so
        /// a renamed column must be renamed here, not in the filter code.
        /// </summary>
        public class ColumnNames
        {

            public ColumnNames()
            {

            }

            public class CFDITypeSelected
            {
                public const String Id = "Id";
                public const String Finished = "Finished";
                public CFDITypeSelected()
                {

                }
            }

            public class Ranks
            {
                public const String Id = "Id";
                public const String InitialDate = "InitialDate";
                public const String FinalDate = "FinalDate";
                public const String CFDIType = "CFDIType";
                public const String ParentId = "ParentId";
                public const String Processed = "Processed";
                public const String CanDownload = "CanDownload";
            }

            public class Metadata
            {
                public const String UUID = "UUID";
                public const String RFCEmisor = "RFCEmisor";
                public const String RazonSocialEmisor = "RazonSocialEmisor";
                public const String RFCReceptor = "RFCReceptor";
                public const String RazonSocialReceptor = "RazonSocialReceptor";
                public const String FechaEmision = "FechaEmision";
                public const String FechaCertificacion = "FechaCertificacion";
                public const String TipoComprobante = "TipoComprobante";
                public const String Total = "Total";
                public const String Vigente = "Vigente";
                public const String FechaCancelacion = "FechaCancelacion";
            }

            public class MonthsReceived
            {
                public const String StartMonth = "StartMonth";
                public const String EndMonth = "EndMonth";
                public const String Checked = "Checked";
            }
        }

        /// <summary>
        /// HTML element ids on the portal's query pages. GetElementById returns null for an id that
        /// is not on the page, and most callers dereference the result directly, so a changed id
        /// surfaces as an exception caught by that caller's catch.
        /// </summary>
        public class ControlNamesSAT
        {
            public ControlNamesSAT()
            {

            }

            /// <summary>
            /// Ids on the issued-voucher page, where the dates are typed into text boxes with
            /// separate hour, minute and second selectors.
            /// </summary>
            public class Invoice
            {
                public const String DateCtrl = "ctl00_MainContent_RdoFechas";
                public const String RFCCtrl = "ctl00_MainContent_TxtRfcReceptor";
                public const String InitialDateCtrl = "ctl00_MainContent_CldFechaInicial2_Calendario_text";
                public const String FinalDateCtrl = "ctl00_MainContent_CldFechaFinal2_Calendario_text";
                public const String SearchCtrl = "ctl00_MainContent_BtnBusqueda";
                public const String ProgressCtrl = "ctl00_MainContent_UpdateProgress1";
                public const String InitialHourCtrl = "ctl00_MainContent_CldFechaInicial2_DdlHora";
                public const String InitialMinuteCtrl = "ctl00_MainContent_CldFechaInicial2_DdlMinuto";
                public const String InitialSecondCtrl = "ctl00_MainContent_CldFechaInicial2_DdlSegundo";
                public const String FinalHourCtrl = "ctl00_MainContent_CldFechaFinal2_DdlHora";
                public const String FinalMinuteCtrl = "ctl00_MainContent_CldFechaFinal2_DdlMinuto";
                public const String FinalSecondCtrl = "ctl00_MainContent_CldFechaFinal2_DdlSegundo";
                public const String NoResultsCtrl = "ctl00_MainContent_PnlNoResultados";
                public const String SiResultCtrl = "ctl00_MainContent_PnlResultados";
                public const String ComplementCtrl = "ddlComplementos";
                public const String LimitPanelCtrl = "ctl00_MainContent_PnlLimiteRegistros";
                public const String ResultTableCtrl = "ctl00_MainContent_tblResult";
                public const String StatusCtrl = "ctl00_MainContent_DdlEstadoComprobante";
                public const String StatusCurrentCtrl = "ddlVigente";
            }

            /// <summary>
            /// Ids on the received-voucher page, which picks one date through year, month and day
            /// selectors, plus start and end times of day.
            /// </summary>
            public class Received
            {
                public const String DateCtrl = "ctl00_MainContent_RdoFechas";
                public const String RFCCtrl = "ctl00_MainContent_TxtRfcReceptor";
                public const String YearCtrl = "DdlAnio";
                public const String MonthCtrl = "ctl00_MainContent_CldFecha_DdlMes";
                public const String DayCtrl = "ctl00_MainContent_CldFecha_DdlDia";
                public const String InitialHourCtrl = "ctl00_MainContent_CldFecha_DdlHora";
                public const String InitialMinuteCtrl = "ctl00_MainContent_CldFecha_DdlMinuto";
                public const String InitialSecondCtrl = "ctl00_MainContent_CldFecha_DdlSegundo";
                public const String FinalHourCtrl = "ctl00_MainContent_CldFecha_DdlHoraFin";
                public const String FinalMinuteCtrl = "ctl00_MainContent_CldFecha_DdlMinutoFin";
                public const String FinalSecondCtrl = "ctl00_MainContent_CldFecha_DdlSegundofin";
                public const String SearchCtrl = "ctl00_MainContent_BtnBusqueda";
                public const String ProgressCtrl = "ctl00_MainContent_UpdateProgress1";
                public const String NoResultsCtrl = "ctl00_MainContent_PnlNoResultados";
                public const String SiResultCtrl = "ctl00_MainContent_PnlResultados";
                public const String ComplementCtrl = "ddlComplementos";
                public const String LimitPanelCtrl = "ctl00_MainContent_PnlLimiteRegistros";
                public const String StatusCtrl = "ctl00_MainContent_DdlEstadoComprobante";
                public const String StatusCurrentCtrl = "ddlVigente";
            }
        }

        /// <summary>
        /// States of the page-load machine. The handler acts on GoToSelectCFDIType and
        /// IntoSelectCFDIType, and its finally block on SearchFinished and SearchFailed.
        /// </summary>
        public enum SATStep
        {
            Login, GoToSelectCFDIType, IntoSelectCFDIType, GoToSelectByDate, IntoSelectByDate, SearchFinished, SearchFailed, Quiet, OnlyRefresh, None, Logout
        }

        /// <summary>
        /// Invoice is 0 and Received is 1. These int values are stored in the tables and sent as
        /// IntValue in the callback events.
        /// </summary>
        public enum CFDIType
        {
            Invoice, Received
        }

        /// <summary>
        /// Kind of search requested. In this code only AnalysisMetadata alters behaviour.
        /// </summary>
        public enum SearchType
        {
            AnalysisMetadata = 0,
            ByRFC = 1,
            Cancelled = 2,
            Import500 = 3
        }

        /// <summary>
        /// One date range of one voucher type. A default instance, with Final's year equal to 1,
        /// means no unprocessed rank was found.
        /// </summary>
        public struct Rank
        {
            public DateTime Initial;
            public DateTime Final;
            public CFDIType CFDI;
            public int Amount;
        }

        #region "Constructors and setting methods"

        /// <summary>
        /// Only the error list is created here. The tables are built lazily, and the browser,
        /// settings and callback come from the setters and properties.
        /// </summary>
        public CLS_SATThread()
        {
            ErrorList = new List<string>();
        }

        /// <summary>
        /// Adopts an existing browser control and hides its script error dialogs. Setting
        /// CheckForIllegalCrossThreadCalls to false turns off cross-thread checks for every control
        /// in the process, not just this browser.
        /// </summary>
        public void SetBrowser(WebBrowser _webBrowser)
        {
            SATWebBrowser = _webBrowser;
            SATWebBrowser.ScriptErrorsSuppressed = true;
            Control.CheckForIllegalCrossThreadCalls = false;
        }

        /// <summary>
        /// Creates a private browser control with script error dialogs hidden and leaves
        /// cross-thread checks as they are.
        /// </summary>
        public void SetBrowser()
        {
            SATWebBrowser = new WebBrowser();
            SATWebBrowser.ScriptErrorsSuppressed = true;
        }

        /// <summary>
        /// Sets the Silent property of the underlying ActiveX browser through reflection on a
        /// private field of WebBrowser. It returns false when that field is absent or the ActiveX
        /// object has not been created yet.
        /// </summary>
        private bool TrySetSuppressScriptErrors(WebBrowser webBrowser, bool value)
        {
            FieldInfo field = typeof(WebBrowser).GetField("_axIWebBrowser2", BindingFlags.Instance | BindingFlags.NonPublic);
            if (field != null)
            {
                object ax = field.GetValue(webBrowser);
                if (ax != null)
                {
                    ax.GetType().InvokeMember("Silent", BindingFlags.SetProperty, null, ax, new object[] { value });
                    return true;
                }
            }

            return false;
        }

        /// <summary>
        /// Sets the whole search range. StartSearch only checks that a start was set; the ranks are
        /// built from both values when a query page first loads.
        /// </summary>
        public void SetRankInitial(DateTime _Initial, DateTime _Final)
        {
            InitialDate = _Initial;
            FinalDate = _Final;
        }

        /// <summary>
        /// The value set here is replaced by the argument of the next StartSearch call.
        /// </summary>
        public void SetSearchType(SearchType _st)
        {
            CurrentSearchType = _st;
        }

        /// <summary>
        /// Returns the live list, so it also reflects errors added after this call.
        /// </summary>
        public List<string> GetErrorList()
        {
            return ErrorList;
        }




        #endregion

        /// <summary>
        /// Validates the setup, then only hooks DocumentCompleted and starts navigation, and
        /// returns at once; all searching happens later in the handler as pages load. On a
        /// validation failure it records the error and fires FINISHONESEARCH with the message,
        /// without hooking the handler.
        /// </summary>
        public void StartSearch(SearchType _st)
        {
            try
            {
                // Verificar especificaciones iniciales
                if (InitialDate.Year == 1)
                {
                    throw new Exception("No se ha establecido el rango de fechas a consultar");
                }
                if (GeneralConfig == null)
                {
                    throw new Exception("No se ha establecido la configuración general");
                }
                if (CurrentSettings == null)
                {
                    throw new Exception("No se ha establecido la configuración de búsqueda");
                }
                if (SATWebBrowser == null)
                {
                    throw new Exception("No se ha establecido del navegador SAT");
                }
                if (!CanFindCFDIType())
                {
                    throw new Exception("No se ha establecido el tipo de comprobante a consultar");
                }

                CurrentLink = SATLinks.MainPage;
                CurrentStep = SATStep.GoToSelectCFDIType;
                CurrentSearchType = _st;
                // Hooked before Navigate so the first completed page is seen. Each StartSearch
                // adds one more subscription, and the handler runs once per subscription until it
                // is removed on finish, failure or a caught error.
                SATWebBrowser.DocumentCompleted += SATWebBrowserHide_DocumentCompleted;
                SATWebBrowser.Navigate(SATLinks.MainPage);
            }
            catch (Exception _Error)
            {
                ErrorList.Add(
                    string.Format("StartSearch:{0}",
                    _Error.Message));
                FinishSearch(
                    string.Format("StartSearch:{0}",
                    _Error.Message));
            }
        }

        #region "Metodos diversos"

        /// <summary>
        /// Clicks the search-by-date option, then polls until the RFC box is present and no longer
        /// disabled, which is taken as the form being ready for dates. It throws after the
        /// five-minute timeout and otherwise returns an empty string.
        /// </summary>
        private string SelectByDate()
        {
            CurrentStep = SATStep.GoToSelectByDate;
            // Facturas
            if (CurrentCFDIType == CFDIType.Invoice)
            {
                SATWebBrowser.Document.GetElementById(ControlNamesSAT.Invoice.DateCtrl).InvokeMember("Click");

                StartWait();
                while (true)
                {
                    // Pumping messages lets the page's scripts update the form and lets the
                    // timeout timer tick.
                    DoEvents();
                    if (TimeOutExpired)
                        throw new Exception("No se habilitó la búsqueda por fecha en el tiempo de espera");
                    HtmlElement element = SATWebBrowser.Document.GetElementById(ControlNamesSAT.Invoice.RFCCtrl);
                    if (element != null && !string.Equals(element.GetAttribute("disabled"), "disabled"))
                        break;
                }
                EndWait();
            }
            // Recibidas
            else if (CurrentCFDIType == CFDIType.Received)
            {
                SATWebBrowser.Document.GetElementById(ControlNamesSAT.Received.DateCtrl).InvokeMember("Click");
                StartWait();
                while (true)
                {
                    DoEvents();
                    if (TimeOutExpired)
                        throw new Exception("No se habilitó la búsqueda por fecha en el tiempo de espera");
                    HtmlElement element = SATWebBrowser.Document.GetElementById(ControlNamesSAT.Received.RFCCtrl);
                    if (element != null && !string.Equals(element.GetAttribute("disabled"), "disabled"))
                        break;
                }
                EndWait();
            }
            return string.Empty;
        }

        /// <summary>
        /// Takes the next unfinished type, points CurrentLink at its query page and navigates
        /// there. The resulting DocumentCompleted, in step IntoSelectCFDIType, then runs
        /// GetInvoices or GetReceived.
        /// </summary>
        private void SearchCFDI()
        {
            try
            {
                CurrentCFDIType = GetNextType();
                if (CurrentCFDIType == CFDIType.Invoice)
                {
                    CurrentLink = SATLinks.InvoicePage;
                }
                if (CurrentCFDIType == CFDIType.Received)
                {
                    CurrentLink = SATLinks.ReceivedPage;
                }

                CurrentStep = SATStep.IntoSelectCFDIType;
                SATWebBrowser.Navigate(CurrentLink);
            }
            catch (Exception _Error)
            {
                // Unhooks the handler on any error so no later page load restarts work, then
                // reports the failure.
                SATWebBrowser.DocumentCompleted -= SATWebBrowserHide_DocumentCompleted;
                ErrorList.Add(
                    string.Format("SearchCFDI:{0}",
                    _Error.Message));
                FinishSearch(string.Format("SearchCFDI:{0}", _Error.Message));
            }
        }

        /// <summary>
        /// Runs inside the handler once the issued-voucher page has loaded. It seeds ranks on a
        /// fresh start and searches up to 250 ranks. Running out of ranks marks the type finished
        /// and returns to the main page for the next type; the 250 cap clears processed ranks and
        /// reloads this page; a timeout has already triggered a reload inside NextRankInvoice.
        /// </summary>
        private void GetInvoices()
        {
            try
            {
                CurrentCFDIType = CFDIType.Invoice;

                // Selecciona la opción de búsqueda por fecha
                if (!string.IsNullOrEmpty(SelectByDate())) { return; }

                // After a reload caused by the 250 cap or a timeout the flag is still true, so the
                // remaining ranks are reused instead of seeding the range again.
                if (!ExpiredNumClickSearch)
                {
                    SetInitialsRanksInvoice(InitialDate, FinalDate, CFDIType.Invoice);
                }

                bool HaveToProcess = true;
                int CountAux = 0;
                // Cleared before the loop, so within this pass only a timeout inside
                // NextRankInvoice sets it again.
                ExpiredNumClickSearch = false;
                while (HaveToProcess)
                {
                    // Consigue el último rango no procesado
                    CurrentRank = GetLastRankToProcess(CFDIType.Invoice);
                    if (CurrentRank.Final.Year == 1)
                        break;

                    CurrentInitialDate = CurrentRank.Initial;
                    CurrentFinalDate = CurrentRank.Final;

                    CountAux++;
                    NextRankInvoice();
                    // Ends the batch after 250 searches or when a search timed out. For example,
                    // 600 ranks take three page loads: 250, 250, then the remaining 100 plus any
                    // halves created on the way.
                    if (CountAux == 250 || ExpiredNumClickSearch)
                        break;
                }

                // Here the flag marks that the cap was hit, so the reload below skips seeding.
                // Processed rows are dropped so AllRanks holds only the remaining work.
                if (CountAux == 250 && !ExpiredNumClickSearch)
                {
                    ExpiredNumClickSearch = true;
                    ClearRanksProcessed(CFDIType.Invoice);

                    CurrentStep = SATStep.IntoSelectCFDIType;
                    SATWebBrowser.Navigate(SATLinks.InvoicePage);
                }
                // Reached with the flag false only when no unprocessed invoice rank is left. The
                // main page load then starts the next type, or ends the search in the handler.
                if (!ExpiredNumClickSearch)
                {
                    SetCFDITypeAsFinished(CFDIType.Invoice);

                    CurrentStep = SATStep.GoToSelectCFDIType;
                    CurrentLink = SATLinks.MainPage;
                    SATWebBrowser.Navigate(SATLinks.MainPage);
                }
            }
            catch (Exception _Error)
            {
                SATWebBrowser.DocumentCompleted -= SATWebBrowserHide_DocumentCompleted;
                ErrorList.Add(
                    string.Format("GetInvoices:{0}",
                    _Error.Message));
                FinishSearch(string.Format("GetInvoices:{0}", _Error.Message));
            }
        }

        /// <summary>
        /// Performs one search for the current range on the issued-voucher page and classifies the
        /// outcome. No results marks the rank done; the limit panel marks it done and queues two
        /// halves, or reports a one-second range; results without the panel mark it downloadable; a
        /// timeout reloads the page.
        /// </summary>
        private void NextRankInvoice()
        {
            // This is the id of the rank being searched. It marks that rank processed and becomes
            // the ParentId of any halves.
            int CurrentParentId = GetIdRank(CurrentInitialDate, CurrentFinalDate, CFDIType.Invoice);
            // Dates are typed as dd/MM/yyyy text, and the hour, minute and second selectors get
            // unpadded numbers, for example 7 rather than 07.
            SATWebBrowser.Document.GetElementById(ControlNamesSAT.Invoice.InitialDateCtrl).InnerText = CurrentInitialDate.ToString("dd/MM/yyyy");
            SATWebBrowser.Document.GetElementById(ControlNamesSAT.Invoice.InitialHourCtrl).SetAttribute("value", CurrentInitialDate.Hour.ToString());
            SATWebBrowser.Document.GetElementById(ControlNamesSAT.Invoice.InitialMinuteCtrl).SetAttribute("value", CurrentInitialDate.Minute.ToString());
            SATWebBrowser.Document.GetElementById(ControlNamesSAT.Invoice.InitialSecondCtrl).SetAttribute("value", CurrentInitialDate.Second.ToString());

            SATWebBrowser.Document.GetElementById(ControlNamesSAT.Invoice.FinalDateCtrl).InnerText = CurrentFinalDate.ToString("dd/MM/yyyy");
            SATWebBrowser.Document.GetElementById(ControlNamesSAT.Invoice.FinalHourCtrl).SetAttribute("value", CurrentFinalDate.Hour.ToString());
            SATWebBrowser.Document.GetElementById(ControlNamesSAT.Invoice.FinalMinuteCtrl).SetAttribute("value", CurrentFinalDate.Minute.ToString());
            SATWebBrowser.Document.GetElementById(ControlNamesSAT.Invoice.FinalSecondCtrl).SetAttribute("value", CurrentFinalDate.Second.ToString());

            SATWebBrowser.Document.GetElementById(ControlNamesSAT.Invoice.SearchCtrl).InvokeMember("Click");

            // CountWait only advances while both the progress and no-results elements exist. Once
            // the progress indicator is hidden for more than 100000 polls, the loop exits and
            // falls through to the results branch.
            int CountWait = 0;
            bool NoResults = false;
            StartWait();
            while (true)
            {
                // Verificar si expiró el tiempo de espera 
                if (TimeOutExpired)
                {
                    break;
                }

                DoEvents();
                HtmlElement UpdateProgress = SATWebBrowser.Document.GetElementById(ControlNamesSAT.Invoice.ProgressCtrl);
                HtmlElement NoResultsIsShowing = SATWebBrowser.Document.GetElementById(ControlNamesSAT.Invoice.NoResultsCtrl);
                if (UpdateProgress != null && NoResultsIsShowing != null)
                {
                    // The progress indicator's inline style becoming hidden is read as the request
                    // having finished. From then on the results or no-results panel decides the
                    // outcome.
                    if (string.Equals(UpdateProgress.Style, "display: none;"))
                    {
                        HtmlElement ResultsIsShowing = SATWebBrowser.Document.GetElementById(ControlNamesSAT.Invoice.SiResultCtrl);
                        if (ResultsIsShowing != null && string.Equals(ResultsIsShowing.Style, "display: inline;"))
                        {
                            break;
                        }
                        if (string.Equals(NoResultsIsShowing.Style, "text-align: center; display: inline;"))
                        {
                            NoResults = true;
                            break;
                        }
                        if (CountWait > 100000)
                        {
                            break;
                        }
                    }
                    else
                    {
                        if (string.Equals(NoResultsIsShowing.Style, "text-align: center; display: inline;"))
                        {
                            NoResults = true;
                            break;
                        }
                    }
                    CountWait++;
                }
            }
            EndWait();

            // On timeout the current rank stays unprocessed and is searched again after the page
            // reloads. The flag also stops the batch loop in GetInvoices.
            if (TimeOutExpired)
            {
                ExpiredNumClickSearch = true;
                CurrentStep = SATStep.IntoSelectCFDIType;
                SATWebBrowser.Navigate(SATLinks.InvoicePage);
            }
            else
            {
                if (NoResults)
                {
                    if (CurrentSearchType == SearchType.AnalysisMetadata)
                    {
                        RefreshProgressMetadata();
                    }
                    // An empty range is settled: it is marked processed with no downloadable
                    // results.
                    UpdateRank(CurrentParentId, false);
                    return;
                }
                else
                {
                    // Only the presence of the limit panel element is checked, not its visibility.
                    // The rank itself is marked processed, and its halves, if any, carry the
                    // remaining work.
                    if (SATWebBrowser.Document.GetElementById(ControlNamesSAT.Invoice.LimitPanelCtrl) != null)
                    {
                        // Si el fin es igual al inicio 
                        // son 500 CFDIS donde inicio y fin son iguales
                        UpdateRank(CurrentParentId, false);

                        TimeSpan DiffBetweenFinalAndInitial = (CurrentFinalDate - CurrentInitialDate);
                        // A range shorter than one second cannot be split further, so its
                        // timestamp is recorded and reported through REFRESH500 instead.
                        if (DiffBetweenFinalAndInitial.TotalSeconds < 1)
                        {
                            Times500Invoices += (CurrentInitialDate.ToString("yyyy-MM-dd H:mm:ss") + ",");
                            Refresh500(CurrentInitialDate.ToString("yyyy-MM-dd H:mm:ss"),CurrentCFDIType);
                            return;
                        }

                        // The split uses the largest non-zero unit of the difference: days, then
                        // hours, minutes and seconds. With days, 10 days gives a first half of 5
                        // days from the start to 5 days minus one second, and the second half from
                        // there to the end; a difference of exactly 1 day, or 1 day and some
                        // hours, splits after the first day.
                        int PartsToSplit = DiffBetweenFinalAndInitial.Days == 1 ? 1 : DiffBetweenFinalAndInitial.Days > 1 ? DiffBetweenFinalAndInitial.Days / 2 : 0;
                        DateTime FirstHalfFinal = new DateTime();
                        DateTime SecondHalfInitial = new DateTime();
                        bool HaveToInsert = true;

                        if (PartsToSplit > 0)
                        {
                            FirstHalfFinal = CurrentInitialDate.AddDays(PartsToSplit).AddSeconds(-1);
                            SecondHalfInitial = CurrentInitialDate.AddDays(PartsToSplit);
                        }
                        else
                        {

                            // For hour, minute and second splits one extra unit is added when the
                            // half is above 1. For example, 11:59:59 gives 11 / 2 = 5 plus 1, so
                            // the first half is 6 hours less one second and the second half is
                            // 5:59:59. No halves are added only when every component is zero.
                            int HoursToSplit = DiffBetweenFinalAndInitial.Hours == 1 ? 1 : DiffBetweenFinalAndInitial.Hours > 1 ? DiffBetweenFinalAndInitial.Hours / 2 : 0;
                            if (HoursToSplit > 0)
                            {
                                FirstHalfFinal = CurrentInitialDate.AddHours(HoursToSplit + (HoursToSplit > 1 ? 1 : 0)).AddSeconds(-1);
                                SecondHalfInitial = CurrentInitialDate.AddHours(HoursToSplit + (HoursToSplit > 1 ? 1 : 0));
                            }
                            else
                            {
                                int MinutesToSplit = DiffBetweenFinalAndInitial.Minutes == 1 ? 1 : DiffBetweenFinalAndInitial.Minutes > 1 ? DiffBetweenFinalAndInitial.Minutes / 2 : 0;
                                if (MinutesToSplit > 0)
                                {
                                    FirstHalfFinal = CurrentInitialDate.AddMinutes(MinutesToSplit + (MinutesToSplit > 1 ? 1 : 0)).AddSeconds(-1);
                                    SecondHalfInitial = CurrentInitialDate.AddMinutes(MinutesToSplit + (MinutesToSplit > 1 ? 1 : 0));
                                }
                                else
                                {
                                    int SecondsToSplit = DiffBetweenFinalAndInitial.Seconds == 1 ? 1 : DiffBetweenFinalAndInitial.Seconds > 1 ? DiffBetweenFinalAndInitial.Seconds / 2 : 0;
                                    if (SecondsToSplit > 0)
                                    {
                                        FirstHalfFinal = CurrentInitialDate.AddSeconds(SecondsToSplit + (SecondsToSplit > 1 ? 1 : 0)).AddSeconds(-1);
                                        SecondHalfInitial = CurrentInitialDate.AddSeconds(SecondsToSplit + (SecondsToSplit > 1 ? 1 : 0));
                                    }
                                    else
                                    {
                                        HaveToInsert = false;
                                    }
                                }
                            }
                        }

                        if (HaveToInsert)
                        {
                            // The second half is added before the first, so GetLastRankToProcess,
                            // which takes the newest rank, searches the earlier half next.
                            AddRank(SecondHalfInitial, CurrentFinalDate, CFDIType.Invoice, CurrentParentId);
                            AddRank(CurrentInitialDate, FirstHalfFinal, CFDIType.Invoice, CurrentParentId);
                        }


                        return;
                    }
                    else
                    {
                        // Results below the limit make the rank downloadable. In analysis mode the
                        // visible rows are parsed and sent, followed by a progress event.
                        UpdateRank(CurrentParentId, true);
                        if (CurrentSearchType == SearchType.AnalysisMetadata)
                        {
                            BuildMetadata(SATWebBrowser);
                            RefreshProgressMetadata();
                        }
                    }
                }
            }
        }

        /// <summary>
        /// Received counterpart of GetInvoices, with its own expiry flag. Before each search it may
        /// queue a whole-month try when the rank starts exactly at a registered, untried month.
        /// </summary>
        private void GetReceived()
        {
            try
            {
                CurrentCFDIType = CFDIType.Received;

                // Selecciona la opción de búsqueda por fecha
                if (!string.IsNullOrEmpty(SelectByDate())) { return; }

                // As with invoices, seeding happens only on a fresh start, not after a reload
                // forced by the cap or a timeout.
                if (!ExpiredNumClickSearchReceived)
                {
                    SetInitialsRanksReceived(InitialDate, FinalDate, CFDIType.Received);
                }

                bool HaveToProcess = true;
                int CountAux = 0;
                ExpiredNumClickSearchReceived = false;
                while (HaveToProcess)
                {
                    // Consigue el último rango no procesado
                    CurrentRank = GetLastRankToProcess(CFDIType.Received);
                    if (CurrentRank.Final.Year == 1)
                        break;

                    CurrentInitialDate = CurrentRank.Initial;
                    CurrentFinalDate = CurrentRank.Final;

                    // The whole-month rank is queued and the month is marked tried. The search
                    // that follows still uses the current rank's dates and id, with only the day
                    // selector left blank.
                    if (CanSearchMonth(CurrentInitialDate))
                    {
                        AddRank(CurrentInitialDate, CurrentInitialDate.AddMonths(1).AddSeconds(-1), CFDIType.Received, 0);
                        CheckMonth(CurrentInitialDate);
                        TrySearchMonth = true;
                        TriedSearchMonth = false;
                    }

                    CountAux++;
                    NextRankReceived();
                    if (CountAux == 250 || ExpiredNumClickSearchReceived)
                        break;
                }


                // The cap path clears processed received ranks and reloads the received page,
                // leaving the flag true so seeding is skipped.
                if (CountAux == 250 && !ExpiredNumClickSearchReceived)
                {
                    ExpiredNumClickSearchReceived = true;
                    ClearRanksProcessed(CFDIType.Received);

                    CurrentStep = SATStep.IntoSelectCFDIType;
                    SATWebBrowser.Navigate(SATLinks.ReceivedPage);
                }

                // Reached with the flag false only when no unprocessed received rank remains. The
                // type is then marked finished and the main page is loaded.
                if (!ExpiredNumClickSearchReceived)
                {
                    SetCFDITypeAsFinished(CFDIType.Received);

                    CurrentStep = SATStep.GoToSelectCFDIType;
                    CurrentLink = SATLinks.MainPage;
                    SATWebBrowser.Navigate(SATLinks.MainPage);
                }
            }
            catch (Exception _Error)
            {
                SATWebBrowser.DocumentCompleted -= SATWebBrowserHide_DocumentCompleted;
                ErrorList.Add(
                    string.Format("GetReceived:{0}",
                    _Error.Message));
                FinishSearch(string.Format("GetReceived:{0}", _Error.Message));
            }
        }

        /// <summary>
        /// Performs one search on the received page. Only CurrentInitialDate's year, month and day
        /// are selected, and the end contributes just its time of day, so each search covers one
        /// day, or the whole month when the day is blanked.
        /// </summary>
        private void NextRankReceived()
        {
            int CurrentParentId = GetIdRank(CurrentInitialDate, CurrentFinalDate, CFDIType.Received);

            SATWebBrowser.Document.GetElementById(ControlNamesSAT.Received.YearCtrl).SetAttribute("value", CurrentInitialDate.Year.ToString());
            SATWebBrowser.Document.GetElementById(ControlNamesSAT.Received.MonthCtrl).SetAttribute("value", CurrentInitialDate.Month.ToString());
            // The day is blanked for exactly one search after a month try is queued. Setting
            // TriedSearchMonth tells the outcome code that this search covered the whole month.
            if (TrySearchMonth && !TriedSearchMonth)
            {
                TriedSearchMonth = true;
                SATWebBrowser.Document.GetElementById(ControlNamesSAT.Received.DayCtrl).SetAttribute("value", string.Empty);
            }
            else
            {
                // The day is sent as two digits, for example 5 becomes "05", while year and month
                // go unpadded.
                SATWebBrowser.Document.GetElementById(ControlNamesSAT.Received.DayCtrl).SetAttribute("value", CurrentInitialDate.Day.ToString("D2"));
            }
            
            SATWebBrowser.Document.GetElementById(ControlNamesSAT.Received.InitialHourCtrl).SetAttribute("value", CurrentInitialDate.Hour.ToString());
            SATWebBrowser.Document.GetElementById(ControlNamesSAT.Received.InitialMinuteCtrl).SetAttribute("value", CurrentInitialDate.Minute.ToString());
            SATWebBrowser.Document.GetElementById(ControlNamesSAT.Received.InitialSecondCtrl).SetAttribute("value", CurrentInitialDate.Second.ToString());

            SATWebBrowser.Document.GetElementById(ControlNamesSAT.Received.FinalHourCtrl).SetAttribute("value", CurrentFinalDate.Hour.ToString());
            SATWebBrowser.Document.GetElementById(ControlNamesSAT.Received.FinalMinuteCtrl).SetAttribute("value", CurrentFinalDate.Minute.ToString());
            SATWebBrowser.Document.GetElementById(ControlNamesSAT.Received.FinalSecondCtrl).SetAttribute("value", CurrentFinalDate.Second.ToString());


            SATWebBrowser.Document.GetElementById(ControlNamesSAT.Received.SearchCtrl).InvokeMember("Click");

            // Unlike the invoice loop, there is no check for the results panel. A search with
            // results leaves the loop only after the progress indicator is hidden and more than
            // 100000 polls have counted, or on timeout.
            int CountWait = 0;
            bool NoResults = false;
            StartWait();
            while (true)
            {
                if (TimeOutExpired)
                {
                    break;
                }

                DoEvents();
                HtmlElement UpdateProgress = SATWebBrowser.Document.GetElementById(ControlNamesSAT.Received.ProgressCtrl);
                HtmlElement NoResultsIsShowing = SATWebBrowser.Document.GetElementById(ControlNamesSAT.Received.NoResultsCtrl);
                if (UpdateProgress != null && NoResultsIsShowing != null)
                {
                    if (string.Equals(UpdateProgress.Style, "display: none;") && CountWait > 100000)
                    {
                        break;
                    }
                    if (string.Equals(NoResultsIsShowing.Style, "text-align: center; display: inline;"))
                    {
                        NoResults = true;
                        break;
                    }
                    CountWait++;
                }
            }
            EndWait();

            // On timeout the rank stays unprocessed and the received page is reloaded. The flag
            // stops the GetReceived loop and makes the reload skip seeding.
            if (TimeOutExpired)
            {
                ExpiredNumClickSearchReceived = true;
                CurrentStep = SATStep.IntoSelectCFDIType;
                SATWebBrowser.Navigate(SATLinks.ReceivedPage);
            }
            else
            {
                if (NoResults)
                {
                    if (CurrentSearchType == SearchType.AnalysisMetadata)
                    {
                        RefreshProgressMetadata();
                    }
                    
                    // A whole-month search with no results settles every rank starting in that
                    // month, so none of its day ranks is searched again.
                    if (TriedSearchMonth)
                    {
                        UpdateRankByMonth(CurrentInitialDate.Year, CurrentInitialDate.Month, false);

                        TrySearchMonth = false;
                        TriedSearchMonth = false;
                    }
                    else
                    {
                        UpdateRank(CurrentParentId, false);
                    }

                    return;
                }
                else
                {
                    if (SATWebBrowser.Document.GetElementById(ControlNamesSAT.Received.LimitPanelCtrl) != null)
                    {
                        UpdateRank(CurrentParentId, false);

                        // When a whole-month search hits the limit, the flags are cleared and no
                        // halves are added. The current rank has just been marked processed.
                        if (TriedSearchMonth)
                        {
                            TrySearchMonth = false;
                            TriedSearchMonth = false;
                        }
                        else
                        {
                            // Finaliza cuando el inicio y el fin son iguales
                            TimeSpan DiffBetweenFinalAndInitial = (CurrentFinalDate - CurrentInitialDate);
                            // A range shorter than one second that still hits the limit is
                            // recorded in Times500Received and reported through REFRESH500.
                            if (DiffBetweenFinalAndInitial.TotalSeconds < 1)
                            {
                                Times500Received += (CurrentInitialDate.ToString("yyyy-MM-dd H:mm:ss") + ",");
                                Refresh500(CurrentInitialDate.ToString("yyyy-MM-dd H:mm:ss"), CurrentCFDIType);
                                return;
                            }
                            DateTime FirstHalfFinal = new DateTime();
                            DateTime SecondHalfInitial = new DateTime();
                            bool HaveToInsert = true;

                            // Splitting starts at hours and ignores the Days component, since the
                            // seeds built by SetInitialsRanksReceived span at most one day. For
                            // example, 23:59:59 gives 11 plus 1 hours, a first half of 11:59:59
                            // and a second half starting 12 hours in.
                            int PartsToSplit = DiffBetweenFinalAndInitial.Hours == 1 ? 1 : DiffBetweenFinalAndInitial.Hours > 1 ? DiffBetweenFinalAndInitial.Hours / 2 : 0;
                            if (PartsToSplit > 0)
                            {
                                FirstHalfFinal = CurrentInitialDate.AddHours(PartsToSplit + (PartsToSplit > 1 ? 1 : 0)).AddSeconds(-1);
                                SecondHalfInitial = CurrentInitialDate.AddHours(PartsToSplit + (PartsToSplit > 1 ? 1 : 0));
                            }
                            else
                            {
                                int MinutesToSplit = DiffBetweenFinalAndInitial.Minutes == 1 ? 1 : DiffBetweenFinalAndInitial.Minutes > 1 ? DiffBetweenFinalAndInitial.Minutes / 2 : 0;
                                if (MinutesToSplit > 0)
                                {
                                    FirstHalfFinal = CurrentInitialDate.AddMinutes(MinutesToSplit + (MinutesToSplit > 1 ? 1 : 0)).AddSeconds(-1);
                                    SecondHalfInitial = CurrentInitialDate.AddMinutes(MinutesToSplit + (MinutesToSplit > 1 ? 1 : 0));
                                }
                                else
                                {
                                    int SecondsToSplit = DiffBetweenFinalAndInitial.Seconds == 1 ? 1 : DiffBetweenFinalAndInitial.Seconds > 1 ? DiffBetweenFinalAndInitial.Seconds / 2 : 0;
                                    if (SecondsToSplit > 0)
                                    {
                                        FirstHalfFinal = CurrentInitialDate.AddSeconds(SecondsToSplit + (SecondsToSplit > 1 ? 1 : 0)).AddSeconds(-1);
                                        SecondHalfInitial = CurrentInitialDate.AddSeconds(SecondsToSplit + (SecondsToSplit > 1 ? 1 : 0));
                                    }
                                    else
                                    {
                                        HaveToInsert = false;
                                    }
                                }
                            }

                            if (HaveToInsert)
                            {
                                // The second half is added first, so the earlier half is the
                                // newest rank and is searched next.
                                AddRank(SecondHalfInitial, CurrentFinalDate, CFDIType.Received, CurrentParentId);
                                AddRank(CurrentInitialDate, FirstHalfFinal, CFDIType.Received, CurrentParentId);
                            }


                            return;
                        }
                    }
                    else
                    {
                        // A whole-month search with results below the limit marks every rank of
                        // that month downloadable. Otherwise only the current rank is marked.
                        if (TriedSearchMonth)
                        {
                            UpdateRankByMonth(CurrentInitialDate.Year, CurrentInitialDate.Month, true);

                            TrySearchMonth = false;
                            TriedSearchMonth = false;
                        }
                        else
                        {
                            UpdateRank(CurrentParentId, true);
                        }

                        if (CurrentSearchType == SearchType.AnalysisMetadata)
                        {
                            BuildMetadata(SATWebBrowser);
                            RefreshProgressMetadata();
                        }
                    }

                }
            }

        }

        /// <summary>
        /// Reads the result table, using the issued page's id for both voucher types. It skips each
        /// group's first row, keeps only rows with exactly 22 cells and reads fields by fixed cell
        /// position. Duplicate UUIDs within one page are skipped, and for received vouchers rows
        /// whose emitter and receiver RFC match are also skipped.
        /// </summary>
        private void BuildMetadata(WebBrowser m_Browser)
        {
            if (dtMetadata == null)
            {
                VerifyMetadataColumns();
            }
            // Only the current page's rows are sent by RefreshData at the end.
            dtMetadata.Rows.Clear();

            HtmlElement tblResult = m_Browser.Document.GetElementById(ControlNamesSAT.Invoice.ResultTableCtrl);
            foreach (object row in tblResult.Children)
            {
                HtmlElementCollection collection = (row as HtmlElement).GetElementsByTagName("tr");

                // The counter is reset for each child of the table, so the first row of every
                // group is skipped as a header.
                int FirstRow = 0;
                foreach (HtmlElement someTableElement in collection)
                {
                    if (FirstRow == 0)
                    {
                        FirstRow++;
                        continue;
                    }

                    HtmlElementCollection TableEstrats = someTableElement.GetElementsByTagName("td");

                    // Rows with any other cell count are ignored, because the positions 8 to 21
                    // read below assume this layout.
                    if (TableEstrats != null && TableEstrats.Count == 22)
                    {
                        // The UUID text is quoted inside the filter expression to test whether
                        // that voucher was already added from this page.
                        if (dtMetadata.Select(string.Format("{0}='{1}'", ColumnNames.Metadata.UUID, TableEstrats[8].InnerText)).Count() == 0)
                        {
                            if (CurrentCFDIType == CFDIType.Invoice)
                            {
                                DataRow NewRow = dtMetadata.NewRow();
                                NewRow[ColumnNames.Metadata.UUID] = TableEstrats[8].InnerText;
                                NewRow[ColumnNames.Metadata.RFCEmisor] = TableEstrats[9].InnerText;
                                NewRow[ColumnNames.Metadata.RazonSocialEmisor] = TableEstrats[10].InnerText;
                                NewRow[ColumnNames.Metadata.RFCReceptor] = TableEstrats[11].InnerText;
                                NewRow[ColumnNames.Metadata.RazonSocialReceptor] = TableEstrats[12].InnerText;
                                // The text is converted to the column's DateTime type on
                                // assignment. Text that does not parse throws, and the search ends
                                // through the caller's catch.
                                NewRow[ColumnNames.Metadata.FechaEmision] = TableEstrats[13].InnerText;
                                NewRow[ColumnNames.Metadata.FechaCertificacion] = TableEstrats[14].InnerText;
                                NewRow[ColumnNames.Metadata.TipoComprobante] = TableEstrats[17].InnerText;
                                // True when the status text, upper-cased, contains VIGENTE;
                                // anything else is stored as false.
                                NewRow[ColumnNames.Metadata.Vigente] = TableEstrats[19].InnerText.ToUpper().Contains("VIGENTE") ? true : false;
                                if (!Convert.ToBoolean(NewRow[ColumnNames.Metadata.Vigente]) && CurrentCFDIType == CFDIType.Received)
                                {
                                    // The Received test never holds inside this Invoice branch, so
                                    // issued vouchers never get a cancellation date here.
                                    NewRow[ColumnNames.Metadata.FechaCancelacion] = TableEstrats[21].InnerText;
                                }

                                try
                                {
                                    // The currency sign and thousands separators are stripped
                                    // before parsing, so "$1,234.50" becomes "1234.50", read with
                                    // the current culture. Text that still fails to parse leaves
                                    // Total as DBNull.
                                    NewRow[ColumnNames.Metadata.Total] = Convert.ToDecimal(TableEstrats[16].InnerText.Replace("$", "").Replace(",", ""));
                                }
                                catch { NewRow[ColumnNames.Metadata.Total] = DBNull.Value; }

                                dtMetadata.Rows.Add(NewRow);
                            }
                            else if (CurrentCFDIType == CFDIType.Received)
                            {
                                // A received row is kept only when the emitter RFC differs from
                                // the receiver RFC.
                                if ((TableEstrats[9].InnerText != TableEstrats[11].InnerText))
                                {
                                    DataRow NewRow = dtMetadata.NewRow();
                                    NewRow[ColumnNames.Metadata.UUID] = TableEstrats[8].InnerText;
                                    NewRow[ColumnNames.Metadata.RFCEmisor] = TableEstrats[9].InnerText;
                                    NewRow[ColumnNames.Metadata.RazonSocialEmisor] = TableEstrats[10].InnerText;
                                    NewRow[ColumnNames.Metadata.RFCReceptor] = TableEstrats[11].InnerText;
                                    NewRow[ColumnNames.Metadata.RazonSocialReceptor] = TableEstrats[12].InnerText;
                                    NewRow[ColumnNames.Metadata.FechaEmision] = TableEstrats[13].InnerText;
                                    NewRow[ColumnNames.Metadata.FechaCertificacion] = TableEstrats[14].InnerText;
                                    NewRow[ColumnNames.Metadata.TipoComprobante] = TableEstrats[17].InnerText;
                                    NewRow[ColumnNames.Metadata.Vigente] = TableEstrats[19].InnerText.ToUpper().Contains("VIGENTE") ? true : false;
                                    if (!Convert.ToBoolean(NewRow[ColumnNames.Metadata.Vigente]) && CurrentCFDIType == CFDIType.Received)
                                    {
                                        NewRow[ColumnNames.Metadata.FechaCancelacion] = TableEstrats[21].InnerText;
                                    }

                                    try
                                    {
                                        NewRow[ColumnNames.Metadata.Total] = Convert.ToDecimal(TableEstrats[16].InnerText.Replace("$", "").Replace(",", ""));
                                    }
                                    catch { NewRow[ColumnNames.Metadata.Total] = DBNull.Value; }

                                    dtMetadata.Rows.Add(NewRow);
                                }
                            }
                        }
                    }
                }
            }

            // The same table instance is passed in the event, and the next BuildMetadata call
            // clears it.
            RefreshData(dtMetadata, CurrentCFDIType);
        }

        /// <summary>
        /// Sends REFRESHPROGRESS with the current range's length in seconds. For example, 00:00:00
        /// to 23:59:59 sends 86399.
        /// </summary>
        private void RefreshProgressMetadata()
        {
            double TotalDaysSearched = (CurrentFinalDate - CurrentInitialDate).TotalSeconds;
            CallBack.FireEvent(new LORVAVEX.EVRERA.BackgroundTask.CLS_BackgroundResponseInfo()
            {
                StepCustom = "REFRESHPROGRESS",
                DoubleValue = TotalDaysSearched
            });
        }

        /// <summary>
        /// Sends parsed rows with the voucher type as IntValue (0 issued, 1 received).
        /// </summary>
        private void RefreshData(DataTable _dt, CFDIType _t)
        {
            CallBack.FireEvent(new LORVAVEX.EVRERA.BackgroundTask.CLS_BackgroundResponseInfo()
            {
                StepCustom = "REFRESHDATA",
                TableValue = _dt,
                IntValue = (int)_t
            });
        }

        /// <summary>
        /// Sends a timestamp whose one-second range still hit the record limit, with the voucher
        /// type as IntValue.
        /// </summary>
        private void Refresh500(string _fha, CFDIType _t)
        {
            CallBack.FireEvent(new LORVAVEX.EVRERA.BackgroundTask.CLS_BackgroundResponseInfo()
            {
                StepCustom = "REFRESH500",
                MssgGral = _fha,
                IntValue= (int) _t
            });
        }

        /// <summary>
        /// Signals the end of one search. The message is empty on success and carries the error
        /// text on failure.
        /// </summary>
        private void FinishSearch(string _mssg)
        {
            CallBack.FireEvent(new LORVAVEX.EVRERA.BackgroundTask.CLS_BackgroundResponseInfo()
            {
                StepCustom = "FINISHONESEARCH",
                MssgGral = _mssg
            });
        }

        #endregion

        #region "Wait Control and DoEvents"

        /// <summary>
        /// Pumping the message loop lets the browser load and run scripts, and lets the Forms
        /// timers tick, while a polling loop holds the thread.
        /// </summary>
        private void DoEvents()
        {
            Application.DoEvents();
        }

        /// <summary>
        /// The timer is created once and reused. Each wait restarts it and clears the flag; a tick
        /// can only be delivered through the message loop, so it cannot slip in between these two
        /// lines.
        /// </summary>
        private void StartWait()
        {
            if (WaitTimer == null)
            {
                WaitTimer = new Timer();
                WaitTimer.Interval = 300000;
                WaitTimer.Tick += WaitTimer_Tick;
            }
            WaitTimer.Start();
            TimeOutExpired = false;
        }

        private void EndWait()
        {
            WaitTimer.Stop();
        }

        /// <summary>
        /// The timer is stopped so each wait expires at most once, then the flag is raised for the
        /// polling loop.
        /// </summary>
        private void WaitTimer_Tick(object sender, EventArgs e)
        {
            EndWait();
            TimeOutExpired = true;
        }

        /// <summary>
        /// Creates the one-second pumping timer once and starts it.
        /// </summary>
        private void StartDoEvents()
        {
            if (DoEventsTimer == null)
            {
                DoEventsTimer = new Timer();
                DoEventsTimer.Interval = 1000;
                DoEventsTimer.Tick += DoEventsTimer_Tick;
            }
            DoEventsTimer.Start();
        }

        private void EndDoEventsTimer()
        {
            DoEventsTimer.Stop();
        }

        private void DoEventsTimer_Tick(object sender, EventArgs e)
        {
            Application.DoEvents();
        }

        #endregion

        #region "Events"

        /// <summary>
        /// Dispatches each completed page on CurrentStep. An expired session, an error or running
        /// out of types ends the search; the finally block unhooks the handler on finish or failure
        /// and, in analysis mode, fires FINISHONESEARCH. Search methods called from here navigate
        /// again, which leads to the next call of this handler.
        /// </summary>
        private void SATWebBrowserHide_DocumentCompleted(object sender, WebBrowserDocumentCompletedEventArgs e)
        {
            try
            {
                if (SATWebBrowser.Document == null)
                {
                    return;
                }

                // Landing on the logout or login part pages is read as the session having ended,
                // and the throw moves the machine to SearchFailed.
                if (SATWebBrowser.Url.ToString().Contains("https://cfdiau.sat.gob.mx/nidp/lofc.jsp") ||
                    SATWebBrowser.Url.ToString().Contains("https://cfdiau.sat.gob.mx/nidp/wsfed/ep?id=SATUPCFDiCon"))
                {
                    throw new Exception("La sesión con el SAT expiró, el SAT no respondió.");
                }

                switch (CurrentStep)
                {
                    case SATStep.GoToSelectCFDIType:
                        // A blank page is answered by loading the main page again, without
                        // changing the step.
                        if (SATWebBrowser.Url.ToString().Contains("about:blank"))
                        {
                            SATWebBrowser.Navigate(SATLinks.MainPage);
                        }
                        else
                        {
                            // Back on the main page, the next unfinished type is started if one
                            // remains. Otherwise the search is finished and the finally block
                            // unhooks the handler.
                            if (CurrentLink == SATLinks.MainPage && CanFindCFDIType())
                            {
                                SearchCFDI();
                            }
                            else
                            {
                                CurrentStep = SATStep.SearchFinished;
                            }
                        }
                        break;
                    case SATStep.IntoSelectCFDIType:
                        // CurrentLink and CurrentCFDIType are set together by SearchCFDI and by
                        // the reloads, so at most one of these two branches matches.
                        if (CurrentLink == SATLinks.InvoicePage && CurrentCFDIType == CFDIType.Invoice)
                        {
                            GetInvoices();
                        }

                        if (CurrentLink == SATLinks.ReceivedPage && CurrentCFDIType == CFDIType.Received)
                        {
                            GetReceived();
                        }
                        break;
                }
            }
            catch (Exception _Error)
            {
                ErrorList.Add(
                    string.Format("SATWebBrowserHide_DocumentCompleted:{0}",
                    _Error.Message));
                // The error text is kept in CurrentSettings.Comments, and the finally block sends
                // it with the finish event.
                CurrentStep = SATStep.SearchFailed;
                CurrentSettings.Comments = _Error.Message;
            }
            finally
            {
                if (CurrentStep == SATStep.SearchFinished)
                {
                    SATWebBrowser.DocumentCompleted -= SATWebBrowserHide_DocumentCompleted;
                    if (CurrentSearchType == SearchType.AnalysisMetadata)
                    {
                        FinishSearch(string.Empty);
                    }
                }
                if (CurrentStep == SATStep.SearchFailed)
                {
                    SATWebBrowser.DocumentCompleted -= SATWebBrowserHide_DocumentCompleted;
                    if (CurrentSearchType == SearchType.AnalysisMetadata)
                    {
                        // string.Join over a one-element array returns that element alone, so the
                        // message sent is just CurrentSettings.Comments.
                        FinishSearch(string.Join("SATWebBrowserHide_DocumentCompleted:{0}", new string[] {
                        CurrentSettings.Comments}));
                    }
                }
            }
        }

        /// <summary>
        /// Marks a page script error as handled and shows a message box.
        /// </summary>
        private void Window_Error(object sender, HtmlElementErrorEventArgs e)
        {
            e.Handled = true;
            MessageBox.Show("error");
        }

        #endregion

        #endregion

        #region "Splitting days"

        /// <summary>
        /// Splits each listed day, from midnight, into Parts slices. Up to 24 parts give 24 / Parts
        /// hours each, for example 4 parts giving 00:00 to 05:59:59 up to 18:00 to 23:59:59.
        /// Exactly 48 parts give 30-minute slices, and any other count above 24 gives 15-minute
        /// slices, so 96 slices cover a whole day.
        /// </summary>
        private static DataTable SplitDates(List<DateTime> DateList, int Parts)
        {
            try
            {
                // Parts of 0 divides by zero, and the catch below rethrows it with the method
                // prefix in the message.
                int HourPart = Parts <= 24 ? 24 / Parts : (Parts == 48 ? 30 : 15);

                DataTable ret = new DataTable();
                ret.Columns.Add("StartDate", System.Type.GetType("System.DateTime"));
                ret.Columns.Add("EndDate", System.Type.GetType("System.DateTime"));

                foreach (DateTime item in DateList)
                {
                    for (int i = 0; i < Parts; i++)
                    {
                        DataRow NewRow = ret.NewRow();
                        if (Parts <= 24)
                        {
                            NewRow["StartDate"] = item.Date.AddHours(HourPart * i);
                            NewRow["EndDate"] = item.Date.AddHours(HourPart * (i + 1)).AddSeconds(-1);
                        }
                        else
                        {
                            NewRow["StartDate"] = item.Date.AddMinutes(HourPart * i);
                            NewRow["EndDate"] = item.Date.AddMinutes(HourPart * (i + 1)).AddSeconds(-1);
                        }
                        // Inserting at index 0 leaves the table in reverse order, latest slice of
                        // the last day first. Ranks added from it in table order therefore make
                        // the earliest slice the newest rank, so it is searched first.
                        ret.Rows.InsertAt(NewRow, 0);
                    }
                }
                return ret;

            }
            catch (Exception ex)
            {
                throw new Exception($"SplitDays: {ex.Message}");
            }
        }


        /// <summary>
        /// Seeds the invoice ranks. With PartDay1 equal to 1 the range is cut backwards from its
        /// end into blocks of IntervalDays days; otherwise every calendar day in the range is cut
        /// into PartDay1 slices by SplitDates.
        /// </summary>
        private void SetInitialsRanksInvoice(DateTime ini, DateTime fin, CFDIType T)
        {
            int DaysToSplit = GeneralConfig.IntervalDays;
            int PartsFirstDay = GeneralConfig.PartDay1;
            TimeSpan Days = fin - ini;

            if (PartsFirstDay == 1)
            {
                if (Days.TotalDays <= DaysToSplit)
                {
                    AddRank(ini, fin, T, 0);
                }
                else
                {
                    // The block count is the whole days of the span divided by IntervalDays. For
                    // example, day 1 00:00 to day 10 23:59:59 with 3-day blocks gives 9 / 3 = 3
                    // blocks: day 8 to 10, day 5 to 7 and day 2 to 4. The remainder check then
                    // adds day 1 alone, and since it is added last it is searched first.
                    double NumParts = Days.Days / DaysToSplit;
                    DateTime IniTemp = ini;
                    for (int i = 0; i < NumParts; i++)
                    {
                        IniTemp = fin.AddDays(DaysToSplit * -1).AddSeconds(1);
                        AddRank(IniTemp, fin, T, 0);
                        fin = IniTemp.AddSeconds(-1);
                    }

                    if ((IniTemp - ini).TotalSeconds > 0)
                        AddRank(ini, fin, T, 0);
                }
            }
            else
            {
                List<DateTime> ListDateToSplit = new List<DateTime>();
                // One entry per calendar day, Days.Days + 1 in total. SplitDates uses only the
                // date part, so the start's time of day is not kept in the slices.
                for (int i = 0; i <= Days.Days; i++)
                {
                    ListDateToSplit.Add(ini.AddDays(i));
                }
                DataTable SplitedDates = SplitDates(ListDateToSplit, PartsFirstDay);
                foreach (DataRow item in SplitedDates.Rows)
                {
                    AddRank(Convert.ToDateTime(item[0]), Convert.ToDateTime(item[1]), T, 0);
                }

            }
        }

        /// <summary>
        /// Seeds the received ranks. With PartDay2 equal to 1 the range is first cut into month
        /// segments and each segment into one-day ranks, with whole months registered for a
        /// possible single-month try; otherwise each day is cut into PartDay2 slices by SplitDates.
        /// </summary>
        private void SetInitialsRanksReceived(DateTime ini, DateTime fin, CFDIType T)
        {
            int DaysToSplit = 1;
            int PartsFirstDay = GeneralConfig.PartDay2;

            //Verificar meses
            DataTable Months = new DataTable();
            Months.Columns.Add("IniMonth", typeof(DateTime));
            Months.Columns.Add("EndMonth", typeof(DateTime));

            TimeSpan Days = fin.Subtract(ini);
            if (PartsFirstDay == 1)
            {
                DateTime IniDay = ini;
                DateTime FinDay = ini;
                int LastIndex = 0;
                for (int i = 0; i <= Days.Days; i++)
                {
                    // The segment is closed when the day being examined is the last of its month.
                    // It runs from LastIndex days earlier to that day's final second.
                    if (IniDay.Day == DateTime.DaysInMonth(IniDay.Year, IniDay.Month))
                    {
                        Months.Rows.Add(new object[] { IniDay.AddDays(LastIndex * -1), IniDay.AddDays(1).AddSeconds(-1) });
                        // Only a segment that starts at midnight on the 1st of its month is
                        // registered in MonthsOfReceived. A first segment starting mid-month, or
                        // at a time other than midnight, is not.
                        DataRow[] SearchRows = Months.Select(string.Format("IniMonth='{0}'", new DateTime(IniDay.Year, IniDay.Month, 1, 0, 0, 0)));
                        if (SearchRows != null && SearchRows.Count() > 0)
                        {
                            AddMonthReceived(IniDay.AddDays(LastIndex * -1), IniDay.AddDays(1).AddSeconds(-1));
                        }

                        FinDay = IniDay.AddDays(1).AddSeconds(-1);
                        IniDay = IniDay.AddDays(1);
                        LastIndex = 0;
                    }
                    else if (i == Days.Days && FinDay < fin)
                    {
                        // The final partial month runs from just after the last closed month to
                        // the range end. When no month was closed, it starts at the range start
                        // itself.
                        Months.Rows.Add(new object[] { FinDay == ini ? FinDay : FinDay.AddSeconds(1), fin });
                    }
                    LastIndex++;
                    IniDay = IniDay.AddDays(1);
                }

                // Segments are taken last to first and cut from their end backwards, so the
                // earliest day of the range is added last and is searched first.
                for (int i = Months.Rows.Count - 1; i >= 0; i--)
                {
                    DateTime MonthIni;
                    DateTime MonthFin;
                    MonthIni = Convert.ToDateTime(Months.Rows[i]["IniMonth"]);
                    MonthFin = Convert.ToDateTime(Months.Rows[i]["EndMonth"]);

                    TimeSpan MonthDays = MonthFin - MonthIni;
                    // A segment of at most one day becomes a single rank.
                    if (MonthDays.TotalDays <= DaysToSplit)
                    {
                        AddRank(MonthIni, MonthFin, T, 0);
                    }
                    else
                    {
                        // For example, a segment from day 1 00:00 to day 30 23:59:59 spans 29
                        // whole days, giving 29 one-day ranks from day 30 back to day 2. The
                        // remainder check then adds day 1.
                        double NumParts = MonthDays.Days / DaysToSplit;
                        DateTime IniTemp = MonthIni;
                        for (int z = 0; z < NumParts; z++)
                        {
                            IniTemp = MonthFin.AddDays(DaysToSplit * -1).AddSeconds(1);
                            AddRank(IniTemp, MonthFin, T, 0);
                            MonthFin = IniTemp.AddSeconds(-1);
                        }

                        TimeSpan TempDayMonth = IniTemp - MonthIni;
                        if ((TempDayMonth).TotalSeconds > 0)
                        {
                            AddRank(MonthIni, MonthFin, T, 0);
                        }
                    }
                }
            }
            else
            {
                // Same per-day slicing as the invoice seeding, using PartDay2 as the slice count.
                List<DateTime> ListDateToSplit = new List<DateTime>();
                for (int i = 0; i <= Days.Days; i++)
                {
                    ListDateToSplit.Add(ini.AddDays(i));
                }
                DataTable SplitedDates = SplitDates(ListDateToSplit, PartsFirstDay);
                foreach (DataRow item in SplitedDates.Rows)
                {
                    AddRank(Convert.ToDateTime(item[0]), Convert.ToDateTime(item[1]), T, 0);
                }

            }
        }


        #endregion
    }
}
