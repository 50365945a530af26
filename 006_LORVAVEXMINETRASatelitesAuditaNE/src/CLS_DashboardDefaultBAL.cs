/*
 * Registers an annual company-versus-SAT dashboard and two invoice-viewing buttons for it in the
 * shared configuration store. GetOrCreateEmpresaVsSATAnual looks the dashboard up by its constant
 * name, refreshes its definition from embedded resources along with three mandatory filter
 * questions, and returns its id. AddProcessVisualizarPDFandXMLxUUID takes such an id and adds a
 * PDF button and an XML button, skipping any whose owner, program, section and prompt already
 * match a stored button. Each new button needs an icon, which GetResourceIcon_Path writes from an
 * embedded image to a timestamped PNG under the working directory before the button is saved.
 */
using LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.InternalBooks;
using LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.InternalBooks;
using LORVAVEX.MINETRA.CoreFoundation.eBOOK.EntityObjects.InternalBooks;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core;
using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;

namespace LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer
{
    public class CLS_DashboardDefaultBAL
    {
        //INBALANCE SAT
        #region "INBALANCE SAT"
        public const string EmpresaVsSATAnual = "eDash_EmpresaVsSATAnual";
        public int GetOrCreateEmpresaVsSATAnual()
        {
            int Id = 0;
            LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA Contexto = new LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA();
            CLS_DashboardBAL DashboardBal = new CLS_DashboardBAL();
            string dashName = EmpresaVsSATAnual;

            // The lookup result counts as missing when it is null or its Id is zero or negative,
            // and a fresh entity is then filled in instead.
            CLS_DashboardInfo Dashboard = DashboardBal.GetEntityObject(DashboardBal.GetId(dashName));
            if (Dashboard == null || Dashboard.Id <= 0)
                Dashboard = new CLS_DashboardInfo();

            // Name, description, XML and type are overwritten on every call, so an existing
            // dashboard takes the embedded resource's current XML, though the change is stored
            // only if the save below runs.
            Dashboard.Name = dashName;
            Dashboard.Description = "Dashboard Empresa vs SAT Anual";
            Dashboard.XMLName = "Dash_EmpresaVsSATAnual.xml";
            Dashboard.XMLContent = LORVAVEX.MINETRA.Satelites.AuditaNET.Core.Properties.Resources.Dash_EmpresaVsSATAnual;
            Dashboard.DashboardType = CLS_DashboardInfo.eDashboardType.IPDashboard;

            // The three questions are rebuilt on each call and handed to Save together with the
            // dashboard; each one is a mandatory equality filter.
            List<CLS_DashboardQuestionInfo> Preguntas = new List<CLS_DashboardQuestionInfo>();

            CLS_DashboardQuestionInfo Pregunta;
            Pregunta = new CLS_DashboardQuestionInfo();
            Pregunta.FilterName = "@ANIO";
            Pregunta.FilterPrompt = "Año";
            Pregunta.FieldType = "NUMERO";
            Pregunta.CompareOperator = "=";
            Pregunta.Obligatorio = true;
            Preguntas.Add(Pregunta);

            Pregunta = new CLS_DashboardQuestionInfo();
            Pregunta.FilterName = "@ORIGEN";
            Pregunta.FilterPrompt = "Origen";
            Pregunta.FieldType = "TEXTO";
            Pregunta.CompareOperator = "=";
            Pregunta.Obligatorio = true;
            Preguntas.Add(Pregunta);

            Pregunta = new CLS_DashboardQuestionInfo();
            Pregunta.FilterName = "@INICIALES";
            Pregunta.FilterPrompt = "Iniciales";
            Pregunta.FieldType = "CLAVE";
            Pregunta.CompareOperator = "=";
            Pregunta.Obligatorio = true;
            Preguntas.Add(Pregunta);

            // Saving happens only when UpdateByChk is set; otherwise nothing is written and the
            // result is the entity's positive Id, or 0.
            if (Dashboard.UpdateByChk)
            {
                Id = DashboardBal.Save(Dashboard, Preguntas);
            }

            // A positive Dashboard.Id takes precedence over the value Save returned.
            if (Dashboard.Id > 0)
            {
                Id = Dashboard.Id;
            }

            return Id;
        }

        /// <summary>
        /// Returns true in every case, including when dashboardId is zero or negative and nothing
        /// is done, so the result does not tell whether any button was created.
        /// </summary>
        public bool AddProcessVisualizarPDFandXMLxUUID(int dashboardId)
        {
            string imgname = "";
            int ButtonId = 0;
            if (dashboardId > 0)
            {
                CLS_Button ButtonBLL = new CLS_Button();
                CLS_ButtonInfo Button = new CLS_ButtonInfo
                {
                    IdConfiguracion = dashboardId,
                    ProgramName = "Minetra",
                    ProgramSectionName = "Dashboard",
                    Prompt = "Ver PDF"
                };
                // FindBy matches on the four fields set in the initializer, so repeated calls do
                // not add a second "Ver PDF" button to the same dashboard.
                var colButtons = ButtonBLL.FindBy(Button);
                if (colButtons == null || colButtons.Count <= 0)
                {
                    Button.IdConfiguracion = dashboardId;
                    Button.ProgramName = "Minetra";
                    Button.ProgramSectionName = "Dashboard";
                    Button.Prompt = "Ver PDF";
                    Button.MinetraOptionType = CoreFoundation.Estuder.EntityObjects.CLS_OptionTypeInfo.eMinetraElement.Dashboard;
                    Button.Description = "Permite visualizar la factura en formato PDF.";
                    Button.ExeFullPath = "AuditaNETCore.v4.0.1.6.dll";
                    Button.ExeParameters = "&USR &PASS VERPDF &UUID";
                    Button.Order = 1;
                    Button.ProcessType = CLS_ButtonInfo.eType.IntegradorDLL;
                    Button.Enabled = true;
                    // The button is saved only when the icon file exists on disk; if it does not,
                    // no button is created and a later call tries again because FindBy still finds
                    // nothing.
                    imgname = GetResourceIcon_Path("BtnVerRPT");
                    if (!string.IsNullOrEmpty(imgname) && File.Exists(imgname))
                    {
                        Button.IconPath = imgname;
                        ButtonId = ButtonBLL.Save(Button);
                        // The icon upload uses the id returned by Save and the initials of the
                        // current user from the global session.
                        ButtonBLL.UploadIconImageFile(ButtonId, imgname, LORVAVEX.EVRERA.GLOBAL.gUsuario.Iniciales);
                    }
                }

                Button = new CLS_ButtonInfo
                {
                    IdConfiguracion = dashboardId,
                    ProgramName = "Minetra",
                    ProgramSectionName = "Dashboard",
                    Prompt = "Ver XML"
                };
                // Same lookup with the prompt "Ver XML"; the initializer already carries owner,
                // program and section, so only the remaining fields are set below, with Order 2
                // against the PDF button's 1.
                colButtons = ButtonBLL.FindBy(Button);
                if (colButtons == null || colButtons.Count <= 0)
                {
                    Button.ProcessType = CLS_ButtonInfo.eType.IntegradorDLL;
                    Button.MinetraOptionType = CoreFoundation.Estuder.EntityObjects.CLS_OptionTypeInfo.eMinetraElement.Dashboard;
                    Button.Description = "Permite visualizar el XML de la factura.";
                    Button.ExeFullPath = "AuditaNETCore.v4.0.1.6.dll";
                    Button.ExeParameters = "&USR &PASS VERXML &UUID";
                    Button.Order = 2;
                    Button.Enabled = true;
                    imgname = GetResourceIcon_Path("BtnVerXML");
                    if (!string.IsNullOrEmpty(imgname) && File.Exists(imgname))
                    {
                        Button.IconPath = imgname;
                        ButtonId = ButtonBLL.Save(Button);
                        ButtonBLL.UploadIconImageFile(ButtonId, imgname, LORVAVEX.EVRERA.GLOBAL.gUsuario.Iniciales);
                    }
                }
            }
            return true;
        }

        /// <summary>
        /// Writes the embedded image for a known button key into a CXCTmp folder under the current
        /// working directory, creating the folder if needed, and returns the full path. The file
        /// name is the key plus a yyyyMMddHHmmss stamp, for example BtnVerXML_ followed by 14
        /// digits and .PNG. An unknown key still returns a path but writes no file, which the
        /// callers' File.Exists check turns into a skipped button.
        /// </summary>
        private string GetResourceIcon_Path(string btn)
        {
            try
            {
                string dir = Path.Combine(Environment.CurrentDirectory, "CXCTmp");
                string imgFile = string.Format("{0}_{1}.PNG", btn, DateTime.Now.ToString("yyyyMMddHHmmss"));
                string File = Path.Combine(dir, imgFile);
                if (!Directory.Exists(dir))
                    Directory.CreateDirectory(dir);
                switch (btn)
                {
                    // The using block disposes the resource image once it has been saved to the
                    // file.
                    case "BtnVerRPT": using (var rptIcon = Properties.Resources.Reports_icon) { rptIcon.Save(File); } break;
                    case "BtnVerXML": using (var xmlIcon = Properties.Resources.XML_Data_2) { xmlIcon.Save(File); } break;
                }
                return File;
            }
            catch (Exception ex)
            {
                // Any folder, file or image error reaches the caller; the button methods do not
                // catch it, so one failure stops the buttons that follow.
                throw ex;
            }
        }
        #endregion
    }
}
