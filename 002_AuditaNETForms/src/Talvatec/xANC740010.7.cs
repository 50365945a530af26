using CFDLib;
using ClosedXML.Excel;
using DevExpress.Utils;
using DevExpress.XtraEditors;
using DevExpress.XtraGrid.Columns;
using DevExpress.XtraGrid.Views.Grid;
using DevExpress.XtraGrid.Views.Grid.ViewInfo;
using DevExpress.XtraVerticalGrid.Rows;
using Ionic.Zip;
using Microsoft.Win32.TaskScheduler;
using LORVAVEX.MINETRA.WinForms;
using SpreadsheetGear;
using System.Runtime.CompilerServices;
using System.Security;
using System.Windows.Forms;

namespace AuditaNET.Forms.Talvatec
{
    public partial class xANC740010 : eBookGeneralRibbonForm
    {
        /// <summary>
        /// The two kinds of satellite data source this window can work with; code that branches on
        /// it must handle both members.
        /// </summary>
        public enum SatelliteType
        {
            /// <summary>
            /// Data kept in a Guardata satellite.
            /// </summary>
            Guardata,
            /// <summary>
            /// Data kept in an AuditaNET satellite.
            /// </summary>
            AuditaNET
        }
    }
}
