/*
 * Shows, for a chosen month and year, the CFDI receipts returned by the maestra business layer,
 * together with their payment complements, credit notes and ERP generic payments, and works out
 * how much of each invoice is paid. Load picks the business-layer and field-name objects for
 * CurrentSatellite and builds the allowed origin list in OrigenlabelControl. The search button
 * checks the filters and runs LoadCFDIs on a separate thread, which reports progress and results
 * as StepCustom messages that EventCallBackGral applies to the grid. The ribbon actions work on
 * rows checked through TempGridCheckMarkSelection and rebuild a CLS_gMaestraInfo from each row
 * with GetMaestraFromGrid. The inherited bEnableEvents flag is shared by all of them: each guarded
 * handler runs only while it is true, clears it during its work and restores it afterwards.
 */
#region using statements

using DevExpress.XtraEditors.Repository;
using DevExpress.XtraGrid.Views.Grid;
using LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer;
using LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects;
using LORVAVEX.EVRERA;
using LORVAVEX.EVRERA.BackgroundTask;
using LORVAVEX.EVRERA.Classes;
using System;
using System.Collections;
using System.Collections.Generic;
using System.Data;
using System.Drawing;
using System.IO;
using System.Linq;
using System.Text;
using System.Windows.Forms;
using CrystalDecisions.CrystalReports.Engine;
using System.Threading;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.Complementos.Pagos;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects;
using LORVAVEX.MINETRA.Satelites.Guardata.Core.EntityObjects;
using LORVAVEX.MINETRA.Satelites.Guardata.Core.BusinessLayer;
using LORVAVEX.MINETRA.WinForms.Common;
using LORVAVEX.MINETRA.WinForms.Common.Classes;
using LORVAVEX.MINETRA.WinForms.eBook;
using LORVAVEX.EVRERA.BusinessLayer;
using System.Xml;
using System.Text.RegularExpressions;
using DevExpress.Data.Filtering;
using System.Globalization;
using DevExpress.XtraGrid.Columns;

#endregion using statements

namespace AuditaNET.Forms
{
    public partial class xANC260010 : LORVAVEX.MINETRA.WinForms.eBookGeneralRibbonForm
    {
        /// <summary>
        /// Business layer for the receipt table. Load assigns either CLS_gMaestraBAL or the SAT
        /// variant depending on CurrentSatellite, and the search, XML, PDF, cancel and move-year
        /// actions all go through it.
        /// </summary>
        CLS_gMaestraBAL m_gMaestraBAL;
        /// <summary>
        /// Payment-complement business layer, chosen per satellite in Load like m_gMaestraBAL. It
        /// is passed to the worker thread as a parameter rather than read from the field there.
        /// </summary>
        CLS_ComplementosPagosBAL PagosBAL;
        private DataTable dtImpuestos = new DataTable();
        /// <summary>
        /// Tax amounts keyed by receipt ID and tax name, read by
        /// ImportGrid1View_CustomUnboundColumnData through its ID, IMP and IMPORTE columns.
        /// </summary>
        private DataTable dtFacturasImpuestos = new DataTable();

        /// <summary>
        /// Check-box selector attached once in Load to ImportGrid1View. Every row action reads the
        /// checked rows from it, so it is null until Load has run, and the handlers test for that
        /// before using it.
        /// </summary>
        GridCheckBoxRowSelector TempGridCheckMarkSelection;
        public bool ExisteConexion=false;
        public bool BaseVacia = false;
        /// <summary>
        /// Field-name maps handed to the business-layer queries. Load replaces them with the SAT
        /// variants for AuditaNET, and the search copies them into locals before starting the
        /// worker.
        /// </summary>
        CLS_gMaestraInfo.FieldNames FieldsMaestra;
        CLS_Pago.FieldNames FieldsPago;
        CLS_DoctoRelacionado.FieldNames FieldsDocto;
        CLS_gComprobanteInfo.FieldNames FieldsComprobante;
        /// <summary>
        /// Carries messages from the worker thread to EventCallBackGral. It is created only once,
        /// so the handler is subscribed a single time even when Load runs again from reloadData.
        /// </summary>
        CLS_BackgroundCallBack CallBack;
        /// <summary>
        /// Generic-payments report definition looked up by name in Load. It is null when no report
        /// has that name, and LoadCFDIs then stops with an error.
        /// </summary>
        CLS_ReportInfo ReportInfo;
        /// <summary>
        /// Field names of the unbound tax columns. Only columns whose FieldName is in this list are
        /// filled by ImportGrid1View_CustomUnboundColumnData.
        /// </summary>
        List<string> columnasNuevas = new List<string>();
        public int SesionId
        {
            get;
            set;
        }
        /// <summary>
        /// Whether cancelled receipts are requested from GetDTbyMesAño. Load resets it to false,
        /// and ShowCancelledbarButtonItem_ItemClick toggles it.
        /// </summary>
        public bool m_IsCancelledVisible
        {
            get;
            set;
        }

        /// <summary>
        /// Guardata has the value 0 and AuditaNET the value 1. That number is part of the saved
        /// layout key and is carried over by value when cast to xANC110012.SatelliteType.
        /// </summary>
        public enum SatelliteType
        {
            Guardata,
            AuditaNET
        }

        /// <summary>
        /// Must be set before the form loads, because Load picks the business-layer objects, report
        /// names and window title from it. Left unset it is Guardata, the enum's zero value.
        /// </summary>
        public SatelliteType CurrentSatellite
        {
            get;
            set;
        }

        /// <summary>
        /// Name pattern passed to GetMaestraOutputFileName when XML and PDF files are saved. Load
        /// fills it from the satellite's general configuration.
        /// </summary>
        String OutputNameFormat = String.Empty;
        /// <summary>
        /// Report names for the print-format and PDF actions. Load sets them per satellite, and the
        /// AuditaNET names carry a SAT suffix.
        /// </summary>
        String ReportNameComprobante = String.Empty;
        String ReportNameRecibo = String.Empty;
        /// <summary>
        /// Name of the stored-procedure report that returns ERP generic payments. It is also used
        /// in the error text when that report is missing.
        /// </summary>
        String ReportNameGenericPayments = String.Empty;

        /// <summary>
        /// Shared report business layer. It resolves ReportInfo in Load and runs the
        /// generic-payments procedure from the worker thread.
        /// </summary>
        CLS_ReportBAL ReportBal = new CLS_ReportBAL();

        public xANC260010()
        {
            InitializeComponent();
        }

        /// <summary>
        /// Puts the current year and month in the filters. The month combo lists Enero to Diciembre
        /// in order, so month 3 selects index 2, Marzo.
        /// </summary>
        void loadActualDate()
        {
            AnioSpinEdit.EditValue = DateTime.Now.Year;
            MonthComboBoxEdit.SelectedIndex = DateTime.Now.Month - 1;
        }

        /// <summary>
        /// Runs Load and then the search again while keeping the month and year the user had,
        /// because Load resets both to today.
        /// </summary>
        void reloadData()
        {
            // Callers have cleared bEnableEvents, so it is set back to true here; otherwise Load
            // and the search click would skip their work.
            bEnableEvents = true;

            string MesActual = MonthComboBoxEdit.SelectedItem.ToString();
            int AñoActual = Convert.ToInt32(AnioSpinEdit.EditValue);
            
            // Reinitialises the form objects and permissions, then the saved filter values are
            // written back over today's date.
            xANC110010_Load(this, new EventArgs());

            AnioSpinEdit.EditValue = AñoActual;
            MonthComboBoxEdit.SelectedItem = MesActual;

            // The search only starts the worker, and the data arrives later through the callback,
            // so the grid is still loading when this method returns.
            SearchSimpleButton.PerformClick();

            // Cleared again so that the calling handler's finally block is the one that re-enables
            // events.
            bEnableEvents = false;
        }

        /// <summary>
        /// Restores the main view's layout from an XML file in the current directory and writes
        /// that file from an embedded resource the first time. Payroll receipts use Recibo1.xml and
        /// enable the Zalbeno export button. Other origins disable that button and choose a file by
        /// whether tipoComprobante is INGRESO.
        /// </summary>
        void verifyGridLayout(String origen, String tipoComprobante)
        {
            // Paths are relative to the process's current directory, so the layout files are
            // placed wherever the application was started from.
            string currFolder = System.Environment.CurrentDirectory;
            var FilePathReciboIngreso = System.IO.Path.Combine(currFolder, "Recibo1.xml");
            var FilePathFacturaEgreso = System.IO.Path.Combine(currFolder, "Factura1.xml");

            var FilePathReciboEgreso = System.IO.Path.Combine(currFolder, "Recibo11.xml");
            var FilePathFacturaIngreso = System.IO.Path.Combine(currFolder, "Factura11.xml");


            var FilePathReciboIngresoNomina = System.IO.Path.Combine(currFolder, "Recibo11.xml");
            var FilePathFacturaIngresoNomina = System.IO.Path.Combine(currFolder, "Factura11.xml");

            XmlDocument xmldocument = new XmlDocument();

            // Exact, case-sensitive comparison of the trimmed origen with the payroll origin name.
            if (String.Equals(origen.Trim(), "Recibos de Nómina".Trim()))
            {
                ExportarZalbenobarButtonItem.Enabled = true;
                if (String.Equals(tipoComprobante, "INGRESO"))
                {
                    if (!File.Exists(FilePathReciboIngreso))
                    {
                        // The resource is written only when the file is missing, so a layout file
                        // already on disk is used as it is.
                        xmldocument.LoadXml(Properties.Resources.Recibo);
                        xmldocument.Save(FilePathReciboIngreso);
                    }
                }
                else
                {
                    if (!File.Exists(FilePathReciboIngreso))
                    {
                        xmldocument.LoadXml(Properties.Resources.Recibo);
                        xmldocument.Save(FilePathReciboIngreso);
                    }
                }

                ImportGrid1View.RestoreLayoutFromXml(FilePathReciboIngreso);
            }
            else
            {
                ExportarZalbenobarButtonItem.Enabled = false;
                // Compared exactly, so a type spelled in another case goes to the else branch.
                if (String.Equals(tipoComprobante, "INGRESO"))
                {
                    if (!File.Exists(FilePathFacturaIngreso))
                    {
                        xmldocument.LoadXml(Properties.Resources.FacturaEgreso);
                        xmldocument.Save(FilePathFacturaIngreso);
                    }
                    ImportGrid1View.RestoreLayoutFromXml(FilePathFacturaIngreso);
                }
                else
                {
                    if (!File.Exists(FilePathFacturaIngresoNomina))
                    {
                        xmldocument.LoadXml(Properties.Resources.FacturaIngreso);
                        xmldocument.Save(FilePathFacturaIngresoNomina);
                    }
                    ImportGrid1View.RestoreLayoutFromXml(FilePathFacturaIngresoNomina);
                }
            }
        }
        /// <summary>
        /// Adjusts the main view for a single origin. Payroll receipts get the embedded Recibo
        /// layout, Clientes shows only the receiver RFC and name, and Proveedores shows only the
        /// issuer's. Any other value leaves the columns as they are.
        /// </summary>
        void verifyGridLayout(string origen)
        {
            #region setting the layout

            if (String.Equals(origen, "Recibos de Nómina".Trim()))
            {
                // The resource string becomes UTF-8 bytes in memory, so this overload writes no
                // file to disk, unlike the other one.
                Stream reader = new MemoryStream(Encoding.UTF8.GetBytes(Properties.Resources.Recibo));
                reader.Seek(0, SeekOrigin.Begin);
                this.ImportGrid1View.RestoreLayoutFromStream(reader);
            }
            else if (String.Equals(origen, "Clientes".Trim()))
            {
                RFCEmisorGridColumn.Visible = false;
                RazonSocialEmisorGridColumn.Visible = false;
                RFCReceptorGridColumn.Visible = true;
                RazonSocialReceptorGridColumn.Visible = true;
            }
            else if (String.Equals(origen, "Proveedores".Trim()))
            {
                RFCEmisorGridColumn.Visible = true;
                RazonSocialEmisorGridColumn.Visible = true;
                RFCReceptorGridColumn.Visible = false;
                RazonSocialReceptorGridColumn.Visible = false;
            }
            #endregion
        }

        /// <summary>
        /// Builds the list of origins the user may see as comma-separated quoted names in
        /// OrigenlabelControl.Text. That text is later sent as the origin filter of the receipt
        /// query, and an empty list blocks the search.
        /// </summary>
        void LoadUserPermissions()
        {
            try
            {
                CLS_PermissionBAL m_PermissionBAL = new CLS_PermissionBAL();

                // The permission slots differ by satellite. AuditaNET reads indexes 0 to 2 and
                // Guardata reads indexes 2 to 4, mapped in each case to Clientes, Proveedores and
                // Recibos de Nómina in that order.
                if (CurrentSatellite == SatelliteType.AuditaNET)
                {
                    CLS_PERMISOS permisos = m_PermissionBAL.GetUserPermissionsOverAuditaNet();

                    if (permisos != null)
                    {
                        if (permisos[0])
                        {
                            // A comma goes only between entries. With rights to Clientes and
                            // Recibos de Nómina, the text ends as 'Clientes','Recibos de Nómina'.
                            OrigenlabelControl.Text += OrigenlabelControl.Text != string.Empty ? @",'Clientes'" : @"'Clientes'";
                        }

                        if (permisos[1])
                        {
                            OrigenlabelControl.Text += OrigenlabelControl.Text != string.Empty ? @",'Proveedores'" : @"'Proveedores'";
                        }

                        if (permisos[2])
                        {
                            OrigenlabelControl.Text += OrigenlabelControl.Text != string.Empty ? @",'Recibos de Nómina'" : @"'Recibos de Nómina'";
                        }
                    }
                }

                if (CurrentSatellite == SatelliteType.Guardata)
                {
                    CLS_PERMISOS permisos = m_PermissionBAL.GetUserPermissionsOverGuardata();

                    if (permisos != null)
                    {
                        if (permisos[2])
                        {
                            OrigenlabelControl.Text += OrigenlabelControl.Text != string.Empty ? @",'Clientes'" : @"'Clientes'";
                        }

                        if (permisos[3])
                        {
                            OrigenlabelControl.Text += OrigenlabelControl.Text != string.Empty ? @",'Proveedores'" : @"'Proveedores'";
                        }

                        if (permisos[4])
                        {
                            OrigenlabelControl.Text += OrigenlabelControl.Text != string.Empty ? @",'Recibos de Nómina'" : @"'Recibos de Nómina'";
                        }
                    }
                }
            }
            catch (Exception Ex)
            {
                // A failure only shows a message. The label keeps whatever entries were appended
                // before the exception.
                MessageBox.Show(String.Format("LoadUserPermissions: {0}", Ex.Message));
            }
        }

        /// <summary>
        /// Runs on the worker thread and touches no control directly. It gets every form object it
        /// needs as a parameter and talks back only through CallBack.FireEvent, whose step names
        /// EventCallBackGral understands.
        /// </summary>
        void LoadCFDIs(
            int _anio,
            string _mes,
            int _mesNumero,
            string _origen,
            bool _showCancelled,
            CLS_gMaestraInfo.FieldNames _FieldsMaestra, 
            CLS_Pago.FieldNames _FieldsPago,
            CLS_DoctoRelacionado.FieldNames _FieldsDocto,
            CLS_gComprobanteInfo.FieldNames _FieldsComprobante,
            CLS_ReportInfo _ReportInfo,
            CLS_ReportBAL _ReportBAL,
            CLS_gMaestraBAL _m_gMaestraBAL,
            CLS_ComplementosPagosBAL _PagosBAL,
            string _ReportNameGenericPayments)
        {
            try
            {
                //Mensaje
                CallBack.FireEvent(new CLS_BackgroundResponseInfo
                {
                    StepCustom = "PROGRAMMESSAGE",
                    MssgGral = "Obteniendo los datos de comprobantes..."
                });


                // A null table is sent first to unbind the grid. WAITGRID then shows the loading
                // panel and clears bEnableEvents until NOWAITGRID arrives.
                CallBack.FireEvent(new CLS_BackgroundResponseInfo
                {
                    StepCustom = "LOADGRID",
                    TableValue = null
                });

                CallBack.FireEvent(new CLS_BackgroundResponseInfo
                {
                    StepCustom = "WAITGRID"
                });

                
                // Receipts for the month and year. The origin argument is the quoted list built by
                // LoadUserPermissions, and the cancelled flag comes from the toggle.
                var dtMaestra = _m_gMaestraBAL.GetDTbyMesAño(_mes, _anio, _showCancelled, _FieldsMaestra, _origen);

                // Six computed columns filled by the totals loop below. The main view's total,
                // saldo and paid columns bind to them by these exact names.
                dtMaestra.Columns.Add("TotalDePagosGenericos", typeof(decimal));
                dtMaestra.Columns.Add("TotalDePagos", typeof(decimal));
                dtMaestra.Columns.Add("TotalDeNotas", typeof(decimal));
                dtMaestra.Columns.Add("TotalPagado", typeof(decimal));
                dtMaestra.Columns.Add("Saldo", typeof(decimal));
                dtMaestra.Columns.Add("Pagado", typeof(bool));

                // UUIDs are gathered into comma-separated quoted lists of at most 10000 entries
                // each. One set covers all candidate receipts and a second covers version 3.3
                // only, so each per-UUID query gets a list of bounded length.
                List<StringBuilder> ListaUUIDs = new List<StringBuilder>();
                List<StringBuilder> ListaUUIDs_33 = new List<StringBuilder>();

                StringBuilder bloqueUUIDs = new StringBuilder();
                StringBuilder bloqueUUIDs33 = new StringBuilder();
                bool inicioBloque = true;
                bool inicioBloque33 = true;

                int ilocal = 0;
                int ilocal33 = 0;

                for (int i = 0; i < dtMaestra.Rows.Count; i++)
                {
                    // Receipts of type pago or egreso are left out, case-insensitively. Only the
                    // remaining types are looked up as the related document of payments and notes.
                    if (!( (dtMaestra.Rows[i]["TipoComprobante"].ToString().ToLower() == "pago") || (dtMaestra.Rows[i]["TipoComprobante"].ToString().ToLower() == "egreso")))
                    {
                        // A new builder starts at the first UUID of each chunk, because the
                        // previous builder was already handed to ListaUUIDs and must not receive
                        // more entries.
                        if (ilocal == 0)
                        {
                            bloqueUUIDs = new StringBuilder();
                        }

                        // inicioBloque is true at the start of each chunk, so the first UUID in a chunk
                        // gets no leading comma.
                        if (!inicioBloque)
                        {
                            bloqueUUIDs.Append(String.Format(",'{0}'", dtMaestra.Rows[i]["uuid"].ToString()));
                        }
                        else
                        {
                            bloqueUUIDs.Append(String.Format("'{0}'", dtMaestra.Rows[i]["uuid"].ToString()));
                            inicioBloque = false;
                        }

                        // También se enviarán por partes en caso de existir practicamente al menos una factura.
                        ilocal = ilocal + 1;
                        // When the chunk is full it is stored, and the counter and inicioBloque are reset.
                        // The next UUID then starts a new StringBuilder because ilocal is zero
                        // again.
                        if (ilocal == 10000)
                        {
                            ListaUUIDs.Add(bloqueUUIDs);
                            ilocal = 0;
                            inicioBloque = true;
                        }



                        //Nuevo parche 01/06/2020 : Valida 3.3
                        if (dtMaestra.Rows[i]["Version"].ToString().ToLower() == "3.3")
                        {
                            // Same chunking as above with its own counter and flag. A 3.3 receipt
                            // therefore appears both in ListaUUIDs and in ListaUUIDs_33.
                            if (ilocal33 == 0)
                            {
                                bloqueUUIDs33 = new StringBuilder();
                            }

                            if (!inicioBloque33)
                            {
                                bloqueUUIDs33.Append(String.Format(",'{0}'", dtMaestra.Rows[i]["uuid"].ToString()));
                            }
                            else
                            {
                                bloqueUUIDs33.Append(String.Format("'{0}'", dtMaestra.Rows[i]["uuid"].ToString()));
                                inicioBloque33 = false;
                            }

                            // También se enviarán por partes en caso de existir practicamente al menos una factura.
                            ilocal33 = ilocal33 + 1;
                            if (ilocal33 == 10000)
                            {
                                ListaUUIDs_33.Add(bloqueUUIDs33);
                                ilocal33 = 0;
                                inicioBloque33= true;
                            }
                        }
                    }
                }

                // Stores the last partial chunk. 25000 candidates give chunks of 10000, 10000 and
                // 5000, while exactly 20000 leave ilocal at zero and add no empty chunk. With no
                // candidates at all, both lists stay empty and no per-UUID query runs.
                if (ilocal > 0)
                {
                    ListaUUIDs.Add(bloqueUUIDs);
                }

                if (ilocal33 > 0)
                {
                    ListaUUIDs_33.Add(bloqueUUIDs33);
                }

                CallBack.FireEvent(new CLS_BackgroundResponseInfo
                {
                    StepCustom = "PROGRAMMESSAGE",
                    MssgGral = "Obteniendo Pagos de los UUIDs..."
                });

                // This first call passes an empty UUID list. The per-chunk results are merged into
                // this table below, so its schema is the base for those merges.
                var dtPagos = _PagosBAL.GetPagosDtByUUIDs(string.Empty, _FieldsMaestra, _FieldsPago, _FieldsDocto);
                
                CallBack.FireEvent(new CLS_BackgroundResponseInfo
                {
                    StepCustom = "PROGRAMMESSAGE",
                    MssgGral = "Obteniendo NC de los UUIDs..."
                });

                // Also called with an empty list, and with the fixed arguments 2100 and 12 instead
                // of the selected year and month. The per-chunk calls below use the real period.
                var dtNC = _m_gMaestraBAL.GetNCDtByUUIDs(2100, 12, string.Empty, _FieldsMaestra, _FieldsComprobante);
                
                // Checked only after payments and notes have been queried. The exception reaches
                // the catch block and is shown through SHOWMSSG.
                if (_ReportInfo == null)
                    throw new Exception(string.Format("No encuentro el reporte: {0}", _ReportNameGenericPayments));
                
                CallBack.FireEvent(new CLS_BackgroundResponseInfo
                {
                    StepCustom = "PROGRAMMESSAGE",
                    MssgGral = "Obteniendo Pagos Genéricos..."
                });

                // Generic payments come from the report's stored procedure, with @UUIDs empty for
                // this first call.
                var dtPagosGenericos = _ReportBAL.GetReportTableFromStoredProcedure(_ReportInfo, new Hashtable { { "@UUIDs", string.Empty } });
                
                CallBack.FireEvent(new CLS_BackgroundResponseInfo
                {
                    StepCustom = "PROGRAMMESSAGE",
                    MssgGral = "Obteniendo Pagos x UUID..."
                });

                // Payments are fetched per chunk only for 3.3 receipts, while notes and generic
                // payments below use every candidate chunk.
                if (ListaUUIDs_33.Count > 0)
                {
                    foreach (StringBuilder Lista in ListaUUIDs_33)
                    {
                        dtPagos.Merge(_PagosBAL.GetPagosDtByUUIDs(Lista.ToString(), _FieldsMaestra, _FieldsPago, _FieldsDocto));
                    }
                }

                CallBack.FireEvent(new CLS_BackgroundResponseInfo
                {
                    StepCustom = "PROGRAMMESSAGE",
                    MssgGral = "Obteniendo NC x UUID..."
                });

                // Notes use the selected year and month number with each chunk. Generic payments
                // pass the chunk text as the @UUIDs parameter of the stored procedure.
                foreach (StringBuilder Lista in ListaUUIDs)
                {
                    dtNC.Merge(_m_gMaestraBAL.GetNCDtByUUIDs(_anio, _mesNumero, Lista.ToString(), _FieldsMaestra, _FieldsComprobante));
                    dtPagosGenericos.Merge(_ReportBAL.GetReportTableFromStoredProcedure(_ReportInfo, new Hashtable { { "@UUIDs", Lista.ToString() } }));
                }

                //Retirar CFDI al que se le aplica NC de más
                List<string> UUIDsNC = new List<string>();

                // Distinct UUIDs of the note documents themselves. A receipt whose own uuid
                // appears here is one of those notes.
                for (int i = 0; i < dtNC.Rows.Count; i++)
                {
                    if (!UUIDsNC.Contains(dtNC.Rows[i]["UUIDNC"].ToString()))
                    {
                        UUIDsNC.Add(dtNC.Rows[i]["UUIDNC"].ToString());
                    }
                }
                
                // Rows are collected first and removed afterwards, because removing from
                // dtMaestra.Rows while a foreach walks it would throw.
                List<DataRow> ListaRowsaRemover = new List<DataRow>();
                foreach (DataRow uuidrow in dtMaestra.Rows)
                {
                    if (UUIDsNC.Contains(uuidrow["uuid"].ToString()))
                    {
                        ListaRowsaRemover.Add(uuidrow);
                    }
                }
                
                foreach (DataRow rowremove in ListaRowsaRemover)
                {
                    dtMaestra.Rows.Remove(rowremove);
                }
                
                CallBack.FireEvent(new CLS_BackgroundResponseInfo
                {
                    StepCustom = "PROGRAMMESSAGE",
                    MssgGral = string.Format("Calculando Totales {0}...", dtMaestra.Rows.Count)
                });

                // Rows are processed in pages of 10000, with AcceptChanges after each page. 25000
                // rows give 2 full pages plus a remainder of 5000, so iTotales is 3. Zero rows
                // give zero pages.
                int parts = 10000;
                int DtmCount = dtMaestra.Rows.Count;
                int iTotales = DtmCount / parts;
                int mod = DtmCount % parts;
                if (mod > 0) { iTotales = iTotales + 1; }
                
                for (int ix = 0; ix < iTotales; ix++)
                {
                    // Skip and Take walk the table again for each page, and the values are
                    // assigned in place on the existing rows.
                    foreach (DataRow iRw in dtMaestra.AsEnumerable().Skip(ix * parts).Take(parts))
                    {
                        decimal TotalPagos = 0;
                        decimal TotalNotas = 0;
                        decimal TotalPagado = 0;
                        decimal TotalPagadoGenerico = 0;
                        decimal Saldo = 0;
                        bool Pagado = false;
                        // Only the two exact MetodoDePago texts, each with a leading space, are
                        // handled. Any other value leaves every total at zero and Pagado false.
                        switch (iRw["MetodoDePago"].ToString())
                        {
                            case " PUE - Pago en una sola Exhibición": //PUE
                                // PUE counts as fully paid at the invoice total, so Saldo stays
                                // zero and the payment tables are not consulted.
                                TotalPagado = Convert.ToDecimal(iRw["Total"].ToString());
                                Pagado = true;
                                break;

                            case " PPD - Pago Parcial o Diferido": //PPD
                                // Each sum scans the whole payments table for rows whose related
                                // UUID matches this receipt and whose cancel flag is 0. Field<int>
                                // and Field<decimal> throw on a DBNull value, which would end the
                                // load through the catch block.
                                TotalPagos = dtPagos.AsEnumerable().Where(r => r.Field<string>("UUIDDoctoRel") == iRw["uuid"].ToString() && r.Field<int>("CanceladoPago") == 0).Sum(r => r.Field<decimal>("ImportePagado"));
                                // Same rule for credit notes: non-cancelled notes whose
                                // UUIDDoctoRelNC is this receipt's uuid, summing ImporteNCPagado.
                                TotalNotas = dtNC.AsEnumerable().Where(r => r.Field<string>("UUIDDoctoRelNC") == iRw["uuid"].ToString() && r.Field<int>("CanceladoNC") == 0).Sum(r => r.Field<decimal>("ImporteNCPagado"));
                                // Generic ERP payments are summed and shown, but they do not count
                                // toward TotalPagado, Saldo or Pagado.
                                TotalPagadoGenerico = dtPagosGenericos.AsEnumerable().Where(r => r.Field<string>("UUIDDoctoRelGenerico") == iRw["uuid"].ToString() && r.Field<int>("CanceladoGenerico") == 0).Sum(r => r.Field<decimal>("ImportePagadoGenerico"));
                                // If notes exceed payments, the invoice counts as paid at its
                                // total; otherwise payments and notes are added. A total of 1000
                                // with payments 600 and notes 300 gives TotalPagado 900, Saldo 100
                                // and Pagado false. Payments 200 and notes 700 give TotalPagado
                                // 1000, Saldo 0 and Pagado true.
                                TotalPagado = (TotalNotas > TotalPagos) ? Convert.ToDecimal(iRw["Total"].ToString()) : TotalPagos + TotalNotas;
                                // Overpayment also counts as paid. Payments 800 and notes 300 on a
                                // total of 1000 give TotalPagado 1100, Pagado true and a Saldo of
                                // -100.
                                Pagado = (Convert.ToDecimal(iRw["Total"].ToString()) <= TotalPagado) ? true : false;
                                Saldo = Convert.ToDecimal(iRw["Total"].ToString()) - TotalPagado;
                                break;
                        }
                        iRw["TotalDePagosGenericos"] = TotalPagadoGenerico;
                        iRw["TotalDePagos"] = TotalPagos;
                        iRw["TotalDeNotas"] = TotalNotas;
                        iRw["TotalPagado"] = TotalPagado;
                        iRw["Pagado"] = Pagado;
                        iRw["Saldo"] = Saldo;
                    }

                    // Commits the page's edits, so the table handed to the grid carries no pending
                    // row changes.
                    dtMaestra.AcceptChanges();
                }
                
                CallBack.FireEvent(new CLS_BackgroundResponseInfo
                {
                    StepCustom = "PROGRAMMESSAGE",
                    MssgGral = "Estableciendo Origenes de datos..."
                });

                // The tables are named and added to one DataSet so the three relations can be
                // declared. The grid reaches the detail tables through these relations from the
                // gMaestra table bound below.
                DataSet ds = new DataSet();
                dtMaestra.TableName = "gMaestra";
                dtPagos.TableName = "Pag";
                dtNC.TableName = "NC";
                dtPagosGenericos.TableName = "PagGenericos";

                ds.Tables.Add(dtMaestra);
                ds.Tables.Add(dtPagos);
                ds.Tables.Add(dtNC);
                ds.Tables.Add(dtPagosGenericos);

                // Relation names must match the RelationName of the grid's level nodes (Pagos,
                // Notas de Crédito, PagosERP), which is how each detail view finds its rows.
                // Passing false creates no constraints, so payments or notes whose related UUID
                // has no receipt in this table are allowed, and so are repeated uuid values.
                System.Data.DataRelation relation = new System.Data.DataRelation("Pagos",
                    dtMaestra.Columns["uuid"], dtPagos.Columns["UUIDDoctoRel"], false);

                System.Data.DataRelation relation2 = new System.Data.DataRelation("Notas de Crédito",
                    dtMaestra.Columns["uuid"], dtNC.Columns["UUIDDoctoRelNC"], false);

                System.Data.DataRelation relation3 = new System.Data.DataRelation("PagosERP",
                    dtMaestra.Columns["uuid"], dtPagosGenericos.Columns["UUIDDoctoRelGenerico"], false);

                ds.Relations.Add(relation);
                ds.Relations.Add(relation2);
                ds.Relations.Add(relation3);
                
                // The table is bound on the form side in EventCallBackGral. NOWAITGRID then hides
                // the loading panel and re-enables events.
                CallBack.FireEvent(new CLS_BackgroundResponseInfo
                {
                    StepCustom = "LOADGRID",
                    TableValue = ds.Tables["gMaestra"]
                });

                CallBack.FireEvent(new CLS_BackgroundResponseInfo
                {
                    StepCustom = "NOWAITGRID"
                });
            }
            catch (Exception ex)
            {
                // On failure the loading panel is hidden before the message so the form is usable
                // again. The grid stays unbound, since the null table was already sent.
                CallBack.FireEvent(new CLS_BackgroundResponseInfo
                {
                    StepCustom = "NOWAITGRID"
                });

                CallBack.FireEvent(new CLS_BackgroundResponseInfo
                {
                    StepCustom = "SHOWMSSG",
                    MssgGral = ex.Message
                });
            }
            finally
            {
                // Clears the status text whether the load succeeded or failed.
                CallBack.FireEvent(new CLS_BackgroundResponseInfo
                {
                    StepCustom = "PROGRAMMESSAGE",
                    MssgGral = string.Empty
                });
            }
        }

        /// <summary>
        /// Shows Total, Subtotal and Iva as en-US currency with two decimals, whatever the
        /// machine's culture is. Other columns keep the format set on them.
        /// </summary>
        private void ImportGrid1View_CustomColumnDisplayText(object sender, DevExpress.XtraGrid.Views.Base.CustomColumnDisplayTextEventArgs e)
        {
            System.Globalization.NumberFormatInfo nfi = (NumberFormatInfo)System.Globalization.CultureInfo.CreateSpecificCulture("en-US").NumberFormat.Clone();
            // Pattern 14 writes negatives as ($ n), so -1234.5 shows as ($ 1,234.50).
            nfi.CurrencyNegativePattern = 14;
            string s = String.Format(nfi, "{0:c2}", e.Value);

            if (e.Column.FieldName == "Total" || e.Column.FieldName == "Subtotal" || e.Column.FieldName == "Iva")
            { e.DisplayText = s; }
        }

        /// <summary>
        /// Saves the main view's layout under a key made of the form name, the satellite number and
        /// the user initials, the same key Load restores from. For AuditaNET the key is xANC260010
        /// followed by 1 and the initials.
        /// </summary>
        private void xANC110010_FormClosing(object sender, FormClosingEventArgs e)
        {
            // Skipped while another operation holds bEnableEvents, so closing during a load does
            // not save the layout.
            if (bEnableEvents)
            {
                bEnableEvents = false;

                try
                {
                    this.Cursor = Cursors.WaitCursor;
                    SetProgramMessage("Guardando el layout del grid principal...");

                    //Save the custom layout.
                    CLS_xtraGridControl m_xtraGridControl = new CLS_xtraGridControl();
                    m_xtraGridControl.SaveDevexpressLayout(string.Format("{0}{1}{2}", this.Name, (int)CurrentSatellite, GLOBAL.gUsuario.Iniciales), ImportGrid1View);
                }
                catch (Exception ex)
                {
                    MessageBox.Show(ex.Message + Environment.NewLine + ex.StackTrace, "Información", MessageBoxButtons.OK, MessageBoxIcon.Asterisk);
                }
                finally
                {
                    bEnableEvents = true;
                    this.Cursor = Cursors.Default;
                    SetProgramMessage(string.Empty);
                }
            }
        }

        /// <summary>
        /// Prepares the form. It resets the cancelled toggle, hides the Zalbeno button, restores
        /// the saved layout and permissions, and selects the business objects for CurrentSatellite.
        /// reloadData calls it again, so the steps that must run only once are guarded.
        /// </summary>
        private void xANC110010_Load(object sender, EventArgs e)
        {
            if (bEnableEvents)
            {
                bEnableEvents = false;

                try
                {
                    m_IsCancelledVisible = false;
                    ExportarZalbenobarButtonItem.Visibility = DevExpress.XtraBars.BarItemVisibility.Never;
                    SetProgramMessage("Cargando información");
                    // Created once, so a reload keeps the same selector on ImportGrid1View instead
                    // of attaching a second one.
                    if (TempGridCheckMarkSelection == null)
                        TempGridCheckMarkSelection = new GridCheckBoxRowSelector(ImportGrid1View);
                    FormNameBarStaticItem.Caption = this.Name;
                    
                    loadActualDate();

                    // Runs before the layout restore. It disables the XML, PDF and format buttons
                    // when the configured import source is not 0.
                    ActDesButton();

                    CLS_xtraGridControl m_xtraGridControl = new CLS_xtraGridControl();
                    // Restores the layout that FormClosing saved under the same name, satellite
                    // and initials key.
                    m_xtraGridControl.RestoreDevexpressLayout(string.Format("{0}{1}{2}", this.Name, (int)CurrentSatellite, GLOBAL.gUsuario.Iniciales), ImportGrid1View);
                    // Emptied before LoadUserPermissions appends to it, so a reload does not
                    // duplicate the origin list.
                    OrigenlabelControl.Text = string.Empty;
                    LoadUserPermissions();

                    // The callback is created on the first Load only; reloadData calls this
                    // handler again.
                    if (CallBack == null)
                    {
                        CallBack = new CLS_BackgroundCallBack();
                        CallBack.GralCallBack += new EventHandler<CLS_BackgroundResponse>(EventCallBackGral);
                    }

                    // Create our entities
                    if (CurrentSatellite == SatelliteType.Guardata)
                    {
                        // Guardata uses the base business-layer and field-name classes, its own
                        // general configuration for the file name format, and report names without
                        // the SAT suffix.
                        this.Text = "Comprobantes con Pagos";
                        FieldsComprobante = new CLS_gComprobanteInfo.FieldNames();
                        FieldsMaestra = new CLS_gMaestraInfo.FieldNames();
                        FieldsPago = new CLS_Pago.FieldNames();
                        FieldsDocto = new CLS_DoctoRelacionado.FieldNames();
                        m_gMaestraBAL = new CLS_gMaestraBAL();
                        PagosBAL = new CLS_ComplementosPagosBAL();

                        CLS_GeneralConfigInfo config = new LORVAVEX.MINETRA.Satelites.Guardata.Core.BusinessLayer.CLS_GeneralConfigBAL().GetGeneralConfig();
                        OutputNameFormat = config.ExportNameFormat;
                        ReportNameComprobante = "GetComprobantes";
                        ReportNameRecibo = "GetRecibos";
                        ReportNameGenericPayments = "Guardata_GetGenericPayments";
                        ReportInfo = ReportBal.GetReport(ReportNameGenericPayments);
                    }

                    if (CurrentSatellite == SatelliteType.AuditaNET)
                    {
                        // AuditaNET puts the SAT variants into the same base-typed fields, so the
                        // rest of the form works with either set unchanged.
                        this.Text = "Comprobantes con Pagos [SAT]";
                        FieldsComprobante = new CLS_gComprobanteSATFieldNames();
                        FieldsMaestra = new CLS_gMaestraSATFieldNames();
                        FieldsPago = new CLS_PagoSATFieldsName();
                        FieldsDocto = new CLS_DoctoRelacionadoSATFieldsName();
                        m_gMaestraBAL = new CLS_gMaestraSAT_BAL();
                        PagosBAL = new CLS_ComplementosPagosSATBAL();

                        CLS_GeneralConfig_Info config = new CLS_GeneralConfig_BAL().GetGeneralConfigInfo();
                        OutputNameFormat = config.FormatOutputName;
                        ReportNameComprobante = "GetComprobantesSAT";
                        ReportNameRecibo = "GetRecibosSAT";
                        ReportNameGenericPayments = "AuditaNET_GetGenericPayments";
                        // Stays null when no report has this name, and LoadCFDIs then stops with
                        // "No encuentro el reporte".
                        ReportInfo = ReportBal.GetReport(ReportNameGenericPayments);
                    }
                }
                catch (Exception exc)
                {
                    MessageBox.Show(exc.Message + Environment.NewLine + exc.StackTrace, "Información", MessageBoxButtons.OK, MessageBoxIcon.Asterisk);
                }
                finally
                {
                    bEnableEvents = true;
                    SetProgramMessage(string.Empty);
                }
            }
        }

        /// <summary>
        /// Runs its guarded block only on the first activation, tracked by bStart. The block does
        /// no work besides toggling the two flags.
        /// </summary>
        private void xANC110010_Activated(object sender, EventArgs e)
        {
            if (bStart)
            {
                bStart = false;

                if (bEnableEvents)
                {
                    try
                    {
                        bEnableEvents = false;


                    }
                    catch (Exception ex)
                    {
                        MessageBox.Show(ex.Message + Environment.NewLine + ex.StackTrace, "Información", MessageBoxButtons.OK, MessageBoxIcon.Asterisk);
                    }
                    finally
                    {
                        bStart = false;
                        bEnableEvents = true;
                    }
                }
            }
        }

        /// <summary>
        /// Checks the filters, clears the grid and starts LoadCFDIs on a new thread. The result
        /// arrives later through EventCallBackGral.
        /// </summary>
        private void SearchSimpleButton_Click(object sender, EventArgs e)
        {
        
            if (bEnableEvents)
            {
                try
                {
                    // An empty origin list means the user holds none of the three permissions, so
                    // nothing is queried.
                    if (String.IsNullOrEmpty(OrigenlabelControl.Text))
                    {
                        throw new Exception(string.Format("Para poder visualizar los datos, debe tener al menos uno de los siguientes permisos en {0}: \n-Clientes \n-Proveedores \n-Recibos de nómina", CurrentSatellite));
                    }

                    // Years up to 2010 are rejected, including the editor's initial value of 0.
                    if (Convert.ToInt32(AnioSpinEdit.EditValue) < 2011)
                    {
                        throw new Exception("Debe establecer un año superior al 2010");
                    }

                    // With no month selected, SelectedItem is null and the call throws, and the
                    // catch block reports that like the other checks.
                    if (String.IsNullOrEmpty(MonthComboBoxEdit.SelectedItem.ToString()))
                    {
                        throw new Exception("Debe establecer un mes");
                    }
                    
                    // Unbinding first empties the grid while the new data is loaded.
                    ImportGrid2Control1.DataSource = null;
                    ImportGrid2Control1.RefreshDataSource();
                    ImportGrid1View.BestFitColumns();

                    int anio = Convert.ToInt32(AnioSpinEdit.EditValue);
                    string mes = MonthComboBoxEdit.SelectedItem.ToString();
                    // The combo lists months in calendar order, so index 0 (Enero) becomes month
                    // 1.
                    int _mesNumero = MonthComboBoxEdit.SelectedIndex + 1;

                    string origen = OrigenlabelControl.Text;
                    bool showCancelled = m_IsCancelledVisible;
                    // Field values are copied into locals for the lambda, so the worker keeps
                    // these objects even if a later Load assigns new ones to the fields.
                    var _FieldsMaestra = this.FieldsMaestra;
                    var _FieldsPago = this.FieldsPago;
                    var _FieldsDocto = this.FieldsDocto;
                    var _FieldsComprobante = this.FieldsComprobante;
                    var _ReportInfo = this.ReportInfo;
                    var _ReportBAL = this.ReportBal;
                    var _m_gMaestraBAL = this.m_gMaestraBAL;
                    var _PagosBAL = this.PagosBAL;
                    var _ReportNameGenericPayments = this.ReportNameGenericPayments;

                    // Stays false until the worker's NOWAITGRID message, which blocks the other
                    // guarded actions during the load. The catch block restores it when validation
                    // or the start fails.
                    bEnableEvents = false;
                    CallBack.RunMethod(new Thread(() =>
                    {
                        LoadCFDIs(anio, mes, _mesNumero, origen, showCancelled, _FieldsMaestra, _FieldsPago, _FieldsDocto, _FieldsComprobante, _ReportInfo, _ReportBAL, _m_gMaestraBAL, _PagosBAL, _ReportNameGenericPayments);
                    }));
                }

                catch (Exception ex)
                {
                    bEnableEvents = true;
                    MessageBox.Show("SearchSimpleButton_Click: " + ex.Message, "Información", MessageBoxButtons.OK, MessageBoxIcon.Asterisk);
                }
                finally
                {
                    // Closes the wait form if one is showing.
                    if (splashScreenManager1.IsSplashFormVisible) { splashScreenManager1.CloseWaitForm(); }

                    SetProgramMessage(string.Empty);
                    this.Cursor = Cursors.Default;
                }
            }
        }

        /// <summary>
        /// Applies worker messages to the form according to StepCustom. It binds a table, shows or
        /// hides the loading panel together with bEnableEvents, clears the selection, or shows a
        /// status text and optionally a message box. A response without payload or with an unknown
        /// step is ignored.
        /// </summary>
        void EventCallBackGral(object sender, CLS_BackgroundResponse e)
        {
            if (e.Response != null)
            {
                string step = e.Response.StepCustom;

                switch (step)
                {
                    case "LOADGRID":
                        ImportGrid2Control1.DataSource = e.Response.TableValue;
                        break;

                    case "WAITGRID":
                        bEnableEvents = false;
                        ImportGrid1View.ShowLoadingPanel();
                        break;

                    case "NOWAITGRID":
                        bEnableEvents = true;
                        ImportGrid1View.HideLoadingPanel();
                        break;

                    case "CLEARSELECTION":
                        TempGridCheckMarkSelection.ClearSelection();
                        break;

                    case "PROGRAMMESSAGE":
                        SetProgramMessage(e.Response.MssgGral);
                        break;

                    case "SHOWMSSG":
                        SetProgramMessage(e.Response.MssgGral);
                        MessageBox.Show(e.Response.MssgGral, "Información", MessageBoxButtons.OK, MessageBoxIcon.Asterisk);
                        break;
                }
            }
        }

        /// <summary>
        /// Opens the XML viewer for a single checked receipt. None, more than one, or select-all is
        /// rejected with a message.
        /// </summary>
        private void VerXMLbarButtonItem_ItemClick(object sender, DevExpress.XtraBars.ItemClickEventArgs e)
        {
            if (bEnableEvents)
            {
                bEnableEvents = false;
                this.Cursor = Cursors.WaitCursor;

                try
                {
                    if (TempGridCheckMarkSelection != null && TempGridCheckMarkSelection.SelectedCount == 1 && !TempGridCheckMarkSelection.IsSelectedAll)
                    {
                        using (xANV100010 xANV100010Dialog = new xANV100010())
                        {
                            CLS_gMaestraInfo gMaestraInfo = GetMaestraFromGrid(TempGridCheckMarkSelection.GetSelectedRow(0));
                            // The XML is not held in the grid, so it is fetched by UUID from the
                            // business layer.
                            gMaestraInfo.XML = m_gMaestraBAL.GetGenericXML(gMaestraInfo.uuid);

                            // Null, empty or whitespace-only XML is rejected before the viewer
                            // opens.
                            if (string.IsNullOrEmpty(gMaestraInfo.XML) || String.Compare(gMaestraInfo.XML.Trim(), string.Empty, true) == 0)
                            {
                                throw new Exception("El registro seleccionado no contiene el XML. Algunas ocaciones el SAT no regresa el XML verique el UUID seleccionado en el portal de contribuyente del SAT.");
                            }

                            xANV100010Dialog.gMaestraInfo = gMaestraInfo;
                            xANV100010Dialog.ShowDialog();
                        }
                    }
                    else
                    {
                        throw new Exception("Solo debe seleccionar un xml para poder visualizarlo.");
                    }
                }
                catch (Exception ex)
                {
                    MessageBox.Show(ex.Message + Environment.NewLine + ex.StackTrace, "Información", MessageBoxButtons.OK, MessageBoxIcon.Asterisk);
                }
                finally
                {
                    bEnableEvents = true;
                    this.Cursor = Cursors.Default;
                    // The selection is cleared even after an error, so the next action starts with
                    // nothing checked.
                    TempGridCheckMarkSelection.ClearSelection();
                }
            }
        }

        /// <summary>
        /// Supplies values for the unbound tax columns listed in columnasNuevas. It looks up
        /// dtFacturasImpuestos by the row's ID and the column's field name, and when nothing
        /// matches the cell stays empty.
        /// </summary>
        private void ImportGrid1View_CustomUnboundColumnData(object sender, DevExpress.XtraGrid.Views.Base.CustomColumnDataEventArgs e)
        {
            if (columnasNuevas.Contains(e.Column.FieldName) && e.IsGetData)
            {
                CLS_gMaestraInfo gmaestra = (CLS_gMaestraInfo)e.Row;
                if (gmaestra != null)
                {
                    // Example filter: ID= 42 AND IMP='IVA', where the tax name is the column's
                    // trimmed FieldName. The first match's IMPORTE is used.
                    DataRow[] rows = dtFacturasImpuestos.Select("ID= " + gmaestra.ID + " AND IMP='" + e.Column.FieldName.Trim() + "'");
                    if (rows.Count() > 0)
                    { e.Value = Convert.ToDecimal(rows[0]["IMPORTE"].ToString()); }
                }
            }
        }


        /// <summary>
        /// Prints all checked receipts with one report, chosen from the first row's origin. Payroll
        /// receipts use ReportNameRecibo and everything else uses ReportNameComprobante.
        /// </summary>
        private void VerPrintFormatBarButtonItem_ItemClick(object sender, DevExpress.XtraBars.ItemClickEventArgs e)
        {
            if (bEnableEvents)
            {
                bEnableEvents = false;
                this.Cursor = Cursors.WaitCursor;

                try
                {
                    if (TempGridCheckMarkSelection != null && TempGridCheckMarkSelection.SelectedCount > 0)
                    {
                        CLS_gMaestraInfo gMaestraInfo = GetMaestraFromGrid(TempGridCheckMarkSelection.GetSelectedRow(0));
                        CLS_ReportBAL m_ReportBAL = new CLS_ReportBAL();
                        CLS_ReportInfo m_ReportInfo;

                        if (String.Equals(gMaestraInfo.Origen.Trim(), "Recibos de Nómina".Trim())) {
                            m_ReportInfo = m_ReportBAL.GetReport(ReportNameRecibo);
                        }  else {
                            m_ReportInfo = m_ReportBAL.GetReport(ReportNameComprobante);
                        }
                        

                        if (m_ReportInfo == null)
                        {
                            throw new Exception("No se ha encontrado el reporte.");
                        }

                        ArrayList list = new ArrayList();
                        string ids = string.Empty;

                        // IDs are joined into one comma-separated string that becomes the single
                        // report argument. Rows with IDs 5, 9 and 12 give "5,9,12".
                        for (int i = 0; i < TempGridCheckMarkSelection.SelectedCount; i++)
                        {
                            gMaestraInfo = GetMaestraFromGrid(TempGridCheckMarkSelection.GetSelectedRow(i));

                            if (string.IsNullOrEmpty(ids))
                            {
                                ids = gMaestraInfo.ID.ToString();
                            }
                            else
                            {
                                ids = string.Format("{0},{1}", ids, gMaestraInfo.ID);
                            }
                        }

                        list.Add(ids);
                        
                        new CLS_Report()
                        {
                            connectionString = GLOBAL.CONFIG.SystemConnectionString
                        }.PerformReport(m_ReportInfo.Id, list, 0);

                        // Cleared only on success; after an error the rows stay checked.
                        TempGridCheckMarkSelection.ClearSelection();
                    }
                }
                catch (Exception ex)
                {
                    MessageBox.Show(ex.Message + Environment.NewLine + ex.StackTrace, "Información", MessageBoxButtons.OK, MessageBoxIcon.Asterisk);
                }
                finally
                {
                    bEnableEvents = true;
                    this.Cursor = Cursors.Default;
                }
            }
        }

        /// <summary>
        /// Saves the XML of each checked receipt to a folder the user picks, one file per receipt
        /// named through OutputNameFormat, and logs each success.
        /// </summary>
        private void DownloadXMLbarButtonItem_ItemClick(object sender, DevExpress.XtraBars.ItemClickEventArgs e)
        {
            if (bEnableEvents)
            {
                bEnableEvents = false;
                this.Cursor = Cursors.WaitCursor;

                try
                {
                    string errores = "";

                    CLS_gMaestraSAT_BAL m_gMaestraSAT_BAL = new CLS_gMaestraSAT_BAL();
                    if (TempGridCheckMarkSelection != null && TempGridCheckMarkSelection.SelectedCount > 0)
                    {
                        string strPath = "";
                        // The save dialog only serves to choose a folder: the typed file name is
                        // discarded and only its directory is kept. Cancelling leaves strPath
                        // empty, so nothing is written.
                        SaveFileDialog SaveDialog = new SaveFileDialog();
                        SaveDialog.FileName = "Save Here";
                        if (SaveDialog.ShowDialog() == DialogResult.OK)
                        {
                            strPath = System.IO.Path.GetDirectoryName(SaveDialog.FileName);
                        }
                        if (!string.IsNullOrEmpty(strPath))
                        {
                            for (int i = 0; i < TempGridCheckMarkSelection.SelectedCount; i++)
                            {
                                CLS_gMaestraInfo gMaestraInfo = GetMaestraFromGrid(TempGridCheckMarkSelection.GetSelectedRow(i));
                                if (gMaestraInfo != null)
                                {
                                    // Each receipt has its own try block, so one missing XML does
                                    // not stop the rest. Its message is kept in errores and shown
                                    // after the loop in place of the success message.
                                    try
                                    {
                                        gMaestraInfo.XML = m_gMaestraBAL.GetGenericXML(gMaestraInfo.uuid);
                                        XmlDocument xmldocument = new XmlDocument();
                                        string xmlnew = gMaestraInfo.XML.Trim();
                                        // Whitespace between tags is removed, so "</a>\n  <b>"
                                        // becomes "</a><b>". Whitespace inside text content is
                                        // kept.
                                        xmlnew = Regex.Replace(xmlnew, @">\s+<", "><", RegexOptions.None);
                                        using (StreamWriter sw = new StreamWriter(Path.Combine(strPath, string.Format("{0}.xml", m_gMaestraBAL.GetMaestraOutputFileName(gMaestraInfo, OutputNameFormat)))))
                                        {
                                            sw.Write(xmlnew);
                                        }
                                        CLS_Bitacora_BAL.pushBitacoraSAT("Descargas de XML", gMaestraInfo.Serie + "-" + gMaestraInfo.Folio + ".xml", "", 0, "Descarga OK", gMaestraInfo.Origen, "");
                                    }
                                    catch (Exception ex)
                                    {
                                        errores = "La factura con UUID [" + gMaestraInfo.uuid + "] no contiene XML. Algunas veces el SAT no devuelve el XML de las facturas. Favor de revisar en el portal de contribuyente del SAT. " + ex.Message;
                                    }
                                }
                            }
                            if (!string.IsNullOrEmpty(errores))
                            {
                                throw new Exception(errores);
                            }
                            MessageBox.Show("Archivos descargados correctamente.", "Información", MessageBoxButtons.OK, MessageBoxIcon.Asterisk);
                        }
                    }

                }
                catch (Exception ex)
                {
                    MessageBox.Show(ex.Message);
                }
                finally
                {
                    bEnableEvents = true;
                    this.Cursor = Cursors.Default;
                }
            }
        }

        /// <summary>
        /// Saves a PDF for each checked receipt. It writes the stored attachment when IdPDF is
        /// above 0, and otherwise exports the receipt or payroll Crystal report for that single ID.
        /// </summary>
        private void DownLoadPDFbarButtonItem_ItemClick(object sender, DevExpress.XtraBars.ItemClickEventArgs e)
        {
            if (bEnableEvents)
            {
                bEnableEvents = false;
                System.Windows.Forms.Cursor.Current = Cursors.WaitCursor;

                try
                {
                    string errores = "";

                    if (TempGridCheckMarkSelection != null && TempGridCheckMarkSelection.SelectedCount > 0)
                    {
                        string strPath = "";
                        SaveFileDialog SaveDialog = new SaveFileDialog();
                        SaveDialog.FileName = "Save Here";
                        if (SaveDialog.ShowDialog() == DialogResult.OK)
                        {
                            strPath = System.IO.Path.GetDirectoryName(SaveDialog.FileName);
                        }
                        if (!string.IsNullOrEmpty(strPath))
                        {
                            // The wait form opens only after a folder is chosen. It is closed both
                            // after the loop and in the finally block, so an error in the middle
                            // of the batch does not leave it open.
                            if (!splashScreenManager1.IsSplashFormVisible)
                            {
                                splashScreenManager1.ShowWaitForm();
                                splashScreenManager1.SetWaitFormCaption("Exportando PDF");
                                splashScreenManager1.SetWaitFormDescription("...");
                            }

                            CLS_gMaestraSAT_BAL m_gMaestraSAT_BAL = new CLS_gMaestraSAT_BAL();
                            for (int i = 0; i < TempGridCheckMarkSelection.SelectedCount; i++)
                            {
                                // Progress text such as "3 de 10" for the third of ten rows.
                                splashScreenManager1.SetWaitFormDescription(string.Format("{0} de {1}", i + 1, TempGridCheckMarkSelection.SelectedCount));

                                CLS_gMaestraInfo gMaestraInfo = GetMaestraFromGrid(TempGridCheckMarkSelection.GetSelectedRow(i));
                                string fileName = string.Format("{0}.PDF", m_gMaestraBAL.GetMaestraOutputFileName(gMaestraInfo, OutputNameFormat));
                                string fileNameWithPath = Path.Combine(strPath, fileName);

                                if (gMaestraInfo.IdPDF > 0)
                                {
                                    LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.CLS_FileAttachInfo FileInfo = new LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.CLS_FileAttachInfo();

                                    FileInfo = new LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.CLS_FileAttach().GetFileAttach(gMaestraInfo.IdPDF, true);

                                    // When the attachment is not found, nothing is written for
                                    // that receipt and the loop continues without a message.
                                    if (FileInfo != null && FileInfo.Id > 0)
                                    {
                                        LORVAVEX.EVRERA.BusinessLayer.CLS_FileAccess.WriteFile(fileNameWithPath, FileInfo.FileData);

                                        CLS_BitacoraBAL.PushBitacora("Descargas de PDF", gMaestraInfo.Serie + gMaestraInfo.Folio + ".pdf", "", 0, "Descarga OK", gMaestraInfo.Origen, "");
                                    }
                                }
                                else
                                {
                                    CLS_ReportBAL m_ReportBAL = new CLS_ReportBAL();
                                    // Unlike the print action, the report is chosen for each row
                                    // from that row's trimmed Origen.
                                    CLS_ReportInfo m_ReportInfo = string.Compare(gMaestraInfo.Origen.Trim(), "Recibos de Nómina") == 0 ? m_ReportBAL.GetReport(ReportNameRecibo) : m_ReportBAL.GetReport(ReportNameComprobante);

                                    if (m_ReportInfo == null)
                                    {
                                        // A missing report ends the whole batch; files already
                                        // written stay on disk.
                                        throw new Exception("No se encuentra el reporte");
                                    }

                                    // The .rpt file is resolved inside an RPT folder under the
                                    // current directory, by report ID.
                                    string RPTfileName = m_ReportBAL.GetRPTFilePath(Path.Combine(Environment.CurrentDirectory, "RPT"), m_ReportInfo.Id);

                                    Hashtable parameters = new Hashtable();
                                    parameters.Add("@gMaestraIds", gMaestraInfo.ID.ToString());

                                    // A report document is loaded for each receipt and disposed
                                    // right after its export.
                                    using (ReportDocument RptDocument = CLS_Report.LoadRPT(RPTfileName, parameters))
                                    {
                                        RptDocument.ExportToDisk(CrystalDecisions.Shared.ExportFormatType.PortableDocFormat, fileNameWithPath);
                                    }
                                }
                            }

                            if (splashScreenManager1.IsSplashFormVisible)
                            {
                                splashScreenManager1.CloseWaitForm();
                            }

                            if (!string.IsNullOrEmpty(errores))
                            {
                                throw new Exception(errores);
                            }

                            MessageBox.Show("Archivos descargados correctamente.", "Información", MessageBoxButtons.OK, MessageBoxIcon.Asterisk);
                        }
                    }
                }

                catch (Exception ex)
                {
                    MessageBox.Show(ex.Message + "\n" + ex.StackTrace, "Información", MessageBoxButtons.OK, MessageBoxIcon.Asterisk);
                }
                finally
                {
                    bEnableEvents = true;
                    this.Cursor = Cursors.Default;
                    if (splashScreenManager1.IsSplashFormVisible)
                    {
                        splashScreenManager1.CloseWaitForm();
                    }
                }
            }
        }

        private void ExpandbarButtonItem_ItemClick(object sender, DevExpress.XtraBars.ItemClickEventArgs e)
        {
            ImportGrid1View.ExpandAllGroups();
        }

        private void ColapsebarButtonItem_ItemClick(object sender, DevExpress.XtraBars.ItemClickEventArgs e)
        {
            ImportGrid1View.CollapseAllGroups();
        }

        private void FilterbarButtonItem_ItemClick(object sender, DevExpress.XtraBars.ItemClickEventArgs e)
        {
            // Toggles the auto-filter row of the main view.
            ImportGrid1View.OptionsView.ShowAutoFilterRow = !ImportGrid1View.OptionsView.ShowAutoFilterRow;
        }

        private void SearchbarButtonItem_ItemClick(object sender, DevExpress.XtraBars.ItemClickEventArgs e)
        {
            // Toggles the find panel of the main view.
            if (ImportGrid1View.IsFindPanelVisible) { ImportGrid1View.HideFindPanel(); }
            else { ImportGrid1View.ShowFindPanel(); }
        }

        private void ExportExcelbarButtonItem_ItemClick(object sender, DevExpress.XtraBars.ItemClickEventArgs e)
        {
            if (bEnableEvents)
            {
                bEnableEvents = false;

                try
                {
                    // Passes the whole grid control, not only the main view, to the Excel export
                    // helper.
                    LORVAVEX.MINETRA.WinForms.Common.Classes.CLS_Excel.ExportAndOpenExcelFile(ImportGrid2Control1);
                }
                catch (Exception ex)
                {
                    MessageBox.Show(string.Format("ExportExcelbarButtonItem_ItemClick: {0}", ex.Message), "Información", MessageBoxButtons.OK, MessageBoxIcon.Exclamation);
                }
                finally
                {
                    bEnableEvents = true;
                }
            }
        }

        private void PrintPreviewbarButtonItem_ItemClick(object sender, DevExpress.XtraBars.ItemClickEventArgs e)
        {
            if (bEnableEvents)
            {
                bEnableEvents = false;

                try
                {
                    ImportGrid1View.ShowPrintPreview();
                }
                catch (Exception ex)
                {
                    MessageBox.Show(string.Format("PrintPreviewbarButtonItem_ItemClick: {0}", ex.Message), "Información", MessageBoxButtons.OK, MessageBoxIcon.Exclamation);
                }
                finally
                {
                    bEnableEvents = true;
                }
            }
        }

        /// <summary>
        /// Opens the grouping dialog for the checked receipts and then reloads the month, whatever
        /// the dialog returned, so the grid shows any change made there.
        /// </summary>
        private void AgrupacionBarButtonItem_ItemClick(object sender, DevExpress.XtraBars.ItemClickEventArgs e)
        {
            if (bEnableEvents)
            {
                // Inside the true branch this negation simply sets the flag to false.
                bEnableEvents = !bEnableEvents;
                this.Cursor = Cursors.WaitCursor;

                try
                {
                    if (TempGridCheckMarkSelection != null && TempGridCheckMarkSelection.SelectedCount > 0)
                    {
                        List<CLS_gMaestraInfo> gMaestraInfoList = new List<CLS_gMaestraInfo>();
                        for (int i = 0; i < TempGridCheckMarkSelection.SelectedCount; i++)
                        {
                            gMaestraInfoList.Add(GetMaestraFromGrid(TempGridCheckMarkSelection.GetSelectedRow(i)));
                        }
                        if (gMaestraInfoList.Count > 0)
                        {
                            using (xANC140010 xANC140010Dialog = new xANC140010())
                            {
                                xANC140010Dialog.gMaestraInfoList = gMaestraInfoList;
                                xANC140010Dialog.ShowDialog();
                            }
                            reloadData();
                        }
                    }
                }
                catch (Exception ex)
                {
                    MessageBox.Show(ex.Message + Environment.NewLine + ex.StackTrace, "Información", MessageBoxButtons.OK, MessageBoxIcon.Asterisk);
                }
                finally
                {
                    bEnableEvents = true;
                    this.Cursor = Cursors.Default;
                }
            }
        }

        /// <summary>
        /// After a Yes answer, hands the checked receipts and the business layer to the move dialog
        /// and then reloads the data.
        /// </summary>
        private void CambiarañoBarButtonItem_ItemClick(object sender, DevExpress.XtraBars.ItemClickEventArgs e)
        {
            if (bEnableEvents)
            {
                bEnableEvents = !bEnableEvents;
                this.Cursor = Cursors.WaitCursor;

                try
                {
                    if (TempGridCheckMarkSelection != null && TempGridCheckMarkSelection.SelectedCount > 0 && MessageBox.Show("Confirma que desea mover los registros seleccionados a otro ejercicio?", "Información", MessageBoxButtons.YesNo, MessageBoxIcon.Information) == DialogResult.Yes)
                    {
                        List<CLS_gMaestraInfo> gMaestraInfoList = new List<CLS_gMaestraInfo>();
                        for (int i = 0; i < TempGridCheckMarkSelection.SelectedCount; i++)
                        {
                            gMaestraInfoList.Add(GetMaestraFromGrid(TempGridCheckMarkSelection.GetSelectedRow(i)));
                        }
                        if (gMaestraInfoList.Count > 0)
                        {
                            using (xANC150010 xANC150010Dialog = new xANC150010())
                            {
                                xANC150010Dialog.gMaestraInfoList = gMaestraInfoList;
                                xANC150010Dialog.gMaestraBal = m_gMaestraBAL;
                                // The enum cast keeps the number, Guardata 0 and AuditaNET 1, so
                                // it depends on the target enum using the same numbering.
                                xANC150010Dialog.CurrentSatellite = (xANC110012.SatelliteType)CurrentSatellite;
                                xANC150010Dialog.ShowDialog();
                            }
                            reloadData();
                        }
                    }
                }
                catch (Exception ex)
                {
                    MessageBox.Show(ex.Message + Environment.NewLine + ex.StackTrace, "Información", MessageBoxButtons.OK, MessageBoxIcon.Asterisk);
                }
                finally
                {
                    bEnableEvents = true;
                    this.Cursor = Cursors.Default;
                }
            }
        }

        /// <summary>
        /// Toggles the preview section shown under each row of the main view.
        /// </summary>
        private void ShowInfobarButtonItem_ItemClick(object sender, DevExpress.XtraBars.ItemClickEventArgs e)
        {
            if (ImportGrid1View.OptionsView.ShowPreview)
            {
                ImportGrid1View.OptionsView.ShowPreview = false;
            }
            else
            {
                ImportGrid1View.OptionsView.ShowPreview = true;
            }
        }

        /// <summary>
        /// Marks each checked receipt as invalid and cancelled with Informacion "Cancelado", saves
        /// it, logs it and runs the search again. Select-all is not accepted.
        /// </summary>
        private void CancelarbarButtonItem_ItemClick(object sender, DevExpress.XtraBars.ItemClickEventArgs e)
        {
            if (bEnableEvents)
            {
                bEnableEvents = !bEnableEvents;
                this.Cursor = Cursors.WaitCursor;

                try
                {
                    if (TempGridCheckMarkSelection != null && TempGridCheckMarkSelection.SelectedCount > 0 && !TempGridCheckMarkSelection.IsSelectedAll)
                    {
                        CLS_gMaestraBAL m_gMaestraSAT_BAL = new CLS_gMaestraSAT_BAL();
                        if (MessageBox.Show("Confirma que desea cancelar los documentos seleccionados?", "Información", MessageBoxButtons.YesNo, MessageBoxIcon.Information) == DialogResult.Yes)
                        {
                            for (int i = 0; i < TempGridCheckMarkSelection.SelectedCount; i++)
                            {
                                CLS_gMaestraInfo gMaestraInfo = GetMaestraFromGrid(TempGridCheckMarkSelection.GetSelectedRow(i));
                                if (gMaestraInfo != null)
                                {
                                    gMaestraInfo.IsValid = false;
                                    gMaestraInfo.Cancelado = true;
                                    gMaestraInfo.Informacion = "Cancelado";
                                    m_gMaestraBAL.Save(gMaestraInfo);
                                    CLS_BitacoraBAL.PushBitacora("Canceladas", gMaestraInfo.Serie + gMaestraInfo.Folio + ".xml", "", 0, "Cancelada OK", gMaestraInfo.Origen, "");
                                }
                            }

                            // The search handler checks bEnableEvents, so the flag is raised just
                            // for the click and lowered again. The finally block restores it
                            // afterwards.
                            bEnableEvents = true;
                            SearchSimpleButton.PerformClick();
                            bEnableEvents = false;
                        }
                    }
                }
                catch (Exception ex)
                {
                    MessageBox.Show(ex.Message + Environment.NewLine + ex.StackTrace, "Infromación", MessageBoxButtons.OK, MessageBoxIcon.Asterisk);
                }
                finally
                {
                    bEnableEvents = true;
                    this.Cursor = Cursors.Default;
                }
            }
        }

        /// <summary>
        /// Flips whether cancelled receipts are requested and runs the search again. The caption
        /// then offers the opposite action, for example "Ocultar canceladas" while they are shown.
        /// </summary>
        private void ShowCancelledbarButtonItem_ItemClick(object sender, DevExpress.XtraBars.ItemClickEventArgs e)
        {
            if (bEnableEvents)
            {
                try
                {
                    m_IsCancelledVisible = !m_IsCancelledVisible;
                    ShowCancelledbarButtonItem.Caption = string.Format("{0} canceladas", m_IsCancelledVisible ? "Ocultar" : "Mostrar");
                    SearchSimpleButton.PerformClick();
                }
                catch (Exception ex)
                {
                    MessageBox.Show(string.Format("ShowCancelledbarButtonItem_ItemClick: {0}", ex.Message), "Información", MessageBoxButtons.OK, MessageBoxIcon.Exclamation);
                }
            }
        }

        /// <summary>
        /// Paints cancelled receipts with a salmon-to-seashell gradient. Negative handles, such as
        /// group rows, are skipped.
        /// </summary>
        private void ImportGrid1View_RowStyle(object sender, DevExpress.XtraGrid.Views.Grid.RowStyleEventArgs e)
        {
            // Columns["Cancelado"] finds the column by its field name, which is
            // IsCancelledGridColumn.
            if (e.RowHandle >= 0 && Convert.ToBoolean(ImportGrid1View.GetRowCellValue(e.RowHandle, ImportGrid1View.Columns["Cancelado"])))
            {
                e.Appearance.BackColor = Color.Salmon;
                e.Appearance.BackColor2 = Color.SeaShell;
            }
        }

        private void PagosGridView_RowStyle(object sender, DevExpress.XtraGrid.Views.Grid.RowStyleEventArgs e)
        {
            // The sender is used because detail rows are drawn by copies of the PagosGridView
            // template, not by the template itself.
            GridView View = (GridView)sender;
            if (e.RowHandle >= 0 && Convert.ToBoolean(View.GetRowCellValue(e.RowHandle, CanceladoPagoGridColumn)))
            {
                e.Appearance.BackColor = Color.Salmon;
                e.Appearance.BackColor2 = Color.SeaShell;
            }
        }

        private void NotasDeCreditoGridView_RowStyle(object sender, DevExpress.XtraGrid.Views.Grid.RowStyleEventArgs e)
        {
            // Same rule for credit notes, read through the sender's copy of the template and the
            // CanceladoNC column.
            GridView View = (GridView)sender;
            if (e.RowHandle >= 0 && Convert.ToBoolean(View.GetRowCellValue(e.RowHandle, CanceladoNCGridColumn)))
            {
                e.Appearance.BackColor = Color.Salmon;
                e.Appearance.BackColor2 = Color.SeaShell;
            }
        }

        private void PagosERPGridView_RowStyle(object sender, DevExpress.XtraGrid.Views.Grid.RowStyleEventArgs e)
        {
            // Same rule for ERP generic payments, using the CanceladoGenerico column.
            GridView View = (GridView)sender;
            if (e.RowHandle >= 0 && Convert.ToBoolean(View.GetRowCellValue(e.RowHandle, CanceladoGenericoGridColumn)))
            {
                e.Appearance.BackColor = Color.Salmon;
                e.Appearance.BackColor2 = Color.SeaShell;
            }
        }

        private void ExportarZalbenobarButtonItem_ItemClick(object sender, DevExpress.XtraBars.ItemClickEventArgs e)
        {
        }

        /// <summary>
        /// Looks up a licensed project by ID and returns its system connection string, or an empty
        /// string when the license service returns no project. Errors are rethrown with only their
        /// message.
        /// </summary>
        private string BuscaConexionZalbeno(int IDproy)
        {
            try
            {
                LORVAVEX.MINETRA.CoreFoundation.Chk_Net.BusinessLayer.CLS_Project Proyectos = new LORVAVEX.MINETRA.CoreFoundation.Chk_Net.BusinessLayer.CLS_Project();
                LORVAVEX.MINETRA.CoreFoundation.Chk_Net.BusinessLayer.CLS_LicenseServiceProxy LicenseService = new LORVAVEX.MINETRA.CoreFoundation.Chk_Net.BusinessLayer.CLS_LicenseServiceProxy();
                LicenseService.LicenseServiceActive();
                LORVAVEX.MINETRA.CoreFoundation.CHK_NET.EntityObjects.CLS_ProjectInfo Proyecto = new LORVAVEX.MINETRA.CoreFoundation.CHK_NET.EntityObjects.CLS_ProjectInfo();
                Proyecto = LicenseService.GetProject(IDproy);
                if (Proyecto != null)
                {
                    LORVAVEX.EVRERA.BusinessLayer.CLS_Config99 clsConfig = new LORVAVEX.EVRERA.BusinessLayer.CLS_Config99();
                    return Proyectos.GetConnectionStringsObject(Proyecto).SystemConnectionString;
                }
                else
                {
                    return "";
                }
            }
            catch (Exception Ex)
            {
                throw new Exception(Ex.Message);
            }
        }

        /// <summary>
        /// Delegates to a new CLS_ExportarZalbeno_BAL instance on each call.
        /// </summary>
        private bool VerificaConexionZalbeno(string StringConexionZalbeno)
        {
            return new CLS_ExportarZalbeno_BAL().VerificaConexionZalbeno(StringConexionZalbeno);
        }

        /// <summary>
        /// Delegates to a new CLS_ExportarZalbeno_BAL instance, like the connection check above.
        /// </summary>
        private bool CompruebaBaseVaciaZalbeno(string StringConexionZalbeno)
        {
            return new CLS_ExportarZalbeno_BAL().CompruebaBaseVaciaZalbeno(StringConexionZalbeno);
        }

        /// <summary>
        /// Disables viewing XML, downloading PDF and XML, and the print format when the general
        /// config's ImportSource is not 0. It reads that config through CLS_GeneralConfigBAL
        /// whatever the satellite is. With no config, or a value of 0, the buttons keep their
        /// state.
        /// </summary>
        private void ActDesButton()
        {
            CLS_GeneralConfigBAL m_GeneralConfig_BAL = new CLS_GeneralConfigBAL();
            CLS_GeneralConfigInfo GeneralInfo = m_GeneralConfig_BAL.GetGeneralConfig();
            if (GeneralInfo != null)
            {
                int importeForSAT = GeneralInfo.ImportSource;
                if (importeForSAT != 0)
                {
                    VerXMLbarButtonItem.Enabled = false;
                    DownLoadPDFbarButtonItem.Enabled = false;
                    DownloadXMLbarButtonItem.Enabled = false;
                    VerPrintFormatBarButtonItem.Enabled = false;
                }
            }
        }

        /// <summary>
        /// Obtiene el objeto CLS_gMaestraInfo de un rowobject [RowObject] que viene de un grid
        /// </summary>
        /// <param name="RowObject"></param>
        /// <returns></returns>
        private CLS_gMaestraInfo GetMaestraFromGrid(object RowObject)
        {
            try
            {
                CLS_gMaestraInfo gMaestraInfo = new CLS_gMaestraInfo();
                // The row object must be a DataRowView, as it is when the grid is bound to a
                // DataTable.
                DataRowView drView = (DataRowView)RowObject;

                // The ID is read from the first column of the row, so the receipt query must
                // return ID as its first column.
                gMaestraInfo.ID = Convert.ToInt32(drView.Row.ItemArray[0].ToString());
                string ID = string.Format("ID={0}", gMaestraInfo.ID);

                // Each field runs Table.Select with the ID filter again and takes the first match,
                // so IDs are expected to be unique in the table.
                gMaestraInfo.uuid = drView.Row.Table.Select(ID)[0]["UUID"].ToString();
                gMaestraInfo.Serie = drView.Row.Table.Select(ID)[0]["Serie"].ToString();
                gMaestraInfo.Folio = drView.Row.Table.Select(ID)[0]["Folio"].ToString();
                gMaestraInfo.RFCEmisor = drView.Row.Table.Select(ID)[0]["RFCEmisor"].ToString();
                gMaestraInfo.RazonSocialEmisor = drView.Row.Table.Select(ID)[0]["RazonSocialEmisor"].ToString();
                gMaestraInfo.RFCReceptor = drView.Row.Table.Select(ID)[0]["RFCReceptor"].ToString();
                gMaestraInfo.RazonSocialReceptor = drView.Row.Table.Select(ID)[0]["RazonSocialReceptor"].ToString();
                gMaestraInfo.Origen = drView.Row.Table.Select(ID)[0]["Origen"].ToString();
                gMaestraInfo.TipoComprobante = drView.Row.Table.Select(ID)[0]["TipoComprobante"].ToString();
                // These direct casts need the stored types to match exactly: DateTime here and
                // double for the amounts below. A DBNull value throws InvalidCastException.
                gMaestraInfo.FechaFacturacion = (DateTime)drView.Row.Table.Select(ID)[0]["FechaFacturacion"];
                gMaestraInfo.FechaTimbrado = (DateTime)drView.Row.Table.Select(ID)[0]["FechaTimbrado"];
                gMaestraInfo.FormaDePago = drView.Row.Table.Select(ID)[0]["FormaDePago"].ToString();
                gMaestraInfo.MetodoDePago = drView.Row.Table.Select(ID)[0]["MetodoDePago"].ToString();
                gMaestraInfo.Moneda = drView.Row.Table.Select(ID)[0]["Moneda"].ToString();
                gMaestraInfo.TipoDeCambio = (double)drView.Row.Table.Select(ID)[0]["TipoCambio"];
                gMaestraInfo.Subtotal = (double)drView.Row.Table.Select(ID)[0]["Subtotal"];
                gMaestraInfo.Iva = (double)drView.Row.Table.Select(ID)[0]["Iva"];
                gMaestraInfo.Total = (double)drView.Row.Table.Select(ID)[0]["Total"];
                gMaestraInfo.Año = Convert.ToInt32(drView.Row.Table.Select(ID)[0]["Anio"].ToString());
                gMaestraInfo.Mes = drView.Row.Table.Select(ID)[0]["Mes"].ToString();
                DateTime result;
                // FechaPago is parsed from its text. When the text is empty or not a date, result
                // is DateTime.MinValue.
                DateTime.TryParse(Convert.ToString(drView.Row.Table.Select(ID)[0]["FechaPago"]), out result);
                gMaestraInfo.FechaPago = result;
                gMaestraInfo.ClaveNomina = drView.Row.Table.Select(ID)[0]["ClaveNomina"].ToString();
                gMaestraInfo.TipoNomina = drView.Row.Table.Select(ID)[0]["TipoNomina"].ToString();
                gMaestraInfo.PeriodicidadPago = drView.Row.Table.Select(ID)[0]["PeriodicidadPago"].ToString();
                gMaestraInfo.VersionCFDI = drView.Row.Table.Select(ID)[0]["Version"].ToString();
                gMaestraInfo.AgrupacionId = Convert.ToInt32(drView.Row.Table.Select(ID)[0]["AgrupacionId"].ToString());
                string cancelado = drView.Row.Table.Select(ID)[0]["Cancelado"].ToString();
                // True only when the text is exactly "1"; IsValid below follows the same rule.
                gMaestraInfo.Cancelado = (cancelado == "1" ? true : false);
                gMaestraInfo.Descuento = (double)drView.Row.Table.Select(ID)[0]["Descuento"]; ;
                gMaestraInfo.IdPDF = Convert.ToInt32(drView.Row.Table.Select(ID)[0]["IdPDF"].ToString());
                gMaestraInfo.ISHImporte = (double)drView.Row.Table.Select(ID)[0]["ISHImporte"]; ;
                gMaestraInfo.ISHPorcentaje = (double)drView.Row.Table.Select(ID)[0]["ISHPorcentaje"]; ;
                string isvalid = drView.Row.Table.Select(ID)[0]["IsValid"].ToString();
                gMaestraInfo.IsValid = (isvalid == "1" ? true : false);

                return gMaestraInfo;
            }
            catch (Exception ex)
            {
                // Only the message is kept, so the caller sees the original text but not the
                // original stack trace.
                throw new Exception(ex.Message);
            }
        }
    }
}
