/*
 * Builds a fixed-height results panel, docked to the top of its parent, that shows payment match
 * counts in two layout groups: overall payments against SAT, and SAT matches against Guardata. All
 * counts come from the constructor arguments and are only formatted into labels.
 */
using DevExpress.XtraEditors;
using DevExpress.XtraLayout;
using System.Windows.Forms;

namespace AuditaNET.Forms.ERP
{
    public class ResultControl : XtraUserControl
    {
        public ResultControl(int total, int encontrados, int empresa)
        {
            LayoutControl layoutControl = new LayoutControl { Dock = DockStyle.Fill };

            LabelControl labelControlTotal = new LabelControl { Text = string.Format("Total de Pagos: {0}", total) };

            LabelControl labelControlSATT = new LabelControl { Text = string.Format("Encontrados SAT: {0}", encontrados) };

            // The not-found count is derived as total minus encontrados, so total 10 and
            // encontrados 7 show 3.
            LabelControl labelControlSATF = new LabelControl { Text = string.Format("No Econtrados: {0}", total - encontrados) };

            // This label repeats the SAT count as a separate instance because a WinForms control
            // can have only one parent, so the first label cannot also sit in the second group.
            LabelControl labelControlSAT = new LabelControl { Text = string.Format("Encontrados SAT: {0}", encontrados) };
            LabelControl labelControlGuardata = new LabelControl { Text = string.Format("Encontrados Guardata: {0}", empresa) };
            // Derived as encontrados minus empresa, so 7 and 5 show 2.
            LabelControl labelControlGuardataF = new LabelControl { Text = string.Format("No encontrados Guardata: {0}", encontrados - empresa) };

            LayoutControlGroup layoutControlGroupSAT = layoutControl.AddGroup("RESULTADOS");
            // Hiding the item caption leaves the label's own text as the only visible text.
            layoutControlGroupSAT.AddItem(string.Empty, labelControlTotal).TextVisible = false;
            layoutControlGroupSAT.AddItem(string.Empty, labelControlSATT).TextVisible = false;
            layoutControlGroupSAT.AddItem(string.Empty, labelControlSATF).TextVisible = false;

            LayoutControlGroup layoutControlGroupG = layoutControl.AddGroup("GUARDATA");
            layoutControlGroupG.AddItem(string.Empty, labelControlSAT).TextVisible = false;
            layoutControlGroupG.AddItem(string.Empty, labelControlGuardata).TextVisible = false;
            layoutControlGroupG.AddItem(string.Empty, labelControlGuardataF).TextVisible = false;

            Controls.Add(layoutControl);
            // The fixed height combined with top docking gives the panel a set height while it
            // fills the parent's width.
            Height = 210;
            Dock = DockStyle.Top;
        }
    }
}
