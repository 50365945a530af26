#region

using DevExpress.XtraBars;
using LORVAVEX.Audita.Informes;
using LORVAVEX.MINETRA.WinForms;
using LORVAVEX.DOLib;
using System.Web.Services.Protocols;
using AuditaNET.Utils;
using System.Windows.Forms;
using CFDLib.Objects;
using DevExpress.XtraEditors;
using DevExpress.XtraEditors.Controls;
using LORVAVEX.Chorizo;
using LORVAVEX.Chorizo.Xml;
using LORVAVEX.MINETRA;
using LORVAVEX.MINETRA.Data;
using LORVAVEX.MINETRA.DataAccess;
using LORVAVEX.MINETRA.DataAccess.Options;
using LORVAVEX.GuardataAdminLogComponent;
using LORVAVEX.GuardataAdminWinforms;
using DevExpress.XtraSplashScreen;
using Procnasa.Forms;
using Procnasa.Controller;
using Procnasa.Guardata.SimpleAdmin;
#endregion

namespace AuditaNET.Forms.Talvatec
{
    public partial class xANC710010 : eBookGeneralRibbonForm
    {
        #region Enums
        /// <summary>
        /// Names the two satellite products this window can work with; Guardata is the security
        /// administration module and AuditaNET the audit module, so code can branch on which one is
        /// active.
        /// </summary>
        public enum SatelliteType { Guardata, AuditaNET }
        #endregion
    }
}
