/*
 * Event handlers for a ribbon form that shows vouchers with payments in a grid and acts on the
 * rows the user checks. Load sets the form up for either the Guardata or the AuditaNET satellite
 * by choosing field-name sets, business-layer objects, report names and the export file-name
 * format, and the other handlers read these fields later. The bEnableEvents flag blocks re-entry:
 * each guarded handler runs only while it is true, clears it, and restores it in finally, except
 * search, where background steps restore it. Background work reports through CallBack to
 * EventCallBackGral, which turns each step string into a UI change. Row actions read checked rows
 * through TempGridCheckMarkSelection and GetMaestraFromGrid, and printing and PDF export put a QR
 * code record in place before the report runs and delete it afterwards.
 */
using System;
using System.Collections;
using System.Collections.Generic;
using System.Data;
using System.IO;
using System.Text.RegularExpressions;
using System.Web;
using System.Windows.Forms;
using System.Xml;
using System.Xml.Serialization;
using DevExpress.XtraEditors;
using DevExpress.XtraEditors.DXErrorProvider;
using DevExpress.XtraGrid;
using DevExpress.XtraGrid.Views.Grid;
using DevExpress.XtraSplashScreen;
using DevExpress.Utils;
using DevExpress.XtraBars;
using LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer;
using LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects;
using LORVAVEX.MINETRA.Satelites.Guardata.Core.BusinessLayer;
using LORVAVEX.MINETRA.Satelites.Guardata.Core.EntityObjects;
using LORVAVEX.MINETRA.WinForms;
using LORVAVEX.MINETRA.WinForms.Common;
using LORVAVEX.MINETRA.WinForms.Common.Classes;
using LORVAVEX.MINETRA.WinForms.eBook;
using LORVAVEX.EVRERA.BackgroundTask;
using LORVAVEX.EVRERA.BusinessLayer;
using LORVAVEX.EVRERA.Controls;
using DevExpress.XtraVerticalGrid;
using DevExpress.XtraVerticalGrid.Rows;
using DevExpress.XtraVerticalGrid.Events;
using DevExpress.XtraVerticalGrid.ViewInfo;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.Complementos.Pagos;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.Complementos;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer.Complementos.Pagos;
using System.Linq;
using LORVAVEX.MINETRA.Satelites.Guardata.Core;
using CrystalDecisions.CrystalReports.Engine;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core;

namespace AuditaNET.Forms
{
    public partial class xANC260111 : eBookGeneralRibbonForm
    {       
        /// <summary>
        /// The numeric values matter: Load casts the current value to int and then to a string to
        /// key the saved grid layout, so renumbering a member would orphan layouts already saved
        /// for it.
        /// </summary>
        public enum SatelliteType
        {
            Guardata  =0,
            AuditaNET =1,
            Charty    =2
        };

        /// <summary>
        /// Sets the form up in a fixed order: hide extras, create the row selector, restore the
        /// layout, load permissions, wire the background callback, then run the branch for the
        /// current satellite. Load runs only when bEnableEvents is true. Any exception is shown
        /// with its stack trace, and finally always re-enables events and clears the status
        /// message.
        /// </summary>
        private void xANC110010_Load(object sender, EventArgs e)
        {
            if (bEnableEvents)
            {
                bEnableEvents = false;
                try
                {
                    this.m_IsCancelledVisible = false;
                    // The Zalbenobar export button is hidden on every Load, whatever the satellite
                    // or the user's permissions.
                    this.ExportarZalbenobarButtonItem.Visibility = BarItemVisibility.Never;
                    SetProgramMessage("Cargando información");

                    // The selector is created only when it is null, so a later Load call reuses
                    // the same selector instead of attaching a second one to ImportGrid1View.
                    if (TempGridCheckMarkSelection == null)
                        TempGridCheckMarkSelection = new GridCheckBoxRowSelector(ImportGrid1View);                    
                    FormNameBarStaticItem.Caption = Name;
                    loadActualDate();
                    ActDesButton();

                    CLS_xtraGridControl restoreGridLayout = new CLS_xtraGridControl();
                    // The layout is keyed by the form name and the satellite number; for AuditaNET
                    // the second key is "1", for Guardata "0".
                    restoreGridLayout.RestoreDevexpressLayout(Name, ((int)CurrentSatellite).ToString(), ImportGrid1View);                    

                    //Carga los permisos del usuario
                    OrigenlabelControl.Text = string.Empty;
                    // Permissions are loaded after OrigenlabelControl is emptied and before the
                    // satellite branch fills the business objects.
                    LoadUserPermissions();
                    
                    //Eventos usados por el hilo secundario para comunicarse con el principal
                    if (CallBack == null)
                    {
                        CallBack = new CLS_BackgroundCallBack();
                        // Background work reports back through this callback, and EventCallBackGral
                        // runs each step on the form. It is created on the first Load only;
                        // reloadData calls Load again.
                        CallBack.GralCallBack += new EventHandler<CLS_BackgroundResponse>(this.EventCallBackGral);

                        // The loading splash is created inside the same null check as the
                        // callback, so it is built once and shared by every later SHOWSPLASH,
                        // SHOWLOADING and HIDESPLASH step.
                        LoadingSplash = new CTRL_LoadingSplash(this);
                    }


                    // Guardata branch. Both branches assign the same set of fields (field names,
                    // business objects, output format and three report names), each with types and
                    // names for its own satellite.
                    if (CurrentSatellite == SatelliteType.Guardata)
                    {  
                        this.Text = "Comprobantes con Pagos";

                        FieldsComprobante  = new CLS_gComprobanteInfo.FieldNames();
                        FieldsMaestra      = new CLS_gMaestraInfo.FieldNames();
                        FieldsPago         = new CLS_Pago.FieldNames();
                        FieldsDocto        = new CLS_DoctoRelacionado.FieldNames();
                        m_gMaestraBAL      = new CLS_gMaestraBAL();
                        PagosBAL           = new CLS_ComplementosPagosBAL();

                        CLS_GeneralConfigBAL cgenbal        = new CLS_GeneralConfigBAL();
                        CLS_GeneralConfigInfo objConfig     = cgenbal.GetGeneralConfig();
                        // OutputNameFormat is later handed to GetMaestraOutputFileName when the
                        // XML and PDF downloads build file names.
                        OutputNameFormat = objConfig.ExportNameFormat;
                        ReportNameComprobante = "GetComprobantes";
                        ReportNameRecibo = "GetRecibos";
                        ReportNameGenericPayments = "Guardata_GetGenericPayments";
                        // Only the generic-payments report is looked up here. The voucher and
                        // receipt reports are looked up by name each time printing or PDF export
                        // runs.
                        ReportInfo = ReportBal.GetReport(ReportNameGenericPayments);
                    }

                    // AuditaNET branch. It uses SAT-specific field-name and business classes, a
                    // different general-configuration class whose format property is
                    // FormatOutputName, and report names ending in SAT.
                    if (CurrentSatellite == SatelliteType.AuditaNET)
                    {
                        this.Text = "Comprobantes con Pagos [SAT]";
                        FieldsComprobante  = new LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.CLS_gComprobanteSATFieldNames();
                        FieldsMaestra      = new LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.CLS_gMaestraSATFieldNames();
                        FieldsPago         = new CLS_PagoSATFieldsName();
                        FieldsDocto        = new CLS_DoctoRelacionadoSATFieldsName();
                        m_gMaestraBAL      = new CLS_gMaestraSAT_BAL();
                        PagosBAL           = new CLS_ComplementosPagosSATBAL();

                        CLS_GeneralConfig_BAL cgenbal = new CLS_GeneralConfig_BAL();
                        CLS_GeneralConfig_Info objConfig = cgenbal.GetGeneralConfigInfo();
                        OutputNameFormat = objConfig.FormatOutputName;
                        ReportNameComprobante = "GetComprobantesSAT";
                        ReportNameRecibo = "GetRecibosSAT";
                        ReportNameGenericPayments = "AuditaNET_GetGenericPayments";
                        ReportInfo = ReportBal.GetReport(ReportNameGenericPayments);

                        //Valida existencia de procedimientos almacenados
                        CLS_gMaestraBAL gBal = new CLS_gMaestraBAL();
                        // This check runs only in the AuditaNET branch. A failure lands in the
                        // catch below and is shown to the user, and the fields assigned before it
                        // keep their values.
                        gBal.ValidExistProcedures();
                    }  
                }
                catch (Exception ex)
                {
                    // The message includes the stack trace, so a failure in any setup step is
                    // reported in full without closing the form.
                    MessageBox.Show(ex.Message + Environment.NewLine + ex.StackTrace, "Información", MessageBoxButtons.OK, MessageBoxIcon.Asterisk);
                }
                finally
                {
                    bEnableEvents = true;
                    SetProgramMessage("");
                }
            }
        }

        /// <summary>
        /// bStart is cleared on the first activation, so later activations skip the block entirely.
        /// The guarded block itself does no work beyond toggling the flags.
        /// </summary>
        private void xANC110010_Activated(object sender, EventArgs e)
        {
            if (bStart)
            {
                bStart = false;
                if (bEnableEvents)
                {
                    bEnableEvents = false;
                    try
                    {
                    }
                    catch (Exception ex)
                    {
                        MessageBox.Show(ex.Message);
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
        /// Each new search starts from page 1 of 1; the background step ENABLEBUTTONNEXT can later
        /// replace CantPag with the real page count.
        /// </summary>
        private void SearchSimpleButton_Click(object sender, EventArgs e)
        {
            if (bEnableEvents)
            {
                bEnableEvents = false;
                PagActual.Text = "1";
                CantPag.Text = "1";
                // bEnableEvents is not restored here. SEACH's catch or the background steps
                // NOWAITGRID, ERROR, FINISHED or FINALLY restore it.
                SEACH();
            }
        }

        /// <summary>
        /// Turns each background step into a UI action on this form. A null Response or an
        /// unrecognised StepCustom is ignored. WAITGRID and SHOWLOADING lock the guarded handlers
        /// by clearing bEnableEvents, and NOWAITGRID, ERROR, FINISHED and FINALLY unlock them. A
        /// background task that never sends one of the unlocking steps leaves every guarded button
        /// inert.
        /// </summary>
        private void EventCallBackGral(object sender, CLS_BackgroundResponse e)
        {
            if (e.Response != null)
                switch (e.Response.StepCustom)
                {
                    case "LOADGRID":
                        // The grid is rebound to the table sent by the background task, and every
                        // group is expanded so the new rows are visible at once.
                        ImportGrid2Control1.DataSource = e.Response.TableValue;
                        ImportGrid1View.ExpandAllGroups();
                        break;
                    case "WAITGRID":
                        bEnableEvents = false;
                        break;
                    case "NOWAITGRID":
                        bEnableEvents = true;
                        break;
                    case "CLEARSELECTION":
                        // Unchecks all rows, so actions that read the checked rows start from
                        // nothing after a reload.
                        TempGridCheckMarkSelection.ClearSelection();
                        break;
                    case "PROGRAMMESSAGE":
                        SetProgramMessage(e.Response.MssgGral);
                        break;
                    case "SHOWMSSG":
                        SetProgramMessage(e.Response.MssgGral);
                        // Unlike PROGRAMMESSAGE, this step also shows a modal box, which blocks
                        // until the user closes it.
                        MessageBox.Show(e.Response.MssgGral, "Información", MessageBoxButtons.OK, MessageBoxIcon.Asterisk);
                        break;
                    case "SHOWSPLASH":
                        LoadingSplash.Show(e.Response.MssgGral, e.Response.MssgDet);
                        break;
                    case "HIDESPLASH":
                        LoadingSplash.Hide();
                        break;
                    case "SHOWLOADING":
                        bEnableEvents = false;
                        // The progress bar is reset to 0 before the generic wait text is shown, so
                        // a new run does not start from the last run's value.
                        LoadingSplash.SetProgressValue(0);
                        LoadingSplash.Show("Espere un momento", "Procesando...");
                        break;
                    case "PROGRESS":
                        // The text in StrValue is appended after "Procesando registros del" as the
                        // splash description; the code does not check its format.
                        LoadingSplash.SetDescription(string.Format("Procesando registros del {0}", e.Response.StrValue));
                        break;
                    case "ERROR":
                        bEnableEvents = true;
                        LoadingSplash.Hide();
                        // Events are re-enabled and the splash is hidden before the modal error
                        // box opens, so the form is usable again once the box is closed.
                        MessageBox.Show(e.Response.MssgGral, "Error", MessageBoxButtons.OK, MessageBoxIcon.Asterisk);
                        break;
                    case "FINISHED":
                        bEnableEvents = true;
                        LoadingSplash.SetDescription("Proceso Finalizado");
                        // The cursor is reset here because handlers such as the print and download
                        // actions set the wait cursor directly on the form.
                        this.Cursor = Cursors.Default;
                        LoadingSplash.Hide();
                        break;
                    case "FINALLY":
                        bEnableEvents = true;
                        SetProgramMessage("");
                        this.Cursor = Cursors.Default;
                        LoadingSplash.Hide();
                        break;
                    case "ENABLEBUTTONNEXT":
                        // IntValue 1 means the step also carries a new page count in StrValue for
                        // CantPag. Any other value only enables or disables the Next button.
                        if (e.Response.IntValue == 1)
                        {
                            this.simpleButtonNext.Enabled = e.Response.BoolValue;
                            this.CantPag.Text = e.Response.StrValue;
                        }
                        else
                        {
                            this.simpleButtonNext.Enabled = e.Response.BoolValue;
                        }
                        break;
                    case "ENABLEBUTTONPREV":
                        this.simpleButtonAnt.Enabled = e.Response.BoolValue;
                        break;
                }
        }        

        /// <summary>
        /// Shows the XML of the first checked row only, even when several rows are checked. The XML
        /// is fetched by the row's uuid and passed to the viewer dialog. Empty or whitespace-only
        /// XML raises an exception whose message appears in the catch. finally clears the selection
        /// whether or not the viewer opened.
        /// </summary>
        private void VerXMLbarButtonItem_ItemClick(object sender, ItemClickEventArgs e)
        {
            if (bEnableEvents)
            {
                bEnableEvents = false;
                this.Cursor = Cursors.WaitCursor;
                try
                {
                    if ((TempGridCheckMarkSelection != null) && (TempGridCheckMarkSelection.SelectedCount > 0))
                    {
                        using (xANV100010 form = new xANV100010())
                        {
                            CLS_gMaestraInfo GMaestra = GetMaestraFromGrid(TempGridCheckMarkSelection.GetSelectedRow(0));
                            GMaestra.XML = m_gMaestraBAL.GetGenericXML(GMaestra.uuid);
                            // The trimmed comparison catches whitespace-only content that
                            // IsNullOrEmpty lets through, such as an XML value made only of spaces
                            // and line breaks.
                            if (string.IsNullOrEmpty(GMaestra.XML) || string.Compare(GMaestra.XML.Trim(), string.Empty, true) == 0)
                                throw new Exception("El registro seleccionado no contiene el XML. Algunas ocaciones el SAT no regresa el XML verique el UUID seleccionado en el portal de contribuyente del SAT.");

                            form.gMaestraInfo = GMaestra;
                            form.ShowDialog();
                        }
                    }
                    else
                    {
                        MessageBox.Show("Favor de seleccionar un xml para visualizar.", "Información", MessageBoxButtons.OK, MessageBoxIcon.Asterisk);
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
                    TempGridCheckMarkSelection.ClearSelection();
                }
            }
        }


        /// <summary>
        /// Supplies values for extra tax columns. For a column whose field name is in
        /// columnasNuevas, it looks up dtFacturasImpuestos for a row with the same ID and an IMP
        /// equal to the column name, and shows the first match's IMPORTE as a decimal. For example,
        /// column "IVA" on record 15 uses the filter "ID= 15 AND IMP='IVA'". With no match, e.Value
        /// is left unset and the cell stays empty. Only reads are handled; edited values are not
        /// written back.
        /// </summary>
        private void ImportGrid1View_CustomUnboundColumnData(object sender, DevExpress.XtraGrid.Views.Base.CustomColumnDataEventArgs e)
        {
            if(columnasNuevas.Contains(e.Column.FieldName))
            {   
                if (e.IsGetData)
                {
                    // The cast assumes the grid rows are CLS_gMaestraInfo objects; the null check
                    // below skips rows that yield no object.
                    var myVar = (CLS_gMaestraInfo)e.Row;


                    if (myVar != null)
                    {
                        DataRow[] row = dtFacturasImpuestos.Select("ID= " + myVar.ID + " AND IMP='" + e.Column.FieldName.Trim() + "'");
                        if (row.Count() > 0)
                        {
                            // IMPORTE is turned into a string and then parsed, so the text must be
                            // a valid decimal under the current culture or Convert throws inside
                            // the grid's data event.
                            e.Value = Convert.ToDecimal(row[0]["IMPORTE"].ToString());
                        }
                    }

                }
            }
        }

        /// <summary>
        /// Prints all checked records with one report. The report is chosen from the first checked
        /// row's Origen: "Recibos de Nómina" uses the receipt report, and anything else uses the
        /// voucher report. The IDs are joined into one comma-separated string; for example, IDs 4,
        /// 9 and 12 become "4,9,12" and are passed as the single entry of selectView. A QR code
        /// record is created only for the first checked row and is removed after the report runs.
        /// </summary>
        private void VerPrintFormatBarButtonItem_ItemClick(object sender, ItemClickEventArgs e)
        {
            if (bEnableEvents)
            {
                bEnableEvents = false;
                this.Cursor = Cursors.WaitCursor;
                try
                {
                    if ((TempGridCheckMarkSelection != null) && (TempGridCheckMarkSelection.SelectedCount > 0))
                    {
                        var Maestra = GetMaestraFromGrid(TempGridCheckMarkSelection.GetSelectedRow(0));
                        CLS_ReportBAL bal = new CLS_ReportBAL();
                        CLS_ReportInfo reportInfo;
                        if (string.Equals(Maestra.Origen.Trim(), "Recibos de Nómina".Trim()))
                        {
                            reportInfo = bal.GetReport(ReportNameRecibo);
                        }
                        else
                        {
                            reportInfo = bal.GetReport(ReportNameComprobante);
                        }

                        // A report name that is not found stops the action here, before any QR
                        // code record is created.
                        if (reportInfo == null) { throw new Exception("No se ha encontrado el reporte."); }
                        ArrayList selectView = new ArrayList();
                        String IDList = string.Empty;
                        for (int i = 0; i < TempGridCheckMarkSelection.SelectedCount; i++)
                        {
                            Maestra = GetMaestraFromGrid(TempGridCheckMarkSelection.GetSelectedRow(i));
                            // The first ID starts the list and each later one is appended after a
                            // comma, so there is no leading or trailing separator.
                            if (string.IsNullOrEmpty(IDList))
                            {
                                IDList = Maestra.ID.ToString();
                            } else
                            {
                                IDList = string.Format("{0},{1}", IDList, Maestra.ID);
                            }
                        }
                        selectView.Add(IDList);
                        //Imprime el comprobante
                        CLS_Report reporte          = new CLS_Report();
                        CLS_QRCodeBAL cbql          = new CLS_QRCodeBAL();
                        // The loop left Maestra pointing at the last checked row, so the first row
                        // is read again to match the QR code to the record that chose the report.
                        Maestra = GetMaestraFromGrid(TempGridCheckMarkSelection.GetSelectedRow(0));
                        int idSatelite;
                        CLS_gComprobanteInfo comprobante;
                        if (CurrentSatellite == SatelliteType.AuditaNET)
                        {
                            // AuditaNET records use satellite id 99 and voucher data from the SAT
                            // business class; any other satellite uses 98 and the standard class.
                            // DeleteQRCode below must get the same id and record ID.
                            idSatelite = 99;
                            comprobante = new CLS_gComproanteSAT_BAL().GetEntityObject(Maestra.ID);
                        } else
                        {
                            idSatelite = 98;
                            comprobante = new CLS_gComprobanteBAL().GetEntityObject(Maestra.ID);
                        }
                        
                        // The QR code record is built only when the voucher entity is found,
                        // because its SelloCFD feeds the code; DeleteQRCode still runs in either
                        // case.
                        if (comprobante != null)
                            cbql.BuildAndInsertQRCode(idSatelite, Maestra.ID, Maestra.Total, Maestra.TipoDeCambio, Maestra.VersionCFDI,comprobante.SelloCFD, Maestra.RFCEmisor, Maestra.RFCReceptor, Maestra.uuid,2);
                        try
                        {
                            reporte.PerformReport(reportInfo.Id, selectView, 0);
                        }
                        finally
                        {
                            // Deleting in finally removes the temporary QR code record even when
                            // PerformReport throws.
                            cbql.DeleteQRCode(idSatelite, Maestra.ID);
                        }
                        // The selection is cleared only when printing finishes; on an error the
                        // checked rows stay checked so the user can retry.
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
        /// Saves the XML of each checked record into a folder the user picks. Only the directory of
        /// the chosen file name is used, and cancelling the dialog leaves origin empty and ends the
        /// action with no message. Each record's XML is fetched by uuid, stripped of whitespace
        /// between tags, written under a name built from OutputNameFormat, and logged. A failure on
        /// one record is stored and the loop goes on, so the others are still written. The stored
        /// message is thrown after the loop and shown in place of the success box.
        /// </summary>
        private void DownloadXMLbarButtonItem_ItemClick(object sender, ItemClickEventArgs e)
        {
            if (bEnableEvents)
            {
                bEnableEvents = false;
                this.Cursor = Cursors.WaitCursor;
                try
                {
                    string XmlBodyStorage                = "";
                    CLS_gMaestraSAT_BAL m_gMaestraSAT   = new CLS_gMaestraSAT_BAL();
                    if ((TempGridCheckMarkSelection != null) && (TempGridCheckMarkSelection.SelectedCount > 0))
                    {
                        string origin   = "";
                        SaveFileDialog sfd = new SaveFileDialog();
                        // "Save Here" is only a placeholder in the dialog; the typed name is
                        // discarded and just its folder is kept.
                        sfd.FileName    = "Save Here";
                        if (sfd.ShowDialog() == DialogResult.OK)
                        {
                            origin      = Path.GetDirectoryName(sfd.FileName);
                        }
                        if (string.IsNullOrEmpty(origin) != true)
                        {
                            for (int i = 0; i < TempGridCheckMarkSelection.SelectedCount; i++)
                            {
                                var Maestra = GetMaestraFromGrid(TempGridCheckMarkSelection.GetSelectedRow(i));
                                if (Maestra != null)
                                {
                                    try
                                    {
                                         Maestra.XML = m_gMaestraBAL.GetGenericXML(Maestra.uuid);

                                        //XML formating in order to remove whitespaces
                                        XmlDocument xmlDoc = new XmlDocument();
                                        // A null XML throws at Trim; the inner catch records it as
                                        // a record without XML instead of ending the loop.
                                        string CleanedXmlString = Maestra.XML.Trim();
                                        // Removes only whitespace runs between a closing '>' and
                                        // the next '<'. For example, ">\n  <Pago" becomes
                                        // "><Pago", while spaces inside text or attribute values
                                        // stay.
                                        CleanedXmlString = Regex.Replace(CleanedXmlString, @">\s+<", "><", RegexOptions.None);
                                       
                                        StreamWriter objWriter;
                                        // The file name comes from GetMaestraOutputFileName with
                                        // the form's output format plus ".xml". Two records that
                                        // map to the same name overwrite each other in the chosen
                                        // folder.
                                        objWriter = new StreamWriter(Path.Combine(origin, String.Format("{0}.xml", m_gMaestraBAL.GetMaestraOutputFileName(Maestra, this.OutputNameFormat))));
                                        using (objWriter)
                                            objWriter.Write(CleanedXmlString);
                                        // The log entry names the file as Serie-Folio; for Serie
                                        // "A" and Folio "12" that is "A-12.xml", which can differ
                                        // from the file name actually written.
                                        CLS_Bitacora_BAL.pushBitacoraSAT("Descargas de XML", String.Format("{0}-{1}.xml", Maestra.Serie, Maestra.Folio), "", 0, "Descarga OK", Maestra.Origen, "");
                                    }
                                    catch (Exception ex)
                                    {
                                        // Any exception for this record, whether from fetching,
                                        // naming, writing or logging, is reported as missing XML
                                        // with the original message appended.
                                        XmlBodyStorage = string.Format("La factura con UUID [{0}] no contiene XML. Algunas veces el SAT no devuelve el XML de las facturas. Favor de revisar en el portal de contribuyente del SAT. {1}", Maestra.uuid, ex.Message);
                                    }
                                }
                            }
                            // A stored failure turns the whole action into an error message, even
                            // though the other files were saved.
                            if (string.IsNullOrEmpty(XmlBodyStorage) != true)
                                throw new Exception(XmlBodyStorage);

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
        /// Saves a PDF for each checked record into a folder the user picks. A record with a stored
        /// PDF attachment (IdPDF above 0) has the stored bytes written directly. Any other record
        /// is rendered with the voucher or receipt report, chosen by Origen, and exported to PDF.
        /// For every record a QR code record is created first and deleted in finally, whichever
        /// path produced the file. A wait form shows "i de n" progress and is closed on both the
        /// success and the error paths.
        /// </summary>
        private void DownLoadPDFbarButtonItem_ItemClick(object sender, ItemClickEventArgs e)
        {
            if (bEnableEvents)
            {
                bEnableEvents = false;
                Cursor.Current = Cursors.WaitCursor;
                try
                {
                    string pdfErrorMssg = "";
                    if ((TempGridCheckMarkSelection != null) && (TempGridCheckMarkSelection.SelectedCount > 0))
                    {
                        string path = "";
                        SaveFileDialog sfd = new SaveFileDialog();
                        sfd.FileName = "Save Here";
                        if (sfd.ShowDialog() == DialogResult.OK)
                        {
                            path = Path.GetDirectoryName(sfd.FileName);
                        }
                        if (string.IsNullOrEmpty(path) != true)
                        {
                            // The wait form is shown only when it is not already open, because
                            // showing it twice is not allowed by the splash manager.
                            if (!splashScreenManager1.IsSplashFormVisible)
                            {
                                this.splashScreenManager1.ShowWaitForm();
                                this.splashScreenManager1.SetWaitFormCaption("Exportando PDF");
                                this.splashScreenManager1.SetWaitFormDescription("...");
                            }
                            CLS_gMaestraSAT_BAL bal = new CLS_gMaestraSAT_BAL();
                            CLS_ReportBAL reportBAL = new CLS_ReportBAL();
                            CLS_ReportInfo reportInfo = reportBAL.GetReport(ReportNameComprobante);
                            CLS_ReportInfo reportInfoRecibos = reportBAL.GetReport(ReportNameRecibo);
                            // Both report files are resolved under the RPT folder next to the
                            // executable from each report's Id. A report name that is not found
                            // makes .Id throw here, and the catch below reports it.
                            String reportPathRecibo = reportBAL.GetRPTFilePath(Path.Combine(Application.StartupPath, "RPT"), reportInfoRecibos.Id);
                            String reportPath = reportBAL.GetRPTFilePath(Path.Combine(Application.StartupPath, "RPT"), reportInfo.Id);
                            // Both reports are loaded once before the loop and reused for every
                            // record, with only @gMaestraIds changed each time. They are closed
                            // after the loop, even when an exception occurs inside the loop.
                            ReportDocument repPayments = CLS_Report.LoadRPT(reportPathRecibo, null);
                            ReportDocument rep = CLS_Report.LoadRPT(reportPath, null);
                            try
                            {
                            for (int i = 0; i < TempGridCheckMarkSelection.SelectedCount; i++)
                            {
                                // The progress text is 1-based; the second of five records shows
                                // "2 de 5".
                                splashScreenManager1.SetWaitFormDescription(string.Format("{0} de {1}", (i + 1), TempGridCheckMarkSelection.SelectedCount));
                                var Maestra          = GetMaestraFromGrid(TempGridCheckMarkSelection.GetSelectedRow(i));
                                // The file name is the name built from OutputNameFormat plus
                                // ".PDF", joined to the chosen folder.
                                string SaveName      = String.Format("{0}.PDF", m_gMaestraBAL.GetMaestraOutputFileName(Maestra,this.OutputNameFormat));
                                string FinalSavePath = Path.Combine(path, SaveName);
                                int idSatelite;
                                CLS_gComprobanteInfo comprobante;
                                //Guarda cadena Qr en tabla numerica de acuerdo al lugar donde se este buscando
                                CLS_QRCodeBAL cbql = new CLS_QRCodeBAL();
                                if (CurrentSatellite == SatelliteType.AuditaNET)
                                {
                                    idSatelite = 99;
                                    comprobante = new CLS_gComproanteSAT_BAL().GetEntityObject(Maestra.ID);
                                }
                                else
                                {
                                    idSatelite = 98;
                                    comprobante = new CLS_gComprobanteBAL().GetEntityObject(Maestra.ID);
                                }
                                    
                                if (comprobante != null)
                                    cbql.BuildAndInsertQRCode(idSatelite, Maestra.ID, Maestra.Total, Maestra.TipoDeCambio, Maestra.VersionCFDI,comprobante.SelloCFD, Maestra.RFCEmisor, Maestra.RFCReceptor, Maestra.uuid,2);
                                try
                                {
                                // A stored attachment wins over rendering. If the attachment is
                                // not found or has no positive Id, nothing is written for this
                                // record and no error is raised.
                                if (Maestra.IdPDF > 0)
                                {
                                    CLS_FileAttachInfo FileAttachInfo = new CLS_FileAttachInfo();
                                    CLS_FileAttach FileClass = new CLS_FileAttach();
                                    FileAttachInfo = FileClass.GetFileAttach(Maestra.IdPDF, true);
                                    if((FileAttachInfo != null )&& (FileAttachInfo.Id > 0))
                                    {
                                        LORVAVEX.EVRERA.BusinessLayer.CLS_FileAccess.WriteFile(FinalSavePath, FileAttachInfo.FileData);
                                        // This log entry joins Serie and Folio with no separator,
                                        // unlike the XML download's "Serie-Folio" form; only the
                                        // attachment path logs here.
                                        LORVAVEX.MINETRA.Satelites.Facturak.Business.CLS_BitacoraBAL.PushBitacora("Descargas de PDF", String.Format("{0}{1}.pdf", Maestra.Serie, Maestra.Folio), "", 0, "Descarga OK", Maestra.Origen, "");
                                    }
                                }
                                else
                                {
                                    ReportDocument rep2;
                                    // The same Origen test as in printing: payroll receipts use
                                    // the receipt report and all other origins use the voucher
                                    // report.
                                    if (string.Equals(Maestra.Origen.Trim(), "Recibos de Nómina".Trim()))
                                        rep2 = repPayments;
                                    else
                                        rep2 = rep;
                                    // The shared report is reused for each record, so the
                                    // parameter must be set again before each export; here it
                                    // holds one ID, for example "15".
                                    rep2.SetParameterValue("@gMaestraIds", Maestra.ID.ToString());
                                    rep2.ExportToDisk(CrystalDecisions.Shared.ExportFormatType.PortableDocFormat, FinalSavePath);
                                }
                                }
                                finally
                                {
                                // The QR code record is removed even when writing or exporting
                                // this record throws, before the exception leaves the loop.
                                cbql.DeleteQRCode(idSatelite, Maestra.ID);
                                }
                            }
                            }
                            finally
                            {
                            repPayments.Close();
                            repPayments.Dispose();
                            repPayments = null;
                            rep.Close();
                            rep.Dispose();
                            rep = null;
                            }

                            // The wait form is closed before the result box so the box is not
                            // hidden behind it; finally closes it again if an exception skipped
                            // this point.
                            if (splashScreenManager1.IsSplashFormVisible)
                            {
                                splashScreenManager1.CloseWaitForm();
                            }

                            // A non-empty pdfErrorMssg turns the action into an error message in
                            // place of the success box.
                            if (string.IsNullOrEmpty(pdfErrorMssg) != true)
                                throw new Exception(pdfErrorMssg);

                            MessageBox.Show("Archivos descargados correctamente.", "Información", MessageBoxButtons.OK, MessageBoxIcon.Asterisk);
                        }
                    }
                }
                catch (Exception ex)
                {
                    // Export errors show the message and stack trace. finally below still closes
                    // the wait form and restores the cursor.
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

        private void ExpandbarButtonItem_ItemClick(object sender, ItemClickEventArgs e)
        {
            // Expands every group in the grid; it is not guarded by bEnableEvents, so it works
            // during background work too.
            ImportGrid1View.ExpandAllGroups();
        }

        private void ColapsebarButtonItem_ItemClick(object sender, ItemClickEventArgs e)
        {
            // Collapses every group; like expand, it runs without the bEnableEvents guard.
            ImportGrid1View.CollapseAllGroups();
        }

        /// <summary>
        /// Flips the auto-filter row on or off each time the button is pressed.
        /// </summary>
        private void FilterbarButtonItem_ItemClick(object sender, ItemClickEventArgs e)
        {
            (ImportGrid1View as GridView).OptionsView.ShowAutoFilterRow = (!(ImportGrid1View as GridView).OptionsView.ShowAutoFilterRow);
        }

        private void SearchbarButtonItem_ItemClick(object sender, ItemClickEventArgs e)
        {
            // Acts as a toggle, hiding the find panel when it is shown and showing it otherwise.
            if (ImportGrid1View.IsFindPanelVisible)
                ImportGrid1View.HideFindPanel();
            else
                ImportGrid1View.ShowFindPanel();
        }

        private void ExportExcelbarButtonItem_ItemClick(object sender, ItemClickEventArgs e)
        {
            if (bEnableEvents)
            {
                bEnableEvents = false;
                try
                {
                    // Exports the whole grid control, not just the checked rows, and opens the
                    // resulting Excel file.
                    LORVAVEX.MINETRA.WinForms.Common.Classes.CLS_Excel.ExportAndOpenExcelFile(ImportGrid2Control1);
                }
                catch (Exception ex)
                {
                    MessageBox.Show(String.Format("ExportExcelbarButtonItem_ItemClick: {0}", ex.Message), "Información", MessageBoxButtons.OK, MessageBoxIcon.Exclamation);
                }
                finally
                {
                    bEnableEvents = true;
                }
            }
        }

        private void PrintPreviewbarButtonItem_ItemClick(object sender, ItemClickEventArgs e)
        {
            if (bEnableEvents)
            {
                bEnableEvents = false;
                try
                {
                    // Previews the grid view as it is now, including grouping, filters and the
                    // find panel.
                    ImportGrid1View.ShowPrintPreview();
                }
                catch (Exception ex)
                {
                    MessageBox.Show(String.Format("PrintPreviewbarButtonItem_ItemClick: {0}", ex.Message), "Información", MessageBoxButtons.OK, MessageBoxIcon.Exclamation);
                }
                finally
                {
                    bEnableEvents = true;
                }
            }
        }

        /// <summary>
        /// Opens the grouping dialog with every checked record and reloads the data after it
        /// closes, whatever the dialog returned. With no checked rows the action does nothing and
        /// shows no message.
        /// </summary>
        private void AgrupacionBarButtonItem_ItemClick(object sender, ItemClickEventArgs e)
        {
            if (bEnableEvents)
            {
                // Inside this branch the flag is true, so negating it has the same effect as
                // setting it to false.
                bEnableEvents = !bEnableEvents;
                this.Cursor = Cursors.WaitCursor;
                try
                {
                    if ((TempGridCheckMarkSelection != null) && (TempGridCheckMarkSelection.SelectedCount > 0))
                    {
                        List<CLS_gMaestraInfo> GMaestraSelected = new List<CLS_gMaestraInfo>();
                        for (int i = 0; i < TempGridCheckMarkSelection.SelectedCount; i++)
                        {
                            // Rows are collected in selection order and passed as a new list, so
                            // the dialog gets its own list rather than the selector itself.
                            GMaestraSelected.Add(GetMaestraFromGrid(TempGridCheckMarkSelection.GetSelectedRow(i)));
                        }
                        if (GMaestraSelected.Count > 0)
                        {
                            using (xANC140010 form = new xANC140010())
                            {
                                form.gMaestraInfoList = GMaestraSelected;
                                form.ShowDialog();
                            }

                            // The reload runs only after the modal dialog has closed, so changes
                            // made in it appear in the grid.
                            this.reloadData();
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
    }
}
