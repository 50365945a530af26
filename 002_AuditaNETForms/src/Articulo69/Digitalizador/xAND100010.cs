/*
 * Lists the digitized documents attached to one client or supplier, identified by RFC, and lets
 * the user view, add or delete them. On load, getClientOrSupplierData picks the supplier or client
 * branch from Origen and fills BookId and DocId. GetListaDocumentos then queries by RFC, BookId,
 * DocId and Articulo and binds the result to the grid. Each ribbon button acts on the focused grid
 * row or opens the add dialog, and the grid is reloaded after adding or deleting.
 */
using System;
using System.Data;
using System.Windows.Forms;
using DevExpress.XtraLayout.Utils;
using DevExpress.XtraGrid.Views.Grid;
using LORVAVEX.MINETRA.WinForms;
using LORVAVEX.MINETRA.CoreFoundation.eBOOK.BusinessLayer;
using LORVAVEX.MINETRA.CoreFoundation.eBOOK.EntityObjects;
using LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.DefaultBooks;
using LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.DefaultBooks;
using System.Data.SqlClient;
using LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.DefaultBooks;
using LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.DefaultBooks;
using System.IO;
using LORVAVEX.EVRERA.BusinessLayer;
using LORVAVEX.EVRERA.EntityObjects;
using ConnectorSATCore;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.Articulo69.Digitalizador;
using System.Diagnostics;

namespace AuditaNET.Forms.Articulo69.Digitalizador
{
    public partial class xAND100010 : eBookGeneralRibbonForm
    {
        /// <summary>
        /// DocId holds the client's or supplier's Id and BookId the Id of its book; both stay 0
        /// until getClientOrSupplierData finds the entity.
        /// </summary>
        int DocId,BookId;
        /// <summary>
        /// RFC, Origen and Articulo are read in Load, so the caller must set them before showing
        /// the form.
        /// </summary>
        public string RFC { get; set; }
        public string Origen { get; set; }
        public int Articulo { get; set; }
        /// <summary>
        /// Grid data source used when the document query returns null or no rows.
        /// </summary>
        DataTable dtDefault;

        public xAND100010()
        {
            InitializeComponent();
        }

        


        private void xAND100010_Load(object sender, EventArgs e)
        {
            FormNameBarStaticItem.Caption = this.Name;
            Text = Text+" al RFC: "+RFC;
            // Must run before GetListaDocumentos, because the query filters on the BookId and
            // DocId set here.
            getClientOrSupplierData();
            GetListaDocumentos();
        }

        private void AgregarbarButtonItem_ItemClick(object sender, DevExpress.XtraBars.ItemClickEventArgs e)
        {
            // The dialog gets the same ids the list is filtered by, with Articulo passed as text.
            xAND110010 frm = new xAND110010 {DocId = DocId,BookId = BookId,Articulo=Articulo.ToString(),RFC = RFC};
            frm.ShowDialog();
            // Reloads after the dialog closes whatever its result, so a newly added document shows
            // up.
            GetListaDocumentos();

        }

        private void VisualizarbarButtonItem_ItemClick(object sender, DevExpress.XtraBars.ItemClickEventArgs e)
        {
           
                try
                {
                    DataRow drselected = gridView_Documentos.GetFocusedDataRow();

                    if (drselected != null)
                    {
                        // NUM_DOC is the document key passed on to OpenDocumentFile.
                        int Id = Convert.ToInt32(drselected["NUM_DOC"]);
                        OpenDocumentFile(Id);
                    }
                    else
                    {
                        MessageBox.Show("No ha seleccionado ningun archivo", "Informacion");
                    }

                }
                catch (Exception)
                {
                    throw;
                }
        }

        private void BorrarbarButtonItem_ItemClick(object sender, DevExpress.XtraBars.ItemClickEventArgs e)
        {
            try
            {
                CLS_Digitalizador_BAL DocDigitalizadoBal = new CLS_Digitalizador_BAL();
                int iDocDigitalizadoId = Convert.ToInt32(gridView_Documentos.GetFocusedRowCellValue("NUM_DOC"));
                string sFileName = gridView_Documentos.GetFocusedRowCellValue("FileName").ToString();
                DataRow dr = gridView_Documentos.GetFocusedDataRow();
                // Deletes only when the id is positive and the user confirms with OK; Cancel
                // leaves the row untouched.
                if ((iDocDigitalizadoId > 0) && (MessageBox.Show(string.Format("¿Desea eliminar el archivo [{0}]?", sFileName), "Información",
                                                        MessageBoxButtons.OKCancel,
                                                        MessageBoxIcon.Information) == DialogResult.OK))
                {
                    
                    DocDigitalizadoBal.Delete(iDocDigitalizadoId);
                    // Reloads before the success message, so the grid already lacks the deleted
                    // row when the message appears.
                    GetListaDocumentos();
                    MessageBox.Show(string.Format("El archivo [{0}], se eliminó correctamente.", sFileName), "Información",
                                                        MessageBoxButtons.OKCancel,
                                                        MessageBoxIcon.Information);
                
                }

            }
            catch (Exception ex) {
                MessageBox.Show(ex.Message);
            }
        }

        void GetListaDocumentos()
        {
            try
            {
                DataTable dt = null;
                // Any exception from the query is shown in a message box and leaves the grid's
                // current data source unchanged.
                dt = new CLS_Digitalizador_BAL().GetDocumentosDigitalizados(RFC, BookId, DocId, Articulo);
               
                if (dt != null &&  dt.Rows.Count > 0)
                {
                    gridControl_Documentos.DataSource = dt;
                   
                }
                else
                {
                    gridControl_Documentos.DataSource = dtDefault;
                }
                    

            }
            catch (Exception ex) {
                MessageBox.Show(ex.Message);
            }

        }

        void getClientOrSupplierData() {
            try
            {
                // Exact, case-sensitive match; any other value, null included, takes the client
                // branch.
                if (Origen == "Proveedores")
                {
                    CLS_SupplierBAL proveedorBal = new CLS_SupplierBAL();
                    CLS_SupplierInfo proveedor = proveedorBal.GetEntityObjectByRfc(this.RFC);

                    if (proveedor != null)
                    {
                        CLS_Book bookBAL = new CLS_Book();
                        // The book is looked up by the Book_Name of the business object, not of
                        // the entity found.
                        var book = bookBAL.GetBook(proveedorBal.Book_Name);
                        

                        this.BookId = book.Id;
                        this.DocId = proveedor.Id;
                        

                    }

                }
                else
                {
                    Client clientedBal = new Client();
                    CLS_ClientInfo cliente = clientedBal.GetClient(this.RFC);

                    if (cliente != null)
                    {
                        CLS_Book bookBAL = new CLS_Book();
                        var book = bookBAL.GetBook(clientedBal.Book_Name);

                        this.BookId = book.Id;
                        this.DocId = cliente.Id;
                        

                    }



                }
            }
            catch (Exception ex)
            {
                MessageBox.Show(ex.Message);
            }

        }

        void OpenDocumentFile(int DocumentoId)
        {
            Process vr_objectProcess = new Process();
            try
            {
                this.Cursor = Cursors.WaitCursor;

                byte[] binaryFile;
                CLS_Digitalizador_BAL DoctoDigitalizadoBal = new CLS_Digitalizador_BAL();
                CLS_Digitalizador_Info DoctoDigitalizadoInfo = DoctoDigitalizadoBal.GetEntityObject(DocumentoId);

                if (DoctoDigitalizadoInfo != null)
                {
                    // Files are written to a CONSOFTFILETEMP folder under the process's current
                    // directory, which may differ from the executable's folder.
                    string sFilepath = Path.Combine(Environment.CurrentDirectory, @"CONSOFTFILETEMP\");
                    string sFilename = DoctoDigitalizadoInfo.FileName;
                    string sFileType = DoctoDigitalizadoInfo.FileType;
                    // The date comes first, then the stored name, with FileType appended without a
                    // separator; for FileName "factura" and FileType ".pdf" this gives
                    // "<folder><yyyyMMdd>_factura.pdf".
                    string sFileFullName = string.Format("{0}{2}_{1}{3}", sFilepath, sFilename, DateTime.Now.ToString("yyyyMMdd"), sFileType);

                    // Removes an earlier copy of the same document from the same day so the file
                    // is written fresh.
                    if (File.Exists(sFileFullName))
                        File.Delete(sFileFullName);

                    if (!string.IsNullOrEmpty(sFileFullName))
                    {
                        DirectoryInfo di = new DirectoryInfo(sFilepath);

                        if (!di.Exists)
                            di.Create();

                        // The content is fetched by the entity's FileDataId, not by the document
                        // id used to find the entity; null content opens nothing and shows no
                        // message.
                        binaryFile = DoctoDigitalizadoBal.GetDocumentFileFromDb(DoctoDigitalizadoInfo.FileDataId);

                        if (binaryFile != null)
                        {
                            CLS_FileAccess.WriteFile(sFileFullName, binaryFile);
                            ProcessStartInfo vr_objectProcessInfo = new ProcessStartInfo(sFileFullName);
                            vr_objectProcessInfo.WorkingDirectory = sFilepath;
                            vr_objectProcess.StartInfo = vr_objectProcessInfo;
                            // Starts a process on the written file path with the temp folder as
                            // working directory.
                            vr_objectProcess.Start();
                        }
                    }
                }
            }
            catch (Exception ex)
            {
                MessageBox.Show("Error en la función OpenFile(): " + ex.Message, "Error", MessageBoxButtons.OK, MessageBoxIcon.Warning);
            }
            finally
            {
                // Runs even after an error, so the wait cursor never stays on.
                this.Cursor = Cursors.Default;
            }
        }

       

       


    }
}
