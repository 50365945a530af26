/*
 * Lets the user pick a date range, an origin ("Clientes" or "Proveedores") and whether to filter
 * by payment date or stamping date, then loads the matching payment-complement rows into the grid
 * through a background callback. LoadData raises a sequence of named steps (BEGIN, SHOWSPLASH,
 * REFRESHSOURCE, then FINISHED, or ERROR on failure), and CallBack_GralCallBack turns each step
 * into UI work: toggling bEnableEvents, driving the splash and binding the returned table. The
 * ribbon actions all work on the focused grid row or on the whole grid: show the stored XML by ID,
 * open the payment by UUID, or export to Excel. _PagosBAL, CallBack and LoadingSplash are created
 * in the Load handler, so every other handler depends on Load having run first.
 */
using System;
using System.Data;
using System.IO;
using System.Windows.Forms;
using DevExpress.XtraEditors;
using DevExpress.Utils;
using LORVAVEX.EVRERA.Controls;
using LORVAVEX.EVRERA.BackgroundTask;
using LORVAVEX.MINETRA.Satelites.Guardata.Core.EntityObjects;
using LORVAVEX.MINETRA.WinForms;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer;
using LORVAVEX.MINETRA.Satelites.Guardata.Core.BusinessLayer;
using DevExpress.XtraGrid;
using DevExpress.XtraGrid.Views.Grid;
using DevExpress.XtraPrinting;
using System.Diagnostics;
using AuditaNET.Forms;
using DevExpress.XtraBars;
using DevExpress.XtraBars.Ribbon;
using DevExpress.XtraEditors.Controls;
using AuditaNET.Classes;

namespace AuditaNET.Forms
{
  public partial class xANC660010 : eBookGeneralRibbonForm
  {
    /// <summary>
    /// These three are null until xANC660010_Load runs; a search before that would fail inside the
    /// try and only show the error box.
    /// </summary>
    CLS_ComplementosPagosSATBAL _PagosBAL;
    CLS_BackgroundCallBack CallBack;
    CTRL_LoadingSplash LoadingSplash;

    /// <summary>
    /// Reads and writes the editor directly; a value set here before the form loads is kept,
    /// because Load only fills editors whose EditValue is still null.
    /// </summary>
    public DateTime FechaInicio
    {
      set { this.FechaInicioDateEdit.DateTime = value; }
      get { return this.FechaInicioDateEdit.DateTime; }
    }
    public DateTime FechaFin
    {
      set { this.FechaFinDateEdit.DateTime = value; }
      get { return this.FechaFinDateEdit.DateTime; }
    }

    public xANC660010()
    {
      InitializeComponent();
    }

    #region Events
    /// <summary>
    /// Copies the editor values into locals before starting the work, so the background LoadData
    /// uses a snapshot rather than reading controls from another thread.
    /// </summary>
    private void SearchSimpleButton_Click(object sender, EventArgs e)
    {
      try
      {
        DateTime FechaFinal = FechaFinDateEdit.DateTime;
        DateTime FechaInicial = FechaInicioDateEdit.DateTime;
        // Index 0 is "Fecha Pago", so ByFechaPago is true; index 1 ("Fecha Timbrado") or no
        // selection (-1) gives false.
        bool ByFechaPago = this.TypeDateRadioGroup.SelectedIndex == 0 ? true : false;
        string Filter = this.OrigenComboBoxEdit.Text;

        CallBack.RunMethod(new System.Threading.Thread((() => this.LoadData(FechaInicial, FechaFinal, ByFechaPago, Filter))));
      }
      catch (Exception ex)
      {
        MessageBox.Show(String.Format("SearchSimpleButton_Click: {0}", ex.Message),
                                          "Error",
                                          MessageBoxButtons.OK,
                                          MessageBoxIcon.Error);
      }
    }
    private void xANC660010_Load(object sender, EventArgs e)
    {
      try
      {
        _PagosBAL = new CLS_ComplementosPagosSATBAL();
        // Index 1 is "Proveedores", so the default Filter text passed to GetPagos is
        // "Proveedores".
        OrigenComboBoxEdit.SelectedIndex = 1;
        if (FechaFinDateEdit.EditValue == null) { FechaFinDateEdit.DateTime = DateTime.Now; }
        if (FechaInicioDateEdit.EditValue == null) { FechaInicioDateEdit.DateTime = DateTime.Now; }

        CallBack = new CLS_BackgroundCallBack();
        // Must be attached before any search, because LoadData reports its progress only through
        // FireEvent on this object.
        CallBack.GralCallBack += new EventHandler<CLS_BackgroundResponse>(CallBack_GralCallBack);
        LoadingSplash = new CTRL_LoadingSplash(this, CTRL_LoadingSplash.eLoadingType.Start, HorzAlignment.Default);
      }
      catch (Exception ex)
      {
        MessageBox.Show(String.Format("xANC660010_Load: {0}", ex.Message),
                                          "Error",
                                          MessageBoxButtons.OK,
                                          MessageBoxIcon.Error);
      }
    }
    /// <summary>
    /// Shows the XML of the focused row in xANV100010, looking it up by the row's ID through
    /// CLS_gMaestraSAT_BAL.GetXML.
    /// </summary>
    private void VerXMLbarButtonItem_ItemClick(object sender, ItemClickEventArgs e)
    {
      bool bOwnsGuard = false;
      try
      {
        // bEnableEvents acts as a reentrancy guard; the finally block sets it back to true only
        // when this handler cleared it.
        if (bEnableEvents == true)
        {
          bEnableEvents = false;
          bOwnsGuard = true;
          this.Cursor = Cursors.WaitCursor;

          // GetFocusedDataRow gives null when no data row is focused, such as on an empty grid or
          // a group row, which leads to the exception below.
          DataRow View = (DataRow)this.PagosGridView.GetFocusedDataRow();
          if (View != null)
          {
            using (xANV100010 TheIExternalForm = new xANV100010())
            {
              //Obtener el ID del Complemento

              if (View["ID"] != null && string.IsNullOrEmpty(View["ID"].ToString().Trim()) == false)
              {
                // A non-numeric ID throws here and is reported through the catch; an ID of zero or
                // less does nothing at all.
                Int32 ID = Convert.ToInt32(View["ID"].ToString().Trim());
                if (ID > 0)
                {
                  CLS_gMaestraInfo oMaestra = new CLS_gMaestraInfo();
                  CLS_gMaestraSAT_BAL pBAL = new CLS_gMaestraSAT_BAL();
                  oMaestra.XML = pBAL.GetXML(ID);

                  // The second test catches XML made only of whitespace, since trimming it gives
                  // an empty string.
                  if (string.IsNullOrEmpty(oMaestra.XML) == true || string.Compare(oMaestra.XML.Trim(), string.Empty, true) == 0)
                  {
                    throw new Exception("El registro seleccionado no contiene el XML. Algunas ocaciones el SAT no regresa el XML verifique el UUID seleccionado en el portal de contribuyente del SAT.");
                  }
                  else
                  {
                    TheIExternalForm.gMaestraInfo = oMaestra;
                    TheIExternalForm.ShowDialog();
                  }
                }
              }
              else
              {
                MessageBox.Show("No se encontro el complemento de pago del registro que trata de visualizar.",
                  "Informacion",
                  MessageBoxButtons.OK,
                  MessageBoxIcon.Information);
              }
            }
          }
          else
          {
            throw new Exception("Solo debe seleccionar un xml para poder visualizarlo.");
          }
        }
      }
      catch (Exception ex)
      {
        MessageBox.Show(String.Format("VerXMLbarButtonItem_ItemClick: {0}", ex.Message),
                                      "Informacion",
                                      MessageBoxButtons.OK,
                                      MessageBoxIcon.Information);
      }
      finally
      {
        // The cursor is reset even when the guard was not taken, so a click during a load still
        // ends with the default cursor.
        if (bOwnsGuard) { bEnableEvents = true; }
        this.Cursor = Cursors.Default;
      }
    }
    /// <summary>
    /// Opens the focused payment by passing its UUIDSAT to the "VERPAGO" menu option; with no valid
    /// row or a null UUID, nothing happens and no message is shown.
    /// </summary>
    private void VerPDFbarButtonItem_ItemClick(object sender, ItemClickEventArgs e)
    {
      try
      {
        // DevExpress uses negative handles for group rows and other non-data rows, so the >= 0
        // test already excludes them before the IsGroupRow checks.
        if (this.PagosGridView.FocusedRowHandle >= 0 && !this.PagosGridView.IsGroupRow(this.PagosGridView.FocusedRowHandle) && this.PagosGridView.IsGroupRow(this.PagosGridView.FocusedRowHandle) == false &&
            this.PagosGridView.GetDataRow(this.PagosGridView.FocusedRowHandle)["UUIDSAT"] != DBNull.Value)
        {

          CLS_MenuOptions MenuOptions = new CLS_MenuOptions("VERPAGO");
          MenuOptions.ParameterList.Add(PagosGridView.GetDataRow(PagosGridView.FocusedRowHandle)["UUIDSAT"].ToString());
          MenuOptions.PerformOption();
        }
      }
      catch (Exception ex)
      {
        MessageBox.Show(String.Format("VerPDFbarButtonItem_ItemClick: {0}", ex.Message),
                                      "Informacion",
                                      MessageBoxButtons.OK,
                                      MessageBoxIcon.Error);
      }
    }

    /// <summary>
    /// Exports the whole grid to a file chosen by the user, guarded by bEnableEvents like the XML
    /// action.
    /// </summary>
    private void ExcelBarButtonItem_ItemClick(object sender, ItemClickEventArgs e)
    {
      bool bOwnsGuard = false;
      try
      {
        if (bEnableEvents == true)
        {
          bEnableEvents = false;
          bOwnsGuard = true;
          this.Cursor = Cursors.WaitCursor;
          using (SaveFileDialog SaveFileDialog1 = new SaveFileDialog())
          {
            // Only .xlsx is offered, so ExportToExceltoPdf normally takes its ".xlsx" branch.
            SaveFileDialog1.Filter = "Excel (2010) (.xlsx)|*.xlsx";

            // Any result other than Cancel goes ahead with the export.
            if (SaveFileDialog1.ShowDialog() != DialogResult.Cancel)
            {
              ExportToExceltoPdf(SaveFileDialog1.FileName, PagosGridView, PagosGridControl, false);
            }
          }
        }
      }
      catch (Exception ex)
      {
        MessageBox.Show(String.Format("ExportarbarButtonItem_ItemClick: {0}", ex.Message),
                                      "Informacion",
                                      MessageBoxButtons.OK,
                                      MessageBoxIcon.Information);
      }
      finally
      {
        if (bOwnsGuard) { bEnableEvents = true; }
        this.Cursor = Cursors.Default;
      }
    }
    #endregion

    #region Methods
    /// <summary>
    /// Each outcome ends with exactly one closing step: FINISHED after the table is sent, or ERROR
    /// if GetPagos or an earlier step throws; both reset bEnableEvents and hide the splash.
    /// </summary>
    private void LoadData(DateTime FechaInicial, DateTime FechaFinal, bool ByFechaPago, string Filter)
    {
      try
      {
        CallBack.FireEvent(new CLS_BackgroundResponseInfo() { StepCustom = "BEGIN" });
        CallBack.FireEvent(new CLS_BackgroundResponseInfo() { StepCustom = "SHOWSPLASH", MssgGral = "Por favor, espere un momento...", MssgDet = "Obteniendo información" });
        // The table travels to the UI only inside the REFRESHSOURCE response, not through a field.
        DataTable DataTable = _PagosBAL.GetPagos(FechaInicial, FechaFinal, ByFechaPago, Filter);
        CallBack.FireEvent(new CLS_BackgroundResponseInfo() { StepCustom = "REFRESHSOURCE", TableValue = DataTable });
        CallBack.FireEvent(new CLS_BackgroundResponseInfo() { StepCustom = "FINISHED" });
      }
      catch (Exception ex)
      {
        // On failure only ERROR is raised, which re-enables events, hides the splash and shows
        // the message in MssgError.
        CallBack.FireEvent(new CLS_BackgroundResponseInfo() { StepCustom = "ERROR", MssgError = String.Format("LoadData: {0}", ex.Message) });
      }
    }

    private void ExportToExceltoPdf(string FileName, GridView DataView, GridControl GridC, Boolean AutoSize)
    {
      // The extension is lowercased, so "Pagos.XLSX" gives ".xlsx" and still matches the switch.
      string fileExtenstion = new System.IO.FileInfo(FileName).Extension.ToLowerInvariant();

      // These options are set on the live grid view and stay in effect after the export; turning
      // off PrintFooter leaves the ID count and MONTO sum out of the file.
      DataView.OptionsPrint.PrintFooter = false;
      DataView.OptionsPrint.UsePrintStyles = false;
      DataView.OptionsPrint.PrintDetails = true;
      DataView.OptionsPrint.PrintPreview = true;
      DataView.OptionsPrint.AutoWidth = AutoSize;
      DataView.OptionsPrint.ExpandAllDetails = true;
      DataView.OptionsPrint.ExpandAllGroups = true;
      DataView.OptionsBehavior.AutoPopulateColumns = true;
      DataView.BorderStyle = DevExpress.XtraEditors.Controls.BorderStyles.Flat;
      DataView.BestFitColumns();

      // TextExportMode is set twice; the later Value setting is the one used, so cells are written
      // as values instead of display text.
      DevExpress.XtraPrinting.XlsxExportOptions opt = new XlsxExportOptions(TextExportMode.Text);
      opt.ExportMode = XlsxExportMode.SingleFile;
      opt.TextExportMode = TextExportMode.Value;

      // Any extension other than .xls, .xlsx or .pdf exports nothing, and the result then depends
      // only on the File.Exists check.
      switch (fileExtenstion)
      {
        case ".xls":
          GridC.ExportToXls(FileName);
          break;
        case ".xlsx":
          GridC.ExportToXlsx(FileName, opt);
          break;
        case ".pdf":
          GridC.ExportToPdf(FileName);
          break;
      }
      // Process.Start opens the file with the program associated with its extension.
      if (File.Exists(FileName))
      {
        try
        {
          //Try to open - the path may have been removed.
          Process.Start(FileName);
        }
        catch
        {
          MessageBox.Show("El archivo no se pudo abrir." + Environment.NewLine + Environment.NewLine + "Path: " + FileName, "Error!", MessageBoxButtons.OK, MessageBoxIcon.Error);
        }
      }
      else
      {
        MessageBox.Show("El archivo no se pudo guardar." + Environment.NewLine + Environment.NewLine + "Path: " + FileName, "Error!", MessageBoxButtons.OK, MessageBoxIcon.Error);
        return;
      }
      // This message appears only when the file was saved.
      MessageBox.Show("Exportación Terminada", "Exportación", MessageBoxButtons.OK, MessageBoxIcon.Information);
    }
    /// <summary>
    /// Dispatches on StepCustom; any string not listed below falls to the default case and is
    /// ignored.
    /// </summary>
    private void CallBack_GralCallBack(object sender, CLS_BackgroundResponse e)
    {
      try
      {
        switch (e.Response.StepCustom)
        {
          case "BEGIN":
            // Clearing bEnableEvents makes the XML and Excel handlers skip their work while a load
            // is running.
            bEnableEvents = false;
            LoadingSplash.Show();
            break;
          case "SHOWSPLASH":
            LoadingSplash.SetCaption(e.Response.MssgGral);
            LoadingSplash.SetDescription(e.Response.MssgDet);
            break;
          case "REFRESHSOURCE":
            // Replacing DataSource discards the previous result; columns are matched by their
            // FieldName, such as MONTOSAT for the summed MONTO column.
            this.PagosGridControl.DataSource = e.Response.TableValue;
            PagosGridControl.Refresh();
            PagosGridView.BestFitColumns();
            break;
          case "ERROR":
            bEnableEvents = true;
            LoadingSplash.Hide();
            MessageBox.Show(e.Response.MssgError, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error);
            break;
          case "FINISHED":
            bEnableEvents = true;
            LoadingSplash.Hide();
            break;
          default:
            break;
        }
      }
      catch (Exception ex)
      {
        MessageBox.Show(String.Format("CallBack_GralCallBack: {0}", ex.Message),
                                          "Error",
                                          MessageBoxButtons.OK,
                                          MessageBoxIcon.Error);
      }
    }
    #endregion
  }

  
}
