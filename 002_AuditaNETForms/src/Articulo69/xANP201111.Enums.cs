/*
 * Declares enums nested in xANP201111 for the article kind, the origin filter (all, suppliers or
 * clients) and an auto-start flag.
 */
using System.Drawing.Imaging;
using System.IO.Compression;
using System.Web;
using System.Windows.Forms;
using Ionic.Zip;

using LORVAVEX.MINETRA.CoreFoundation.eBOOK.BusinessLayer;
using LORVAVEX.MINETRA.CoreFoundation.eBOOK.EntityObjects;
using LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.DefaultBooks;
using LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.DefaultBooks;
using LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.DefaultBooks;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer.Articulo69;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.Articulo69;


namespace AuditaNET.Forms.Articulo69
{
    public partial class xANP201111 : DevExpress.XtraEditors.XtraForm
    {
        /// <summary>
        /// Implicit values: Articulo69 is 0, Articulo69B is 1.
        /// </summary>
        public enum ArticleType : int
        {
            Articulo69,
            Articulo69B
        }

        /// <summary>
        /// Implicit values: All 0, Suppliers 1, Clients 2.
        /// </summary>
        public enum OriginType : int
        {
            All,
            Suppliers,
            Clients
        }

        /// <summary>
        /// Explicit values, so casting 1 or 0 from an int gives Yes or No.
        /// </summary>
        public enum AutoStart : int
        {
            Yes = 1,
            No = 0
        }

        
    }
}
