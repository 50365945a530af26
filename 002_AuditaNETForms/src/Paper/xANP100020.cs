using System;
using System.ComponentModel;
using System.Windows.Forms;

using LORVAVEX.MINETRA.CoreFoundation.eBook;
using LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.InternalBooks;
using LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.InternalBooks;
using LORVAVEX.MINETRA.WinForms;


namespace AuditaNET.Forms.Paper
{
    public partial class xANP100020 : eBookGeneralRibbonForm
    {
        #region [Integración del Método Constructor]

        //La forma requiere que se le pase como parámetro un objeto EmailTemplateInfo, 
        //previo a abrir la forma a través del Show, la idea es que este objeto represente
        //la plantilla del correo electrónico que se modificara, debido a que este objeto es 
        //binded a la forma este se reflejara el los controles.

        //En la estructura se cuenta con una variable global tipo EmailTemplateInfo, debido
        //a que en el event activate de la forma se realiza el binding, se puede pasar a la forma
        //mediante a propiedad EmailTemplate que con su Getter y Setter sobre el objeto m_TempMailInfo

        //Finalmente se pude editar el objeto el cual se asigno antes del Show, en caso de 
        //que se abra la forma sin un Template, se iniciara uno vacio que sera guardado 
        //en la den en el evento Guardar

        public CLS_EmailTemplateInfo m_TempMailInfo = new CLS_EmailTemplateInfo();

        public xANP100020()
        {
            this.InitializeComponent();
        }

        public CLS_EmailTemplateInfo EmailTemplate
        {
            get { return m_TempMailInfo; }
            // Bindings are created on the first Activated only. If a template is assigned after
            // that, the controls stay bound to the earlier object.
            set { m_TempMailInfo = value; }
        }

        private void xANP100020_Load(object sender, EventArgs e)
        {
            //Do Nothing
        }

        private void xANP100020_Activated(object sender, EventArgs e)
        {
            // Para activar eventos iniciales que solo se aplican una vez en la pantalla
            if (bStart == true)
            {
                // Cleared before binding so the bindings are added only once. Adding a second
                // binding for the same control property would throw.
                bStart = false;
                if (bEnableEvents == true)
                {
                    bEnableEvents = false;
                    Cursor = Cursors.WaitCursor;
                    try
                    {
                        // Activate executions
                        if (EmailTemplate == null)
                        {
                            // Assigned through the property, so the new template is both the
                            // binding source and the object saved later.
                            EmailTemplate = new CLS_EmailTemplateInfo();
                        }

                        DisplayNameTextEdit.DataBindings.Add("Text", EmailTemplate, "DisplayName");
                        EmailTextEdit.DataBindings.Add("Text", EmailTemplate, "EmailSender");
                        SubjectTextEdit.DataBindings.Add("Text", EmailTemplate, "Subject");
                        // The body is bound as HTML markup, not plain text.
                        BodyHtmlEditor.DataBindings.Add("BodyInnerHTML", EmailTemplate, "Body");
                    }
                    catch (Exception ex)
                    {
                        System.Windows.Forms.MessageBox.Show(String.Format("xANP100020_Activated: {0}", ex.Message));
                    }
                    finally
                    {
                        // Finish execution of Program Commands
                        SetProgramMessage("");
                        // Restored even if binding fails, so the Guardar handler is not left
                        // disabled.
                        bEnableEvents = true;
                        Cursor = Cursors.Default;
                    }
                }

            }

        }

        private void GuardarbarButtonItem_ItemClick(object sender, DevExpress.XtraBars.ItemClickEventArgs e)
        {
            if (bEnableEvents == true)
            {
                // Blocks a second save while this one is still running, for example from a double
                // click.
                bEnableEvents = false;
                Cursor = Cursors.WaitCursor;
                try
                {
                    // Copy the control values into the template by hand before saving. Data
                    // binding usually writes a value back only when the control validates, so the
                    // field still being edited could otherwise be left out. EndCurrentEdit handles
                    // its own errors, so the save still runs even if this copy fails.
                    EndCurrentEdit();

                    CLS_EmailTemplate l_EmailTemplateBusiness = new CLS_EmailTemplate();
                    l_EmailTemplateBusiness.Save(EmailTemplate);
                    MessageBox.Show("Configuración guardada correctamente.", "Información", MessageBoxButtons.OK, MessageBoxIcon.Information);

                    // Set only after Save succeeds, so a caller using ShowDialog gets OK only for
                    // a stored template. If Save throws, the dialog stays open and keeps the
                    // edits.
                    DialogResult = System.Windows.Forms.DialogResult.OK;
                    Close();

                }
                catch (Exception l_Ex)
                {
                    MessageBox.Show(String.Format("SaveBarLargeButtonItem_ItemClick: {0}", l_Ex.Message));
                }
                finally
                {
                    // Finish execution of Program Commands
                    SetProgramMessage("");
                    // Restored in finally so the button works again after a failed save.
                    bEnableEvents = true;
                    Cursor = Cursors.Default;

                }
            }
        }

        private void EndCurrentEdit()
        {
            try
            {
                EmailTemplate.DisplayName = this.DisplayNameTextEdit.Text;
                EmailTemplate.EmailSender = this.EmailTextEdit.Text;
                EmailTemplate.Subject = this.SubjectTextEdit.Text;
                EmailTemplate.Body = BodyHtmlEditor.BodyInnerHTML;
            }
            catch (Exception l_Ex)
            {
                MessageBox.Show(String.Format("EndCurrentEdit: {0}", l_Ex.Message));
            }
        }

        #endregion
    }
}
