/*
 * Marks rows of a grouped payment-complement grid for notification, assigns template 6 to them,
 * and then builds and sends one HTML email per payment document over SMTP. The Marcar and
 * Plantilla 06 buttons only change the Notificar and Plantilla1–Plantilla6 cells of the grid rows
 * whose DoctodePago39 matches a checked row. EnvioNotificaciones then calls CargarTablaProveedores
 * to fill the shared table dt, one row per group. Each row carries a body built by
 * CreacionPlantillaProveedores, the recipients and a level. Each dt row is sent, recorded in the
 * outbox and reported through InsertarCorreosErroresyExistosos, and the dt_Errores table is then
 * shown in a dialog. CrearTablaTempProveedores must define dt's columns first, because
 * CargarTablaProveedores writes them by position.
 */
using System;
using System.Collections;
using System.Collections.Generic;
using System.Data;
using System.Drawing;
using System.Linq;
using System.Net.Mail;
using System.Text;
using System.Windows.Forms;
using DevExpress.XtraBars;
using LORVAVEX.MINETRA.CoreFoundation.Estuder.BusinessLayer;
using LORVAVEX.MINETRA.CoreFoundation.Estuder.EntityObjects;
using LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer;
using LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.InternalBooks;
using LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.InternalBooks;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer.Paper;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.Paper;
using LORVAVEX.MINETRA.WinForms;
using LORVAVEX.MINETRA.WinForms.Common;
using LORVAVEX.EVRERA.BusinessLayer;
using DevExpress.XtraGrid;
using DevExpress.XtraGrid.FilterEditor;
using DevExpress.XtraGrid.Views.Grid;

namespace AuditaNET.Forms.Paper
{
    public partial class xANP100017 : eBookGeneralRibbonForm
    {
        #region Marcar

        /// <summary>
        /// Sets Notificar to true on every grid data row that shares a DoctodePago39 with any
        /// checked row and has StatusP "V" or "R". Rows with any other status keep their current
        /// Notificar value rather than being cleared.
        /// </summary>
        private void MarcarbarButtonItem_ItemClick_1(object sender, ItemClickEventArgs e)
        {
            // Commits any value still open in the grid's in-place editor, so the cell reads below
            // see it.
            ReporteComparativogridView.PostEditor();
            var DoctoPago39 = ReporteComparativogridView.Columns["DoctodePago39"];
            var Tomarrow = ReporteComparativogridView.Columns["Notificar"];
            var CurrentRowHandle = ReporteComparativogridView.FocusedRowHandle;
            var TempDoctoPago39 = string.Empty;
            var plantilla = string.Empty;

            bool valor = true;

            // With no check-mark selection object, or nothing checked, the user only gets a
            // message and no cell changes.
            if (TempGridCheckMarkSelection == null || TempGridCheckMarkSelection.SelectedCount <= 0)
                MessageBox.Show("No se ha seleccionado ningun complemento", "Marcar", MessageBoxButtons.OK);
            else
            {
                // Each checked row triggers a full scan of the grid's data rows, so 3 checked rows
                // over 200 data rows make 600 comparisons. Several grid rows can match one
                // document.
                for (int i = 0; i < TempGridCheckMarkSelection.SelectedCount; i++)
                {
                    var x = TempGridCheckMarkSelection.GetSelectedRow(i);
                    var DataRow = ((DataRowView)x).Row;

                    TempDoctoPago39 = DataRow["DoctodePago39"].ToString();
                    for (int j = 0; j < ReporteComparativogridView.DataRowCount; j++)
                    {
                        if (ReporteComparativogridView.IsDataRow(j))
                            if (ReporteComparativogridView.GetRowCellValue(j, "DoctodePago39").ToString() == TempDoctoPago39)
                            {
                                // StatusP "V" and "R" get the same treatment. The two checks are
                                // separate, but at most one of them can match a given row.
                                if (ReporteComparativogridView.GetRowCellValue(j, "StatusP").ToString() == "V")
                                {
                                    ReporteComparativogridView.SetRowCellValue(j, Tomarrow, valor);
                                }
                                if (ReporteComparativogridView.GetRowCellValue(j, "StatusP").ToString() == "R")
                                {
                                    ReporteComparativogridView.SetRowCellValue(j, Tomarrow, valor);
                                }
                            }
                    }
                }

                // Unchecks everything afterwards, so Plantilla 06 needs a fresh selection after
                // Marcar.
                TempGridCheckMarkSelection.ClearSelection();
            }
        }

        /// <summary>
        /// Assigns template 6 to the V/R rows of each checked document and clears
        /// Plantilla1–Plantilla5 on them, so at most one template flag is set. Rows of that
        /// document with any other status get all six flags cleared. Rows whose Vencimiento is
        /// below 10 need the user's confirmation first.
        /// </summary>
        private void Plantilla06barButtonItem_ItemClick_1(object sender, ItemClickEventArgs e)
        {
            var DoctoPago39 = ReporteComparativogridView.Columns["DoctodePago39"];
            var plantilla6 = ReporteComparativogridView.Columns["Plantilla6"];
            var CurrentRowHandle = ReporteComparativogridView.FocusedRowHandle;
            var TempDoctoPago39 = string.Empty;

            bool valor = true;

            var taskDialogResult = DialogResult.None;
            // Makes sure the Yes/No question is asked at most once per click. The first answer
            // then applies to every later short-due row, across all checked documents.
            bool showMessage=false;

            if (TempGridCheckMarkSelection == null || TempGridCheckMarkSelection.SelectedCount <= 0)
                MessageBox.Show("No se ha seleccionado ningun complemento", "Plantilla 06", MessageBoxButtons.OK);
            else
            {
                for (int i = 0; i < TempGridCheckMarkSelection.SelectedCount; i++)
                {
                    var x = TempGridCheckMarkSelection.GetSelectedRow(i);
                    var DataRow = ((DataRowView)x).Row;

                    TempDoctoPago39 = DataRow["DoctodePago39"].ToString();
                    for (int j = 0; j < ReporteComparativogridView.DataRowCount; j++)
                    {
                        var currentIndex = j;
                        if (ReporteComparativogridView.IsDataRow(currentIndex))
                            if (ReporteComparativogridView.GetRowCellValue(currentIndex, "DoctodePago39").ToString() == TempDoctoPago39)
                            {
                                // Only "V" and "R" rows can receive template 6. Every other status
                                // falls through to the branch that clears all six template cells.
                                if (ReporteComparativogridView.GetRowCellValue(currentIndex, "StatusP").ToString()=="V"|| ReporteComparativogridView.GetRowCellValue(currentIndex, "StatusP").ToString() == "R")
                                {
                                    // The cell is unboxed with (int), so it must hold an int; a
                                    // null or any other type throws here. For example, Vencimiento
                                    // 12 sets Plantilla6 directly, while 7 leads to the question
                                    // below.
                                    if ((int)ReporteComparativogridView.GetRowCellValue(currentIndex, "Vencimiento")>= 10) {
                                        ReporteComparativogridView.SetRowCellValue(currentIndex, plantilla6, valor);
                                        ReporteComparativogridView.SetRowCellValue(currentIndex, "Plantilla1", false);
                                        ReporteComparativogridView.SetRowCellValue(currentIndex, "Plantilla2", false);
                                        ReporteComparativogridView.SetRowCellValue(currentIndex, "Plantilla3", false);
                                        ReporteComparativogridView.SetRowCellValue(currentIndex, "Plantilla4", false);
                                        ReporteComparativogridView.SetRowCellValue(currentIndex, "Plantilla5", false);
                                    }
                                    else if(valor) {
                                        // Asked only for the first short-due row of this click;
                                        // later rows reuse taskDialogResult.
                                        if (!showMessage) {
                                            taskDialogResult = MessageBox.Show("Los rangos de la plantilla seleccionada no coinciden,"+Environment.NewLine+"la Fecha Vencimiento debe ser >= 10 dias,Desea Usarlo?",
                                              "Error de seleccion", MessageBoxButtons.YesNo);                                            
                                        }
                                        // Yes treats the row as if it met the 10-day range.
                                        if (taskDialogResult == DialogResult.Yes) {
                                            ReporteComparativogridView.SetRowCellValue(currentIndex, plantilla6, valor);
                                            ReporteComparativogridView.SetRowCellValue(currentIndex, "Plantilla1", false);
                                            ReporteComparativogridView.SetRowCellValue(currentIndex, "Plantilla2", false);
                                            ReporteComparativogridView.SetRowCellValue(currentIndex, "Plantilla3", false);
                                            ReporteComparativogridView.SetRowCellValue(currentIndex, "Plantilla4", false);
                                            ReporteComparativogridView.SetRowCellValue(currentIndex, "Plantilla5", false);
                                            showMessage = true;
                                        }else {
                                            ReporteComparativogridView.SetRowCellValue(currentIndex, plantilla6, false);
                                            showMessage = true;
                                        }                               
                                        
                                    }else {
                                        ReporteComparativogridView.SetRowCellValue(currentIndex, plantilla6, valor);
                                        ReporteComparativogridView.SetRowCellValue(currentIndex, "Plantilla1", false);
                                        ReporteComparativogridView.SetRowCellValue(currentIndex, "Plantilla2", false);
                                        ReporteComparativogridView.SetRowCellValue(currentIndex, "Plantilla3", false);
                                        ReporteComparativogridView.SetRowCellValue(currentIndex, "Plantilla4", false);
                                        ReporteComparativogridView.SetRowCellValue(currentIndex, "Plantilla5", false);
                                    }                                    
                                    
                                }
                                else {
                                    // A row that is neither "V" nor "R" ends up with no template
                                    // selected.
                                    ReporteComparativogridView.SetRowCellValue(currentIndex, "Plantilla6", false);
                                    ReporteComparativogridView.SetRowCellValue(currentIndex, "Plantilla1", false);
                                    ReporteComparativogridView.SetRowCellValue(currentIndex, "Plantilla2", false);
                                    ReporteComparativogridView.SetRowCellValue(currentIndex, "Plantilla3", false);
                                    ReporteComparativogridView.SetRowCellValue(currentIndex, "Plantilla4", false);
                                    ReporteComparativogridView.SetRowCellValue(currentIndex, "Plantilla5", false);
                                }
                            }
                    }
                }
            }
        }

        #endregion

        #region Envio de Notificaciones

        /// <summary>
        /// Sends one notification per payment document collected from the grid. For each document
        /// it picks a template and fills its placeholders, then chooses recipients from the
        /// supplier address and the level mailing list. It sends over SMTP, writes an outbox record
        /// and passes the outcome to InsertarCorreosErroresyExistosos, then shows dt_Errores in the
        /// xANP100021 dialog. Any exception stops the loop, is shown to the user, and both tables
        /// are cleared.
        /// </summary>
        public void EnvioNotificaciones()
        {
            try
            {
                 string cuerpo = string.Empty;
                bool NivelClienteProveedores=false;

                ReporteComparativogridView.PostEditor();
                // An empty grid returns silently, before any wait form or table work.
                if (ReporteComparativogridView.RowCount == 0)
                    return;
                var outbox = new CLS_OutBoxPaper_Info();
                var OutboxBal = new CLS_OutBoxPaper_BAL();
                var client = new CLS_ClientConfiguration();

                // SMTP settings are read once and reused for every message in this run.
                var Config = client.GetConfig();

                var emailTemplateBal = new CLS_EmailTemplate();
                var emailTemplateInfo = new CLS_EmailTemplateInfo();

                // The wait form is only opened when not already visible. Every exit path below
                // closes it and resets the cursor.
                if (!splashScreenManager1.IsSplashFormVisible)
                {
                    Cursor = Cursors.WaitCursor;
                    splashScreenManager1.ShowWaitForm();
                    splashScreenManager1.SetWaitFormCaption("Por favor espere...");
                    splashScreenManager1.SetWaitFormDescription("Procesando mensajes a Enviar...");
                    Application.DoEvents();
                }

                // Fills dt with one row per grid group; only groups with a marked child and a
                // non-empty body are added.
                CargarTablaProveedores(ReporteComparativogridView);

                // No collected rows means nothing was marked, or nothing produced a body. The wait
                // form is closed before the message, so the message is not hidden behind it.
                if (dt.Rows.Count <= 0)
                {
                    if (splashScreenManager1.IsSplashFormVisible)
                    {
                        splashScreenManager1.CloseWaitForm();
                        Cursor = Cursors.Default;
                    }
                    MessageBox.Show("No hay Registros Seleccionados para Envio", "Envio", MessageBoxButtons.OK);
                    return;
                }

                foreach (DataRow dr in dt.Rows)
                {
                    // The template is looked up by the name stored in the Plantilla column, for
                    // example "Plantilla 3".
                    emailTemplateInfo = emailTemplateBal.GetEmailTemplate(dr["Plantilla"].ToString());
                    cuerpo = emailTemplateInfo.Body;

                    var To = new List<string>();
                    var Cc = new List<string>();
                    var cartaLetra = string.Empty;
                    var monedaSAP = dr["MonedaSAP"].ToString();

                    // To starts with the Correo column. This holds the ListaCorreos value for
                    // templates 1 and 2, or the ListaCorresosCC result for 3 to 6, and can contain
                    // several addresses joined by ';'.
                    To.Add(dr["Correo"].ToString());
                    if (dr["Tipo"].ToString() == "P")
                    {
                        // The amount is written out in words. For any currency other than MXN,
                        // "PESOS" becomes "DOLARES" and "M.N." is removed.
                        cartaLetra = Functions.NumeroALetra(Convert.ToDouble(dr["MontoPagoFactura"]));
                        cartaLetra = monedaSAP != "MXN" ? cartaLetra.Replace("PESOS", "DOLARES").Replace("M.N.", "") : cartaLetra;
                        // Fills the template placeholders with the HTML table, the amount, the
                        // payment date, the amount in words and the complement errors.
                        cuerpo = cuerpo.Replace("@tabla", dr["Body"].ToString());
                        cuerpo = cuerpo.Replace("@monto", dr["MontoPagoFactura"].ToString());
                        cuerpo = cuerpo.Replace("@FechaPago", dr["FechaPago"].ToString());
                        cuerpo = cuerpo.Replace("@letra", cartaLetra);
                        cuerpo = cuerpo.Replace("@Errores", dr["Errores"].ToString());
                        emailTemplateInfo.Body = cuerpo;
                    }
                    else
                    {
                        // Non-"P" rows send the stored body unchanged with the template's subject.
                        // CargarTablaProveedores only ever writes "P".
                        emailTemplateInfo.Body = dr["Body"].ToString();
                    }

                    var config = Config;

                    // TempCorreo is the whole list string, not a single address; it is split on
                    // ';' further down.
                    var TempCorreo = To[0];

                    splashScreenManager1.SetWaitFormDescription("Enviando Docto de Pago39 " + dr["DoctodePago39"].ToString());

                    // Templates 1 and 2 need the supplier's own address. Without it the row is
                    // reported as not sent (first argument false) and skipped.
                    if (string.IsNullOrEmpty(dr["CorreoProveedor"].ToString()))
                    {
                        if (dr["Plantilla"].ToString()== "Plantilla 1"|| dr["Plantilla"].ToString()== "Plantilla 2")
                        {
                            InsertarCorreosErroresyExistosos(false, dr["DoctodePago39"].ToString(), dr["RFC"].ToString(),
                                                              dr["Proveedor"].ToString(), dr["Nivel"].ToString(), "El Proveedor no posee Email.",
                                                              "Capturar Correo del Proveedor", "NA", "Correo no Enviado");
                            continue;
                        }
                    }

                    // With neither a supplier address nor a list address there is nobody to send
                    // to, so the row is reported and skipped.
                    if (string.IsNullOrEmpty(dr["CorreoProveedor"].ToString()) && string.IsNullOrEmpty(TempCorreo))
                    {
                        InsertarCorreosErroresyExistosos(false, dr["DoctodePago39"].ToString(), dr["RFC"].ToString(),
                                                          dr["Proveedor"].ToString(), dr["Nivel"].ToString(), "El Proveedor, Compradores y Genente de Compras no posee Email.",
                                                          "Capturar los correo correspondientes", "NA", "Correo no Enviado");
                        continue;
                    }

                    // Templates 3 to 5 without a supplier address still go to the list.
                    // NivelClienteProveedores records this so the sending branch reports partial
                    // delivery (first argument null).
                    if (string.IsNullOrEmpty(dr["CorreoProveedor"].ToString()))
                    {
                        if (dr["Plantilla"].ToString() == "Plantilla 3" || dr["Plantilla"].ToString() == "Plantilla 4" || dr["Plantilla"].ToString() == "Plantilla 5")
                        {
                            InsertarCorreosErroresyExistosos(null, dr["DoctodePago39"].ToString(), dr["RFC"].ToString(),
                                                              dr["Proveedor"].ToString(), dr["Nivel"].ToString(), "El Proveedor no posee Email, correo enviado solo al correo nivel 1.",
                                                              "Capturar Correo del Proveedor", TempCorreo, "Correo no enviado a todas las direcciones");
                            NivelClienteProveedores = true;
                        }
                    }

                    // Same as above for template 6, whose list covers levels 1 and 2.
                    if (string.IsNullOrEmpty(dr["CorreoProveedor"].ToString()) && dr["Plantilla"].ToString() == "Plantilla 6")
                    {
                            InsertarCorreosErroresyExistosos(null, dr["DoctodePago39"].ToString(), dr["RFC"].ToString(),
                                                              dr["Proveedor"].ToString(), dr["Nivel"].ToString(), "El Proveedor no posee Email, correo enviado solo al correo nivel 1 y nivel 2.",
                                                              "Capturar Correo del Proveedor", TempCorreo, "Correo no enviado a todas las direcciones");
                            NivelClienteProveedores = true;
                    }

                    // Only a supplier address is present: the list entry is replaced by it and the
                    // mail goes with no CC.
                    if (!string.IsNullOrEmpty(dr["CorreoProveedor"].ToString()) && string.IsNullOrEmpty(TempCorreo))
                    {
                        To.RemoveAt(0);
                        To.Add(dr["CorreoProveedor"].ToString());             

                        //Enviar correo
                        LORVAVEX.EVRERA.BusinessLayer.CLS_Email.SendEmailMessage(
                                    config.SmtpServer,
                                    config.SmtpPort,
                                    config.SmtpLogin,
                                    config.SmtpPass,
                                    config.SmtpLogin,
                                    emailTemplateInfo.Subject,
                                    To,
                                    emailTemplateInfo.Subject,
                                    emailTemplateInfo.Body,
                                    false,
                                    true
                                    ,null
                                    ,config.SmtpSSL
                                    );

                        // The first argument true with "Correo Enviado" marks success.
                        // ActualizarEnvio is then called with the payment document.
                        InsertarCorreosErroresyExistosos(true, dr["DoctodePago39"].ToString(), dr["RFC"].ToString(),
                                                          dr["Proveedor"].ToString(), dr["Nivel"].ToString(), "",
                                                          "", dr["CorreoProveedor"].ToString(), "Correo Enviado");
                        ActualizarEnvio(dr["DoctodePago39"].ToString());

                        // One outbox object is reused for every row; its fields are overwritten
                        // before each Insert.
                        outbox.Remitente = config.SmtpLogin.ToString();
                        outbox.Destinatario = To[0].ToString();
                        outbox.DestinatarioCC =string.Empty;
                        outbox.Asunto = emailTemplateInfo.Subject;
                        outbox.ContenidoMensaje = emailTemplateInfo.Body;
                        outbox.FechaEnvio = DateTime.Now;
                        outbox.EstatusEnvio = true;
                        outbox.RFCProveedorPaper = dr["RFC"].ToString();
                        outbox.ProveedorPaper = dr["Proveedor"].ToString();
                        outbox.DoctoPago39 = dr["DoctodePago39"].ToString();
                        OutboxBal.Insert(outbox);
                    }
                    else
                    {
                        // A list address is present: the list is split on ';'. The last entry
                        // becomes the To address and all earlier entries become CC.
                        string[] delimiters = new string[]
                        {
                            ";"
                        };
                        var DestinatarioCC = string.Empty;
                                                
                        // For example, "a@x;b@x;c@x" gives To c@x and CC a@x and b@x, and
                        // DestinatarioCC becomes "a@x;b@x;". A single address gives an empty CC.
                        var mails = TempCorreo.Split(delimiters, StringSplitOptions.None);

                        To.RemoveAt(0);
                        To.Add(mails[mails.Length - 1]);

                        for (var i = 0; i < mails.Length - 1; i++)
                        {
                            Cc.Add(mails[i]);
                            DestinatarioCC += mails[i].ToString() + ";";
                        }


                        //Enviar correo
                        LORVAVEX.EVRERA.BusinessLayer.CLS_Email.SendEmailMessage(
                                     config.SmtpServer,
                                     config.SmtpPort,
                                     config.SmtpLogin,
                                     config.SmtpPass,
                                     config.SmtpLogin,
                                     emailTemplateInfo.Subject,
                                     To,
                                     emailTemplateInfo.Subject,
                                     emailTemplateInfo.Body,
                                     false,
                                     true,
                                     null,
                                     config.SmtpSSL
                                     ,Cc
                                     );


                        outbox.Remitente = config.SmtpLogin.ToString();
                        outbox.Destinatario = To[0].ToString();
                        outbox.DestinatarioCC = DestinatarioCC;
                        outbox.Asunto = emailTemplateInfo.Subject;
                        outbox.ContenidoMensaje = emailTemplateInfo.Body;
                        outbox.FechaEnvio = DateTime.Now;
                        outbox.EstatusEnvio = true;
                        outbox.RFCProveedorPaper = dr["RFC"].ToString();
                        outbox.ProveedorPaper = dr["Proveedor"].ToString();
                        outbox.DoctoPago39 = dr["DoctodePago39"].ToString();
                        OutboxBal.Insert(outbox);

                        // When a partial send was flagged above, the outcome is reported again
                        // with the message for its template; otherwise it is reported as sent. The
                        // flag is reset in both cases so it cannot carry over to the next row.
                        if (NivelClienteProveedores) {
                            var Errores = string.Empty;
                            var ErrorsTemplates = string.Empty;
                            if (dr["Plantilla"].ToString() == "Plantilla 3" || dr["Plantilla"].ToString() == "Plantilla 4" || dr["Plantilla"].ToString() == "Plantilla 5")
                            {
                                Errores = "El Proveedor no posee Email, correo enviado solo al correo nivel 1.";
                                ErrorsTemplates = "Capturar Correo del Proveedor";
                            }
                            if (dr["Plantilla"].ToString() == "Plantilla 6")
                            {
                                Errores = "El Proveedor no posee Email, correo enviado solo al correo nivel 1 y nivel 2.";
                                ErrorsTemplates = "Capturar Correo del Proveedor";
                            }
                            InsertarCorreosErroresyExistosos(null, dr["DoctodePago39"].ToString(), dr["RFC"].ToString(),
                                                               dr["Proveedor"].ToString(), dr["Nivel"].ToString(), Errores,
                                                              ErrorsTemplates, TempCorreo, "Correo no enviado a todas las direcciones");
                            NivelClienteProveedores = false;
                        }
                        else {
                            InsertarCorreosErroresyExistosos(true, dr["DoctodePago39"].ToString(), dr["RFC"].ToString(),
                                                           dr["Proveedor"].ToString(), dr["Nivel"].ToString(), "",
                                                           "", TempCorreo, "Correo Enviado");
                            NivelClienteProveedores = false;
                        }                      
                        
                    }                    
                }

                if (splashScreenManager1.IsSplashFormVisible)
                {
                    splashScreenManager1.CloseWaitForm();
                    Cursor = Cursors.Default;
                }

                // dt is emptied before the dialog opens. The dialog's grid is bound to dt_Errores,
                // and both tables are cleared after it closes so the next run starts empty.
                dt.Clear();
                var frmGridMdiForm = new xANP100021();
                frmGridMdiForm.ErroresgridControl.DataSource = dt_Errores;

                // Modal: the method does not return until the user closes the results dialog.
                frmGridMdiForm.ShowDialog();
                dt.Clear();
                dt_Errores.Clear();
            }
            catch (Exception exception)
            {
                // Messages sent before the failing row are not undone. Clearing both tables here
                // drops the rows collected so far.
                if (splashScreenManager1.IsSplashFormVisible)
                {
                    splashScreenManager1.CloseWaitForm();
                    Cursor = Cursors.Default;
                }
                MessageBox.Show(exception.ToString(), "Envio de Notificaciones", MessageBoxButtons.OK);
                dt.Clear();
                dt_Errores.Clear();
            }
        }

        /// <summary>
        /// Builds the HTML table for one grid group: a header row, then one row per child whose
        /// Notificar cell is "True" and whose StatusP qualifies. It returns an empty string when no
        /// child qualifies, and CargarTablaProveedores treats that as nothing to send.
        /// </summary>
        public string CreacionPlantillaProveedores(string DoctoPago39, int childCount, int currentRowHandle)
        {

            var gridView = ReporteComparativogridView;

            var row = string.Empty;

            string TempStatus = string.Empty;
            string TempNotificar = string.Empty;
            bool encabezados = true;
            int nElementos = 0;

            var plantilla = new StringBuilder();


            // al never holds more than one row: each child is added, handled in the inner loop,
            // and removed again.
            ArrayList al = new ArrayList();
            for (int i = 0; i <= childCount - 1; i++)
            {
                int ChildRowHandle = gridView.GetChildRowHandle(currentRowHandle, i);
                al.Add(gridView.GetRow(ChildRowHandle));


                // With one element, j=0 handles it and RemoveAt(0) brings the count to 0, so the
                // loop ends; each child is visited exactly once.
                for (int j = 0; j < al.Count; j++)
                {
                    
                    DataRow dr = (al[j] as DataRowView).Row;
                    TempStatus = dr["StatusP"].ToString();
                    TempNotificar = dr["Notificar"].ToString();
                    // Because && binds tighter than ||, the DoctoPago39 match only applies to "R"
                    // rows. A "V" row with Notificar "True" is included whatever its document
                    // number.
                    if (dr["DoctodePago39"].ToString() == DoctoPago39 && TempStatus == "R" && TempNotificar== "True" ||
                        TempStatus == "V" && TempNotificar == "True") {
                        // The header row is written once, before the first qualifying child.
                        if (encabezados) {
                            plantilla.AppendFormat("<CENTER><TABLE BORDER='0' WIDTH=1568><tr bgcolor='#6699FF'>{0}", Environment.NewLine);
							plantilla.AppendFormat("<TD WIDTH=91>No. Planta</TD>{0}", Environment.NewLine);	                            
                            plantilla.AppendFormat("<TD WIDTH=148>No. Proveedor</TD>{0}", Environment.NewLine);
                            plantilla.AppendFormat("<TD WIDTH=125>No. Factura</TD>{0}", Environment.NewLine);	
							plantilla.AppendFormat("<TD WIDTH=115>Fecha Factura</TD>{0}", Environment.NewLine);	
							plantilla.AppendFormat("<TD WIDTH=67>Moneda</TD>{0}", Environment.NewLine);	                            
                            plantilla.AppendFormat("<TD WIDTH=132>Importe Factura</TD>{0}", Environment.NewLine);
                            plantilla.AppendFormat("<TD WIDTH=162>Documento Pago</TD>{0}", Environment.NewLine);
                            plantilla.AppendFormat("<TD WIDTH=120>Fecha de Pago</TD>{0}", Environment.NewLine);
                            plantilla.AppendFormat("<TD WIDTH=109>Monto Pagado</TD>{0}", Environment.NewLine);
                            plantilla.AppendFormat("<TD WIDTH=457>UUIDFactura</TD>{0}", Environment.NewLine);
                            plantilla.AppendFormat("</tr>{0}", Environment.NewLine);
                            encabezados = false;
						}
                        // Dates are parsed from their string form. An empty or DBNull value gives
                        // an empty string, which makes Convert.ToDateTime throw a FormatException.
                        var TempFechaRegistro = Convert.ToDateTime(dr["FechaRegistro"].ToString());
                        var TempFechaPago39 = Convert.ToDateTime(dr["FechaPago"].ToString());
                        plantilla.AppendFormat("<TR>{0}", Environment.NewLine);
                        plantilla.AppendFormat("<TD>{0}</TD>", dr["CCPlanta"].ToString());                        
                        plantilla.AppendFormat("<TD>{0}</TD>", dr["NumeroProveedor"].ToString());
                        plantilla.AppendFormat("<TD>{0}</TD>", dr["Factura"].ToString());
                        plantilla.AppendFormat("<TD>{0}</TD>", TempFechaRegistro.ToString("dd/MM/yyyy"));
                        plantilla.AppendFormat("<TD>{0}</TD>", dr["Moneda"].ToString());
                        plantilla.AppendFormat("<TD>{0}</TD>", dr["Monto"].ToString());
                        plantilla.AppendFormat("<TD>{0}</TD>", dr["DoctodePago39"].ToString());
                        plantilla.AppendFormat("<TD>{0}</TD>", TempFechaPago39.ToString("dd/MM/yyyy"));
                        plantilla.AppendFormat("<TD>{0}</TD>", dr["MontoPagoFactura"].ToString());
                        plantilla.AppendFormat("<TD>{0}</TD>", dr["UUID"].ToString());
                        plantilla.AppendFormat("</TR>", Environment.NewLine);
                        nElementos++;
                    }

                    nElementos++;
                    al.RemoveAt(0);
                }

            }
            // The table is only closed when something was written, so a group with no qualifying
            // child yields "".
            if (!string.IsNullOrEmpty(plantilla.ToString())) //Si el Stringbuilder no esta vacío
                plantilla.AppendFormat("</TABLE></CENTER>{0}", Environment.NewLine);

            return plantilla.ToString();
        }

        /// <summary>
        /// Fills the supplier name and number into the "Templete Paper 02" contact template.
        /// </summary>
        public string CreacionPlantallaContactos(string NombreProveedor, string NumProveedor)
        {
            var emailTemplateBal = new CLS_EmailTemplate();
            var emailTemplateInfo = new CLS_EmailTemplateInfo();
            string cuerpo = string.Empty;

            emailTemplateInfo = emailTemplateBal.GetEmailTemplate("Templete Paper 02");
            if (emailTemplateInfo != null && emailTemplateInfo.Id > 0)
            {
                emailTemplateInfo.Body = emailTemplateInfo.Body.Replace("@NombreProveedor", NombreProveedor);
                emailTemplateInfo.Body = emailTemplateInfo.Body.Replace("@NumeroProveedor", NumProveedor); 
            }

            // If the template is not found, an empty body is returned. If it has no Id, the body is
            // returned without the supplier name and number filled in.
            return emailTemplateInfo != null ? emailTemplateInfo.Body : cuerpo;
        }

        /// <summary>
        /// Defines dt's columns in the order CargarTablaProveedores fills by index (0 =
        /// DoctodePago39 … 12 = MonedaSAP). Reordering or inserting columns shifts every value.
        /// Calling it a second time on the same table throws DuplicateNameException.
        /// </summary>
        private void CrearTablaTempProveedores()
        {
            dt.Columns.Add("DoctodePago39");
            dt.Columns.Add("Body");
            dt.Columns.Add("Correo");
            dt.Columns.Add("Tipo");
            // The only typed column: the string amount written into it is converted to double when
            // the row is filled, and a non-numeric value throws.
            dt.Columns.Add("MontoPagoFactura", typeof(double));
            dt.Columns.Add("FechaPago");
            dt.Columns.Add("Plantilla");
            dt.Columns.Add("RFC");
            dt.Columns.Add("Proveedor");
            dt.Columns.Add("CorreoProveedor");
            dt.Columns.Add("Nivel");
            dt.Columns.Add("Errores");
            dt.Columns.Add("MonedaSAP");
        }

        /// <summary>
        /// Collects one dt row per group row of the grid. Supplier, document and mailing fields
        /// come from the group's first child, and the template from its marked children. An
        /// ungrouped grid has no group rows, so nothing is added.
        /// </summary>
        private void CargarTablaProveedores(DevExpress.XtraGrid.Views.Grid.GridView View)
        {
            var gridView = View;

            var Temp_ListaCorreoCNP = string.Empty;
            var Temp_CorreosNivelProveedores = string.Empty;
            var Temp_Correo = string.Empty;
            var Temp_ListaCorreos = string.Empty;
            var TempCorreoProv = string.Empty;
            var TempNombreProv = string.Empty;
            var TempNumProv = string.Empty;
            var TempRFCProv = string.Empty;
            var Temp_UUID = string.Empty;
            var TempDoctodePago39 = string.Empty;
            var TempFechaPago = new DateTime();
            var TempMontoPago = string.Empty;
            var TempNotificar = string.Empty;
            var TempStatus = string.Empty;
            var TempPlantilla = string.Empty;
            var TempPlanta = string.Empty;
            var TempProfitCenter = string.Empty;
            var TempCompanyCode = string.Empty;
            var TempTipoCambio = string.Empty;
            var TempMoneda = string.Empty;
            int TempNivel = 0;
            string erroresplantillas = string.Empty;

            for (var i = 0; i < gridView.RowCount; i++)
            {
                // Visible positions are turned into row handles, so collapsed or filtered rows are
                // not visited.
                var rHandle = gridView.GetVisibleRowHandle(i);
                if (gridView.IsGroupRow(rHandle))
                {
                    var al = new ArrayList();
                    var dataab = new ArrayList();
                    var childCount = gridView.GetChildRowCount(rHandle);

                    // Runs once: only the first child's values fill the supplier, document, date,
                    // amount, list, company, profit-center and currency variables.
                    for (var taj = 0; taj < 1; taj++)
                    {
                        var cHandle = gridView.GetChildRowHandle(rHandle, taj);
                        al.Add(gridView.GetRow(cHandle));

                        for (var j = 0; j < al.Count; j++)
                        {
                            DataRow dr = (al[j] as DataRowView).Row;
                            TempCorreoProv = dr["PVCorreo"].ToString();
                            TempNombreProv = dr["Nombre"].ToString();
                            TempNumProv = dr["NumeroProveedor"].ToString();
                            TempRFCProv = dr["RFCProveedor"].ToString();
                            TempDoctodePago39 = dr["DoctodePago39"].ToString();
                            // A direct unbox, so a DBNull payment date throws here;
                            // EnvioNotificaciones' catch reports it.
                            TempFechaPago = (DateTime)dr["FechaPago"];
                            TempMontoPago = dr["MontoPagoFactura"].ToString();
                            Temp_ListaCorreos = dr["ListaCorreos"].ToString();
                            TempNotificar = dr["Notificar"].ToString();
                            Temp_UUID = dr["UUID"].ToString();
                            TempCompanyCode = dr["CompanyCode"].ToString();
                            TempProfitCenter = dr["ProfitCenter"].ToString();
                            TempMoneda = dr["Moneda"].ToString();
                        }
                        // Collects every child of the group so the Notificar check below covers
                        // all of them.
                        for (int taj2 = 0; taj2 <= childCount - 1; taj2++)
                        {
                            int childHandle = View.GetChildRowHandle(rHandle, taj2);
                            dataab.Add(View.GetRow(childHandle));
                        }

                        var cantidadarchivos = 0;
                        for (int taj2 = 0; taj2 < dataab.Count; taj2++)
                        {

                            DataRow dr = (dataab[taj2] as DataRowView).Row;
                            if(dr["Notificar"].ToString() == "True")
                            {
                                // Each marked child overwrites erroresplantillas, so the last
                                // marked child decides. For example, marked children yielding
                                // "Plantilla 3" then "Plantilla 6" give "Plantilla 6".
                                erroresplantillas = SelecciondePlantilla(dr);
                                cantidadarchivos++;
                            }
                                
                        }
                        // A document already present in dt is not added a second time.
                        if (!string.IsNullOrEmpty(erroresplantillas) && dt.Select("DoctodePago39='" + TempDoctodePago39 + "'").Length == 0)
                        {
                            dt.NewRow();
                            // The body table and the complement errors are both built from the
                            // same group handle and child count.
                            var newcuerpo = CreacionPlantillaProveedores(TempDoctodePago39, childCount, rHandle);
                            var Errores = GetErroresComplemento(TempDoctodePago39, childCount, rHandle);
                            Temp_Correo = TempCorreoProv;
                            var tipo = "P";

                            // Level 0 keeps the first child's ListaCorreos as the list address.
                            if (erroresplantillas == "Plantilla 1" || erroresplantillas == "Plantilla 2")
                            {
                                TempNivel = 0;
                            }

                            if (erroresplantillas == "Plantilla 3" || erroresplantillas == "Plantilla 4" || erroresplantillas == "Plantilla 5")
                            {
                                // Templates 3 to 5 replace the list with ListaCorresosCC at level
                                // 1, and template 6 uses level 2. The supplier address, company
                                // code and profit center are passed in both cases.
                                Temp_ListaCorreos = ListaCorresosCC(TempCorreoProv, 1, TempCompanyCode, TempProfitCenter);
                                TempNivel = 1;
                            }

                            if (erroresplantillas == "Plantilla 6")
                            {
                                Temp_ListaCorreos = ListaCorresosCC(TempCorreoProv, 2, TempCompanyCode, TempProfitCenter);
                                TempNivel = 2;
                            }


                            // Groups whose table came out empty are not added; the values below
                            // follow the column order set by CrearTablaTempProveedores.
                            if (!string.IsNullOrEmpty(newcuerpo))
                            {
                                var newRow = dt.NewRow();
                                newRow[0] = TempDoctodePago39;
                                newRow[1] = newcuerpo;
                                newRow[2] = Temp_ListaCorreos;
                                newRow[3] = tipo;
                                newRow[4] = TempMontoPago;
                                newRow[5] = TempFechaPago.ToString("dd/MM/yyyy");
                                newRow[6] = erroresplantillas;
                                newRow[7] = TempRFCProv;
                                newRow[8] = TempNombreProv;
                                newRow[9] = Temp_Correo;
                                newRow[10] = TempNivel;
                                newRow[11] = Errores;
                                newRow[12] = TempMoneda;
                                dt.Rows.Add(newRow);

                                // Clears the per-group values that must not carry over to the next
                                // group once its row has been added.
                                Temp_Correo = string.Empty;
                                Temp_ListaCorreos = string.Empty;
                                erroresplantillas = string.Empty;
                            }
                        }
                    }
                }
            }
        }

        /// <summary>
        /// Gives the cell the same background and text color, so its text is not readable against
        /// the status color.
        /// </summary>
        private void ValidarStatusColores(RowCellStyleEventArgs e, Color ColorSatus)
        {                      
            e.Appearance.BackColor = ColorSatus;
            e.Appearance.ForeColor = ColorSatus;
        }

        #endregion
    }
}
