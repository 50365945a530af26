using System;
using System.Collections.Generic;
using System.Data;
using System.Linq;
using System.Reflection;
using System.Windows.Forms;
using AuditaNET.Classes;
using LORVAVEX.EVRERA.DataAccess;
using Xunit;

namespace AuditaNET.Tests
{
    /// <summary>
    /// The advanced search of the imported CFDI (option ANRN: xANC110312) on the installer's books: its grid shows the
    /// search's DataTable, and the buttons over the ticked rows work on their records.
    /// </summary>
    public class xANC110312Tests : IClassFixture<ProgramDatabase>
    {
        private readonly ProgramDatabase db;

        public xANC110312Tests(ProgramDatabase db)
        {
            this.db = db;
        }

        private static object Field(object owner, string name)
        {
            return owner.GetType().GetField(name, BindingFlags.NonPublic | BindingFlags.Instance).GetValue(owner);
        }

        [Fact]
        public void TickedRowOfTheSearch_ReachesTheGroupingsAndThePDFAsItsRecord()
        {
            List<LORVAVEX.MINETRA.Satelites.Facturak.Entity.CLS_gMaestraInfo> grouped = null, group = null;
            var messages = new List<string>();
            AuditaNETTests.Within(300, () =>
            {
                AuditTests.Install(db);
                SqlHelper.ExecuteNonQuery("INSERT INTO " + new LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA().GetHeaderTableName("gMaestraSAT") +
                    " (Num_Doc, UUIDSAT, FechaFacturacionSAT, OrigenSAT, RFCEmisorSAT, RazonSocialEmisorSAT, EstatusSAT) VALUES (1, 'U-1', '2024-01-15', 'Proveedores', 'PPP010101PPP', 'Proveedor', 'Vigente')",
                    LORVAVEX.EVRERA.GLOBAL.CONFIG.SystemConnectionString);
                // a row of the search's result, as the window binds it
                var found = new DataTable();
                found.Columns.Add("ID", typeof(int));
                foreach (var column in new[] { "UUID", "ORIGEN", "RFCEMISOR", "RAZONSOCIALEMISOR" })
                    found.Columns.Add(column);
                found.Rows.Add(1, "U-1", "Proveedores", "PPP010101PPP", "Proveedor");
                bool started = false;
                using (var ticker = new Timer { Interval = 200 })
                {
                    ticker.Tick += (s, e) =>
                    {
                        var forms = Application.OpenForms.Cast<Form>().ToList();
                        var box = forms.FirstOrDefault(f => f.GetType().Name.Contains("MessageBox"));
                        if (box != null)
                        {
                            messages.Add(string.Join(" ", box.GetType().GetFields(BindingFlags.NonPublic | BindingFlags.Instance).Where(x => x.FieldType == typeof(string)).Select(x => x.GetValue(box))));
                            box.DialogResult = DialogResult.No;
                            box.Close();
                            return;
                        }
                        var grouping = forms.OfType<AuditaNET.Forms.xANC140010>().FirstOrDefault();
                        if (grouping != null)
                        {
                            grouped = grouping.gMaestraInfoList;
                            grouping.Close();
                            return;
                        }
                        var newGroup = forms.OfType<AuditaNET.Forms.Grupos.xANC300010>().FirstOrDefault();
                        if (newGroup != null)
                        {
                            group = newGroup.gMaestraList;
                            newGroup.Close();
                            return;
                        }
                        var window = forms.OfType<AuditaNET.Forms.xANC110312>().FirstOrDefault();
                        if (window == null || started) return;
                        started = true;
                        var view = (DevExpress.XtraGrid.Views.Grid.GridView)Field(window, "ImportGrid1View");
                        window.BeginInvoke((Action)(() =>
                        {
                            ((DevExpress.XtraGrid.GridControl)Field(window, "ImportGrid2Control1")).DataSource = found;
                            // the row ticked, then "Cambiar Clasificación"
                            view.SelectRow(0);
                            ((DevExpress.XtraBars.BarButtonItem)Field(window, "AgrupacionBarButtonItem")).PerformClick();
                            // the row ticked, then "Crear Grupo"
                            view.SelectRow(0);
                            ((DevExpress.XtraBars.BarButtonItem)Field(window, "CrearGrupoBarButtonItem")).PerformClick();
                            // the row ticked, then "Ver PDF" (its handler: the designer leaves the button disabled)
                            view.SelectRow(0);
                            typeof(AuditaNET.Forms.xANC110312).GetMethod("VerPDFBarButtonItem_ItemClick", BindingFlags.NonPublic | BindingFlags.Instance).Invoke(window, new object[] { null, null });
                            window.Close();
                        }));
                    };
                    ticker.Start();
                    new CLS_MenuOptions("ANRN").PerformOption();
                }
                Assert.True(started, string.Join(" / ", messages));
            });
            Assert.True(grouped != null && group != null, string.Join(" / ", messages));
            Assert.Equal(new[] { "U-1" }, grouped.Select(g => g?.uuid));
            Assert.Equal(new[] { "U-1" }, group.Select(g => g?.uuid));
            Assert.Contains(messages, m => m.Contains("no tiene un PDF adjunto"));
            Assert.DoesNotContain(messages, m => m.Contains("no existe"));
        }
    }
}
