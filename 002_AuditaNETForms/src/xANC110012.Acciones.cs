/*
 * Ribbon button handlers for a DevExpress form whose grid rows are CLS_gMaestraInfo receipts
 * picked through TempGridCheckMarkSelection. The handlers cancel rows, check their status with the
 * SAT, unmark them, group them, open reports, hand a single row to a session, and show the XML,
 * the cancellation receipt, the print format or the attached PDF. Every handler except
 * Relations_CollectionChanged shares the bEnableEvents flag as a guard against re-entry: it
 * returns at once when the flag is false, lowers it while working, and a finally block raises it
 * again. Relations_CollectionChanged and DataSetCounter serve only the SAT check, giving unique
 * names to the tables that DataSet.ReadXml creates.
 */
using AuditaNET.Forms.Grupos;
using DevExpress.XtraBars;
using LORVAVEX.MINETRA.CoreFoundation.eBook;
using LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer;
using LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects;
using LORVAVEX.MINETRA.Satelites.Guardata.Core.BusinessLayer;
using LORVAVEX.MINETRA.Satelites.Guardata.Core.EntityObjects;
using LORVAVEX.MINETRA.WinForms;
using LORVAVEX.MINETRA.WinForms.Common;
using LORVAVEX.MINETRA.WinForms.eBook;
using LORVAVEX.EVRERA.BusinessLayer;
using LORVAVEX.EVRERA.DataAccess;
using static LORVAVEX.EVRERA.GLOBAL;
using System;
using System.Collections;
using System.Collections.Generic;
using System.ComponentModel;
using System.Data;
using System.Diagnostics;
using System.IO;
using System.Text.RegularExpressions;
using System.Threading;
using System.Windows.Forms;
using System.Xml;

namespace AuditaNET.Forms
{
  public partial class xANC110012 : eBookGeneralRibbonForm
  {
    /// <summary>
    /// Marks the selected rows as cancelled, saves each one through CancelOnSatellite, and writes a
    /// log entry for each save that succeeds. The grid is then refreshed.
    /// </summary>
    private void CancelarbarButtonItem_ItemClick(object sender, DevExpress.XtraBars.ItemClickEventArgs e)
    {
      if (!this.bEnableEvents)
        return;
      // At this point the flag is known to be true, so negating it lowers it for the duration of
      // the handler.
      this.bEnableEvents = !this.bEnableEvents;
      this.Cursor = Cursors.WaitCursor;
      try
      {
        // Nothing happens unless there is a selection, not every row is selected (IsSelectedAll is
        // false) and the user answers Yes. The condition short-circuits, so the question is asked
        // only when the first checks pass.
        if (this.TempGridCheckMarkSelection != null && this.TempGridCheckMarkSelection.SelectedCount > 0 && (!this.TempGridCheckMarkSelection.IsSelectedAll && MessageBox.Show("Confirma que desea cancelar los documentos seleccionados?", "Información", MessageBoxButtons.YesNo, MessageBoxIcon.Asterisk) == DialogResult.Yes))
        {
          for (int index = 0; index < this.TempGridCheckMarkSelection.SelectedCount; ++index)
          {
            CLS_gMaestraInfo selectedRow = this.TempGridCheckMarkSelection.GetSelectedRow(index) as CLS_gMaestraInfo;
            if (selectedRow != null)
            {
              // The row fields are set in memory before saving. If CancelOnSatellite returns
              // false, only the log entry is skipped.
              selectedRow.Cancelado = true;
              selectedRow.Informacion = "Cancelado";
              selectedRow.FechaCambioEstatus = DateTime.Now;
              if (this.CurrentSettings.m_gMaestraBAL.CancelOnSatellite(selectedRow, this.CurrentSettings.FieldsMaestra))
              {
                // The log file name is Serie followed by Folio. For example, Serie "A" and Folio
                // "123" give "A123.xml".
                if (this.CurrentSatellite == SatelliteType.AuditaNET)
                  CLS_BitacoraBAL.PushBitacora("Canceladas", string.Format("{0}{1}.xml", selectedRow.Serie, selectedRow.Folio), "", 0, "Cancelada OK", selectedRow.Origen, "");
                else
                  CLS_BitacoraBAL.PushBitacora("Canceladas", string.Format("{0}{1}.xml", selectedRow.Serie, selectedRow.Folio), "", 0, "Cancelada OK", selectedRow.Origen, "");
              }
            }
          }
          // The flag is raised only around PerformClick, so a search handler guarded by the same
          // flag is not skipped. It is lowered again until the finally block restores it.
          this.bEnableEvents = true;
          this.SearchSimpleButton.PerformClick();
          this.bEnableEvents = false;
        }
      }
      catch (Exception ex)
      {
        // An exception stops the loop part way. Rows saved before the failure stay cancelled.
        MessageBox.Show(ex.Message + Environment.NewLine + ex.StackTrace, "Infromación", MessageBoxButtons.OK, MessageBoxIcon.Asterisk);
      }
      finally
      {
        this.bEnableEvents = true;
        this.Cursor = Cursors.Default;
      }
    }

    /// <summary>
    /// Runs each time ReadXml adds a relation to the DataSet. It appends the running counter to the
    /// child table name and the relation name, so repeated element names still give distinct names.
    /// For example, with the counter at 0, child table "Item" becomes "Item0" and its relation gets
    /// a trailing "0". The counter then moves to 1.
    /// </summary>
    private void Relations_CollectionChanged(object sender, EventArgs e)
    {
      DataRelation element = (DataRelation) ((CollectionChangeEventArgs) e).Element;
      element.ChildTable.TableName = element.ChildTable.TableName + this.DataSetCounter;
      element.RelationName = element.RelationName + this.DataSetCounter;
      // The counter is reset to 0 before each document is read, so the suffixes restart for each
      // receipt.
      ++this.DataSetCounter;
    }

    /// <summary>
    /// For each selected row, this handler loads the stored XML, reads the total, and asks the SAT
    /// for the status using the RFCs, the total and the UUID. When the SAT answer differs from the
    /// row's Cancelado flag, it saves the new state. At the end it shows counts and then searches
    /// again.
    /// </summary>
    private void ValidarVsSATBarButtonItem_ItemClick(object sender, DevExpress.XtraBars.ItemClickEventArgs e)
    {
      if (!this.bEnableEvents)
        return;
      this.bEnableEvents = false;
      try
      {
        int canceladosSAT = 0;
        int canceladosSistema = 0;
        int noEncontradosSAT = 0;
        // An empty selection throws an exception, and the catch shows its message. The finally
        // block still clears the selection and runs the search.
        if (TempGridCheckMarkSelection.SelectedCount == 0)
          throw new Exception("No se ha seleccionado ningún comprobante para validar.");
        CLS_ComprobanteBAL comprobanteBal = new CLS_ComprobanteBAL();
        for (int index = 0; index < TempGridCheckMarkSelection.SelectedCount; ++index)
        {
          // The wait form opens on the first pass and stays open. Its caption counts from 1, for
          // example "Validando 1 de 3".
          if (!splashScreenManager1.IsSplashFormVisible)
            splashScreenManager1.ShowWaitForm();
          splashScreenManager1.SetWaitFormDescription(string.Format("Validando {0} de {1}", (index + 1).ToString(), TempGridCheckMarkSelection.SelectedCount.ToString()));
          // DoEvents lets the wait form repaint during this long synchronous loop.
          Application.DoEvents();
          CLS_gMaestraInfo selectedRow = this.TempGridCheckMarkSelection.GetSelectedRow(index) as CLS_gMaestraInfo;
          if (selectedRow != null)
          {
            // canceladosSistema counts rows already marked cancelled in the system before this check, whatever
            // the SAT answers.
            if (selectedRow.Cancelado)
              ++canceladosSistema;
            // The XML is fetched by ID and stored on the row. Rows with no XML are skipped without
            // a status query and without any count except canceladosSistema.
            selectedRow.XML = this.CurrentSettings.m_gMaestraBAL.GetXML(selectedRow.ID);
            if (!string.IsNullOrEmpty(selectedRow.XML))
            {
              bool vigente = true;
              XmlDocument xmlDocument = new XmlDocument();
              DataSet dataSet = new DataSet();
              xmlDocument.LoadXml(selectedRow.XML);
              XmlReader xmlReader;
              // When an addenda node is present, it is removed before the DataSet reads the XML.
              // The reader then starts at the addenda's parent node instead of the whole document.
              XmlNode node = new CLS_IoXMLBAL().GetAddendaNode(xmlDocument.InnerXml);
              if (node != null)
              {
                XmlNode xmlNode1 = node.ParentNode;
                XmlDocument ownerDocument = xmlNode1.OwnerDocument;
                xmlNode1.RemoveChild(node);
                XmlTextWriter xmlTextWriter = new XmlTextWriter(new StringWriter());
                ownerDocument.WriteTo(xmlTextWriter);
                xmlReader = new XmlNodeReader(xmlNode1);
              }
              else
                xmlReader = new XmlNodeReader(xmlDocument);
              DataSetCounter = 0;
              // The handler is attached to this new DataSet before ReadXml, so every relation
              // created while reading is renamed.
              dataSet.Relations.CollectionChanged += Relations_CollectionChanged;
              dataSet.ReadXml(xmlReader);
              // The total is read from the "total" column of the first row of the first table. If
              // that column or row is missing, an exception ends the whole loop and goes to the
              // catch.
              double total = Convert.ToDouble(dataSet.Tables[0].Rows[0]["total"].ToString());
              // A value longer than 36 characters has a trailing dash with 1 to 5 digits removed.
              // For example, a 36-character UUID followed by "-2" becomes the bare UUID. Values of
              // 36 characters or fewer are sent unchanged.
              string uuid = selectedRow.uuid.Length <= 36 ? selectedRow.uuid :  Regex.Replace(selectedRow.uuid, "-[0-9]{1,5}$", "");
              string estatusSAT = comprobanteBal.EstatusAnteSAT(selectedRow.RFCEmisor, selectedRow.RFCReceptor, total, uuid);
              // Any answer other than exactly "VIGENTE" or "CANCELADO" counts as not found and
              // leaves the row as it is.
              if (estatusSAT != "VIGENTE" && estatusSAT != "CANCELADO")
                ++noEncontradosSAT;
              if (estatusSAT == "VIGENTE" || estatusSAT == "CANCELADO")
              {
                vigente = estatusSAT == "VIGENTE";
                if (!vigente)
                  ++canceladosSAT;
                // The condition is true only when the system and the SAT disagree. For example,
                // Cancelado false with vigente false gives true != false, so the row becomes
                // cancelled. Cancelado false with vigente true gives no change.
                if (!selectedRow.Cancelado != vigente)
                {
                  selectedRow.Cancelado = !vigente;
                  selectedRow.Informacion = vigente ? "Documento Válido" : "Cancelado";
                  // Both directions of change are saved through the same CancelOnSatellite call,
                  // with Informacion set to match the new state.
                  if (this.CurrentSettings.m_gMaestraBAL.CancelOnSatellite(selectedRow, this.CurrentSettings.FieldsMaestra))
                  {
                    splashScreenManager1.SetWaitFormDescription(string.Format("Guardando Estatus de Factura {0} de {1}", (index + 1).ToString(), TempGridCheckMarkSelection.SelectedCount.ToString()));
                    Application.DoEvents();
                  }
                }
              }
            }
          }
          else
          {
            splashScreenManager1.SetWaitFormDescription(string.Format("No se encontró Factura {0} de {1}", (index + 1).ToString(), TempGridCheckMarkSelection.SelectedCount.ToString()));
            Application.DoEvents();
          }
        }
        // The wait form is closed before the summary box so that it does not stay over the dialog.
        if (splashScreenManager1.IsSplashFormVisible)
          splashScreenManager1.CloseWaitForm();
        string mensaje = string.Format("El proceso de validación ha finalizado, se encontraron: {0}", Environment.NewLine);
        mensaje = string.Format("{0}{1} comprobantes cancelados en SAT.{2}", mensaje, canceladosSAT, Environment.NewLine);
        mensaje = string.Format("{0}{1} comprobantes cancelados en el Sistema.{2}", mensaje, canceladosSistema, Environment.NewLine);
        mensaje = string.Format("{0}{1} comprobantes NO encontrados en el SAT.{2}{2}", mensaje, noEncontradosSAT, Environment.NewLine);
        mensaje = string.Format("{0}Los comprobantes han sido actualizados en base a la información del SAT, de la siguiente manera: {1}", mensaje, Environment.NewLine);
        mensaje = string.Format("{0}{1} comprobantes cancelados en SAT.{2}", mensaje, canceladosSAT, Environment.NewLine);
        mensaje = string.Format("{0}{1} comprobantes cancelados en el Sistema.{2}", mensaje, canceladosSAT, Environment.NewLine);
        MessageBox.Show(mensaje, "Información", MessageBoxButtons.OK, MessageBoxIcon.Asterisk);
      }
      catch (Exception ex)
      {
        MessageBox.Show(ex.Message, "Informacion ", MessageBoxButtons.OK, MessageBoxIcon.Asterisk);
      }
      finally
      {
        // The finally block runs on success and on error. The flag is raised before
        // SearchbarButtonItem.PerformClick, so a search guarded by the flag can run.
        this.TempGridCheckMarkSelection.ClearSelection();
        this.SetProgramMessage(string.Empty);
        this.bEnableEvents = true;
        this.Cursor = Cursors.Default;
        if (splashScreenManager1.IsSplashFormVisible)
          splashScreenManager1.CloseWaitForm();
        this.SearchbarButtonItem.PerformClick();
      }
    }

    /// <summary>
    /// Collects the IDs of the selected rows as strings and passes them in one DesmarcarPoliza
    /// call, then clears the selection.
    /// </summary>
    private void DesmarcarPolizaBarButtonItem_ItemClick(object sender, DevExpress.XtraBars.ItemClickEventArgs e)
    {
      if (!this.bEnableEvents)
        return;
      this.bEnableEvents = false;
      try
      {
        this.Cursor = Cursors.WaitCursor;
        if (this.TempGridCheckMarkSelection != null && this.TempGridCheckMarkSelection.SelectedCount > 0)
        {
          List<string> ids = new List<string>();
          for (int index = 0; index < this.TempGridCheckMarkSelection.SelectedCount; ++index)
          {
            CLS_gMaestraInfo selectedRow = this.TempGridCheckMarkSelection.GetSelectedRow(index) as CLS_gMaestraInfo;
            // Rows that are not CLS_gMaestraInfo are skipped. If every row is skipped, the list
            // passed on is empty.
            if (selectedRow != null)
              ids.Add(selectedRow.ID.ToString());
          }
          this.CurrentSettings.m_gMaestraBAL.DesmarcarPoliza(ids);
          this.TempGridCheckMarkSelection.ClearSelection();
        }
      }
      catch (Exception ex)
      {
        MessageBox.Show(string.Format("DesmarcarPolizaBarButtonItem_ItemClick: {0}", ex.Message));
      }
      finally
      {
        this.SetProgramMessage("");
        this.Cursor = Cursors.Default;
        this.bEnableEvents = true;
      }
    }

    /// <summary>
    /// Opens the xANC290010 dialog modally with this form's satellite and settings. The guard flag
    /// stays lowered until the dialog closes.
    /// </summary>
    private void VerGruposBarButtonItem_ItemClick(object sender, DevExpress.XtraBars.ItemClickEventArgs e)
    {
      if (!this.bEnableEvents)
        return;
      this.bEnableEvents = false;
      try
      {
        new xANC290010()
        {
          CurrentSatellite = this.CurrentSatellite,
          CurrentSettings = this.CurrentSettings
        }.ShowDialog();
      }
      catch (Exception ex)
      {
        MessageBox.Show(string.Format("VerGruposBarButtonItem_ItemClick: {0}", ex.Message), "Información", MessageBoxButtons.OK, MessageBoxIcon.Exclamation);
      }
      finally
      {
        this.bEnableEvents = true;
      }
    }

    /// <summary>
    /// Passes the selected rows to the xANC300010 dialog, along with the month and year chosen on
    /// this form.
    /// </summary>
    private void CrearGrupoBarButtonItem_ItemClick(object sender, DevExpress.XtraBars.ItemClickEventArgs e)
    {
      try
      {
        // Here the guard check sits inside the try block, so returning early still runs the
        // finally block.
        if (!this.bEnableEvents)
          return;
        this.bEnableEvents = false;
        this.Cursor = Cursors.WaitCursor;
        if (this.TempGridCheckMarkSelection == null)
          throw new Exception("Debe seleccionar al menos un Comprobante para hacer el Grupo.");
        if (this.TempGridCheckMarkSelection.SelectedCount <= 0)
          throw new Exception("Debe seleccionar al menos un Comprobante para hacer el Grupo.");
        List<CLS_gMaestraInfo> gMaestraInfoList = new List<CLS_gMaestraInfo>();
        // The as cast adds null for any selected row that is not CLS_gMaestraInfo. The list count
        // therefore equals the selection count.
        for (int index = 0; index < this.TempGridCheckMarkSelection.SelectedCount; ++index)
          gMaestraInfoList.Add(this.TempGridCheckMarkSelection.GetSelectedRow(index) as CLS_gMaestraInfo);
        if (gMaestraInfoList.Count > 0)
        {
          new xANC300010()
          {
            // The month is the combo box index plus one. For example, index 0 gives month 1.
            CurrentSatellite = this.CurrentSatellite,
            CurrentSettings = this.CurrentSettings,
            gMaestraList = gMaestraInfoList,
            MesProceso = this.MonthComboBoxEdit.SelectedIndex + 1,
            AnioProceso = Convert.ToInt32(this.AnioSpinEdit.EditValue)
          }.ShowDialog();
          this.TempGridCheckMarkSelection.ClearSelection();
        }
      }
      catch (Exception ex)
      {
        MessageBox.Show(ex.Message, "Informacion", MessageBoxButtons.OK, MessageBoxIcon.Asterisk);
      }
      finally
      {
        this.bEnableEvents = true;
        this.Cursor = Cursors.Default;
      }
    }

    /// <summary>
    /// Opens the xANC320010 classification report only when exactly one grouping ID is listed in
    /// ctrL_GeneralAgrupacion1. Otherwise it does nothing.
    /// </summary>
    private void ReportesBarButtonItem_ItemClick(object sender, DevExpress.XtraBars.ItemClickEventArgs e)
    {
      if (!this.bEnableEvents)
        return;
      this.bEnableEvents = false;
      try
      {
        this.Cursor = Cursors.WaitCursor;
        if (this.ctrL_GeneralAgrupacion1.AgrupacionIdList != null && this.ctrL_GeneralAgrupacion1.AgrupacionIdList.Count == 1)
        {
          int agrupacionId = this.ctrL_GeneralAgrupacion1.AgrupacionIdList[0];
          CLS_AgrupacionesInfo entityObjects = this.CurrentSettings.AgrupacionesBAL.GetEntityObjects(agrupacionId);
          // The using block disposes the dialog after it closes. The selection is cleared and
          // loadActualDate runs only after ShowDialog returns.
          using (AuditaNET.Forms.Clasificaciones.xANC320010 xanC320010 = new AuditaNET.Forms.Clasificaciones.xANC320010()
          {
            AgrupacionId = entityObjects.Id,
            GroupName = entityObjects.Nombre,
            ShowConfigurationButtons = false,
            Anio = Convert.ToInt32(this.AnioSpinEdit.EditValue),
            Mes = this.MonthComboBoxEdit.SelectedIndex + 1,
            _ProgramName = (this.CurrentSatellite == SatelliteType.AuditaNET ? "AuditaNET" : "Guardata")
          })
          {
            xanC320010.ShowDialog(this);
            this.TempGridCheckMarkSelection.ClearSelection();
            this.loadActualDate();
          }
        }
      }
      catch (Exception ex)
      {
        MessageBox.Show(ex.Message + ex.StackTrace, "Informacion", MessageBoxButtons.OK, MessageBoxIcon.Asterisk);
      }
      finally
      {
        this.SetProgramMessage("");
        this.Cursor = Cursors.Default;
        this.bEnableEvents = true;
      }
    }

    /// <summary>
    /// Sends the single selected row to the session store behind stringConexionSINF, then closes
    /// this form.
    /// </summary>
    private void SelectSINFBarButtonItem_ItemClick(object sender, DevExpress.XtraBars.ItemClickEventArgs e)
    {
      if (!this.bEnableEvents)
        return;
      this.bEnableEvents = !this.bEnableEvents;
      this.Cursor = Cursors.WaitCursor;
      try
      {
        if (this.TempGridCheckMarkSelection != null && this.TempGridCheckMarkSelection.SelectedCount > 0)
        {
          if (this.TempGridCheckMarkSelection.SelectedCount > 1)
          {
            // More than one row stops the handler here. The finally block still restores the flag
            // and the cursor.
            MessageBox.Show("Solo se puede seleccionar un XML, favor de verificar.", "", MessageBoxButtons.OK, MessageBoxIcon.Asterisk);
            return;
          }
          // The four values are keyed by the session ID. When SesionId is 0 or less, or the row is
          // null, the code falls through to a grid refresh instead of closing.
          if (this.SesionId > 0)
          {
            CLS_gMaestraInfo selectedRow = this.TempGridCheckMarkSelection.GetSelectedRow(0) as CLS_gMaestraInfo;
            if (selectedRow != null)
            {
              CLS_SESS_VARS clsSessVars = new CLS_SESS_VARS(this.SesionId.ToString());
              clsSessVars.ConnectionString = this.stringConexionSINF;
              clsSessVars.putVar("ID_FIELD", selectedRow.ID.ToString());
              clsSessVars.putVar("RFCEmisor_FIELD", selectedRow.RFCEmisor);
              clsSessVars.putVar("UUID_FIELD", selectedRow.uuid);
              clsSessVars.putVar("TOTAL_FIELD", selectedRow.Total.ToString());
              // The form closes right after the last value is written.
              this.Close();
              return;
            }
          }
          this.bEnableEvents = true;
          this.SearchSimpleButton.PerformClick();
          this.bEnableEvents = false;
        }
      }
      catch (Exception ex)
      {
        MessageBox.Show(ex.Message + Environment.NewLine + ex.StackTrace, "Infromación", MessageBoxButtons.OK, MessageBoxIcon.Asterisk);
      }
      finally
      {
        this.bEnableEvents = true;
        this.Cursor = Cursors.Default;
      }
    }

    /// <summary>
    /// Shows the XML of exactly one selected row in xANV100010. The XML is fetched by UUID, not by
    /// ID.
    /// </summary>
    private void VerXMLbarButtonItem_ItemClick(object sender, DevExpress.XtraBars.ItemClickEventArgs e)
    {
      if (!this.bEnableEvents)
        return;
      this.bEnableEvents = false;
      this.Cursor = Cursors.WaitCursor;
      try
      {
        if (this.TempGridCheckMarkSelection != null && this.TempGridCheckMarkSelection.SelectedCount == 1)
        {
          using (xANV100010 xanV100010 = new xANV100010())
          {
            CLS_gMaestraInfo selectedRow = this.TempGridCheckMarkSelection.GetSelectedRow(0) as CLS_gMaestraInfo;
            selectedRow.XML = this.CurrentSettings.m_gMaestraBAL.GetGenericXML(selectedRow.uuid);
            // XML that is null, empty or only whitespace throws the message, so the viewer never
            // opens on blank content.
            if (string.IsNullOrEmpty(selectedRow.XML) || string.Compare(selectedRow.XML.Trim(), string.Empty, true) == 0)
              throw new Exception("El registro seleccionado no contiene el XML. Algunas ocaciones el SAT no regresa el XML verifique el UUID seleccionado en el portal de contribuyente del SAT.");
            xanV100010.gMaestraInfo = selectedRow;
            xanV100010.ShowDialog();
          }
        }
        else
          throw new Exception("Solo debe seleccionar un xml para poder visualizarlo.");
      }
      catch (Exception ex)
      {
        MessageBox.Show(ex.Message + Environment.NewLine + ex.StackTrace, "Información", MessageBoxButtons.OK, MessageBoxIcon.Asterisk);
      }
      finally
      {
        this.bEnableEvents = true;
        this.Cursor = Cursors.Default;
        // The selection is cleared even when showing the XML fails.
        this.TempGridCheckMarkSelection.ClearSelection();
      }
    }

    /// <summary>
    /// Shows the cancellation receipt of one selected row in the same viewer used for the XML. The
    /// row must be cancelled and must have a non-empty AcuseCancelado.
    /// </summary>
    private void VerACBarButtonItem_ItemClick(object sender, DevExpress.XtraBars.ItemClickEventArgs e)
    {
      if (!this.bEnableEvents)
        return;
      this.bEnableEvents = false;
      this.Cursor = Cursors.WaitCursor;
      try
      {
        if (this.TempGridCheckMarkSelection != null && this.TempGridCheckMarkSelection.SelectedCount == 1)
        {
          using (xANV100010 xanV100010 = new xANV100010())
          {
            CLS_gMaestraInfo selectedRow = this.TempGridCheckMarkSelection.GetSelectedRow(0) as CLS_gMaestraInfo;
            if (!selectedRow.Cancelado)
              throw new Exception("Este comprobante no está cancelado");
            string acuseCancelado = selectedRow.AcuseCancelado;
            if (string.IsNullOrEmpty(acuseCancelado))
              throw new Exception("Este comprobante no tiene Acuse de Cancelación");
            // The receipt text replaces the row's XML property in memory, so the viewer shows the
            // receipt without any separate input.
            selectedRow.XML = acuseCancelado;
            xanV100010.gMaestraInfo = selectedRow;
            xanV100010.ShowDialog();
          }
        }
        else
          throw new Exception("Solo debe seleccionar un xml para poder visualizarlo.");
      }
      catch (Exception ex)
      {
        MessageBox.Show(ex.Message + Environment.NewLine + ex.StackTrace, "Información", MessageBoxButtons.OK, MessageBoxIcon.Asterisk);
      }
      finally
      {
        this.bEnableEvents = true;
        this.Cursor = Cursors.Default;
        this.TempGridCheckMarkSelection.ClearSelection();
      }
    }

    /// <summary>
    /// Prints the selected rows with a report chosen by the first row's Origen. Rows from "Recibos
    /// de Nómina" use ReportNamegRecibos, and all others use ReportNamegComprobante.
    /// </summary>
    private void VerPrintFormatBarButtonItem_ItemClick(object sender, DevExpress.XtraBars.ItemClickEventArgs e)
    {
      if (!this.bEnableEvents)
        return;
      this.bEnableEvents = false;
      this.Cursor = Cursors.WaitCursor;
      try
      {
        if (this.TempGridCheckMarkSelection != null && this.TempGridCheckMarkSelection.SelectedCount > 0)
        {
          CLS_gMaestraInfo selectedRow = this.TempGridCheckMarkSelection.GetSelectedRow(0) as CLS_gMaestraInfo;
          CLS_ReportBAL clsReportBal = new CLS_ReportBAL();
          this.ReportInfo = string.Equals(selectedRow.Origen.Trim(), "Recibos de Nómina".Trim()) ? clsReportBal.GetReport(this.CurrentSettings.ReportNamegRecibos) : clsReportBal.GetReport(this.CurrentSettings.ReportNamegComprobante);
          if (this.ReportInfo == null)
            throw new Exception("No se ha encontrado el reporte.");
          ArrayList arrayList = new ArrayList();
          string ids = string.Empty;
          CLS_QRCodeBAL clsQrCodeBal = new CLS_QRCodeBAL();
          // The book ID depends only on the current satellite. The same value is used when
          // inserting the QR codes and when deleting them.
          int bookId = this.CurrentSatellite == SatelliteType.AuditaNET ? 99 : 98;
          for (int index = 0; index < this.TempGridCheckMarkSelection.SelectedCount; ++index)
          {
            selectedRow = this.TempGridCheckMarkSelection.GetSelectedRow(index) as CLS_gMaestraInfo;
            // The IDs are joined with commas. For example, rows 12, 15 and 20 give "12,15,20".
            // That one string is the only element of the report parameter list.
            if (string.IsNullOrEmpty(ids))
              ids = selectedRow.ID.ToString();
            else
              ids = ids + "," + selectedRow.ID;
            CLS_gComprobanteInfo entityObject = this.CurrentSettings.ComprobanteBAL.GetEntityObject(selectedRow.ID);
            // A QR code is built only for rows whose comprobante entity is found. The row's ID is
            // still added to the list either way.
            if (entityObject != null)
              clsQrCodeBal.BuildAndInsertQRCode(bookId, selectedRow.ID, selectedRow.Total, selectedRow.TipoDeCambio, selectedRow.VersionCFDI, entityObject.SelloCFD, selectedRow.RFCEmisor, selectedRow.RFCReceptor, selectedRow.uuid, 2);
          }
          arrayList.Add(ids);
          string username = CONFIG.Username;
          string password = CONFIG.Password;
          string connection = CONFIG.SystemConnectionString;
          // The connection string is cleared only when both the username and the password are
          // empty.
          if (string.IsNullOrEmpty(username) && string.IsNullOrEmpty(password))
            connection = "";
          try
          {
            new CLS_Report()
            {
              connectionString = connection
            }.PerformReport(this.ReportInfo.Id, arrayList, 0);
          }
          finally
          {
            // The inner finally block deletes the QR codes for the same ID list even if
            // PerformReport throws. The selection is cleared only when the report succeeds.
            clsQrCodeBal.DeleteQRCode(bookId, ids);
          }
          this.TempGridCheckMarkSelection.ClearSelection();
        }
      }
      catch (Exception ex)
      {
        MessageBox.Show(ex.Message + Environment.NewLine + ex.StackTrace, "Información", MessageBoxButtons.OK, MessageBoxIcon.Asterisk);
      }
      finally
      {
        this.bEnableEvents = true;
        this.Cursor = Cursors.Default;
      }
    }

    /// <summary>
    /// Opens the attached PDF of one selected row. If the row has none, the user may pick a PDF
    /// file to attach.
    /// </summary>
    private void VerPDFBarButtonItem_ItemClick(object sender, DevExpress.XtraBars.ItemClickEventArgs e)
    {
      if (!this.bEnableEvents)
        return;
      this.bEnableEvents = false;
      this.Cursor = Cursors.WaitCursor;
      try
      {
        if (this.TempGridCheckMarkSelection == null)
          throw new Exception("Debe seleccionar al menos un comprobante");
        if (this.TempGridCheckMarkSelection.SelectedCount == 0)
          throw new Exception("Debe seleccionar al menos un comprobante");
        if (this.TempGridCheckMarkSelection.SelectedCount != 1)
          throw new Exception("Solamente se puede seleccionar un comprobante");
        CLS_gMaestraInfo selectedRow = this.TempGridCheckMarkSelection.GetSelectedRow(0) as CLS_gMaestraInfo;
        if (selectedRow == null)
          throw new Exception("El comprobante no existe");
        // When IdPDF is greater than zero, the attachment is written to a Temp folder under the
        // current directory and opened. Otherwise the user is asked whether to attach one.
        if (selectedRow.IdPDF > 0)
        {
          CLS_FileAttachInfo fileAttach = new CLS_FileAttach().GetFileAttach(selectedRow.IdPDF, true);
          if (fileAttach == null)
            throw new Exception("No se puede obtener el archivo adjunto");
          string path = Path.Combine(Environment.CurrentDirectory, "Temp");
          if (!Directory.Exists(path))
            Directory.CreateDirectory(path);
          string path2 = Path.Combine(path, fileAttach.FileName);
          CLS_FileAccess.WriteFile(path2, fileAttach.FileData);
          using (Process process = new Process())
          {
            process.StartInfo.FileName = path2;
            // Errors from WaitForExit are ignored. The code then waits 3 seconds before trying to
            // delete the temporary file.
            process.Start();
            try
            {
              process.WaitForExit();
            }
            catch
            {
            }
            Thread.Sleep(3000);
          }
          try
          {
            // A failed delete is ignored, so the file may stay in Temp.
            File.Delete(path2);
          }
          catch
          {
          }
        }
        else if (MessageBox.Show("Este documento no tiene un PDF adjunto, ¿desea agregar uno?", "Información", MessageBoxButtons.YesNo, MessageBoxIcon.Asterisk) == DialogResult.Yes)
        {
          using (OpenFileDialog openFileDialog = new OpenFileDialog())
          {
          openFileDialog.Filter = "Pdf files (*.pdf)|*.pdf";
          openFileDialog.RestoreDirectory = true;
          if (openFileDialog.ShowDialog() == DialogResult.OK)
          {
            CLS_FileAttachInfo fileAttachInfo = new CLS_FileAttachInfo();
            CLS_FileAttach clsFileAttach = new CLS_FileAttach();
            clsFileAttach.ConnectionString = CONFIG.SystemConnectionString;
            fileAttachInfo.AttachDate = DateTime.Today;
            fileAttachInfo.IdSec = selectedRow.ID;
            fileAttachInfo.ProgramSec = "GuardataPDF";
            // The stored name is Serie followed by Folio. For example, "A" and "123" give
            // "A123.pdf".
            fileAttachInfo.FileName = string.Format("{0}{1}.pdf", selectedRow.Serie, selectedRow.Folio);
            fileAttachInfo.FileData = File.ReadAllBytes(openFileDialog.FileName);
            fileAttachInfo.ContentType = "PDF";
            // Save returns the new attachment ID. It is stored on the row, and the row is saved
            // with no transaction.
            selectedRow.IdPDF = clsFileAttach.Save(fileAttachInfo);
            this.CurrentSettings.m_gMaestraBAL.Save(selectedRow, (string) null, (CLS_SqlCommandWithTransaction) null);
          }
          }
        }
      }
      catch (Exception ex)
      {
        MessageBox.Show(ex.Message + Environment.NewLine + ex.StackTrace, "Información", MessageBoxButtons.OK, MessageBoxIcon.Asterisk);
      }
      finally
      {
        // The selection is cleared whether or not the PDF was shown or attached.
        this.TempGridCheckMarkSelection.ClearSelection();
        this.bEnableEvents = true;
        this.Cursor = Cursors.Default;
      }
    }
  }
}
