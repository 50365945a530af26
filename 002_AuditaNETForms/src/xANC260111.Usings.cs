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
    }
}
