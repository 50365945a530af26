/*
 * Builds a summary panel of payment counts that is docked to the top of its parent. The
 * constructor fills the panel with one layout control holding two captioned groups of three labels
 * each. The labels show the passed counts and two differences computed from them. Nothing is
 * updated after construction, so new counts need a new instance.
 */
using DevExpress.XtraEditors;

namespace AuditaNET.Forms.ERP{
 public class ResultFormControl:XtraUserControl   
  {
       /// <summary>
       /// The two "No" labels show differences: with total 10, encontrados 7 and empresa 5, they
       /// read 3 and 2, and nothing keeps either value from going negative.
       /// </summary>
       public ResultFormControl(int total, int encontrados, int empresa)
        {
            DevExpress.XtraLayout.LayoutControl lcRoot = new DevExpress.XtraLayout.LayoutControl(); 
            lcRoot.Dock=System.Windows.Forms.DockStyle.Fill;
            DevExpress.XtraEditors.LabelControl lbTotal = new DevExpress.XtraEditors.LabelControl() { Text = $"Total de Pagos: {total}" };
            DevExpress.XtraEditors.LabelControl lbEncontrados = new DevExpress.XtraEditors.LabelControl() { Text =$"Encontrados SAT: {encontrados}"};   
            DevExpress.XtraEditors.LabelControl lbNoEncontrados = new DevExpress.XtraEditors.LabelControl() { Text = $"No Econtrados: {total-encontrados}"};
            DevExpress.XtraEditors.LabelControl lbEncontradosBD = new DevExpress.XtraEditors.LabelControl() { Text = $"Encontrados SAT: {encontrados}" };
            DevExpress.XtraEditors.LabelControl lbEncontradosEmpresa = new DevExpress.XtraEditors.LabelControl() { Text = $"Encontrados Guardata: {empresa}" };
            DevExpress.XtraEditors.LabelControl lbNoEncontradosEmpresa = new DevExpress.XtraEditors.LabelControl() { Text=$"No encontrados Guardata: {encontrados-empresa}"};
            DevExpress.XtraLayout.LayoutControlGroup lcgResultados = lcRoot.AddGroup("RESULTADOS");
            // Each item's caption is hidden because its label already carries the text to show.
            lcgResultados.AddItem(string.Empty, lbTotal).TextVisible =false;
            lcgResultados.AddItem(string.Empty, lbEncontrados).TextVisible = false;
            lcgResultados.AddItem(string.Empty, lbNoEncontrados).TextVisible = false;
            DevExpress.XtraLayout.LayoutControlGroup lcgGuardata = lcRoot.AddGroup("GUARDATA");
            lcgGuardata.AddItem(string.Empty, lbEncontradosBD).TextVisible = false;
            lcgGuardata.AddItem(string.Empty, lbEncontradosEmpresa).TextVisible = false;
            lcgGuardata.AddItem(string.Empty, lbNoEncontradosEmpresa).TextVisible = false;
            this.Controls.Add(lcRoot);
            // Top docking stretches the panel to the parent's width, while the height stays at
            // 210.
            this.Height = 210;
            this.Dock=System.Windows.Forms.DockStyle.Top;
       }
   }
}
