/*
 * Collects an XML file path and a log folder through a small form, records a per-UUID import
 * result in a DataTable, tracks fractional progress, and chooses between two import routines.
 * Double-clicking a text box opens a file or folder picker, and the button checks the inputs and
 * writes them into ResultLabel as one pipe-separated string before closing the form.
 * AddRowToImported builds the table schema keyed on UUID the first time it is called, and
 * SetResultToImported relies on that key to update or insert rows. IncrementProgress turns small
 * steps into whole-number changes of ProgressImport.
 */
using System;
using System.Data;
using System.Windows.Forms;
using System.IO;
using LORVAVEX.MINETRA.Satelites.Guardata.Core.EntityObjects;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.SATWSProcess;

namespace AuditaNET.Classes
{
    partial class CLS_ImportarCFDISAT
    {
        /// <summary>
        /// Amount added to ProgressCounter on each IncrementProgress call; it must be set before
        /// that method is used or progress never moves.
        /// </summary>
        private double ProgressAmount;
        private double ProgressCounter;
        /// <summary>
        /// Counter value at the last time ProgressImport was updated, used to detect a whole-step
        /// change.
        /// </summary>
        private double ProgressCounterBack;


        /// <summary>
        /// Shared handler that branches on the sender's Name; the parent is cast to Form, so the
        /// text boxes must sit directly on the form.
        /// </summary>
        void GenericTextBox_DoubleClick(object sender, EventArgs e)
        {
            TextBox _TextBox; Form _Form;

            _TextBox = (TextBox)sender;
            _Form = (Form)_TextBox.Parent;

            if (_TextBox.Name == "FileNameTextBox")
            {
                OpenFileDialog myOpenFileDialog = new OpenFileDialog()
                {
                    Filter = "Archivos XML|*.XML"
                };

                myOpenFileDialog.ShowDialog();

                // Cancelling the dialog leaves FileName empty, so File.Exists is false and the
                // text box keeps its previous value.
                if (myOpenFileDialog.CheckFileExists && File.Exists(myOpenFileDialog.FileName))
                {
                    _Form.Controls["FileNameTextBox"].Text = myOpenFileDialog.FileName;
                }
            }

            if (_TextBox.Name == "LogTextBox")
            {
                // This local named Directory hides System.IO.Directory, which is why the next
                // check uses the full name.
                FolderBrowserDialog Directory = new FolderBrowserDialog();
                Directory.ShowDialog();

                // Cancelling gives an empty SelectedPath, which fails the existence check, so the
                // text box is left unchanged.
                if (System.IO.Directory.Exists(Directory.SelectedPath))
                {
                    _Form.Controls["LogTextBox"].Text = Directory.SelectedPath;
                }
            }
        }

        /// <summary>
        /// Any validation failure throws, is caught below and shown in a message box, and the form
        /// stays open for correction.
        /// </summary>
        void GenericButton_Click(object sender, EventArgs e)
        {
            Form _Form = (Form)((Button)sender).Parent;

            try
            {
                string _FileName = _Form.Controls["FileNameTextBox"].Text;
                string _Directory = _Form.Controls["LogTextBox"].Text;
                bool _CreateMessage = ((CheckBox)_Form.Controls["MessagesCheckBox"]).Checked;
                bool _CreateLog = ((CheckBox)_Form.Controls["LogCheckBox"]).Checked;

                // Validar FILE
                if (string.IsNullOrEmpty(_FileName))
                {
                    throw new Exception("Falta capturar Archivo XML");
                }

                if (!File.Exists(_FileName))
                {
                    throw new Exception("No existe el archivo XML");
                }

                // Validar Directory
                if (_CreateLog && string.IsNullOrEmpty(_Directory))
                {
                    throw new Exception("Falta capturar Directorio de Log");
                }

                if (_CreateLog && !Directory.Exists(_Directory))
                {
                    throw new Exception("Falta capturar Directorio de Log");
                }

                // For example "C:\a.xml|C:\logs|True|False"; the booleans appear as True or False.
                _Form.Controls["ResultLabel"].Text = string.Format("{0}|{1}|{2}|{3}", _FileName, _Directory, _CreateMessage, _CreateLog);
                _Form.Close();
            }
            catch (Exception ex)
            {
                MessageBox.Show(string.Format("GenericButton_Click:{0}", ex.Message));
            }
        }


        public string PathXMLs { get; set; }

        public DataTable dtImported { get; set; }

        public int ProgressImport { get; set; }

        public string MssgByXML { get; set; }

        public string MssgGeneral { get; set; }

        public CLS_SolicitudInfo WSSolicitudInfo { get; set; }

        /// <summary>
        /// Creates the table and its 14 columns only when it has no columns, so passing null just
        /// prepares the schema. Because UUID is the primary key, adding a second row with the same
        /// uuid makes Rows.Add throw.
        /// </summary>
        public void AddRowToImported(CLS_gMaestraInfo _MaestraInfo)
        {
            if (dtImported == null)
            {
                dtImported = new DataTable();
            }

            if (dtImported.Columns.Count == 0)
            {
                dtImported.Columns.Add(new DataColumn("UUID", typeof(System.String)));

                dtImported.Columns.Add(new DataColumn("RFCEmisor", typeof(System.String)));
                dtImported.Columns.Add(new DataColumn("RazonSocialEmisor", typeof(System.String)));
                dtImported.Columns.Add(new DataColumn("RFCReceptor", typeof(System.String)));
                dtImported.Columns.Add(new DataColumn("RazonSocialReceptor", typeof(System.String)));

                dtImported.Columns.Add(new DataColumn("FechaEmision", typeof(System.DateTime)));
                dtImported.Columns.Add(new DataColumn("FechaTimbrado", typeof(System.DateTime)));

                dtImported.Columns.Add(new DataColumn("Total", typeof(System.Decimal)));
                dtImported.Columns.Add(new DataColumn("Origen", typeof(System.String)));
                dtImported.Columns.Add(new DataColumn("TipoComprobante", typeof(System.String)));

                dtImported.Columns.Add(new DataColumn("Estado", typeof(System.Boolean)));
                dtImported.Columns.Add(new DataColumn("Descargado", typeof(System.Boolean)));
                dtImported.Columns.Add(new DataColumn("Importado", typeof(System.Boolean)));
                dtImported.Columns.Add(new DataColumn("Resultado", typeof(System.String)));

                dtImported.PrimaryKey = new DataColumn[] { dtImported.Columns["UUID"] };
            }

            if (_MaestraInfo != null)
            {
                DataRow Row = dtImported.NewRow();
                Row["UUID"] = _MaestraInfo.uuid;
                Row["RFCEmisor"] = _MaestraInfo.RFCEmisor;
                Row["RazonSocialEmisor"] = _MaestraInfo.RazonSocialEmisor;

                Row["RFCReceptor"] = _MaestraInfo.RFCReceptor;
                Row["RazonSocialReceptor"] = _MaestraInfo.RazonSocialReceptor;
             
                Row["FechaEmision"] = _MaestraInfo.FechaFacturacion;
                Row["FechaTimbrado"] = _MaestraInfo.FechaTimbrado;

                Row["Total"] = _MaestraInfo.Total;
                Row["Origen"] = _MaestraInfo.Origen;
                Row["TipoComprobante"] = _MaestraInfo.TipoComprobante;

                // Estado holds the opposite of Cancelled, so true means the document is not
                // cancelled.
                Row["Estado"] = !_MaestraInfo.Cancelado;
                Row["Descargado"] = true;
                Row["Importado"] = true;
                Row["Resultado"] = "OK";

                dtImported.Rows.Add(Row);
            }
        }

        /// <summary>
        /// Expects dtImported to exist with its UUID primary key, as AddRowToImported creates it;
        /// otherwise Find throws. An unknown UUID gets a new row where only UUID, Descargado,
        /// Importado and Resultado are filled and every other column is DBNull.
        /// </summary>
        public void SetResultToImported(string _uuid, string _mssg, bool _imported)
        {
            if (dtImported.Rows.Find(_uuid) == null)
            {
                DataRow Row = dtImported.NewRow();

                Row["UUID"] = _uuid;

                Row["Descargado"] = true;
                Row["Importado"] = _imported;
                Row["Resultado"] = _mssg;

                dtImported.Rows.Add(Row);
            }
            else
            {
                // BeginEdit and EndEdit group the two field changes into one row edit.
                dtImported.Rows.Find(_uuid).BeginEdit();
                dtImported.Rows.Find(_uuid)["Resultado"] = _mssg;
                dtImported.Rows.Find(_uuid)["Importado"] = _imported;
                dtImported.Rows.Find(_uuid).EndEdit();

            }
        }


        /// <summary>
        /// With ProgressAmount 0.4 the counter goes 0.4, 0.8, 1.2, 1.6; rounded these are 0, 1, 1,
        /// 2, so ProgressImport becomes 1 on the second call and 2 on the fourth. Math.Round uses
        /// banker's rounding, so 2.5 rounds to 2.
        /// </summary>
        public void IncrementProgress()
        {
            ProgressCounter += ProgressAmount;

            if ((int)Math.Round(ProgressCounter) - (int)Math.Round(ProgressCounterBack) >= 1)
            {
                ProgressCounterBack = ProgressCounter;
                ProgressImport = (int)Math.Round(ProgressCounter);
            }
        }

        /// <summary>
        /// WSSolicitudInfo must be set before this call; Overwrite false picks the bulk import and
        /// true picks the overwrite import, and the chosen routine's string is returned.
        /// </summary>
        public string WS_Import()
        {
            if (!WSSolicitudInfo.Overwrite)
            {
                return WS_ImportBulk();
            }
            else
            {
                return WS_ImportOverwrite();
            }
        }
    }
}
