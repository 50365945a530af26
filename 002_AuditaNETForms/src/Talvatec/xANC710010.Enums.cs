/*
 * Adds a public nested enum of two satellite kinds to this partial ribbon form class.
 */
#region

using DevExpress.XtraBars;
using LORVAVEX.MINETRA.WinForms;
using System.Web.Services.Protocols;
using System.Windows.Forms;
using DevExpress.XtraEditors;
using DevExpress.XtraEditors.Controls;
using LORVAVEX.MINETRA;
using DevExpress.XtraSplashScreen;
#endregion

namespace AuditaNET.Forms.Talvatec
{
    public partial class xANC710010 : eBookGeneralRibbonForm
    {
        #region Enums
        /// <summary>
        /// With no explicit values, Guardata is 0 and AuditaNET is 1.
        /// </summary>
        public enum SatelliteType { Guardata, AuditaNET }
        #endregion
    }
}
