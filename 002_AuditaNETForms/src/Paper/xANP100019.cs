using LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.InternalBooks;
using LORVAVEX.MINETRA.WinForms;
using System;
using System.Data;
using System.Windows.Forms;


namespace AuditaNET.Forms.Paper
{


    /// <summary>
    /// CLASE: xANP100019
    /// Descripción: Esta clase crea el formulario donde se ven las plantillas para el cuerpo de los correos
    /// </summary>
    public partial class xANP100019 : eBookGeneralRibbonForm
    {

        #region Constructor

        /// <summary>
        /// FUNCIÓN: xANP100019
        /// Descripción: Inicializa el formulario
        /// </summary>
        public xANP100019()
        {
            InitializeComponent();
        }
        #endregion
        #region Eventos

        private void xANP100019_Load(object sender, EventArgs e)
        {
            this.FormNameBarStaticItem.Caption = this.Name;
            LoadDatasource();
        }

        /// <summary>
        /// PROCEDIMIENTO: EditarbarButtonItem_ItemClick
        /// Descripción: Procedimiento donde se abre la plantilla seleccionada para editarla
        /// </summary>
        private void EditarbarButtonItem_ItemClick(object sender, DevExpress.XtraBars.ItemClickEventArgs e)
        {
            // This flag blocks a second edit while one is running. It is cleared and restored
            // around the dialog, and the finally block restores it even after an error.
            if (bEnableEvents)
            {
                bEnableEvents = false;
                this.Cursor = Cursors.WaitCursor;
                try
                {
                    // This can be null when no row has focus, so it is only used after the check
                    // below.
                    DataRow dr = this.PlantillasgridView.GetFocusedDataRow();

                    if ((PlantillasgridControl.DataSource != null) && (this.PlantillasgridView.GetFocusedRow() != null))
                    {
                        xANP100020 oEmailForm = new xANP100020();
                        // Cells are read by position, so the table from GetTempletePaper must
                        // return id, name, sender, display name, subject and body in that order. A
                        // null id makes Convert.ToInt32 throw, which the catch below reports.
                        oEmailForm.EmailTemplate.Id = Convert.ToInt32(dr[0]);
                        oEmailForm.EmailTemplate.Name = dr[1].ToString();
                        oEmailForm.EmailTemplate.EmailSender = dr[2].ToString();
                        oEmailForm.EmailTemplate.DisplayName = dr[3].ToString();
                        oEmailForm.EmailTemplate.Subject = dr[4].ToString();
                        oEmailForm.EmailTemplate.Body = dr[5].ToString();

                        DialogResult drr = oEmailForm.ShowDialog();
                        //Se carga el listado de plantillas de nuevo
                        if (drr == DialogResult.OK)
                        {
                            // The list reloads only after OK, so cancelling keeps the current rows
                            // and focus.
                            this.LoadDatasource();
                        }
                    }
                }
                catch (Exception ex)
                {
                    MessageBox.Show(string.Format("EditBarLargeButtonItem_ItemClick: {0}", ex.Message));
                }
                finally
                {
                    bEnableEvents = true;
                    this.Cursor = Cursors.Default;
                }
            }
        }

        /// <summary>
        /// PROCEDIMIENTO: PlantillasgridControl_DoubleClick
        /// Descripción: Procedimiento que cuando se le da doble clic al control con la lista,
        ///              ejecuta el boton de editar.
        /// </summary>
        private void PlantillasgridControl_DoubleClick(object sender, EventArgs e)
        {
            try
            {
                // Double-clicking anywhere on the grid edits the focused row, not necessarily the
                // row under the pointer. Errors from the edit are swallowed here.
                EditarbarButtonItem.PerformClick();
            }
            catch
            {
                // No se permite generar errores
            }
        }

        #endregion

        #region Funciones y Procedimientos

        private void LoadDatasource()
        {
            try
            {
                CLS_EmailTemplate oEmailTemplate = new CLS_EmailTemplate();
                // The book name from a fresh CLS_EmailTemplate picks which templates are listed.
                string sBook = oEmailTemplate.BookName;

                LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer.Paper.CLS_Paper_BAL oPaper = new LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer.Paper.CLS_Paper_BAL();
                DataTable dtResult = new DataTable();

                dtResult = oPaper.GetTempletePaper(sBook);
                // Each load replaces the whole data source rather than merging rows.
                PlantillasgridControl.DataSource = dtResult;
            }
            catch (Exception ex)
            {
                // On failure the grid keeps whatever source it had before.
                MessageBox.Show(string.Format("LoadDatasource: {0}", ex.Message));
            }
        }
        #endregion



    }

}
