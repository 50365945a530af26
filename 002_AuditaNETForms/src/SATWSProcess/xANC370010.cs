/*
 * Shows the outcome of a download or metadata import as a read-only grid bound to dtResult, with
 * four vertical grids above it for process data, estimated rates, counts and an extra message. The
 * caller sets dtResult, IdSolicitud, the two dates and Mensaje before the form loads. The Load
 * handler masks the rows the user may not see, binds the table, and then calls loadDataGrid to
 * build the summaries. With a positive IdSolicitud the dates and type come from the stored
 * request; otherwise the form's own dates are used. CalculaCxT turns a row count and a time span
 * into a readable rate.
 */
using System;
using System.Collections.Generic;
using System.Data;
using System.Windows.Forms;

using DevExpress.LookAndFeel;
using DevExpress.XtraRichEdit;

using LORVAVEX.EVRERA.Classes;

using LORVAVEX.MINETRA.Satelites.Guardata.Core.Classes;
using LORVAVEX.MINETRA.Satelites.Guardata.Core.BusinessLayer;

using LORVAVEX.MINETRA.Satelites.AuditaNET.Core;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.SATWSProcess;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer.SATWSProcess;

namespace AuditaNET.Forms.SATWSProcess
{
    public partial class xANC370010 : LORVAVEX.MINETRA.WinForms.eBookGeneralRibbonForm
    {
       
        #region Declaración de Variables

        /// <summary>
        /// Table shown in the grid; Load does nothing with it when it is null or has no rows. It
        /// needs the columns the grid and filters use (Origen, Descargado, Importado, Total, RFC
        /// and name columns), because DataTable.Select and the masking code look them up by name.
        /// </summary>
        public DataTable dtResult { get; set; }
        /// <summary>
        /// A value above zero makes loadDataGrid read dates and type from the stored request. The
        /// Descargados count is added whenever the value is nonzero.
        /// </summary>
        public int IdSolicitud { get; set; }
        /// <summary>
        /// Used only when IdSolicitud is not positive; if either date is left at default(DateTime),
        /// the estimated figures are skipped and a message box is shown instead.
        /// </summary>
        public DateTime FechaInicial { get; set; }
        public DateTime FechaFinal { get; set; }
        /// <summary>
        /// When not null or empty, shown in the message section with a "Comentarios: " prefix.
        /// </summary>
        public string Mensaje { get; set; }


        #endregion Declaración de Variables

        #region Declaración de Eventos y Constructor

        public xANC370010()
        {
            InitializeComponent();
            // Runs after InitializeComponent because that is where Name is assigned.
            FormNameBarStaticItem.Caption = this.Name;
        }

        /// <summary>
        /// Appends one category row to each of the four vertical grids, so a second call shows
        /// every section twice. It reads IdSolicitud, FechaInicial, FechaFinal and Mensaje, which
        /// must be set first.
        /// </summary>
        public void loadDataGrid(DataTable dt)
        {
            DevExpress.XtraVerticalGrid.Rows.CategoryRow mainRow;
            // All three counts come from the table as given, after Load has masked it; masking
            // changes no Descargado or Importado values, so the counts are unaffected.
            int Result = dt.Rows.Count;
            int Descargado = dt.Select("Descargado = True").Length;
            int Importado = dt.Select("Importado = True").Length;
            DateTime fechaInicial;
            DateTime fechaFinal;

            if (IdSolicitud > 0)
            {
                CLS_Solicitud_BAL bllSolicitud = new CLS_Solicitud_BAL();
                CLS_SolicitudInfo infoSolicitud = new CLS_SolicitudInfo();
                infoSolicitud = bllSolicitud.GetEntityObject(IdSolicitud);
                fechaInicial = infoSolicitud.FechaInicial;
                fechaFinal = infoSolicitud.FechaFinal;

                this.Text = string.Format("Resultado de Descarga [Id Solicitud: {0}]", infoSolicitud.IdSolicitud);
                mainRow = new DevExpress.XtraVerticalGrid.Rows.CategoryRow("Solicitud: " + infoSolicitud.IdSolicitud);
                // The request is shown as "Emitidos" when the requesting RFC equals the issuer
                // RFC, and as "Recibidos" in every other case.
                mainRow.ChildRows.Add(CreateRowToVGrid("Tipo", (infoSolicitud.RFCSolicitante == infoSolicitud.RFCEmisor) ? "Emitidos" : "Recibidos"));
                // Dates are shown as year-month-day, e.g. 2018-08-20.
                mainRow.ChildRows.Add(CreateRowToVGrid("Fecha inicial", Convert.ToDateTime(fechaInicial).ToString("yyyy-MM-dd")));
                mainRow.ChildRows.Add(CreateRowToVGrid("Fecha final", Convert.ToDateTime(fechaFinal).ToString("yyyy-MM-dd")));
                mainRow.ChildRows.Add(CreateRowToVGrid("Fecha solicitud", Convert.ToDateTime(infoSolicitud.FechaSolicitud).ToString("yyyy-MM-dd")));
            }
            else
            {
                fechaInicial = this.FechaInicial;
                fechaFinal = this.FechaFinal;
                mainRow = new DevExpress.XtraVerticalGrid.Rows.CategoryRow("Datos del Proceso ");

                mainRow.ChildRows.Add(CreateRowToVGrid("Fecha inicial", Convert.ToDateTime(fechaInicial).ToString("yyyy-MM-dd")));
                mainRow.ChildRows.Add(CreateRowToVGrid("Fecha final", Convert.ToDateTime(fechaFinal).ToString("yyyy-MM-dd")));
                // The grid lookup is by field name. In this branch the grid loses the Descargado
                // column, and the Descargados count is left out below when IdSolicitud is zero.
                ResultgridView.Columns.Remove(ResultgridView.Columns["Descargado"]);
                this.Text = "Resultado de la Importación de Metadatos";
            }

            //Informacion del Proceso y Fechas
            ProcesovGridControl.Rows.Add(mainRow);

            //Estadisticos Estimados:
            if (fechaInicial != default(DateTime) && fechaFinal != default(DateTime))
            {
                // Worked example with 100 rows over 36 hours: dDays is 2, dHours is 36 and
                // dMinutes is 2160, so the three rows read "50 Comprobantes cada 1 día", "3
                // Comprobantes cada 1 hora" and "1 Comprobante cada 22 minutos".
                TimeSpan interval = fechaFinal.Subtract(fechaInicial);
                // A period of 24 hours or less counts as one day. Longer periods are rounded to
                // whole days by the "0" format, e.g. 36 hours gives TotalDays 1.5 and so 2 days.
                // Hours and minutes below are rounded to whole units the same way.
                decimal dDays = (interval.TotalHours > 24) ? Convert.ToDecimal(interval.TotalDays.ToString("0")) : 1;
                decimal dHours = Convert.ToDecimal(interval.TotalHours.ToString("0"));
                // A span under 30 seconds rounds to 0 minutes, and CalculaCxT then returns an
                // empty string for that row.
                decimal dMinutes = Convert.ToDecimal(interval.TotalMinutes.ToString("0"));

                mainRow = new DevExpress.XtraVerticalGrid.Rows.CategoryRow("Estadísticos estimados");
                mainRow.ChildRows.Add(CreateRowToVGrid("Aprox. ", CalculaCxT(Result, dDays, "D")));
                mainRow.ChildRows.Add(CreateRowToVGrid("Aprox. ", CalculaCxT(Result, dHours, "H")));
                mainRow.ChildRows.Add(CreateRowToVGrid("Aprox. ", CalculaCxT(Result, dMinutes, "M")));

                EstadoVGridControl.Rows.Add(mainRow);
                // Replaces the designer's header width of 105 only when the estimate rows were
                // added.
                EstadoVGridControl.RowHeaderWidth = 40;
            }
            else
                MessageBox.Show("Campos de fecha requeridos faltantes", "Información", MessageBoxButtons.OK,
                                MessageBoxIcon.Asterisk);

            //Resultado del Proceso:
            mainRow = new DevExpress.XtraVerticalGrid.Rows.CategoryRow("Resultados");

            mainRow.ChildRows.Add(CreateRowToVGrid("Encontrados", Result));
            if (IdSolicitud != 0)
            {
                mainRow.ChildRows.Add(CreateRowToVGrid("Descargados", Descargado));
            }
            mainRow.ChildRows.Add(CreateRowToVGrid("Importados", Importado));

            ResultadosvGridControl.Rows.Add(mainRow);

            //Mensaje Adicional:
            mainRow = new DevExpress.XtraVerticalGrid.Rows.CategoryRow("Mensaje Adicional");

            // The "Mensaje Adicional" section is always added; only its child row depends on
            // Mensaje.
            if (!string.IsNullOrEmpty(Mensaje))
            {
                mainRow.ChildRows.Add(CreateRowToVGrid("Mensaje", string.Format("{0}{1}", "Comentarios: ", Mensaje)));
            }

            MsjvGridControl.Rows.Add(mainRow);
            MsjvGridControl.RowHeaderWidth = 50;
        }

        /// <summary>
        /// Hides the receptor RFC and name and zeroes Total on payroll-origin rows unless
        /// permission slot 2 is granted. A null permission object means the rows are masked. Rows
        /// are picked by a DataTable filter on the exact Origen text, unlike Permisivos, which
        /// trims and upper-cases it.
        /// </summary>
        private void PermisivosNomina(DataTable dtComprobantes)
        {
            try
            {
                CLS_PermissionBAL bllPermiso = new CLS_PermissionBAL();
                CLS_PERMISOS permiso = bllPermiso.GetUserPermissionsOverAuditaNet();
                if (permiso != null)
                {
                    bool recibo = permiso[2];
                    if (recibo) //Recibos nomina
                        return;
                }

                DataRow[] foundRows;
                foundRows = dtComprobantes.Select("Origen = 'Recibos de Nómina'");

                if (foundRows != null && foundRows.Length > 0)
                {
                    foreach (DataRow dr in foundRows)
                    {
                        dr[RazonSocialReceptorgridColumn.FieldName] = "**********";
                        dr[RFCReceptorgridColumn.FieldName] = "**********";
                        dr[TotalgridColumn.FieldName] = 0;
                    }
                }
            }
            catch (Exception ex)
            {
                // Only the method name and the original message reach the caller; no inner
                // exception is attached.
                throw new Exception(string.Format("PermisivosNomina: {0}", ex.Message));
            }
        }

        /// <summary>
        /// Masks the rows the current user has no permission for by changing the table itself, so
        /// the grid cells and footer totals show the masked values. Slots 0, 1 and 2 of the
        /// permission object are read as client, provider and payroll rights. With all three
        /// granted it returns without touching any row. A null permission object leaves all three
        /// false, so every row with a matching Origen is masked.
        /// </summary>
        private void Permisivos(DataTable dtComprobantes)
        {
            try
            {
                CLS_PermissionBAL bllPermiso = new CLS_PermissionBAL();
                CLS_PERMISOS permiso = bllPermiso.GetUserPermissionsOverAuditaNet();

                bool cliente = false;
                bool proveedor = false;
                bool recibo = false;

                if (permiso != null)
                {
                    cliente = permiso[0];
                    proveedor = permiso[1];
                    recibo = permiso[2];

                    if (cliente && proveedor && recibo)
                        return;
                }

                foreach (DataRow dr in dtComprobantes.Rows)
                {
                    // Trim and ToUpper let " Clientes " match "CLIENTES". A DBNull Origen becomes
                    // an empty string and matches no case, so that row stays as it is.
                    switch (dr[OrigengridColumn.FieldName].ToString().Trim().ToUpper())
                    {
                        case "CLIENTES":
                            {
                                // Client rows hide the receptor side and provider rows hide the
                                // issuer side; every masked row also gets a Total of 0, which
                                // lowers the footer sum.
                                if (!cliente)
                                {
                                    dr[RFCReceptorgridColumn.FieldName] = "**********";
                                    dr[RazonSocialReceptorgridColumn.FieldName] = "**********";
                                    dr[TotalgridColumn.FieldName] = 0;
                                }
                                break;
                            }
                        case "PROVEEDORES":
                            {
                                if (!proveedor)
                                {
                                    dr[RFCEmisorgridColumn.FieldName] = "**********";
                                    dr[RazonSocialEmisorgridColumn.FieldName] = "**********";
                                    dr[TotalgridColumn.FieldName] = 0;
                                }
                                break;
                            }
                        case "RECIBOS DE NÓMINA":
                            {
                                if (!recibo)
                                {
                                    dr[RFCReceptorgridColumn.FieldName] = "**********";
                                    dr[RazonSocialReceptorgridColumn.FieldName] = "**********";
                                    dr[TotalgridColumn.FieldName] = 0;
                                }
                                break;
                            }
                    }
                }
            }
            catch (Exception ex)
            {
                throw new Exception(string.Format("Permisivos: {0}", ex.Message));
            }
        }

        /// <summary>
        /// Builds one caption/value row for a vertical grid. The value is an object, so counts and
        /// text can both be passed.
        /// </summary>
        private DevExpress.XtraVerticalGrid.Rows.EditorRow CreateRowToVGrid(string caption, object value)
        {
            try
            {
                DevExpress.XtraVerticalGrid.Rows.EditorRow editorRow = new DevExpress.XtraVerticalGrid.Rows.EditorRow();
                editorRow.Properties.Caption = caption;
                editorRow.Properties.Value = value;

                return editorRow;
            }
            catch (Exception er)
            {
                throw new Exception(string.Format("CreateRowToVGrid: {0}", er.Message));
            }
        }

        /// <summary>
        /// Returns a rate text for comprobantes spread over Divisor units of type D (days), H
        /// (hours) or M (minutes). A zero Divisor returns an empty string.
        /// </summary>
        public string CalculaCxT(decimal comprobantes, decimal Divisor, string Tipo)
        {
            decimal cxt = 0.0M;
            decimal count = 0.00M;
            string result = string.Empty;

            if (Divisor == 0)
                return result;

            switch (Tipo)
            {
                case "D":
                    // Days use the raw quotient; hours and minutes go through a string with up to
                    // 16 or 32 optional decimals and back to decimal, which keeps at most that
                    // many decimal places.
                    cxt = Convert.ToDecimal(comprobantes / Divisor);
                    break;

                case "H":
                    cxt = Convert.ToDecimal((comprobantes / Divisor).ToString("#.################"));
                    break;

                case "M":
                    cxt = Convert.ToDecimal((comprobantes / Divisor).ToString("#.################################"));
                    break;

            }

            // At one or more per unit, the quotient is shown rounded to a whole number, e.g. 2.78
            // per hour gives "3 Comprobantes cada 1 hora".
            if (Convert.ToDouble(cxt) >= 1)
            {
                result = string.Format("{0}", (string.Equals(Tipo, "D") ?
                                               string.Format("{0} Comprobantes cada 1 día", cxt.ToString("###")) :
                                               string.Equals(Tipo, "H") ?
                                               string.Format("{0} Comprobantes cada 1 hora", cxt.ToString("####")) :
                                               string.Equals(Tipo, "M") ?
                                               string.Format("{0} Comprobantes cada 1 minuto", cxt.ToString("######")) : ""));
            }
            else
            {
                // Below one per unit, it counts how many units it takes for the rate to add up to
                // one. With 0.25 per hour, four steps give "1 Comprobante cada 4 horas"; with
                // about 0.0463 per minute, 21 steps reach 0.972 and 22 reach 1.019, so the result
                // is 22 minutes.
                int i = 0;
                while (Convert.ToDouble(count) < 1)
                {
                    count += cxt;
                    i++;
                }
                result = string.Format("1 Comprobante cada {0} ", (string.Equals(Tipo, "D") ?
                                               string.Format("{0} días", i.ToString("")) :
                                               string.Equals(Tipo, "H") ?
                                               string.Format("{0} horas", i.ToString("")) :
                                               string.Equals(Tipo, "M") ?
                                               string.Format("{0} minutos", i.ToString("")) : ""));
            }

            return result;
        }

        /// <summary>
        /// Método para generar datos de ejemplo en el DataTable
        /// </summary>
        private void DemoData()
        {
            // Fills dtResult with four sample rows and builds the schema, with UUID as primary
            // key, only when the table has no columns. If the table already holds the sample UUIDs
            // under that key, Rows.Add throws on the duplicates.
            DataTable dt;
            dt = dtResult;

            if (dt == null)
                dt = new DataTable();
            if (dt.Columns.Count == 0)
            {
                dt.Columns.Add(new DataColumn("UUID", typeof(string)));
                dt.Columns.Add(new DataColumn("RFCEmisor", typeof(string)));
                dt.Columns.Add(new DataColumn("RazonSocialEmisor", typeof(string)));
                dt.Columns.Add(new DataColumn("RFCReceptor", typeof(string)));
                dt.Columns.Add(new DataColumn("RazonSocialReceptor", typeof(string)));
                dt.Columns.Add(new DataColumn("FechaEmision", typeof(DateTime)));
                dt.Columns.Add(new DataColumn("FechaTimbrado", typeof(DateTime)));
                dt.Columns.Add(new DataColumn("Total", typeof(decimal)));
                dt.Columns.Add(new DataColumn("Origen", typeof(string)));
                dt.Columns.Add(new DataColumn("TipoComprobante", typeof(string)));
                dt.Columns.Add(new DataColumn("Estado", typeof(bool)));
                dt.Columns.Add(new DataColumn("Descargado", typeof(bool)));
                dt.Columns.Add(new DataColumn("Importado", typeof(bool)));
                dt.Columns.Add(new DataColumn("Resultado", typeof(string)));

                dt.PrimaryKey = new DataColumn[] { dt.Columns["UUID"] };
            }

            DataRow dataRow = dt.NewRow();
            // Text values such as "30.00" are converted to the column types when they are assigned
            // to the row.
            dataRow["UUID"] = "01"; dataRow["RFCEmisor"] = "ASDAR98455AE0";
            dataRow["RazonSocialEmisor"] = "Desconocido"; dataRow["RFCReceptor"] = "ASGT7470020RS";
            dataRow["RazonSocialReceptor"] = "Desconocido"; dataRow["FechaEmision"] = "20/08/18";
            dataRow["FechaTimbrado"] = "21/08/18"; dataRow["Total"] = "30.00";
            dataRow["Origen"] = "Recibos de Nómina"; dataRow["TipoComprobante"] = "Factura";
            dataRow["Estado"] = true; dataRow["Descargado"] = true;
            dataRow["Importado"] = true; dataRow["Resultado"] = "OK";

            dt.Rows.Add(dataRow);

            dataRow = dt.NewRow();
            dataRow["UUID"] = "02"; dataRow["RFCEmisor"] = "ASDA5E6455AE0";
            dataRow["RazonSocialEmisor"] = "Desconocido"; dataRow["RFCReceptor"] = "AYT102070020RS";
            dataRow["RazonSocialReceptor"] = "Desconocido"; dataRow["FechaEmision"] = "21/08/18";
            dataRow["FechaTimbrado"] = "22/08/18"; dataRow["Total"] = "60.00";
            dataRow["Origen"] = "Clientes"; dataRow["TipoComprobante"] = "Nomina";
            dataRow["Estado"] = false; dataRow["Descargado"] = false;
            dataRow["Importado"] = true; dataRow["Resultado"] = "OK";

            dt.Rows.Add(dataRow);

            dataRow = dt.NewRow();
            dataRow["UUID"] = "03"; dataRow["RFCEmisor"] = "ASD11251255AE0";
            dataRow["RazonSocialEmisor"] = "Desconocido"; dataRow["RFCReceptor"] = "ASGT7470020RS";
            dataRow["RazonSocialReceptor"] = "Desconocido"; dataRow["FechaEmision"] = "21/08/18";
            dataRow["FechaTimbrado"] = "21/08/18"; dataRow["Total"] = "30.00";
            dataRow["Origen"] = "Clientes"; dataRow["TipoComprobante"] = "Factura";
            dataRow["Estado"] = true; dataRow["Descargado"] = false;
            dataRow["Importado"] = true; dataRow["Resultado"] = "OK";

            dt.Rows.Add(dataRow);

            dataRow = dt.NewRow();
            dataRow["UUID"] = "04"; dataRow["RFCEmisor"] = "ASDA5SDW455AE0";
            dataRow["RazonSocialEmisor"] = "Desconocido"; dataRow["RFCReceptor"] = "AYT102A4SE020RS";
            dataRow["RazonSocialReceptor"] = "Desconocido"; dataRow["FechaEmision"] = "21/08/18";
            dataRow["FechaTimbrado"] = "22/08/18"; dataRow["Total"] = "60.00";
            dataRow["Origen"] = "Recibos de Nómina"; dataRow["TipoComprobante"] = "Factura";
            dataRow["Estado"] = true; dataRow["Descargado"] = false;
            dataRow["Importado"] = false; dataRow["Resultado"] = "OK";

            dt.Rows.Add(dataRow);

            this.dtResult = dt;
        }

        #endregion Declaración de Eventos y Constructor


        #region Load, FormatosDeCelda, DeclaraciondeColumnas

        /// <summary>
        /// Order matters here: masking runs before binding so the grid never shows unmasked data,
        /// and loadDataGrid runs after binding so its column removal acts on the bound view. Any
        /// exception, including the wrapped ones from the helpers, ends in a message box prefixed
        /// with this handler's name.
        /// </summary>
        private void xANC370010_Load(object sender, EventArgs e)
        {
            try
            {
                FormNameBarStaticItem.Caption = this.Name;
                if (dtResult != null && dtResult.Rows.Count > 0)
                {
                    Permisivos(dtResult);
                    ResultgridControl.DataSource = dtResult;
                    loadDataGrid(dtResult);
                }
            }
            catch (Exception ex)
            {
                MessageBox.Show(string.Format("xANC370010_Load: {0}", ex.Message));
            }
        }

        #endregion Load, FormatosDeCelda, DeclaraciondeColumnas


    }
}
