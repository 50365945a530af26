/*
 * Nested types of the xANP200111 form. ResultControl turns a DataTable into a stack of labelled
 * groups, one group per row. The enums give fixed integer codes to choices such as article type,
 * origin and mail scope. The control reads six named columns from every row, so any table passed
 * in must carry them all.
 */
namespace AuditaNET.Forms.Articulo69
{
    using DevExpress.XtraEditors;
    using System.Data;

    public partial class xANP200111 : XtraForm
    {
        public class ResultControl : DevExpress.XtraEditors.XtraUserControl
        {
            /// <summary>
            /// Each row becomes a group captioned by its RFC value and holding six read-only
            /// labels. A null table throws at Results.Rows, and a missing column throws from the
            /// row indexer.
            /// </summary>
            public ResultControl(System.Data.DataTable Results)
            {
                DevExpress.XtraLayout.LayoutControl layoutControl = new DevExpress.XtraLayout.LayoutControl();
                layoutControl.Dock = System.Windows.Forms.DockStyle.Fill;
                foreach (System.Data.DataRow dataRow in Results.Rows)
                {
                    DevExpress.XtraLayout.LayoutControlGroup resultGroup = layoutControl.AddGroup(dataRow["RFC"].ToString());
                    DevExpress.XtraEditors.LabelControl lblUltimoUsuario = new DevExpress.XtraEditors.LabelControl { Text = string.Format("UltimoUsuario: {0}", dataRow["UltimoUsuario"]) };
                    DevExpress.XtraEditors.LabelControl lblRfc = new DevExpress.XtraEditors.LabelControl { Text = string.Format("RFC: {0}", dataRow["RFC"]) };
                    DevExpress.XtraEditors.LabelControl lblEstatus = new DevExpress.XtraEditors.LabelControl { Text = string.Format("Estatus: {0}", dataRow["ESTATUS"]) };
                    DevExpress.XtraEditors.LabelControl lblTipo = new DevExpress.XtraEditors.LabelControl { Text = string.Format("TIPO: {0}", dataRow["TIPO"]) };
                    DevExpress.XtraEditors.LabelControl lblComentarios = new DevExpress.XtraEditors.LabelControl { Text = string.Format("Comentarios: {0}", dataRow["Comentarios"]) };
                    DevExpress.XtraEditors.LabelControl lblFechaModificacionEstatus = new DevExpress.XtraEditors.LabelControl { Text = string.Format("FechaModificacionEstatus: {0}", dataRow["FechaModificacionEstatus"]) };
                    // Setting TextVisible to false hides the empty item caption, so only the
                    // label's own "Name: value" text shows.
                    resultGroup.AddItem(string.Empty, lblUltimoUsuario).TextVisible = false;
                    resultGroup.AddItem(string.Empty, lblRfc).TextVisible = false;
                    resultGroup.AddItem(string.Empty, lblEstatus).TextVisible = false;
                    resultGroup.AddItem(string.Empty, lblTipo).TextVisible = false;
                    resultGroup.AddItem(string.Empty, lblComentarios).TextVisible = false;
                    resultGroup.AddItem(string.Empty, lblFechaModificacionEstatus).TextVisible = false;
                    this.Controls.Add(layoutControl);
                }
                // Height stays at 320 however many rows there are, and docking to the top lets
                // several of these controls stack in one parent.
                this.Height = 320;
                layoutControl.Width = 750;
                this.Dock = System.Windows.Forms.DockStyle.Top;
            }
        }

        public enum ArticleType
            : int
        {

            Articulo69 = 0,

            Articulo69B = 1,
        }

        /// <summary>
        /// Yes is declared first but casts to 1, and No casts to 0. The explicit values, not the
        /// declaration order, decide the integer each member stands for.
        /// </summary>
        public enum AutoStart
            : int
        {

            Yes = 1,

            No = 0,
        }

        public enum OriginType
            : int
        {

            All = 0,

            Suppliers = 1,

            Clients = 2,
        }

        public enum TypeMail
            : int
        {

            All = 0,

            JustNew = 1,

            OnlyNewAndWithoutIncident = 2,
        }

        public enum VerRelacionType
            : int
        {

            Yes = 1,

            No = 0,
        }
    }
}
