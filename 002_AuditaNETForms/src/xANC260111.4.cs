using DevExpress.Utils;
using DevExpress.XtraBars;
using DevExpress.XtraBars.Ribbon;
using DevExpress.XtraEditors.Controls;
using System.Data.SqlClient;
using System.IO.Compression;
using System.Security.Cryptography;
using System.Web.Services;
using System.Xml.Serialization;
using System.Xml.XPath;

namespace AuditaNET.Forms
{
    public partial class xANC260111 : LORVAVEX.MINETRA.WinForms.eBookGeneralRibbonForm
    {
        /// <summary>
        /// Says which companion application a connected satellite module belongs to. Guardata is
        /// the security management product and AuditaNET is the audit product.
        /// </summary>
        public enum SatelliteType
        {
            /// <summary>
            /// Has the implicit value 0, so it is also the default of any unassigned SatelliteType
            /// field. Reordering or inserting members changes the stored numbers.
            /// </summary>
            Guardata,
            /// <summary>
            /// Has the implicit value 1.
            /// </summary>
            AuditaNET
        }
    }
}
