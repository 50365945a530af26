/*
 * Handles the events of a form whose ReportegridView lists payment complements with ExisteSAT,
 * ExisteEmpresa, DatosCorrectos and PagoConciliadoManual values, and lets the user act on selected
 * rows. Grid events colour cells whose TipoError text names their column and count rows holding
 * given values for the total summaries, which the summary button reads back. The force and
 * remove-force actions ask for a reason, build a list of CLS_ConciliacionManualREP_Info from
 * qualifying selected rows and hand a Thread that runs the business call to CallBack.RunMethod.
 * CallBack_GralCallBack reacts to the steps BEGIN, SHOWSPLASH, FORCE, FINISHED and ERROR, writing
 * results back into the grid and dsGeneral. The bEnableEvents flag is shared between the export
 * handler and those callback steps.
 */
using System;
using System.Data;
using System.Drawing;
using System.Windows.Forms;
using DevExpress.Data;
using DevExpress.Utils;
using DevExpress.XtraEditors;
using DevExpress.XtraBars;
using DevExpress.XtraGrid;
using DevExpress.XtraGrid.Columns;
using DevExpress.XtraGrid.Views.Base;
using DevExpress.XtraGrid.Views.Grid;
using DevExpress.XtraGrid.Views.Layout;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer.ERP;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.ERP;
using LORVAVEX.MINETRA.WinForms;
using LORVAVEX.EVRERA.BackgroundTask;
using System.Threading;
using System.Collections.Generic;
using LORVAVEX.EVRERA.Controls;
using System.Xml.Serialization;
using System.IO.Compression;

namespace AuditaNET.Forms.ERP {
    public partial class xERP140011 : eBookGeneralRibbonForm {

        /// <summary>
        /// Colours paired cells, where one column holds the company value and the other its SAT
        /// counterpart. A cell is passed to MarcarErrores with its pair's colour when the row's
        /// TipoError text contains the column's field name. For example, TipoError
        /// "ImportePagado,UUIDFacturaSAT" colours ImportePagado Thistle and UUIDFacturaSAT
        /// YellowGreen. The match is by substring, so a name inside a longer one also matches:
        /// "RFC" is contained in "RFCEmisorSAT", and "MonedaDR" in "MonedaDRSAT".
        /// </summary>
        private void FacturasgridView_RowCellStyle(object sender, RowCellStyleEventArgs e) {
            try {
                GridView view = sender as GridView;

                // The auto-filter row has no data behind it, so no TipoError lookup is attempted
                // there.
                if (view.IsFilterRow(e.RowHandle)) return;

                switch (e.Column.FieldName) {
                    case "MonedaDR":
                    case "MonedaDRSAT":
                        // If the TipoError lookup returns null, ToString throws, and the empty
                        // catch at the end leaves the cell with its default style instead of
                        // interrupting painting.
                        if (view.GetRowCellValue(e.RowHandle, view.Columns["TipoError"]).ToString().Contains(e.Column.FieldName)) {
                            this.MarcarErrores(e, System.Drawing.Color.Turquoise);
                        }
                        break;
                    case "ImportePagado":
                    case "ImportePagadoSAT":
                        if (view.GetRowCellValue(e.RowHandle, view.Columns["TipoError"]).ToString().Contains(e.Column.FieldName)) {
                            this.MarcarErrores(e, System.Drawing.Color.Thistle);
                        }
                        break;
                    case "ImporteFactura":
                    case "ImporteFacturaSAT":
                        if (view.GetRowCellValue(e.RowHandle, view.Columns["TipoError"]).ToString().Contains(e.Column.FieldName)) {
                            this.MarcarErrores(e, System.Drawing.Color.MediumAquamarine);
                        }
                        break;
                    case "UUIDFactura":
                    case "UUIDFacturaSAT":
                        if (view.GetRowCellValue(e.RowHandle, view.Columns["TipoError"]).ToString().Contains(e.Column.FieldName)) {
                            this.MarcarErrores(e, System.Drawing.Color.YellowGreen);
                        }
                        break;
                    case "MetodoPago":
                    case "MetodoPagoSAT":
                        if (view.GetRowCellValue(e.RowHandle, view.Columns["TipoError"]).ToString().Contains(e.Column.FieldName)) {
                            this.MarcarErrores(e, System.Drawing.Color.Khaki);
                        }
                        break;
                    case "RFC":
                    case "RFCEmisorSAT":
                        if (view.GetRowCellValue(e.RowHandle, view.Columns["TipoError"]).ToString().Contains(e.Column.FieldName)) {
                            this.MarcarErrores(e, System.Drawing.Color.Tan);
                        }
                        break;
                }

            } catch (Exception) {

            }
        }

        #region METODOS

        #endregion

        #region EVENTOS

        /// <summary>
        /// Reads the total summary values already calculated for three grid columns and shows them
        /// as counts in a ResultControl dialog. Convert.ToInt32 turns a null summary value into 0.
        /// A value that is not numeric throws and is reported by the catch.
        /// </summary>
        private void ResumenbarButtonItem_ItemClick(object sender, ItemClickEventArgs e) {
            try {
                Int32 iExisteSAT = Convert.ToInt32(NoDocumentoPagoColumn.SummaryItem.SummaryValue);
                Int32 iExisteEmpresa = Convert.ToInt32(ValidarExistencia.SummaryItem.SummaryValue);
                Int32 iDatosCorrectos = Convert.ToInt32(ExistEmpresaColumn.SummaryItem.SummaryValue);


                // The constructor takes the three counts in this order: the one read from
                // NoDocumentoPagoColumn, then ValidarExistencia, then ExistEmpresaColumn.
                ResultControl oResult = new ResultControl(iExisteSAT, iExisteEmpresa, iDatosCorrectos);
                XtraDialog.Show(oResult, "Resultados", MessageBoxButtons.OK);
            } catch (Exception ec) {
                MessageBox.Show(string.Format("ResumenbarButtonItem_ItemClick: {0}", ec.Message), "Informacion", MessageBoxButtons.OK, MessageBoxIcon.Information);
            }

        }

        private void ExcelDetalladobarButtonItem_ItemClick(object sender, ItemClickEventArgs e) {
            bool bStarted = false;
            try {
                // bEnableEvents guards against starting a second export while one is running. The
                // finally block resets it whenever this handler set it, including when the user cancels.
                if (bEnableEvents) {
                    bStarted = true;
                    this.bEnableEvents = false;
                    this.Cursor = Cursors.WaitCursor;
                    // When there is no grid control, nothing is exported and no message is shown.
                    if (ALLgridControl != null) {
                        using (SaveFileDialog oSFD = new SaveFileDialog()) {
                            oSFD.Filter = "Excel (2010) (.xlsx)|*.xlsx";
                            // Any dialog result other than Cancel counts as confirmation, and the
                            // chosen path is passed on unchanged.
                            if (oSFD.ShowDialog() != DialogResult.Cancel) {
                                ExportToExceltoPdf(oSFD.FileName, ALLgridView, ALLgridControl, false);
                            }
                        }
                    }
                }
            } catch (Exception ec) {
                MessageBox.Show(string.Format("ExcelDetalladobarButtonItem_ItemClick: {0}", ec.Message), "Informacion", MessageBoxButtons.OK, MessageBoxIcon.Information);

            } finally {
                if (bStarted) {
                    this.bEnableEvents = true;
                    this.Cursor = Cursors.Default;
                }
            }
        }

        /// <summary>
        /// Opens xERP150010 without blocking, passing this form's date range and, when the report
        /// grid has rows, a copy of its DataTable.
        /// </summary>
        private void CompararAuditbarButtonItem_ItemClick(object sender, ItemClickEventArgs e) {
            try {

                DataTable dtPagos = (DataTable)ReportegridControl.DataSource;

                xERP150010 pagosConciliados = new xERP150010();
                pagosConciliados.FInicio = this.FInicio;
                pagosConciliados.FFin = this.FFin;
                if(dtPagos!=null && dtPagos.Rows.Count > 0) {
                    // DataTable.Copy gives the new form its own rows, so changes made there do not
                    // reach this grid. With an empty or missing table, dtPagos on the new form is
                    // not assigned.
                    pagosConciliados.dtPagos = dtPagos.Copy();
                    // Only clears the local variable. The grid keeps its data source.
                    dtPagos = null;
                }

                pagosConciliados.Show();

            } catch (Exception ec) {
                MessageBox.Show(string.Format("barButtonItem1_ItemClick:{0}", ec.Message));
            }
        }

        private void VerPagosBarButtonItem_ItemClick(object sender, ItemClickEventArgs e) {
            try {

                // Convert.ToDateTime turns FInicio and FFin into dates. Values it cannot convert
                // throw, and the catch reports them as a message.
                xANC660010 oPagosPoliza = new xANC660010 {
                    FechaInicio = Convert.ToDateTime(FInicio),
                    FechaFin = Convert.ToDateTime(FFin)
                };
                oPagosPoliza.Show();


            } catch (Exception ec) {
                MessageBox.Show(string.Format("barButtonItem1_ItemClick:{0}", ec.Message));
            }
        }

        private void FacturasgridView_CustomSummaryCalculate(object sender, DevExpress.Data.CustomSummaryEventArgs e) {

        }

        /// <summary>
        /// Opens xERP170010 as a modal dialog for the book name "PagosConciliados". Its result is
        /// not read here.
        /// </summary>
        private void FilterbarButtonItem_ItemClick(object sender, ItemClickEventArgs e) {
            try {
                xERP170010 oFormMethodFilter = new xERP170010();
                oFormMethodFilter.BookNameToValidate = "PagosConciliados";
                oFormMethodFilter.ShowDialog();
            } catch (Exception ec) {
                MessageBox.Show(string.Format("SaveFilterBarButtonItem_ItemClick:{0}", ec.Message));
            }
        }

        /// <summary>
        /// Supplies custom total summaries for four columns. Each one counts rows whose cell text
        /// equals one exact value: ExisteSAT "EXISTE", ExisteEmpresa "SI", DatosCorrectos "SI" and
        /// EstatusPagoSAT "VIGENTE". DevExpress calls this with Start, then Calculate once per row,
        /// then Finalize. For that reason the running counts live in fields that keep their value
        /// between calls. Group summaries are ignored. Any exception is swallowed, which leaves
        /// that total unset.
        /// </summary>
        private void ReportegridView_CustomSummaryCalculate(object sender, DevExpress.Data.CustomSummaryEventArgs e) {
            try {
                GridView view = sender as GridView;
                if (e.IsTotalSummary) {
                    GridSummaryItem Summary = e.Item as GridSummaryItem;
                    switch ((e.Item as GridSummaryItem).FieldName) {
                        case "ExisteSAT":
                            if (!(Summary.FieldName == "ExisteSAT")) break;
                            switch (e.SummaryProcess) {
                                case CustomSummaryProcess.Start:
                                    // Resetting at Start is required because the grid recalculates
                                    // summaries repeatedly, for example after filtering. Without
                                    // the reset, counts would accumulate across passes.
                                    sumExisteSAT = 0;
                                    break;
                                case CustomSummaryProcess.Calculate:
                                    // The comparison is exact, so "NO EXISTE" is not counted. For
                                    // example, rows EXISTE, NO EXISTE, EXISTE give 1, 1, 2, and
                                    // Finalize reports 2.
                                    if (Convert.ToString(view.GetRowCellValue(e.RowHandle, "ExisteSAT")) == "EXISTE") {
                                        sumExisteSAT++;
                                    }
                                    break;
                                case CustomSummaryProcess.Finalize:
                                    e.TotalValue = sumExisteSAT;
                                    break;
                            }
                            break;
                        case "ExisteEmpresa":
                            if (!(Summary.FieldName == "ExisteEmpresa")) break;
                            switch (e.SummaryProcess) {
                                case CustomSummaryProcess.Start:
                                    sumExisteEmpresa = 0;
                                    break;
                                case CustomSummaryProcess.Calculate:
                                    if (Convert.ToString(view.GetRowCellValue(e.RowHandle, "ExisteEmpresa")) == "SI") {
                                        sumExisteEmpresa++;
                                    }
                                    break;
                                case CustomSummaryProcess.Finalize:
                                    e.TotalValue = sumExisteEmpresa;
                                    break;
                            }
                            break;
                        case "DatosCorrectos":
                            if (!(Summary.FieldName == "DatosCorrectos")) break;
                            switch (e.SummaryProcess) {
                                case CustomSummaryProcess.Start:
                                    sumDatosCorrectos = 0;
                                    break;
                                case CustomSummaryProcess.Calculate:
                                    if (Convert.ToString(view.GetRowCellValue(e.RowHandle, "DatosCorrectos")) == "SI") {
                                        sumDatosCorrectos++;
                                    }
                                    break;
                                case CustomSummaryProcess.Finalize:
                                    e.TotalValue = sumDatosCorrectos;
                                    break;
                            }
                            break;
                        case "EstatusPagoSAT":
                            if (!(Summary.FieldName == "EstatusPagoSAT")) break;
                            switch (e.SummaryProcess) {
                                case CustomSummaryProcess.Start:
                                    sumEstatus = 0;
                                    break;
                                case CustomSummaryProcess.Calculate:
                                    if (Convert.ToString(view.GetRowCellValue(e.RowHandle, "EstatusPagoSAT")) == "VIGENTE") {
                                        sumEstatus++;
                                    }
                                    break;
                                case CustomSummaryProcess.Finalize:
                                    e.TotalValue = sumEstatus;
                                    break;
                            }
                            break;
                    }


                }
            } catch {

            }



        }

        /// <summary>
        /// Enables the manual reconciliation button only while the focused row's ExisteSAT is
        /// exactly "NO EXISTE". On the filter row, the button keeps its previous state.
        /// </summary>
        private void ReportegridView_FocusedRowChanged(object sender, FocusedRowChangedEventArgs e) {
            try {
                if (this.ReportegridView.IsFilterRow(this.ReportegridView.FocusedRowHandle)) return;
                this.btnConciliacionManual.Enabled = (Convert.ToString(this.ReportegridView.GetFocusedRowCellValue("ExisteSAT")) == "NO EXISTE") ? true : false;
            } catch (Exception ec) {
                MessageBox.Show(string.Format("ReportegridView_FocusedRowChanged:{0}", ec.Message));
            }
        }

        /// <summary>
        /// Forces reconciliation for selected rows whose ExisteSAT is "EXISTE" and whose
        /// DatosCorrectos is "NO". A single selection is checked first so it gets a specific
        /// message. A multiple selection skips that check and relies on the per-row filter below.
        /// The reason dialog must return Yes with a non-blank description; otherwise the method
        /// returns without changes.
        /// </summary>
        private void ForceBarButtonItem_ItemClick(object sender, ItemClickEventArgs e) {
            try {

                int[] rowIndex = this.ReportegridView.GetSelectedRows();
                if (rowIndex.Length == 0) return;

                if (rowIndex.Length == 1) {
                    // A single row passes this check when its DatosCorrectos is anything other
                    // than "SI", including an empty value. Such a row can still be dropped at the
                    // filter below, which then leads to the "no valid complements" message.
                    if (Convert.ToString(ReportegridView.GetRowCellValue(rowIndex[0], "ExisteSAT")) == "NO EXISTE" || Convert.ToString(ReportegridView.GetRowCellValue(rowIndex[0], "DatosCorrectos")) == "SI") {
                        MessageBox.Show("El complemento no puede ser Conciliado de manera forzada", "Información", MessageBoxButtons.OK, MessageBoxIcon.Information);
                        return;
                    }

                }


                xERP190010 oReason = new xERP190010();
                oReason.ShowDialog();
                if (oReason.DialogResult == DialogResult.Yes) {

                    if (string.IsNullOrWhiteSpace(oReason.descripcion)) {
                        return;
                    }

                    List<CLS_ConciliacionManualREP_Info> listConciliacionManualREPInfo = new List<CLS_ConciliacionManualREP_Info>();
                    // For example, three selected rows (EXISTE, NO), (EXISTE, SI) and (NO EXISTE,
                    // NO) add only the first. If PagoConciliadoManual holds a value
                    // Convert.ToBoolean cannot read, the whole loop aborts into the outer catch.
                    foreach (Int32 r in rowIndex) {
                        string existeSAT = Convert.ToString(ReportegridView.GetRowCellValue(r, "ExisteSAT"));
                        string datosCorrectos = Convert.ToString(ReportegridView.GetRowCellValue(r, "DatosCorrectos"));
                        bool PagoconciliadoManual = Convert.ToBoolean(ReportegridView.GetRowCellValue(r, "PagoConciliadoManual"));

                        if (existeSAT == "EXISTE" && datosCorrectos == "NO") {
                            // Id holds the grid row handle. The FORCE step of
                            // CallBack_GralCallBack writes results to the row handle it receives
                            // in IntValue. MensajeAnterior and ErrorAnterior record the row's
                            // current Mensajes and ErroresPago before any change.
                            CLS_ConciliacionManualREP_Info item = new CLS_ConciliacionManualREP_Info {
                                Id = r,
                                UUID = Convert.ToString(ReportegridView.GetRowCellValue(r, "UUIDPagoSAT")),
                                Descripcion = oReason.descripcion,
                                NoDocumentoPago = Convert.ToString(ReportegridView.GetRowCellValue(r, "NoDocumentoPago")),
                                MensajeAnterior = Convert.ToString(ReportegridView.GetRowCellValue(r, "Mensajes")),
                                ErrorAnterior = Convert.ToString(ReportegridView.GetRowCellValue(r, "ErroresPago")),
                                Accion = "FORZADO"

                            };
                            listConciliacionManualREPInfo.Add(item);
                        }
                    }

                    if (listConciliacionManualREPInfo.Count > 0) {
                        CLS_ConciliacionManualREP_BAL conciliacionManualREPBAL = new CLS_ConciliacionManualREP_BAL();
                        // The thread is handed to CallBack.RunMethod rather than started here. The
                        // business method receives CallBack itself together with the captured
                        // list.
                        CallBack.RunMethod(new Thread(delegate () {
                            conciliacionManualREPBAL.AplicarConciliacionManual(CallBack, listConciliacionManualREPInfo);
                        }));
                    } else {
                        MessageBox.Show("No se encontrarón complementos de pago válidos para conciliar de manera forzada", "Información", MessageBoxButtons.OK, MessageBoxIcon.Information);
                    }

                }


            } catch (Exception ec) {
                MessageBox.Show(string.Format("ForceBarButtonItem_ItemClick: {0}", ec.Message));
            }
        }

        /// <summary>
        /// Shows the forced-reconciliation history of one selected row. The history is looked up by
        /// its NoDocumentoPago and UUIDPagoSAT and displayed modally in xERP200010. More than one
        /// selected row is rejected with a message. With no selection, rowIndex[0] throws and the
        /// catch shows the exception text.
        /// </summary>
        private void RecordBarButtonItem_ItemClick(object sender, ItemClickEventArgs e) {
            try {
                int[] rowIndex = this.ReportegridView.GetSelectedRows();
                if (rowIndex.Length > 1) {
                    MessageBox.Show("Seleccione solo un registro", "Información", MessageBoxButtons.OK, MessageBoxIcon.Information);
                    return;
                }

                // Only rows flagged PagoConciliadoManual have a history to show. A null cell
                // converts to false and is rejected here.
                if (!Convert.ToBoolean(ReportegridView.GetRowCellValue(rowIndex[0], "PagoConciliadoManual"))) {
                    MessageBox.Show("El Complemento de Pago no fue conciliado de manera forzada", "Información", MessageBoxButtons.OK, MessageBoxIcon.Information);
                    return;
                }

                CLS_ConciliacionManualREP_BAL conciliacionManualREPBAL = new CLS_ConciliacionManualREP_BAL();
                DataSet dsHistorial = conciliacionManualREPBAL.getHistorialConciliacion(Convert.ToString(ReportegridView.GetRowCellValue(rowIndex[0], "NoDocumentoPago")), Convert.ToString(ReportegridView.GetRowCellValue(rowIndex[0], "UUIDPagoSAT")));

                xERP200010 oRecord = new xERP200010();
                oRecord.dsGeneral = dsHistorial;
                oRecord.ShowDialog();

            } catch (Exception ec) {
                MessageBox.Show(string.Format("RecordBarButtonItem_ItemClick: {0}", ec.Message));
            }
        }

        /// <summary>
        /// Saves the grid layout to fileNameConfig with the stored options each time the form
        /// closes. Nothing here catches an exception from the save.
        /// </summary>
        private void xERP140011_FormClosing(object sender, FormClosingEventArgs e) {
            this.ReportegridView.SaveLayoutToXml(this.fileNameConfig, this.options);
        }

        /// <summary>
        /// Removes a forced reconciliation from selected rows. It mirrors the force handler, but
        /// uses a stricter per-row filter: ExisteSAT "EXISTE", DatosCorrectos "SI" and
        /// PagoConciliadoManual true. Each qualifying row is sent with Accion "ELIMINADO" to
        /// EliminarConciliacionManual.
        /// </summary>
        private void DeleteForceBarButtonItem_ItemClick(object sender, ItemClickEventArgs e) {
            try {

                int[] rowIndex = this.ReportegridView.GetSelectedRows();
                if (rowIndex.Length == 0) return;

                if (rowIndex.Length == 1) {
                    // Rejects a single row that is absent from SAT, or that is correct without
                    // having been forced. A row such as (EXISTE, NO, false) passes this check but
                    // is dropped by the filter below.
                    if (Convert.ToString(ReportegridView.GetRowCellValue(rowIndex[0], "ExisteSAT")) == "NO EXISTE" || (Convert.ToString(ReportegridView.GetRowCellValue(rowIndex[0], "DatosCorrectos")) == "SI" && Convert.ToBoolean(ReportegridView.GetRowCellValue(rowIndex[0], "PagoConciliadoManual")) == false)) {
                        MessageBox.Show("El complemento no fue conciliado de manera forzada", "Información", MessageBoxButtons.OK, MessageBoxIcon.Information);
                        return;
                    }

                }


                xERP190010 oReason = new xERP190010();
                oReason.ShowDialog();
                if (oReason.DialogResult == DialogResult.Yes) {

                    if (string.IsNullOrWhiteSpace(oReason.descripcion)) {
                        return;
                    }


                    List<CLS_ConciliacionManualREP_Info> listConciliacionManualREPInfo = new List<CLS_ConciliacionManualREP_Info>();
                    foreach (Int32 r in rowIndex) {
                        string existeSAT = Convert.ToString(ReportegridView.GetRowCellValue(r, "ExisteSAT"));
                        string datosCorrectos = Convert.ToString(ReportegridView.GetRowCellValue(r, "DatosCorrectos"));
                        Boolean PagoconciliadoManual = Convert.ToBoolean(ReportegridView.GetRowCellValue(r, "PagoConciliadoManual"));

                        // Only rows marked correct because of a forced reconciliation qualify. A
                        // row that is correct on its own data has PagoConciliadoManual false and
                        // is skipped.
                        if (existeSAT == "EXISTE" && datosCorrectos == "SI" && PagoconciliadoManual) {
                            CLS_ConciliacionManualREP_Info item = new CLS_ConciliacionManualREP_Info {
                                Id = r,
                                UUID = Convert.ToString(ReportegridView.GetRowCellValue(r, "UUIDPagoSAT")),
                                Descripcion = oReason.descripcion,
                                NoDocumentoPago = Convert.ToString(ReportegridView.GetRowCellValue(r, "NoDocumentoPago")),
                                MensajeAnterior = Convert.ToString(ReportegridView.GetRowCellValue(r, "Mensajes")),
                                ErrorAnterior = Convert.ToString(ReportegridView.GetRowCellValue(r, "ErroresPago")),
                                Accion = "ELIMINADO"

                            };
                            listConciliacionManualREPInfo.Add(item);
                        }
                    }


                    if (listConciliacionManualREPInfo.Count > 0) {
                        CLS_ConciliacionManualREP_BAL conciliacionManualREPBAL = new CLS_ConciliacionManualREP_BAL();
                        CallBack.RunMethod(new Thread(delegate () {
                            conciliacionManualREPBAL.EliminarConciliacionManual(CallBack, listConciliacionManualREPInfo);
                        }));
                    } else {
                        // Shown whenever no selected row qualifies. It reuses the same text as the
                        // force handler.
                        MessageBox.Show("No se encontrarón complementos de pago válidos para conciliar de manera forzada", "Información", MessageBoxButtons.OK, MessageBoxIcon.Information);
                    }

                }


            } catch (Exception ec) {
                MessageBox.Show(string.Format("DeleteForceBarButtonItem_ItemClick: {0}", ec.Message));
            }
        }

        /// <summary>
        /// Opens xERP180010 modally to link payments by hand for exactly one selected row. It
        /// passes Origen "Proveedores", the row's RFC, its NoDocumentoPago and its FechaPago as
        /// text, with AutoFind set. The button is enabled in ReportegridView_FocusedRowChanged only
        /// for "NO EXISTE" rows, but selection is checked again here.
        /// </summary>
        private void btnConciliacionManual_ItemClick(object sender, ItemClickEventArgs e) {
            try {
                if (ReportegridView.SelectedRowsCount == 1) {
                    int[] rowIndex = this.ReportegridView.GetSelectedRows();

                    xERP180010 oLinkPayments = new xERP180010();
                    oLinkPayments.Origen = "Proveedores";
                    oLinkPayments.RFC = Convert.ToString(ReportegridView.GetRowCellValue(rowIndex[0], "RFC"));
                    oLinkPayments.NoDocumento = Convert.ToString(ReportegridView.GetRowCellValue(rowIndex[0], "NoDocumentoPago"));
                    oLinkPayments.FPago = Convert.ToString(ReportegridView.GetRowCellValue(rowIndex[0], "FechaPago"));
                    oLinkPayments.AutoFind = true;
                    oLinkPayments.ShowDialog();
                } else {
                    MessageBox.Show("Seleccione solo un registro", "Información", MessageBoxButtons.OK, MessageBoxIcon.Information);
                    return;
                }


            } catch (Exception ec) {
                MessageBox.Show(string.Format("btnConciliacionManual_ItemClick: {0}", ec.Message));
            }
        }

        /// <summary>
        /// Reacts to progress responses by their StepCustom name. BEGIN and the FINISHED or ERROR
        /// steps bracket the work: bEnableEvents is cleared and later restored, and the wait cursor
        /// and splash are shown and later removed. Step names not listed here are ignored.
        /// </summary>
        private void CallBack_GralCallBack(object sender, CLS_BackgroundResponse e) {
            try {

                switch (e.Response.StepCustom) {
                    case "BEGIN":
                        this.bEnableEvents = false;
                        this.Cursor = Cursors.WaitCursor;
                        LoadingSplash.Show();
                        break;
                    case "SHOWSPLASH":
                        LoadingSplash.SetCaption(e.Response.MssgGral);
                        LoadingSplash.SetDescription(e.Response.MssgDet);
                        break;
                    case "FORCE":
                        // IntValue is used as the row handle to update. StrValue becomes
                        // DatosCorrectos, and PagoConciliadoManual is set true only when StrValue
                        // is "SI". A removal result other than "SI" therefore clears the flag.
                        ReportegridView.SetRowCellValue(e.Response.IntValue, "Mensajes", e.Response.MssgGral);
                        ReportegridView.SetRowCellValue(e.Response.IntValue, "ErroresPago", e.Response.MssgDet);
                        ReportegridView.SetRowCellValue(e.Response.IntValue, "DatosCorrectos", e.Response.StrValue);
                        ReportegridView.SetRowCellValue(e.Response.IntValue, "PagoConciliadoManual", (e.Response.StrValue == "SI") ? true : false);
                        CLS_ConciliacionManualREP_Info conciliacionManual = (CLS_ConciliacionManualREP_Info)e.Response.Obj;
                        foreach (CLS_ConciliacionManualFacturasREP_Info facturas in conciliacionManual.Detalles) {
                            try {
                                // Finds the invoice rows in dsGeneral.Tables[1] that match the
                                // payment document, the payment UUID and each invoice UUID. Single
                                // quotes are doubled so a value such as AB'C becomes AB''C and
                                // does not break the filter expression. Null values become empty
                                // strings.
                                foreach (DataRow item in dsGeneral.Tables[1].Select(string.Format("NoDocumentoPago = '{0}' AND UUIDPagoSAT = '{1}' AND UUIDFactura = '{2}'", (conciliacionManual.NoDocumentoPago ?? "").Replace("'", "''"), (conciliacionManual.UUID ?? "").Replace("'", "''"), (facturas.FacturaUUID ?? "").Replace("'", "''")))) {
                                    item["Mensajes"] = facturas.Mensajes;
                                    item["Errores"] = facturas.Errores;
                                }
                            } catch (Exception ex) {
                                Console.WriteLine(ex.Message);
                            }

                        }

                        ReportegridView.RefreshData();
                        // Moving focus to row 0 first means the next assignment changes focus,
                        // unless the target is row 0. FocusedRowChanged then re-evaluates the
                        // manual reconciliation button against the updated values.
                        this.ReportegridView.FocusedRowHandle = 0;
                        this.ReportegridView.FocusedRowHandle = e.Response.IntValue;
                        break;
                    case "FINISHED":
                        this.bEnableEvents = true;
                        this.Cursor = Cursors.Default;
                        LoadingSplash.Hide();
                        // A blank general message ends the work silently. Any other text is shown
                        // to the user.
                        if (!string.IsNullOrWhiteSpace(e.Response.MssgGral)) {
                            MessageBox.Show(e.Response.MssgGral, "Información", MessageBoxButtons.OK, MessageBoxIcon.Information);
                        }
                        break;
                    // Like FINISHED, this branch restores the default cursor, so the wait cursor
                    // set at BEGIN does not stay in place after an error.
                    case "ERROR":
                        this.bEnableEvents = true;
                        this.Cursor = Cursors.Default;
                        LoadingSplash.Hide();
                        MessageBox.Show(e.Response.MssgError, "Error", MessageBoxButtons.OK, MessageBoxIcon.Information);
                        break;
                    default:

                        break;
                }

            } catch (Exception ec) {
                MessageBox.Show(string.Format("CallBack_GralCallBack: {0}", ec.Message), "Error", MessageBoxButtons.OK, MessageBoxIcon.Error);
            }

        }



        #endregion

        /// <summary>
        /// Disposes the designer's components only when called from Dispose(true), then always lets
        /// the base form release its own resources.
        /// </summary>
        protected override void Dispose(bool disposing) {
            if (disposing && components != null) {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

    }
}
