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
    }
}
