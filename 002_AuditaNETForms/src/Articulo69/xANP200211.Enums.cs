/*
 * Declares nested enums for the xANP200211 form (a yes/no start flag, an article kind and an
 * origin choice), each member given an explicit integer value.
 */
using LORVAVEX.MINETRA.WinForms;
using System.Data.Common;
using System.Windows.Forms;
using DevExpress.XtraTab;
using DevExpress.XtraLayout;
using DevExpress.XtraLayout.Utils;
using System.Net.Mail;
using DevExpress.XtraGrid.Columns;
using DevExpress.XtraGrid.Views.Layout;
using DevExpress.Data.Filtering;
using DevExpress.XtraEditors;
using System.Web.Services.Protocols;
using System.ServiceModel;
using DevExpress.XtraEditors.DXErrorProvider;
using DevExpress.XtraGrid.Views.Grid;
using DevExpress.XtraGrid.Views.BandedGrid;
using System.Security.Cryptography;
using System.Web.UI.WebControls;

namespace AuditaNET.Forms.Articulo69
{
    public partial class xANP200211 : eBookGeneralRibbonForm
    {
        #region "Constants"

        /// <summary>
        /// Although placed under Constants, this is an enum whose Yes casts to 1 and No to 0.
        /// </summary>
        public enum AutoStart
        {
            Yes = 1,
            No = 0,
        }
        #endregion
        #region "Enumerables"
        /// <summary>
        /// Articulo69 is zero, so a default ArticleType is Articulo69.
        /// </summary>
        public enum ArticleType
        {
            Articulo69 = 0,
            Articulo69B = 1
        }

        /// <summary>
        /// All is zero, so an unset OriginType defaults to All.
        /// </summary>
        public enum OriginType
        {
            All = 0,
            Suppliers = 1,
            Clients = 2
        }

        #endregion
    }
}
