/*
 * Extends the core employee logic with setup of payroll-viewing configuration and with
 * pass-through calls to the employee data layer. GetOrCreateReportNominaXTrabajador builds or
 * refreshes a query report whose SQL comes from CLS_EmployeeSAT_DAL and which takes one RFC
 * filter, and GetOrCreateDefaultSubsetNominaXTrabajador wraps that report in a read-only subset.
 * The button methods attach viewing actions to a subset or an integrator; each button is created
 * only if no stored button has the same owner, program, section and prompt, and only if its icon
 * file could be written. The remaining methods create a new DAL per call and forward to it.
 */
using LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer;
using LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.DefaultBooks;
using LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.InternalBooks;
using LORVAVEX.MINETRA.CoreFoundation.eBOOK.EntityObjects.InternalBooks;
using LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects;
using LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.InternalBooks;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.DataLayer;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects;
using System;
using System.Collections.Generic;
using System.Data;
using System.IO;
using System.Linq;

namespace LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer
{
    public class CLS_EmployeeSAT_BAL : LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.DefaultBooks.CLS_EmployeeBAL
    {
        public int GetOrCreateReportNominaXTrabajador(string rfc = "")
        {
            int Id = 0;
            LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.CLS_ReportBAL ReportBal = new CoreFoundation.eBook.BusinessLayer.CLS_ReportBAL();
            string reportName = "GetNominaXTrabajador";
            // A null report or one with a zero or negative Id is replaced by a fresh entity.
            LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.CLS_ReportInfo Report = ReportBal.GetReport(reportName);

            if (Report == null || Report.Id <= 0)
                Report = new CoreFoundation.eBook.EntityObjects.CLS_ReportInfo();

            CLS_EmployeeSAT_DAL DalEmployee = new CLS_EmployeeSAT_DAL();

            // Name, description, type and SQL text are overwritten on every call, the SQL being
            // fetched from the DAL each time.
            Report.Name = reportName;
            Report.Description = "Reporte que obtiene la nómina del trabajador.";
            Report.ReportType = CoreFoundation.eBook.EntityObjects.CLS_ReportInfo.eReportType.Consulta;
            Report.SQLStatement = DalEmployee.GetConsultaReporteNominaXTrabajador();

            List<CLS_ReportQuestionInfo> Preguntas = new List<CLS_ReportQuestionInfo>();
            CLS_ReportQuestionInfo Pregunta;

            Pregunta = new CLS_ReportQuestionInfo();
            if (!string.IsNullOrEmpty(rfc))
            {
                Pregunta.DefaultValue = rfc;
            }
            Pregunta.FilterName = "@RFC";
            Pregunta.FilterPrompt = "RFC";
            Pregunta.FieldType = "TEXTO";
            Pregunta.CompareOperator = "=";
            Pregunta.Obligatorio = true;
            Preguntas.Add(Pregunta);

            // Save runs only when ActualizarPorChk is set; otherwise the result is the stored
            // report's positive Id, or 0.
            if (Report.ActualizarPorChk)
            {
                Id = ReportBal.Save(Report, Preguntas);
            }

            // A positive Report.Id takes precedence over the value Save returned.
            if (Report.Id > 0)
            {
                Id = Report.Id;
            }

            return Id;
        }

        /// <summary>
        /// GetOrCreateDefaultFormatPrint runs before subsetId is checked, so it is called even when
        /// the id is zero or negative and nothing else happens. Always returns true.
        /// </summary>
        public bool AddButtonNominaToSubset(int subsetId)
        {
            string imgname = "";
            int ButtonId = 0;
            CLS_ReciboSAT_BAL Recibos = new CLS_ReciboSAT_BAL();
            int OptionTypeId = Recibos.GetOrCreateDefaultFormatPrint();
            if (subsetId > 0)
            {
                CLS_Button ButtonBLL = new CLS_Button();
                CLS_ButtonInfo Button = new CLS_ButtonInfo
                {
                    IdConfiguracion = subsetId,
                    ProgramName = "Minetra",
                    ProgramSectionName = "Subconjunto",
                    Prompt = "Visualizar Nómina"
                };
                // FindBy matches on owner id, program, section and prompt, so repeated calls leave
                // at most the one button per prompt that this method creates.
                var colButtons = ButtonBLL.FindBy(Button);
                if (colButtons == null || colButtons.Count <= 0)
                {
                    Button.IdConfiguracion = subsetId;
                    Button.ProgramName = "Minetra";
                    Button.ProgramSectionName = "Subconjunto";
                    Button.Prompt = "Visualizar Nómina";
                    // This button opens a FactReport through the print format id obtained above,
                    // stored as text, with FILTER_RESP01 set from the &NUM_DOC token.
                    Button.MinetraOptionType = CoreFoundation.Estuder.EntityObjects.CLS_OptionTypeInfo.eMinetraElement.FactReport;
                    Button.Description = "Mediante esta opción usted podrá visualizar la nómina del trabajador.";
                    Button.ExeFullPath = "";
                    Button.ExeParameters = "";
                    Button.OptionTypeId = OptionTypeId.ToString();
                    Button.Order = 1;
                    Button.ProcessType = CLS_ButtonInfo.eType.EstuderFactReport;
                    Button.MinetraParameters = "FILTER_RESP01=&NUM_DOC";
                    // The button is saved only when the icon file exists; without it nothing is
                    // stored and the next call tries again.
                    imgname = GetResourceIcon_Path("BtnVerRPT");
                    if (!string.IsNullOrEmpty(imgname) && File.Exists(imgname))
                    {
                        Button.IconPath = imgname;
                        ButtonId = ButtonBLL.Save(Button);
                        ButtonBLL.UploadIconImageFile(ButtonId, imgname, LORVAVEX.EVRERA.GLOBAL.gUsuario.Iniciales);
                    }
                }

                // The second button runs AuditaNET.exe as an external process with the VERXMLPAGOS
                // argument and the &NUM_DOC token; it sets no OptionTypeId or MinetraParameters.
                Button = new CLS_ButtonInfo
                {
                    IdConfiguracion = subsetId,
                    ProgramName = "Minetra",
                    ProgramSectionName = "Subconjunto",
                    Prompt = "Visualizar XML Empleado"
                };
                colButtons = ButtonBLL.FindBy(Button);
                if (colButtons == null || colButtons.Count <= 0)
                {
                    Button.ProcessType = CLS_ButtonInfo.eType.ExternalProcess;
                    Button.MinetraOptionType = CoreFoundation.Estuder.EntityObjects.CLS_OptionTypeInfo.eMinetraElement.None;
                    Button.Description = "Mediante esta opción usted podrá visualizar los XML de sus Empleados.";
                    Button.ExeFullPath = "AuditaNET.exe";
                    Button.ExeParameters = "&USR &PASS VERXMLPAGOS &NUM_DOC";
                    Button.Order = 2;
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
        /// Adds one external-process button to the main integrator section that runs AuditaNET.exe
        /// with the ANBG argument and the &amp;RFC token, created only when no matching button
        /// exists and its icon file was written. Always returns true.
        /// </summary>
        public bool AddButtonEmployeeToIntegrador(int IntegradorId)
        {
            string imgname = "";
            if (IntegradorId > 0)
            {
                CLS_Button ButtonBLL = new CLS_Button();
                CLS_ButtonInfo Button = new CLS_ButtonInfo
                {
                    IdConfiguracion = IntegradorId,
                    ProgramName = "Integrador",
                    ProgramSectionName = "IntegradorPrincipal",
                    Prompt = "Comprobantes Por Trabajador"
                };
                var colButtons = ButtonBLL.FindBy(Button);
                if (colButtons == null || colButtons.Count <= 0)
                {
                    Button.IdConfiguracion = IntegradorId;
                    Button.ProgramName = "Integrador";
                    Button.ProgramSectionName = "IntegradorPrincipal";
                    Button.Prompt = "Comprobantes Por Trabajador";
                    Button.ProcessType = CLS_ButtonInfo.eType.ExternalProcess;
                    Button.Description = "Mediante esta opción usted podrá visualizar los comprobantes de nómina del trabajador.";
                    Button.ExeFullPath = "AuditaNET.exe";
                    Button.ExeParameters = "&USR &PASS ANBG &RFC";
                    Button.Order = 1;
                    imgname = GetResourceIcon_Path("BtnVerRPT");
                    if (!string.IsNullOrEmpty(imgname) && File.Exists(imgname))
                    {
                        Button.IconPath = imgname;
                        // IntegradorId is reused to hold the new button's id, which the icon
                        // upload needs.
                        IntegradorId = ButtonBLL.Save(Button);
                        ButtonBLL.UploadIconImageFile(IntegradorId, imgname, LORVAVEX.EVRERA.GLOBAL.gUsuario.Iniciales);
                    }
                }
            }
            return true;
        }

        /// <summary>
        /// Same behaviour as CLS_DashboardDefaultBAL.GetResourceIcon_Path: writes the BtnVerRPT or
        /// BtnVerXML image to a timestamped PNG in CXCTmp under the working directory and returns
        /// its path; any other key returns a path with no file, and errors pass to the caller.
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
                    case "BtnVerRPT": using (var rptIcon = Properties.Resources.Reports_icon) { rptIcon.Save(File); } break;
                    case "BtnVerXML": using (var xmlIcon = Properties.Resources.XML_Data_2) { xmlIcon.Save(File); } break;
                }
                return File;
            }
            catch (Exception ex)
            {
                throw ex;
            }
        }

        /// <summary>
        /// Looks the subset up by the code GetNominasXTrabajador and returns it unchanged when
        /// found; otherwise it creates a subset with no new, edit or delete rights and only the
        /// Excel button shown, sourced from the payroll report, and keeps the id Save returns.
        /// </summary>
        public CLS_SubsetInfo GetOrCreateDefaultSubsetNominaXTrabajador()
        {
            CLS_SubSet SubsetBLL = new CLS_SubSet();
            CLS_SubsetInfo subset = SubsetBLL.GetSubSetConfiguration("GetNominasXTrabajador");
            if (subset == null)
            {
                subset = new CLS_SubsetInfo();
                subset.AllowDelete = false;
                subset.AllowEdit = false;
                subset.AllowNew = false;
                subset.Code = "GetNominasXTrabajador";
                subset.Title = "Nómina";
                subset.SourceType = CLS_SubsetInfo.eSubSetSourceType.Report;
                // The report is created or refreshed here with no default RFC before the subset is
                // saved, so SourceId is the report's id, or 0 if it was neither found nor saved.
                subset.SourceId = GetOrCreateReportNominaXTrabajador("");
                subset.DisplayEmailButton = false;
                subset.DisplayExcelButton = true;
                subset.DisplayPreviewButton = false;

                subset.Id = SubsetBLL.Save(subset);
            }
            return subset;
        }

        /// <summary>
        /// Creates only the "Visualizar Nómina" button, as AddButtonNominaToSubset does, but with
        /// FILTER_RESP01 bound to &amp;ID instead of &amp;NUM_DOC. Both look the button up by the
        /// same four fields, so whichever runs first on a subset decides which token the button
        /// carries. Always returns true.
        /// </summary>
        public bool addButontoSubset(int subsetId)
        {
            string imgname = "";
            CLS_ReciboSAT_BAL Recibos = new CLS_ReciboSAT_BAL();
            int OptionTypeId = Recibos.GetOrCreateDefaultFormatPrint();
            if (subsetId > 0)
            {
                CLS_Button ButtonBLL = new CLS_Button();
                CLS_ButtonInfo Button = new CLS_ButtonInfo
                {
                    IdConfiguracion = subsetId,
                    ProgramName = "Minetra",
                    ProgramSectionName = "Subconjunto",
                    Prompt = "Visualizar Nómina"
                };
                var colButtons = ButtonBLL.FindBy(Button);
                if (colButtons == null || colButtons.Count <= 0)
                {
                    Button.IdConfiguracion = subsetId;
                    Button.ProgramName = "Minetra";
                    Button.ProgramSectionName = "Subconjunto";
                    Button.Prompt = "Visualizar Nómina";
                    Button.MinetraOptionType = CoreFoundation.Estuder.EntityObjects.CLS_OptionTypeInfo.eMinetraElement.FactReport;
                    Button.Description = "Mediante esta opción usted podrá visualizar la nómina del trabajador.";
                    Button.ExeFullPath = "";
                    Button.ExeParameters = "";
                    Button.OptionTypeId = OptionTypeId.ToString();
                    Button.Order = 1;
                    Button.ProcessType = CLS_ButtonInfo.eType.EstuderFactReport;
                    Button.MinetraParameters = "FILTER_RESP01=&ID";
                    imgname = GetResourceIcon_Path("BtnVerRPT");
                    if (!string.IsNullOrEmpty(imgname) && File.Exists(imgname))
                    {
                        Button.IconPath = imgname;
                        // subsetId is overwritten with the new button's id for the icon upload.
                        subsetId = ButtonBLL.Save(Button);
                        ButtonBLL.UploadIconImageFile(subsetId, imgname, LORVAVEX.EVRERA.GLOBAL.gUsuario.Iniciales);
                    }
                }
            }
            return true;
        }

        /// <summary>
        /// This and the following getters each create a new CLS_EmployeeSAT_DAL and return its
        /// DataTable directly, adding no filtering of their own.
        /// </summary>
        public DataTable GetEmployees()
        {
            CLS_EmployeeSAT_DAL EmployeeDal = new CLS_EmployeeSAT_DAL();
            return EmployeeDal.GetEmployees();
        }

        public DataTable GetEmployeesAll()
        {
            CLS_EmployeeSAT_DAL EmployeeDal = new CLS_EmployeeSAT_DAL();
            return EmployeeDal.GetEmployeesAll();
        }

        public DataTable GetCountEmployees()
        {
            CLS_EmployeeSAT_DAL EmployeeDal = new CLS_EmployeeSAT_DAL();
            return EmployeeDal.GetCountEmployees();
        }

        public DataTable GetCatalogos()
        {
            CLS_EmployeeSAT_DAL EmployeeDal = new CLS_EmployeeSAT_DAL();
            return EmployeeDal.GetCatalogos();
        }

        /// <summary>
        /// Registros is forwarded to the DAL unchanged.
        /// </summary>
        public DataTable GetTopEmployeesAll(int Registros)
        {
            CLS_EmployeeSAT_DAL EmployeeDal = new CLS_EmployeeSAT_DAL();
            return EmployeeDal.GetTopEmployeesAll(Registros);
        }

        /// <summary>
        /// Returns 0 whatever the DAL call did; its outcome is not passed on.
        /// </summary>
        public Int32 MarcaEmployeeZalbeno(string CveTrabajador)
        {
            CLS_EmployeeSAT_DAL EmployeeDal = new CLS_EmployeeSAT_DAL();
            EmployeeDal.MarcaEmployeeZalbeno(CveTrabajador);
            return 0;
        }

        /// <summary>
        /// The three Importa methods hand the whole DataRow to the matching DAL method and likewise
        /// return 0 every time.
        /// </summary>
        public Int32 ImportaClaveEmpresa(DataRow row)
        {
            CLS_EmployeeSAT_DAL EmployeeDal = new CLS_EmployeeSAT_DAL();
            EmployeeDal.ImportaClaveEmpresa(row);
            return 0;
        }
        public Int32 ImportaClaveSucursal(DataRow row)
        {
            CLS_EmployeeSAT_DAL EmployeeDal = new CLS_EmployeeSAT_DAL();
            EmployeeDal.ImportaClaveSucursal(row);
            return 0;
        }
        public Int32 ImportaClaveDeptoPuesto(DataRow row)
        {
            CLS_EmployeeSAT_DAL EmployeeDal = new CLS_EmployeeSAT_DAL();
            EmployeeDal.ImportaClaveDeptoPuesto(row);
            return 0;
        }

        /// <summary>
        /// The three flags are forwarded as they are to choose which books the RFCs come from.
        /// </summary>
        public DataTable GetRFCsFromBooks(bool GetClients, bool GetSuppliers, bool GetEmployees)
        {
            CLS_EmployeeSAT_DAL Dal = new CLS_EmployeeSAT_DAL();
            return Dal.GetRFCsFromBooks(GetClients, GetSuppliers, GetEmployees);
        }
    }
}
