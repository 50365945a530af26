using System;
using System.Collections.Generic;
using System.Data;
using System.Windows.Forms;
using DevExpress.XtraPivotGrid;

namespace AuditaNET.Controls
{
    /// <summary>
    /// The groups' monthly pivot of the CFDI windows: Guardata.exe's grouping control (CTRL_GeneralAgrupaciones), with
    /// what AuditaNET's windows read besides: its pivot grid, and the statuses (Estatus column) of the records behind
    /// the focused cell, collected before the windows' FocuserRowChanged handlers run.
    /// </summary>
    public class CTRL_GeneralAgrupacion : LORVAVEX.MINETRA.Satelites.Guardata.CTRL_GeneralAgrupaciones
    {
        public List<string> EstatusList { get; set; } = new List<string>();

        public PivotGridControl pivot
        {
            get { return (PivotGridControl)Controls.Find("PivotGridControl1", true)[0]; }
        }

        public CTRL_GeneralAgrupacion()
        {
            base.FocuserRowChanged += CollectEstatus;
        }

        private void CollectEstatus(object sender, EventArgs e)
        {
            var list = new List<string>();
            DataTable dt = ConvertPivotDrillDownDataSourceToDataTable(pivot.Cells.GetFocusedCellInfo().CreateDrillDownDataSource());
            if (dt.Columns.Contains("Estatus"))
            {
                foreach (DataRow row in new DataView(dt).ToTable(true, "Estatus").Rows)
                {
                    if (!(row[0] is DBNull)) list.Add(row[0].ToString());
                }
            }
            EstatusList = list;
        }
    }
}
