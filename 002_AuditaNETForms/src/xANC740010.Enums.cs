/*
 * Adds a nested public enum with two explicitly numbered values to the partial form class.
 */
using System.Windows.Forms;
using System.ServiceModel;
using System.ServiceModel.Channels;
using DevExpress.XtraBars;                      
using DevExpress.UserSkins;
using DevExpress.XtraEditors;
using DevExpress.XtraGrid.Columns;
using DevExpress.XtraGrid.Views.Grid;
using LORVAVEX.MINETRA.WinForms;
using LORVAVEX.MINETRA;
using DevExpress.XtraRichEdit;
using DevExpress.XtraRichEdit.Export;
using DevExpress.XtraRichEdit.Model;
using DevExpress.XtraRichEdit.Utils;
using DevExpress.XtraRichEdit.API.Native;
using DevExpress.Utils;
using System.Net.NetworkInformation;
using System.Data.SqlClient;
using ConnectorSATCore;
using CFDLib.CFD.v4;
using CFDLib.CFD.v3;

namespace AuditaNET.Forms
{
    public partial class xANC740010 : eBookGeneralRibbonForm
    {
        #region Enums

        /// <summary>
        /// Being nested, outside code names it xANC740010.SatelliteType; fixed numbers keep each
        /// value's integer the same even if members are reordered.
        /// </summary>
        public enum SatelliteType
        {
            /// <summary>
            /// Zero is the default for any SatelliteType field left unset, so such a field reads as
            /// Guardata.
            /// </summary>
            Guardata = 0,
            AuditaNET = 1,
        }

        #endregion
    }
}
