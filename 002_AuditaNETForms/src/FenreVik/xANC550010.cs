// The FenreVik (Oracle) connection from which the cancelled documents are read, added or changed from
// xANC540010; written from its caller and Guardata's import connection (xSYSALIX370010), which stores the
// same configuration with an empty cancellation table.
using System;
using System.Windows.Forms;
using DevExpress.XtraEditors;
using LORVAVEX.MINETRA.WinForms;

namespace AuditaNET.Forms.FenreVik
{
    public class xANC550010 : XtraForm
    {
        public bool Nuevo { get; set; }
        public int IDConexion { get; set; }
        /// <summary>Origin of the documents: PROVEEDOR, ACREEDOR or CLIENTE.</summary>
        public string TipoComprobante { get; set; }
        /// <summary>1 in multi-company mode, where the licence and the project are stored too.</summary>
        public int MultiEmpresa { get; set; }

        public TextEdit txtservidor;
        public TextEdit txtPuerto;
        public TextEdit txtProtocolo;
        public TextEdit txtNombreServicio;
        public ComboBoxEdit DBComboBoxEdit;
        public TextEdit txtUsuario;
        public TextEdit txtpassword;
        public TextEdit txtTabla;
        public CheckEdit CheckEditMultiEmpresa;
        public TextEdit TextEditLicencia;
        public LookUpEdit ProyectosLookUpEdit1;

        public xANC550010()
        {
            Text = "Conexión FenreVik";
            StartPosition = FormStartPosition.CenterParent;
            ProyectosLookUpEdit1 = Forms.DialogLayout.AddField(this, "Proyecto", new LookUpEdit());
            TextEditLicencia = Forms.DialogLayout.AddField(this, "Licencia", new TextEdit());
            CheckEditMultiEmpresa = Forms.DialogLayout.AddField(this, "Multiempresa", new CheckEdit());
            txtTabla = Forms.DialogLayout.AddField(this, "Tabla de cancelaciones", new TextEdit());
            txtpassword = Forms.DialogLayout.AddField(this, "Password", new TextEdit());
            txtUsuario = Forms.DialogLayout.AddField(this, "Usuario", new TextEdit());
            DBComboBoxEdit = Forms.DialogLayout.AddField(this, "Base de datos", new ComboBoxEdit());
            txtNombreServicio = Forms.DialogLayout.AddField(this, "Nombre del servicio", new TextEdit());
            txtProtocolo = Forms.DialogLayout.AddField(this, "Protocolo", new TextEdit());
            txtPuerto = Forms.DialogLayout.AddField(this, "Puerto", new TextEdit());
            txtservidor = Forms.DialogLayout.AddField(this, "Servidor", new TextEdit());
            txtpassword.Properties.UseSystemPasswordChar = true;
            CheckEditMultiEmpresa.Properties.ReadOnly = true;
            Forms.DialogLayout.AddButtons(this, true);
            FormClosing += xANC550010_FormClosing;
        }

        private void xANC550010_FormClosing(object sender, FormClosingEventArgs e)
        {
            if (DialogResult != DialogResult.OK)
            {
                return;
            }
            // The checks run in form order and stop at the first missing field, as Guardata's do.
            foreach (Control field in new Control[] { txtservidor, txtPuerto, txtNombreServicio, DBComboBoxEdit, txtUsuario, txtpassword, txtTabla })
            {
                if (string.IsNullOrEmpty(field.Text))
                {
                    MessageBox.Show("No se ha ingresado " + field.Parent.Controls[1].Text + ", favor de capturarlo", "Alerta", MessageBoxButtons.OK, MessageBoxIcon.Warning);
                    e.Cancel = true;
                    return;
                }
            }
            if (MultiEmpresa == 1 && (string.IsNullOrEmpty(TextEditLicencia.Text) || ProyectosLookUpEdit1.EditValue == null))
            {
                MessageBox.Show("No se ha ingresado la licencia o el proyecto, favor de capturarlos", "Alerta", MessageBoxButtons.OK, MessageBoxIcon.Warning);
                e.Cancel = true;
                return;
            }
            var Conf = new LORVAVEX.MINETRA.Satelites.Facturak.Entity.CLS_Conf_Import_SPInfo();
            Conf.Id = Nuevo ? 0 : IDConexion;
            Conf.Origen = TipoComprobante;
            Conf.Servidor = txtservidor.Text.Trim();
            Conf.Puerto = txtPuerto.Text.Trim();
            Conf.Protocolo = txtProtocolo.Text.Trim();
            // The database, service name and user are stored in upper case, as the connection uses them.
            Conf.DataBase = DBComboBoxEdit.Text.ToUpper();
            Conf.Service_Name = txtNombreServicio.Text.Trim().ToUpper();
            Conf.USR = txtUsuario.Text.Trim().ToUpper();
            Conf.Password = txtpassword.Text.Trim();
            Conf.TablaCancelaciones = txtTabla.Text.Trim();
            Conf.MultiEmpresa = MultiEmpresa == 1 && CheckEditMultiEmpresa.Checked;
            if (MultiEmpresa == 1)
            {
                Conf.LicenciaM = TextEditLicencia.Text;
                Conf.Id_Proyecto = Convert.ToInt32(ProyectosLookUpEdit1.EditValue);
            }
            new LORVAVEX.MINETRA.Satelites.Facturak.Business.CLS_Conf_Import_SPBAL().Save(Conf);
            MessageBox.Show("Datos Guardados", "Guardar", MessageBoxButtons.OK);
        }
    }
}
